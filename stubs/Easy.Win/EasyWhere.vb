' Stand-in for the vendor framework's query-condition component Easy.Win.EasyWhere (the kinds of query a
' grid is built for). Connection and user are process-wide (Shared), as in EasyUser.
Namespace Easy.Win.EasyWhere

    Public Enum QueryTypeEnum
        List = 0
        IsPeriod = 1
        VBoxForStandard = 2
    End Enum

    Public Class EasyWhere
        Private Shared s_Cnn As EasyDBConnection, s_UserID As Integer

        ''' <summary>The connection given by the program, else the login's.</summary>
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
