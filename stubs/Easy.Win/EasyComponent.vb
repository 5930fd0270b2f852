' Stand-in for the part that the vendor framework's components (EasyBase, EasyBill, EasyWhere,
' EasyReport, EasyPrint, MainMenu.EasyMenu) share: the connection and user id that the program hands them, the same
' for every instance in the process, and the login's where the program gave none.
Namespace Easy.Win
    Public MustInherit Class EasyComponent
        Private Shared s_Cnn As EasyDBConnection, s_UserID As Integer

        Public Property Connection() As EasyDBConnection
            Get
                Return If(s_Cnn, EasyUser.EasyUser.Cnn)
            End Get
            Set(ByVal value As EasyDBConnection)
                s_Cnn = value
            End Set
        End Property
        Public Property UserID() As Integer
            Get
                Return If(s_UserID <> 0, s_UserID, EasyUser.EasyUser.UserID)
            End Get
            Set(ByVal value As Integer)
                s_UserID = value
            End Set
        End Property
    End Class
End Namespace
