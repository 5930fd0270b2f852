''' <summary>
''' Lists production plan lines that still need scheduling and lets the user assign the selected
''' ones to work centers automatically. The load handler builds the grid, binds it to the shared
''' connection Cnn and retrieves its data, while the other buttons refresh, print, select rows or
''' open bills. The scheduling handler walks the selected rows and picks, for each one, the
''' candidate work center whose last scheduled task ends earliest. It sizes the task as unit hours
''' times the unplanned quantity, hands it to AppendTask, and then raises the plan line's planned
''' quantity in Bill_MPSPlan_Detail.
''' </summary>
Friend Class frmAutoMPS
    Private Sub frmAutoMPS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        ' The grid layout comes from the PlanMPS definition; the connection is set before
        ' Retrieve, and saved user settings are applied only after the data is loaded.
        EasyBill.ContructGrid("PlanMPS", EasyGrid1, Win.EasyWhere.QueryTypeEnum.List, 0)
        EasyGrid1.Connection = Cnn
        EasyGrid1.Retrieve()
        EasyUser.ReadGridSetting(EasyGrid1, "PlanMPS")
    End Sub

    Private Sub btnGridSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridSet.Click
        ' Opens the grid settings under the PlanMPS key, the same key that is read back when the
        ' form loads.
        EasyUser.GridSet(EasyGrid1, "PlanMPS", True, True, True, True)
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Yes previews and No prints directly; Cancel falls through with nothing done.
        Select Case MsgBox("是否进行预览？", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, "提示")
            Case MsgBoxResult.Yes
                EasyPrint.Preview("PlanMPS", EasyGrid1, "需排程的生产计划", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Case MsgBoxResult.No
                EasyPrint.Print("PlanMPS", EasyGrid1, "需排程的生产计划", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, True)
        End Select
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        EasyGrid1.RefreshData()
    End Sub

    Private Sub btnAutoToMPS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoToMPS.Click
        If MsgBox("确定将选中的生产计划自动安排到相应的工作中心？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.Yes Then
            Dim i, WorkCenterID As Integer
            Dim dtWorkCenter As DataTable
            Dim StartTime As Date, EndTime, CenterEndTime As Date
            Dim OffWorkTime, NextOnWorkDateTime As Date
            Dim ExpandData() As MPSExpandData, Hours As Double
            Dim sSQL As String
            ' Each selected row is scheduled on its own, and the work center end-time query runs
            ' again for every row, so it reads WorkCenter_MPS as it stands at that point in the
            ' loop.
            For i = 0 To EasyGrid1.Rows.Count - 1
                If EasyGrid1.Rows(i).Selected Then
                    WorkCenterID = 0
                    ' Resetting to Nothing puts StartTime at year 1, so the first candidate below
                    ' seeds it and the comparison starts from a real time.
                    StartTime = Nothing
                    ' Candidates are the work centers linked to this procedure and material; if
                    ' none are linked, every enabled work center is considered instead.
                    dtWorkCenter = Cnn.GetDataTable("Select FWorkCenterID from WP_Hours Where FID=" & EasyGrid1.Item(i, "FWorkingProcedureID") _
                        & " And FMaterielID=" & EasyGrid1.Item(i, "FMaterielID") & " And IsNull(FWorkCenterID,0)>0")
                    If dtWorkCenter.Rows.Count = 0 Then
                        dtWorkCenter = Cnn.GetDataTable("Select FID as FWorkCenterID from Base_WorkCenter Where FDisabled=0")
                    End If
                    For Each row As DataRow In dtWorkCenter.Rows
                        CenterEndTime = Cnn.GetSingleValue("Select Top 1 FEndTime from WorkCenter_MPS Where FWorkCenterID=" & row("FWorkCenterID") & " Order by FEndTime desc")
                        ' A year-1 end time means no end time was read for this center, so the
                        ' center is treated as free from now.
                        If CenterEndTime.Year = 1 Then
                            CenterEndTime = Now
                        End If
                        If StartTime.Year = 1 Then StartTime = CenterEndTime
                        ' The earliest-ending center wins; because the test is <=, a later
                        ' candidate with an equal end time replaces an earlier one. Example: if A
                        ' ends at 10:00 and B ends at 08:00, B is chosen and the task starts at
                        ' 08:00.
                        If CenterEndTime <= StartTime Then
                            WorkCenterID = row("FWorkCenterID")
                            StartTime = CenterEndTime
                        End If
                    Next
                    dtWorkCenter.Dispose()
                    dtWorkCenter = Nothing
                    ' WorkCenterID stays 0 only when no candidate work center was found; that row
                    ' is skipped without a message.
                    If WorkCenterID > 0 Then
                        Hours = GetHours(EasyGrid1.Item(i, "FWorkingProcedureID"), WorkCenterID, EasyGrid1.Item(i, "FMaterielID"))
                        ' A zero unit time skips only this row after a warning; the other selected
                        ' rows are still scheduled.
                        If Hours = 0 Then
                            MsgBox(EasyGrid1.Item(i, "FWorkingProcedureName") & "没有设定单位工时！", MsgBoxStyle.Exclamation, "提示")
                        Else
                            ' Total hours are the unplanned quantity times the unit hours, so 40
                            ' units at 0.5 hours each give 20 hours.
                            Hours = EasyGrid1.Item(i, "FUnPlanNumber") * Hours
                            ' EndTime is StartTime plus the task hours: 20 hours adds 72000
                            ' seconds.
                            EndTime = DateAdd(DateInterval.Second, Hours * 3600, StartTime)
                            ' The off-work time and NextOnWorkDateTime from this call are passed
                            ' on to AppendTask together with the same start and end times.
                            OffWorkTime = GetNewOffWorkTime(WorkCenterID, StartTime, EndTime, NextOnWorkDateTime)
                            ' ReDim ExpandData(6) gives seven elements, indices 0 to 6, one per
                            ' field below.
                            ReDim ExpandData(6)
                            ExpandData(0).FieldName = "FPlanBillID" : ExpandData(0).FieldType = Win.EasyFC.FieldType.dbeInteger : ExpandData(0).Value = EasyGrid1.Item(i, "FBillID")
                            ExpandData(1).FieldName = "FSaleOrderBillID" : ExpandData(1).FieldType = Win.EasyFC.FieldType.dbeInteger : ExpandData(1).Value = EasyGrid1.Item(i, "FSaleOrderBillID")
                            ExpandData(2).FieldName = "FMaterielID" : ExpandData(2).FieldType = Win.EasyFC.FieldType.dbeInteger : ExpandData(2).Value = EasyGrid1.Item(i, "FMaterielID")
                            ExpandData(3).FieldName = "FWorkingProcedureID" : ExpandData(3).FieldType = Win.EasyFC.FieldType.dbeInteger : ExpandData(3).Value = EasyGrid1.Item(i, "FWorkingProcedureID")
                            ExpandData(4).FieldName = "FMouldID" : ExpandData(4).FieldType = Win.EasyFC.FieldType.dbeInteger : ExpandData(4).Value = EasyGrid1.Item(i, "FMouldID")
                            ExpandData(5).FieldName = "FNumber" : ExpandData(5).FieldType = Win.EasyFC.FieldType.dbeInteger : ExpandData(5).Value = EasyGrid1.Item(i, "FUnPlanNumber")
                            ExpandData(6).FieldName = "FComment" : ExpandData(6).FieldType = Win.EasyFC.FieldType.dbeString : ExpandData(6).Value = ""
                            ' Each ExpandData entry pairs a field name and type with a value taken
                            ' from the grid row; the comment field is left empty.
                            AppendTask(WorkCenterID, 0, Hours, StartTime, EndTime, OffWorkTime, NextOnWorkDateTime, Nothing, ExpandData)
                            ' Adding the full unplanned quantity to FPlanNumber after the task is
                            ' appended marks the line as scheduled; the line is matched by bill,
                            ' sale order, material and procedure.
                            sSQL = "Update Bill_MPSPlan_Detail set FPlanNumber=isnull(FPlanNumber,0)+" & EasyGrid1.Item(i, "FUnPlanNumber") _
                                    & " Where FBillID=" & EasyGrid1.Item(i, "FBillID") & " And FSaleOrderBillID=" & EasyGrid1.Item(i, "FSaleOrderBillID") _
                                    & " And FMaterielID=" & EasyGrid1.Item(i, "FMaterielID") & " And FWorkingProcedureID=" & EasyGrid1.Item(i, "FWorkingProcedureID")
                            Cnn.Execute(sSQL)
                        End If
                    End If
                End If
            Next
            ' The dialog returns OK once the loop ends, even when some rows were skipped.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelAll.Click
        Dim i As Integer
        For i = 0 To EasyGrid1.Rows.Count - 1
            ' Selecting every row lets the scheduling button process the whole list.
            EasyGrid1.Rows(i).Selected = True
        Next
    End Sub

    Private Sub EasyGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EasyGrid1.DoubleClick
        ' A double-click reuses the open-plan handler.
        btnOpenMPSPlan_Click(Me.btnOpenMPSPlan, e)
    End Sub

    Private Sub btnOpenMPSPlan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenMPSPlan.Click
        ' Row >= 0 ensures a current row exists before its bill type and ID are read; the bill
        ' then opens as a dialog in view mode.
        If EasyGrid1.Row >= 0 Then
            EasyBill.ShowBill(EasyGrid1.Item(Nothing, "FBillType"), Win.EasyBill.FormShowConstants.EasyDialog, Win.EasyBill.OperateModeEnum.View, CInt(EasyGrid1.Item(Nothing, "FBillID")), Nothing, Nothing, Nothing)
        End If
    End Sub
End Class
