' Edits one row of the WorkCenter_MPS schedule for a work centre, in add, insert-before or edit
' mode, chosen by fields the caller sets before showing the form. Load fills the controls, and
' value-change handlers keep them in step: plan, order, materiel and procedure narrow one another,
' number drives hours, and hours and start drive the end time and the shift end found from the
' centre's work sections. CheckEditableStartTime allows the start to move only when the row just
' before it is a type 3 or 4 block, and remembers that block. On OK the inputs are checked, the
' row is written by AppendTask, InsertTask or UpdateTask, and the prior block's end and the plan's
' scheduled quantity are adjusted, all in one transaction.
Option Explicit On
Imports Easy.Win.Input
Imports Easy.Win.EasyFC
Friend Class frmMPSEdit

    ''' <summary>
    ''' Set by the caller. In edit mode WorkCenterID and StartTime are the key of the row to load
    ''' and update: a row is found by work centre plus its exact start time to the second.
    ''' </summary>
    Friend AddOrEdit As Easy.Win.EasyUser.DBKeyAddOrEdit
    Friend WorkCenterID As Integer, StartTime As DateTime
    ''' <summary>
    ''' A nonzero InsertBeforeWorkCenterID turns add into insert. The new task takes
    ''' InsertBeforeStartTime as its start, and its work centre cannot be changed.
    ''' </summary>
    Friend InsertBeforeWorkCenterID As Integer, InsertBeforeStartTime As DateTime
    ''' <summary>
    ''' FNumber of the row as loaded, and zero when adding. OK adds only the difference between the
    ''' new number and this value to the plan's scheduled quantity.
    ''' </summary>
    Dim Old_Number As Double
    ''' <summary>
    ''' Start and end of the row just before the task, kept only when that row is type 3 or 4.
    ''' Otherwise they stay at the default DateTime, which is what the Year &gt; 1 tests check for.
    ''' </summary>
    Dim PriorFreeBlockStartTime As DateTime, PriorFreeBlockEndTime As DateTime
    ''' <summary>
    ''' Set by ShowOffWorkTime to the time work resumes after the shift end, and passed as it stands
    ''' to the write methods on OK.
    ''' </summary>
    Dim NextOnWorkDateTime As DateTime
    Private Sub frmMPSEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        Me.cmbOrder.Connection = Cnn
        If Me.AddOrEdit = Easy.Win.EasyUser.DBKeyAddOrEdit.dbeAdd Then
            If Me.InsertBeforeWorkCenterID = 0 Then
                Me.Text = "生产排程-添加"
                Me.cmbWorkCenter.Value(True) = Me.WorkCenterID
            Else
                Me.Text = "生产排程-插入"
                Me.cmbWorkCenter.Value(False) = Me.InsertBeforeWorkCenterID
                Me.cmbWorkCenter.Enabled = False
                Me.C1DateEdit1.Value = Me.InsertBeforeStartTime
                Me.StartTime = Me.InsertBeforeStartTime
                ' Type 0 matches the production type set on rdoType below. The call enables the
                ' start field when the slot follows a type 3 or 4 block.
                Me.CheckEditableStartTime(0, Me.InsertBeforeWorkCenterID, Me.InsertBeforeStartTime)
            End If
            Me.rdoType.Value(False) = 0
        Else
            Me.Text = "生产排程-修改"
            ' The row is matched on start time formatted to the second. If no row matches, the
            ' controls stay empty but are still locked below.
            Dim drTask As DataRow = Cnn.GetSingleRow("Select * from WorkCenter_MPS Where FWorkCenterID=" & Me.WorkCenterID & " And FStartTime='" & Format(Me.StartTime, "yyyy-MM-dd HH:mm:ss") & "'")
            If Not drTask Is Nothing Then
                Me.cmbWorkCenter.Value(False) = drTask.Item("FWorkCenterID")
                Me.rdoType.Value(False) = CStr(drTask.Item("FType"))
                ' Types 0 to 2 carry plan, order, materiel, mould, procedure and number, and their
                ' end comes from the shift calculation. Other types have only hours, a start and
                ' an end that is loaded directly.
                If drTask.Item("FType") <= 2 Then
                    Me.cmbPlan.Value(True) = drTask.Item("FPlanBillID")
                    Me.cmbOrder.Value(True) = drTask.Item("FSaleOrderBillID")
                    Me.cmbMateriel.Value(True) = drTask.Item("FMaterielID")
                    Me.cmbMould.Value(True) = drTask.Item("FMouldID")
                    Me.cmbWP.Value(False) = drTask.Item("FWorkingProcedureID")
                    Me.txtNumber.Value(False) = drTask.Item("FNumber")
                    Me.C1DateEdit1.Value = drTask.Item("FStartTime")
                    Me.txtHours.Value(True) = drTask.Item("FHours")
                    If Me.dtOffWorkTime.Visible Then Me.dtOffWorkTime.Value = drTask.Item("FEndTime")
                Else
                    Me.txtHours.Value(False) = drTask.Item("FHours")
                    Me.C1DateEdit1.Value = drTask.Item("FStartTime")
                    Me.C1DateEdit2.Value = drTask.Item("FEndTime")
                End If
                Me.CheckEditableStartTime(drTask.Item("FType"), drTask.Item("FWorkCenterID"), drTask.Item("FStartTime"))
                Me.txtComment.Text = EasyFc.IsNull(drTask.Item("FComment"), "", "", False)
                Me.Old_Number = EasyFc.IsNull(drTask.Item("FNumber"), 0, "", False)
                ' Only types 4 and 5 let the user type an end time. For these,
                ' C1DateEdit2_ValueChanged derives hours from the end; for the other types the end
                ' is derived from hours.
                If drTask.Item("FType") = 4 Or drTask.Item("FType") = 5 Then
                    Me.C1DateEdit2.Enabled = True
                Else
                    Me.C1DateEdit2.Enabled = False
                End If
            End If
            ' In edit mode the type, the centre and the plan chain are frozen. This keeps the row
            ' key, and the plan detail row that OK adjusts, the same as when loaded.
            Me.rdoType.Enabled = False
            Me.cmbWorkCenter.Enabled = False
            Me.cmbPlan.Enabled = False
            Me.cmbOrder.Enabled = False
            Me.cmbMateriel.Enabled = False
            Me.cmbWP.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' With no earlier row on the centre, the start field's enabled state is left as it was and no
    ''' block is remembered. The Type argument plays no part in the decision.
    ''' </summary>
    Private Sub CheckEditableStartTime(ByVal Type As Short, ByVal WorkCenterID As Integer, ByVal StartTime As DateTime)
        ' Cleared first, so a block found for an earlier centre, type or start is not reused.
        Me.PriorFreeBlockStartTime = Nothing : Me.PriorFreeBlockEndTime = Nothing
        Dim drTask As DataRow = Cnn.GetSingleRow("Select Top 1 FType,FStartTime,FEndTime from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime<'" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "' Order by FStartTime Desc")
        If Not drTask Is Nothing Then
            If drTask.Item("FType") = 3 Or drTask.Item("FType") = 4 Then
                Me.C1DateEdit1.Enabled = True
                Me.PriorFreeBlockStartTime = drTask.Item("FStartTime")
                Me.PriorFreeBlockEndTime = drTask.Item("FEndTime")
            Else
                Me.C1DateEdit1.Enabled = False
            End If
        End If
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Me.cmbWorkCenter.Value(True) = 0 Then
            MsgBox("请指定工作中心!", MsgBoxStyle.Exclamation) : Me.cmbWorkCenter.Focus() : Exit Sub
        End If
        ' Only type 0, the production type, needs a materiel, a procedure and positive hours.
        If Me.rdoType.Value(True) = 0 Then
            If Me.cmbMateriel.Value(True) = 0 Then
                MsgBox("请指定物料!", MsgBoxStyle.Exclamation) : Me.cmbMateriel.Focus() : Exit Sub
            End If
            If Me.cmbWP.Value(True) = 0 Then
                MsgBox("请指定工序!", MsgBoxStyle.Exclamation) : Me.cmbWP.Focus() : Exit Sub
            End If
            If Me.txtHours.Value(True) <= 0 Then
                MsgBox("请指定工时!", MsgBoxStyle.Exclamation) : Me.txtHours.Focus() : Exit Sub
            End If
            ' When editing, a shift end later than the task end is refused unless another
            ' production row (type 2 or below, no parent centre) on this centre starts after the
            ' task's start. The row itself is excluded by its original start.
            If Me.AddOrEdit = Easy.Win.EasyUser.DBKeyAddOrEdit.dbeEdit AndAlso Not IsDBNull(Me.dtOffWorkTime.Value) _
                AndAlso Me.dtOffWorkTime.Value > Me.C1DateEdit2.Value Then
                If Cnn.GetSingleValue("Select count(*) from WorkCenter_MPS Where FStartTime>'" & Format(Me.C1DateEdit1.Value, "yyyy-MM-dd HH:mm:ss") & "' And FWorkCenterID=" & Me.WorkCenterID & " And FStartTime<>'" & Format(Me.StartTime, "yyyy-MM-dd HH:mm:ss") & "' And IsNull(FParentWorkCenterID,0)=0 And FType<=2") = 0 Then
                    MsgBox("后续无任务，本任务无需这么多时间！", MsgBoxStyle.Exclamation, "提示") : Exit Sub
                End If
            End If
        End If
        ' Every type may start inside the prior free block but not before its start; the block is
        ' then cut short below.
        If Me.PriorFreeBlockStartTime.Year > 1 AndAlso Me.C1DateEdit1.Value < Me.PriorFreeBlockStartTime Then
            MsgBox("起始时间不能小于前一个休息块的起始时间!", MsgBoxStyle.Exclamation) : Me.C1DateEdit1.Focus() : Exit Sub
        End If
        ' For types 0 to 2 the end is the start plus hours, so this check also rejects zero hours.
        ' For types 4 and 5 it catches a typed end that is not after the start.
        If Me.C1DateEdit2.Value <= Me.C1DateEdit1.Value Then
            MsgBox("结束时间必须大于起始时间！", MsgBoxStyle.Exclamation, "提示") : Me.C1DateEdit2.Focus() : Exit Sub
        End If
        If Me.dtOffWorkTime.Visible AndAlso Me.dtOffWorkTime.Value <= Me.C1DateEdit1.Value Then
            MsgBox("下班时间必须大于起始时间！", MsgBoxStyle.Exclamation, "提示") : Me.dtOffWorkTime.Focus() : Exit Sub
        End If

        ' Seven extra column values, at indices 0 to 6, are handed to the write method. For
        ' non-production types the cleared controls supply zeros, along with the comment text.
        Dim MPSDatas(6) As MPSExpandData
        MPSDatas(0).FieldName = "FPlanBillID" : MPSDatas(0).FieldType = Easy.Win.EasyFC.FieldType.dbeInteger : MPSDatas(0).Value = Me.cmbPlan.Value(True)
        MPSDatas(1).FieldName = "FSaleOrderBillID" : MPSDatas(1).FieldType = Easy.Win.EasyFC.FieldType.dbeInteger : MPSDatas(1).Value = Me.cmbOrder.Value(True)
        MPSDatas(2).FieldName = "FMaterielID" : MPSDatas(2).FieldType = Easy.Win.EasyFC.FieldType.dbeInteger : MPSDatas(2).Value = Me.cmbMateriel.Value(True)
        MPSDatas(3).FieldName = "FWorkingProcedureID" : MPSDatas(3).FieldType = Easy.Win.EasyFC.FieldType.dbeInteger : MPSDatas(3).Value = Me.cmbWP.Value(True)
        MPSDatas(4).FieldName = "FMouldID" : MPSDatas(4).FieldType = Easy.Win.EasyFC.FieldType.dbeInteger : MPSDatas(4).Value = Me.cmbMould.Value(True)
        MPSDatas(5).FieldName = "FNumber" : MPSDatas(5).FieldType = Easy.Win.EasyFC.FieldType.dbeInteger : MPSDatas(5).Value = Me.txtNumber.Value(True)
        MPSDatas(6).FieldName = "FComment" : MPSDatas(6).FieldType = Easy.Win.EasyFC.FieldType.dbeString : MPSDatas(6).Value = Me.txtComment.Text

        ' The schedule write, the prior block's new end and the plan quantity change commit
        ' together. On any exception they are all rolled back, the message is shown and the form
        ' stays open.
        Cnn.BeginTrans()
        Try
            If Me.AddOrEdit = Easy.Win.EasyUser.DBKeyAddOrEdit.dbeAdd Then
                If Me.InsertBeforeWorkCenterID = 0 Then
                    AppendTask(Me.cmbWorkCenter.Value(True), Me.rdoType.Value(True), Me.txtHours.Value(True), Me.C1DateEdit1.Value, Me.C1DateEdit2.Value, EasyFc.IsNull(Me.dtOffWorkTime.Value, Nothing, "", False), Me.NextOnWorkDateTime, Nothing, MPSDatas)
                Else
                    InsertTask(Me.cmbWorkCenter.Value(True), Me.rdoType.Value(True), Me.txtHours.Value(True), Me.C1DateEdit1.Value, Me.C1DateEdit2.Value, EasyFc.IsNull(Me.dtOffWorkTime.Value, Nothing, "", False), Me.NextOnWorkDateTime, MPSDatas)
                End If
            Else
                UpdateTask(Me.cmbWorkCenter.Value(True), Me.StartTime, Me.rdoType.Value(True), Me.txtHours.Value(True), Me.C1DateEdit1.Value, Me.C1DateEdit2.Value, EasyFc.IsNull(Me.dtOffWorkTime.Value, Nothing, "", False), Me.NextOnWorkDateTime, MPSDatas)
            End If
            ' The prior block's end is moved to the new start so the two rows meet. For example, a
            ' block of 12:00 to 13:00 with a new start of 12:30 becomes 12:00 to 12:30. This is
            ' skipped when the start field is locked or the start equals the block's end.
            If Me.C1DateEdit1.Enabled AndAlso Me.PriorFreeBlockStartTime.Year > 1 AndAlso Me.C1DateEdit1.Value <> Me.PriorFreeBlockEndTime Then
                Dim SQL As String = "Update WorkCenter_MPS set FEndTime='" & Format(Me.C1DateEdit1.Value, "yyyy-MM-dd HH:mm:ss") & "' Where FWorkCenterID=" & Me.cmbWorkCenter.Value(True) & " And FStartTime='" & Format(Me.PriorFreeBlockStartTime, "yyyy-MM-dd HH:mm:ss") & "'"
                Cnn.Execute(SQL)
            End If
            ' Only production rows tied to both a plan and an order change the plan detail, by
            ' number minus Old_Number. Adding 50 adds 50; editing 50 down to 30 adds -20, which
            ' frees 20 for later scheduling.
            If Me.rdoType.Value(True) = 0 AndAlso (Me.cmbPlan.Value(True) > 0 And Me.cmbOrder.Value(True) > 0) Then
                Dim SQL As String = "Update Bill_MPSPlan_Detail set FPlanNumber=isnull(FPlanNumber,0)+" & (Me.txtNumber.Value(True) - Me.Old_Number) & " Where FBillID=" & Me.cmbPlan.Value(True) & " And FSaleOrderBillID=" & Me.cmbOrder.Value(True) & " And FMaterielID=" & Me.cmbMateriel.Value(True) & " And FWorkingProcedureID=" & Me.cmbWP.Value(True)
                Cnn.Execute(SQL)
            End If
            Cnn.CommitTrans()
            ' DialogResult is set to OK before closing so the caller can tell a save from Cancel,
            ' which closes without setting it.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK : Me.Close()
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("排程失败！原因：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub txtHours_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles txtHours.ValueChanged
        ' Types 0 to 2 get their end and shift end from the work sections; other types just add
        ' the hours to the start.
        If Me.rdoType.Value(True) <= 2 Then
            Me.ShowOffWorkTime()
        Else
            ' For example, 1.5 hours adds 5400 seconds to the start.
            Me.C1DateEdit2.Value = DateAdd(DateInterval.Second, Me.txtHours.Value(True) * 3600, Me.C1DateEdit1.Value)
        End If
    End Sub
    ''' <summary>
    ''' Works out the end time as start plus hours, then finds the shift the task runs into.
    ''' Sections of the centre's work class are taken in FCode order. The first section ending at or
    ''' after the start decides: an end before that section's end fits and shows no shift end.
    ''' Otherwise that section's end is shown as the shift end, and the next section's start becomes
    ''' NextOnWorkDateTime. Example: sections 08:00-12:00 and 13:00-17:00, start 10:00, 4 h give end
    ''' 14:00, shift end 12:00 and next on-work 13:00. A start at a section's end shows that end,
    ''' which OK refuses, so nothing is put between a split block's segment and its break.
    ''' </summary>
    Private Sub ShowOffWorkTime()
        If IsDBNull(Me.C1DateEdit1.Value) Then Exit Sub
        ' The shift end is hidden and cleared first. When the task fits inside a section, or the
        ' centre has no work class, no shift end is shown and the OK check on it is skipped.
        Me.lblOffWorkTime.Visible = False : Me.dtOffWorkTime.Visible = False : Me.dtOffWorkTime.Value = Nothing
        Dim dEnd As DateTime = DateAdd(DateInterval.Second, Me.txtHours.Value(True) * 3600, Me.C1DateEdit1.Value)
        Me.C1DateEdit2.Value = dEnd
        ' A work class of 0 means no section check, so the end stays at the start plus hours.
        Dim WorkClassID As Integer = Cnn.GetSingleValue("Select IsNull(FWorkClassID,0) from Base_WorkCenter Where FID=" & Me.cmbWorkCenter.Value(True))
        If WorkClassID > 0 Then
            Dim dDate As String = Format(Me.C1DateEdit1.Value, "yyyy-MM-dd")
            Dim dt As DataTable = Cnn.GetDataTable("Select * from Base_Work_Sect Where FParentID=" & WorkClassID & " And FDisabled=0 Order by FCode")
            Dim i As Integer, dBegin As DateTime, dOff As DateTime
            For i = 0 To dt.Rows.Count - 1
                ' Each section's clock times are appended to the date text. dDate starts as the
                ' start's date and only ever moves forward.
                dBegin = dDate & " " & dt.Rows(i).Item("FOnWorkTime")
                dOff = dDate & " " & dt.Rows(i).Item("FOffWorkTime")
                ' An on-work time later than the off-work time marks a section that crosses
                ' midnight. Its end moves to the next day and dDate follows, so later sections are
                ' dated that day. For example, 22:00 to 06:00 from day D ends at 06:00 on day D+1.
                If dBegin > dOff Then
                    dOff = dOff.AddDays(1)
                    dDate = Format(dOff, "yyyy-MM-dd")
                End If
                ' Sections that end before the start are skipped. The first section reaching the
                ' start decides the result and ends the loop; if no section reaches the start,
                ' nothing is shown.
                If dOff >= Me.C1DateEdit1.Value Then
                    If dEnd < dOff Then
                        Exit For
                    Else
                        Me.dtOffWorkTime.Value = dOff
                        Me.lblOffWorkTime.Visible = True : Me.dtOffWorkTime.Visible = True
                        ' Work resumes at the next section's on-work time, on the same date as the
                        ' current section's end.
                        If i < dt.Rows.Count - 1 Then
                            Me.NextOnWorkDateTime = dDate & " " & dt.Rows(i + 1).Item("FOnWorkTime")
                        Else
                            ' After the last section, work resumes at the first section's start.
                            ' If that time falls before the task end it moves to the next day. For
                            ' example, a last section ending at 17:00 and a first starting at
                            ' 08:00 give 08:00 the next day.
                            Me.NextOnWorkDateTime = dDate & " " & dt.Rows(0).Item("FOnWorkTime")
                            If Me.NextOnWorkDateTime < dEnd Then Me.NextOnWorkDateTime = Me.NextOnWorkDateTime.AddDays(1)
                        End If
                        Exit For
                    End If
                End If
            Next i
            dt.Dispose() : dt = Nothing
            ' When editing, the end of the first type 3 row after the task's original start
            ' replaces the section-based resume time. Only a result whose year is above 1 replaces
            ' it.
            If Me.AddOrEdit = Easy.Win.EasyUser.DBKeyAddOrEdit.dbeEdit Then
                Dim NextWorkTaskStartTime As DateTime = Cnn.GetSingleValue("Select Top 1 FEndTime from WorkCenter_MPS Where FWorkCenterID=" & Me.cmbWorkCenter.Value(True) & " And FStartTime>'" & Format(Me.StartTime, "yyyy-MM-dd HH:mm:ss") & "' And FType=3 Order By FStartTime")
                If NextWorkTaskStartTime.Year > 1 Then Me.NextOnWorkDateTime = NextWorkTaskStartTime
            End If
        End If
    End Sub
    Private Sub cmbWorkCenter_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles cmbWorkCenter.ValueChanged
        ' A new task is placed at the centre's latest end time. With no rows the start is now and
        ' can be edited; otherwise it is locked to that end unless the row before it is a type 3
        ' or 4 block.
        Dim dEndTime As DateTime = Cnn.GetSingleValue("Select FEndTime from WorkCenter_MPS Where FWorkCenterID=" & e.NewValue & " Order by FEndTime desc")
        If dEndTime.Year = 1 Then
            Me.StartTime = Now : Me.C1DateEdit1.Value = Now : Me.C1DateEdit1.Enabled = True
        Else
            Me.StartTime = dEndTime : Me.C1DateEdit1.Value = dEndTime : Me.C1DateEdit1.Enabled = False
            Me.CheckEditableStartTime(Me.rdoType.Value(True), e.NewValue, Me.StartTime)
        End If
    End Sub

    Private Sub C1DateEdit1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1DateEdit1.ValueChanged
        If Me.rdoType.Value(True) <= 2 Then
            Me.ShowOffWorkTime()
        Else
            Me.C1DateEdit2.Value = DateAdd(DateInterval.Second, Me.txtHours.Value(True) * 3600, Me.C1DateEdit1.Value)
        End If
    End Sub

    Private Sub cmbPlan_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles cmbPlan.ValueChanged
        If e.NewValue > 0 Then
            ' A chosen plan limits the orders to checked orders with unscheduled quantity left in
            ' that plan (FNumber above FPlanNumber). The order is cleared so the chain below
            ' starts again.
            Me.cmbOrder.TempAttachFilter = "Bill_SaleOrder_Base.FCheck1=1 And Bill_SaleOrder_Base.FBillID In (Select distinct FSaleOrderBillID from Bill_MPSPlan_Detail Where FBillID=" & Me.cmbPlan.Value(True) & " And FNumber-IsNull(FPlanNumber,0)>0)"
            Me.cmbOrder.Value(True) = 0
        Else
            Me.cmbOrder.TempAttachFilter = ""
        End If
    End Sub

    Private Sub cmbOrder_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles cmbOrder.ValueChanged
        If Me.cmbPlan.Value(True) > 0 And e.NewValue > 0 Then
            ' The materiels are narrowed to those with quantity left for this plan and order, and
            ' the chosen materiel is cleared.
            Me.cmbMateriel.TempAttachFilter = "Base_Materiel.FID In (Select distinct FMaterielID from Bill_MPSPlan_Detail Where FBillID=" & Me.cmbPlan.Value(True) & " And FSaleOrderBillID=" & Me.cmbOrder.Value(True) & " And FNumber-IsNull(FPlanNumber,0)>0)"
            Me.cmbMateriel.Value(True) = 0
        Else
            Me.cmbMateriel.TempAttachFilter = ""
        End If
    End Sub

    Private Sub cmbMateriel_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles cmbMateriel.ValueChanged
        If Me.cmbPlan.Value(True) > 0 And Me.cmbOrder.Value(True) > 0 And e.NewValue > 0 Then
            ' The procedures are narrowed to those with quantity left for this plan, order and
            ' materiel, and the chosen procedure is cleared.
            Me.cmbWP.TempAttachFilter = "Base_WorkingProcedure.FID In (Select distinct FWorkingProcedureID from Bill_MPSPlan_Detail Where FBillID=" & Me.cmbPlan.Value(True) & " And FSaleOrderBillID=" & Me.cmbOrder.Value(True) & " And FMaterielID=" & Me.cmbMateriel.Value(True) & " And FNumber-IsNull(FPlanNumber,0)>0)"
            Me.cmbWP.Value(True) = 0
        Else
            Me.cmbWP.TempAttachFilter = ""
        End If
    End Sub

    Private Sub cmbWP_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles cmbWP.ValueChanged
        If Me.cmbPlan.Value(True) > 0 And Me.cmbOrder.Value(True) > 0 And Me.cmbMateriel.Value(True) And e.NewValue > 0 Then
            ' Fills the number with the quantity still unscheduled for the matching plan detail
            ' row. For example, FNumber 100 and FPlanNumber 40 give 60.
            Me.txtNumber.Value(True) = Cnn.GetSingleValue("Select FNumber-IsNull(FPlanNumber,0) from Bill_MPSPlan_Detail Where FBillID=" & Me.cmbPlan.Value(True) & " And FSaleOrderBillID=" & Me.cmbOrder.Value(True) & " And FMaterielID=" & Me.cmbMateriel.Value(True) & " And FWorkingProcedureID=" & Me.cmbWP.Value(True))
        End If
    End Sub

    Private Sub txtNumber_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles txtNumber.ValueChanged
        ' Hours are the number times GetHours for the chosen procedure, centre and materiel. For
        ' example, 60 units at 0.1 give 6 hours, and the hours then drive the end time.
        Me.txtHours.Value(True) = e.NewValue * GetHours(Me.cmbWP.Value(True), Me.cmbWorkCenter.Value(True), Me.cmbMateriel.Value(True))
    End Sub

    Private Sub rdoType_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles rdoType.ValueChanged
        If e.NewValue = 0 Then
            Me.cmbOrder.Enabled = True
            Me.cmbMateriel.Enabled = True
            Me.cmbMould.Enabled = True
            Me.cmbWP.Enabled = True
            Me.txtNumber.Enabled = True
        Else
            ' Non-production types clear and lock the production fields, so OK writes zeros for
            ' them and skips the plan update.
            Me.cmbOrder.Value(True) = 0 : Me.cmbOrder.Enabled = False
            Me.cmbMateriel.Value(True) = 0 : Me.cmbMateriel.Enabled = False
            Me.cmbMould.Value(True) = 0 : Me.cmbMould.Enabled = False
            Me.cmbWP.Value(True) = 0 : Me.cmbWP.Enabled = False
            Me.txtNumber.Value(True) = 0 : Me.txtNumber.Enabled = False
        End If
        If e.NewValue = 4 Or e.NewValue = 5 Then
            Me.C1DateEdit2.Enabled = True
        Else
            Me.C1DateEdit2.Enabled = False
        End If
        ' The start field's editability is checked again against the current centre and start.
        If Me.cmbWorkCenter.Value(True) > 0 Then
            Me.CheckEditableStartTime(e.NewValue, Me.cmbWorkCenter.Value(True), Me.StartTime)
        End If
    End Sub

    Private Sub C1DateEdit2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1DateEdit2.ValueChanged
        ' Hours are taken from the span only when the end was typed, which only types 4 and 5
        ' allow. The value is kept to at most two decimals: 09:00 to 10:20 is 4800 seconds, giving
        ' 1.33 hours. The Enabled test keeps ends computed from hours from feeding back into
        ' hours.
        If Me.C1DateEdit2.Enabled Then
            Me.txtHours.Value(True) = Format(DateDiff(DateInterval.Second, Me.C1DateEdit1.Value, Me.C1DateEdit2.Value) / 3600, "0.##")
        End If
    End Sub

End Class
