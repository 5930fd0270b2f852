''' <summary>
''' Dialog that marks a planned work-center slot as started. The caller sets WorkCenterID and
''' StartTime before showing it. OK writes the starter, actual time and worker to that
''' WorkCenter_MPS row.
''' </summary>
Friend Class frmSetStart
    Friend WorkCenterID As Integer
    Friend StartTime As DateTime

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strSql As String
        ' Single quotes in the user name are doubled so the name stays inside its SQL string
        ' literal.
        strSql = "Update WorkCenter_MPS set FStart=1,FStarter='" & Replace(EasyUser.GetLoginUserRealName(), "'", "''")
        strSql = strSql & "',FFactStartTime='" & Format(txtFactStartTime.Value, "yyyy-MM-dd HH:mm:ss")
        strSql = strSql & "',FWorkerEmpID=" & cmbEmp.Value(True)
        ' The row is matched on the planned start formatted to whole seconds, so a differing
        ' StartTime updates no row.
        strSql = strSql & " Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'"
        Try
            Cnn.Execute(strSql)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As System.Exception
            ' On failure the dialog stays open with no OK result, so the user can retry or cancel.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmSetStart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        txtPlanStartTime.Text = StartTime
        txtFactStartTime.Value = Now
        cmbEmp.Value(True) = EasyUser.GetLoginEmployeeID()
    End Sub

    Private Sub btnOnTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOnTime.Click
        txtFactStartTime.Value = txtPlanStartTime.Text
    End Sub

    Private Sub btnNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNow.Click
        txtFactStartTime.Value = Now
    End Sub
End Class
