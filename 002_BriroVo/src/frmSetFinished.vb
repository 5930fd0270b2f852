''' <summary>
''' Dialog that marks one WorkCenter_MPS row finished; the caller must set WorkCenterID and
''' StartTime first, since they select the row both when loading and when saving. Load fills the
''' planned end time and worker, and the time buttons set the actual end time. OK writes finisher,
''' end time, worker and hours, and returns DialogResult OK only when the update succeeds.
''' </summary>
Friend Class frmSetFinished
    Friend WorkCenterID As Integer
    Friend StartTime As DateTime

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Hours come from the stored actual start time. For example, 5400 seconds divided by
        ' 3600.000 gives 1.50. Doubling quotes keeps the user name inside its SQL literal.
        Dim strSQL As String = "Update WorkCenter_MPS set FFinished=1,FFinisher='" & _
            Replace(EasyUser.GetLoginUserRealName, "'", "''") & "',FFactEndTime='" & _
            Format(txtFactEndTime.Value, "yyyy-MM-dd HH:mm:ss") & "',FWorkerEmpID=" & cmbEmp.Value & _
            ",FFactHours=Round(DATEDIFF(second,FFactStartTime,'" & Format(txtFactEndTime.Value, "yyyy-MM-dd HH:mm:ss") & "')/3600.000,2) Where FWorkCenterID=" & _
            WorkCenterID & " And FStartTime='" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'"
        Try
            Cnn.Execute(strSQL)
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ' On failure the dialog stays open with its values, so the user can retry.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmSetFinished_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        txtFactEndTime.Value = Now
        ' IsNull turns a missing worker into 0, which the check below replaces with the logged-in
        ' employee.
        Dim row As DataRow = Cnn.GetSingleRow("Select FEndTime,IsNull(FWorkerEmpID,0) as FWorkerEmpID from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'")
        If Not row Is Nothing Then
            txtPlanEndTime.Text = row("FEndTime")
            cmbEmp.Value() = row("FWorkerEmpID")
            If cmbEmp.Value() = 0 Then cmbEmp.Value() = EasyUser.GetLoginEmployeeID
        End If

    End Sub

    Private Sub btnOnTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOnTime.Click
        ' "On time" copies the planned end time text into the actual end time.
        txtFactEndTime.Value = txtPlanEndTime.Text
    End Sub

    Private Sub btnNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNow.Click
        txtFactEndTime.Value = Now
    End Sub
End Class
