' Stand-in for Easy.Win.EasyDBConnection, the framework's database connection.
' SQL Server can't be had: the project's SQL runs as written on a SQLite file through Mono.Data.Sqlite.
' Translate changes only what SQLite lacks; dates are stored as text 'yyyy-MM-dd HH:mm:ss' in DATETIME columns.
Namespace Easy.Win
    Public Class EasyDBConnection
        Private m_Cnn As Mono.Data.Sqlite.SqliteConnection
        Private m_Trans As Mono.Data.Sqlite.SqliteTransaction

        ''' <summary>Opens the SQLite file, creating it when missing.</summary>
        Public Sub New(ByVal dbFile As String)
            m_Cnn = New Mono.Data.Sqlite.SqliteConnection("Data Source=" & dbFile & ";Version=3")
            m_Cnn.Open()
        End Sub

        ''' <summary>Runs a multi-statement script as it is (no translation); used to create the database.</summary>
        Public Sub RunScript(ByVal script As String)
            Using cmd = NewCommand(script, Nothing)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Execute(ByVal sql As String)
            Execute(Translate(sql), New Object() {})
        End Sub

        ''' <summary>The stand-ins' own SQL: values as @p0, @p1 ... (no translation).</summary>
        Public Sub Execute(ByVal sql As String, ByVal ParamArray params() As Object)
            Using cmd = NewCommand(sql, params)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Function GetDataTable(ByVal sql As String) As System.Data.DataTable
            Return GetDataTable(Translate(sql), New Object() {})
        End Function

        Public Function GetDataTable(ByVal sql As String, ByVal ParamArray params() As Object) As System.Data.DataTable
            Dim dt As New System.Data.DataTable()
            Dim rows As New List(Of Object())
            Using cmd = NewCommand(sql, params), rd = cmd.ExecuteReader()
                Do While rd.Read()
                    rows.Add(ReadValues(rd))
                Loop
                ' A column of a declared type gets the provider's type for it (DATETIME gives Date, REAL
                ' Double); an expression takes the type of its values, or Object when they differ.
                For i As Integer = 0 To rd.FieldCount - 1
                    Dim t As Type = Nothing
                    If rd.GetDataTypeName(i) & "" <> "" Then
                        t = rd.GetFieldType(i)
                        If t Is GetType(Single) Then t = GetType(Double)
                    Else
                        For Each values In rows
                            If IsDBNull(values(i)) Then Continue For
                            If t Is Nothing Then
                                t = values(i).GetType()
                            ElseIf t IsNot values(i).GetType() Then
                                t = GetType(Object) : Exit For
                            End If
                        Next
                    End If
                    Dim name As String = rd.GetName(i), n As Integer = 0
                    Do While dt.Columns.Contains(name)
                        n += 1 : name = rd.GetName(i) & n
                    Loop
                    dt.Columns.Add(name, If(t, GetType(Object)))
                Next
            End Using
            dt.BeginLoadData()
            For Each values In rows
                dt.LoadDataRow(values, True)
            Next
            dt.EndLoadData()
            Return dt
        End Function

        ''' <summary>The first row, or Nothing when there is none.</summary>
        Public Function GetSingleRow(ByVal sql As String) As System.Data.DataRow
            Dim dt As System.Data.DataTable = GetDataTable(sql)
            If dt.Rows.Count = 0 Then Return Nothing
            Return dt.Rows(0)
        End Function

        ''' <summary>The first value of the first row; Nothing when there is no row or the value is NULL.</summary>
        Public Function GetSingleValue(ByVal sql As String) As Object
            Return GetSingleValue(Translate(sql), New Object() {})
        End Function

        Public Function GetSingleValue(ByVal sql As String, ByVal ParamArray params() As Object) As Object
            Using cmd = NewCommand(sql, params), rd = cmd.ExecuteReader()
                If Not rd.Read() OrElse rd.IsDBNull(0) Then Return Nothing
                Return ReadValues(rd)(0)
            End Using
        End Function

        Public Sub BeginTrans()
            m_Trans = m_Cnn.BeginTransaction()
        End Sub

        Public Sub CommitTrans()
            m_Trans.Commit()
            m_Trans = Nothing
        End Sub

        ''' <summary>Does nothing when no transaction is open (ModMPS.DeleteBlock rolls back in a Catch before it begins one).</summary>
        Public Sub RollbackTrans()
            If m_Trans Is Nothing Then Return
            m_Trans.Rollback()
            m_Trans = Nothing
        End Sub

        ''' <summary>The current row; REAL columns, which the provider reads as Single, are read as Double.</summary>
        Private Shared Function ReadValues(ByVal rd As Mono.Data.Sqlite.SqliteDataReader) As Object()
            Dim values(rd.FieldCount - 1) As Object
            rd.GetValues(values)
            For i As Integer = 0 To values.Length - 1
                If TypeOf values(i) Is Single Then values(i) = rd.GetDouble(i)
            Next
            Return values
        End Function

        Private Function NewCommand(ByVal sql As String, ByVal params() As Object) As Mono.Data.Sqlite.SqliteCommand
            Dim cmd As New Mono.Data.Sqlite.SqliteCommand(sql, m_Cnn, m_Trans)
            If params IsNot Nothing Then
                For i As Integer = 0 To params.Length - 1
                    Dim v As Object = params(i)
                    If v Is Nothing Then
                        v = DBNull.Value
                    ElseIf TypeOf v Is Date Then
                        v = Format(v, "yyyy-MM-dd HH:mm:ss")
                    End If
                    cmd.Parameters.AddWithValue("@p" & i, v)
                Next
            End If
            Return cmd
        End Function

        ''' <summary>
        ''' Rewrites what SQLite lacks: Select [distinct] Top n (to LIMIT n, also in a bracketed
        ''' sub-select), IsNull(a,b), convert(varchar(n),x,120|102), DATEDIFF(second,a,b), and quoted
        ''' dates in the current culture's format (a VB Date joined into the text) to 'yyyy-MM-dd HH:mm:ss'.
        ''' Quoted texts are set aside first, so nothing inside them is touched.
        ''' </summary>
        Friend Shared Function Translate(ByVal sql As String) As String
            Dim RE = System.Text.RegularExpressions.RegexOptions.IgnoreCase
            Dim Texts As New List(Of String)
            Dim s As String = System.Text.RegularExpressions.Regex.Replace(sql, "'(?:[^']|'')*'",
                Function(m)
                    Texts.Add(DateLiteral(m.Value))
                    Return ChrW(1) & (Texts.Count - 1) & ChrW(2)
                End Function)
            ' Select [distinct] Top n ... -> Select [distinct] ... LIMIT n, at the end of the statement or of its bracket.
            Dim t = System.Text.RegularExpressions.Regex.Match(s, "\bselect\s+(distinct\s+)?top\s+(\d+)\s+", RE)
            Do While t.Success
                Dim e As Integer = CloseAt(s, t.Index + t.Length)
                s = s.Substring(0, t.Index) & "Select " & t.Groups(1).Value & s.Substring(t.Index + t.Length, e - t.Index - t.Length).TrimEnd() _
                    & " LIMIT " & t.Groups(2).Value & s.Substring(e)
                t = System.Text.RegularExpressions.Regex.Match(s, "\bselect\s+(distinct\s+)?top\s+(\d+)\s+", RE)
            Loop
            s = System.Text.RegularExpressions.Regex.Replace(s, "\bIsNull(\s*\()", "ifnull$1", RE)
            ' convert(varchar(n),x,120|102) and DATEDIFF(second,a,b); the arguments may hold brackets.
            Dim f = System.Text.RegularExpressions.Regex.Match(s, "\b(convert|datediff)\s*\(", RE)
            Do While f.Success
                Dim e As Integer = CloseAt(s, f.Index + f.Length)
                Dim a As New List(Of String), p As Integer = f.Index + f.Length, d As Integer = 0
                For i As Integer = p To e - 1
                    If s(i) = "("c Then d += 1
                    If s(i) = ")"c Then d -= 1
                    If s(i) = ","c AndAlso d = 0 Then a.Add(s.Substring(p, i - p).Trim()) : p = i + 1
                Next
                a.Add(s.Substring(p, e - p).Trim())
                Dim r As String = Nothing
                If a.Count = 3 AndAlso LCase(f.Groups(1).Value) = "datediff" AndAlso LCase(a(0)) = "second" Then
                    r = "(strftime('%s'," & a(2) & ")-strftime('%s'," & a(1) & "))"
                ElseIf a.Count = 3 AndAlso (a(2) = "120" OrElse a(2) = "102") Then
                    Dim n = System.Text.RegularExpressions.Regex.Match(a(0), "^n?varchar\s*(?:\(\s*(\d+)\s*\))?$", RE)
                    If n.Success Then r = "substr(strftime('" & If(a(2) = "120", "%Y-%m-%d %H:%M:%S", "%Y.%m.%d") & "'," & a(1) & "),1," _
                        & If(n.Groups(1).Success, n.Groups(1).Value, "30") & ")"
                End If
                If r Is Nothing Then
                    f = f.NextMatch()
                Else
                    s = s.Substring(0, f.Index) & r & s.Substring(e + 1)
                    f = System.Text.RegularExpressions.Regex.Match(s, "\b(convert|datediff)\s*\(", RE)
                End If
            Loop
            Return System.Text.RegularExpressions.Regex.Replace(s, ChrW(1) & "(\d+)" & ChrW(2), Function(m) Texts(CInt(m.Groups(1).Value)))
        End Function

        ''' <summary>The index of the ')' closing the bracket that holds position p, or the end of the text.</summary>
        Private Shared Function CloseAt(ByVal s As String, ByVal p As Integer) As Integer
            Dim d As Integer = 0
            For i As Integer = p To s.Length - 1
                If s(i) = "("c Then d += 1
                If s(i) = ")"c Then
                    If d = 0 Then Return i
                    d -= 1
                End If
            Next
            Return s.Length
        End Function

        ''' <summary>A quoted text that reads as a date in the current culture (how VB joins a Date into a
        ''' String) comes back as 'yyyy-MM-dd HH:mm:ss'; the project's own formats and other texts stay.</summary>
        Private Shared Function DateLiteral(ByVal quoted As String) As String
            Dim v As String = quoted.Substring(1, quoted.Length - 2)
            If System.Text.RegularExpressions.Regex.IsMatch(v, "^\d{4}(-\d\d-\d\d \d\d:\d\d:\d\d|\.\d\d\.\d\d)$") Then Return quoted
            Dim c = System.Globalization.CultureInfo.CurrentCulture
            Dim formats As New List(Of String)(c.DateTimeFormat.GetAllDateTimePatterns("G"c))
            formats.AddRange(c.DateTimeFormat.GetAllDateTimePatterns("d"c))
            Dim d As Date
            If Date.TryParseExact(v, formats.ToArray(), c, System.Globalization.DateTimeStyles.None, d) Then Return "'" & Format(d, "yyyy-MM-dd HH:mm:ss") & "'"
            Return quoted
        End Function
    End Class
End Namespace
