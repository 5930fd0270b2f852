' Stand-in for the vendor framework's report component Easy.Win.EasyReport: the report window and its
' help / about events. Connection, user and EventHandler are process-wide (Shared), as in EasyUser.
Namespace Easy.Win.EasyReport

    Public Class EventHandler
        Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)

        Friend Function RaiseHelpOrAbout(ByVal sender As Object, ByVal about As Boolean) As Boolean
            Dim e As New CommandClickEventArgs
            If about Then RaiseEvent OnAboutClick(sender, e) Else RaiseEvent OnHelpClick(sender, e)
            Return Not e.UnDoDefault
        End Function

        Public Class CommandClickEventArgs
            Inherits System.EventArgs
            Public Property UnDoDefault As Boolean
        End Class
    End Class

    Public Class EasyReport
        Inherits EasyComponent
        Private Shared ReadOnly s_Events As New EventHandler
        Public ReadOnly Property EventHandler() As EventHandler
            Get
                Return s_Events
            End Get
        End Property

        ''' <summary>The framework's report window for a report (opened from the menu): the rows of its SQL (Sys_Report).</summary>
        Friend Sub ShowReport(ByVal reportID As String)
            Dim def As DataTable = Connection.GetDataTable("Select FName,FSQL from Sys_Report Where FID=@p0", reportID)
            If def.Rows.Count = 0 Then MsgBox("没有定义报表：" & reportID, MsgBoxStyle.Exclamation, "提示") : Exit Sub
            Dim fm As New EasyWindow("报表 - " & CStr(def.Rows(0)("FName")), AddressOf s_Events.RaiseHelpOrAbout)
            fm.Grid.AllowEditing = False
            fm.Grid.Connection = Connection : fm.Grid.SourceString = CStr(def.Rows(0)("FSQL"))
            fm.Grid.Retrieve()
            fm.AddCommand("刷新", "cmdRefresh", AddressOf fm.Grid.RefreshData)
            fm.ShowDialog()
            fm.Dispose()
        End Sub
    End Class
End Namespace
