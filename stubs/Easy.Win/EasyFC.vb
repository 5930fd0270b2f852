' Stand-in for Easy.Win.EasyFC, the framework's helper functions: value marks for SQL, null defaults,
' SQL quoting and the pinyin initials of Chinese names.
' Imported as a type by frmMPSEdit.vb: no Shared members, and no nested type but FieldType.
Namespace Easy.Win
    Public Class EasyFC
        ''' <summary>Field types: numeric, or text that is quoted in SQL.</summary>
        Public Enum FieldType
            dbeInteger = 0
            dbeString = 1
        End Enum

        ' GB2312 level-1 characters are ordered by pinyin: the first code of each initial.
        Private Const SpellLetters As String = "ABCDEFGHJKLMNOPQRSTWXYZ"
        Private ReadOnly SpellStarts() As Integer = {45217, 45253, 45761, 46318, 46826, 47010, 47297, 47614, 48119, 49062, 49324, 49896,
            50371, 50614, 50622, 50906, 51387, 51446, 52218, 52698, 52980, 53689, 54481}

        Public Sub New()
        End Sub

        ''' <summary>The mark around a value in SQL: a quote for text, a blank for numbers.</summary>
        Public Function GetMark(ByVal t As FieldType) As Char
            If t = FieldType.dbeString Then Return "'"c
            Return " "c
        End Function

        ''' <summary>defaultValue when value is Nothing or DBNull, else value.</summary>
        Public Function IsNull(ByVal value As Object, ByVal defaultValue As Object, Optional ByVal s As String = "", Optional ByVal b As Boolean = False) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return defaultValue
            Return value
        End Function

        ''' <summary>Doubles single quotes, so the text can go inside a quoted SQL value.</summary>
        Public Function SQLEncode(ByVal text As String) As String
            Return Replace(text & "", "'", "''")
        End Function

        ''' <summary>The pinyin initial of each GB2312 level-1 character (张三 gives ZS); other characters
        ''' stay as they are, ASCII letters upper-cased.</summary>
        Public Function GetChineseSpell(ByVal text As Object) As String
            If text Is Nothing OrElse IsDBNull(text) Then Return ""
            Dim gb As System.Text.Encoding = System.Text.Encoding.GetEncoding(936)
            Dim sb As New System.Text.StringBuilder()
            For Each c As Char In CStr(text)
                Dim bytes() As Byte = gb.GetBytes(c.ToString())
                Dim code As Integer = If(bytes.Length = 2, bytes(0) * 256 + bytes(1), 0)
                If code >= SpellStarts(0) AndAlso code <= 55289 Then
                    Dim i As Integer = SpellStarts.Length - 1
                    Do While code < SpellStarts(i)
                        i -= 1
                    Loop
                    sb.Append(SpellLetters(i))
                ElseIf AscW(c) < 128 Then
                    sb.Append(UCase(c))
                Else
                    sb.Append(c)
                End If
            Next
            Return sb.ToString()
        End Function
    End Class
End Namespace
