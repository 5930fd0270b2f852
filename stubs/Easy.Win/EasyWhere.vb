' Stand-in for the vendor framework's query-condition component Easy.Win.EasyWhere (the kinds of query a
' grid is built for). Connection and user are process-wide (Shared), as in EasyUser.
Namespace Easy.Win.EasyWhere

    Public Enum QueryTypeEnum
        List = 0
        IsPeriod = 1
        VBoxForStandard = 2
    End Enum

    Public Class EasyWhere
        Inherits EasyComponent
    End Class
End Namespace
