' Stand-in for the vendor framework's database namespace Easy.Win.DB (imported by the library; the
' connection itself is Easy.Win.EasyDBConnection): how the framework writes dates as database text.
Namespace Easy.Win.DB
    Public NotInheritable Class DBFormat
        ''' <summary>Dates are stored as text in this format (DATETIME columns).</summary>
        Public Const DateTimeText As String = "yyyy-MM-dd HH:mm:ss"
        Private Sub New()
        End Sub
    End Class
End Namespace
