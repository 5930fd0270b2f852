' Lists one day's production tasks, filtered by work center and working procedure, and lets the
' user mark the selected task as started or finished, or undo either mark. On load the form fills
' the work-center list, builds the grid from a stored definition and saved layout, and fixes its
' base query. It then sets the date, which triggers the first refresh. Every filter change goes
' through cmdRefresh_Click. The status commands send the current row's work center ID and start
' time to ModMPS and reload only that row when the call succeeds.
Imports Easy.Win.Input
Imports C1.Win.C1Command
Class frmProduceMgr

    Private Sub frmProduceMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ModMPS.EasyUser.SetSkin(Me)

        '初始化工作中心
        Dim Dt As DataTable = Cnn.GetDataTable("Select FID,FName from Base_WorkCenter Where FDisabled=0 Order by FCode")
        ' Index 0 is the "all" entry with no value; refresh and print treat index 0 as "no
        ' work-center filter".
        cmbWorkCenter.AddItem("全部", Nothing)
        Dim Dr As DataRow
        For Each Dr In Dt.Rows
            cmbWorkCenter.AddItem(Dr("FName"), Dr("FID"))
        Next
        Dt.Dispose()
        Dt = Nothing
        ' This fires SelectedIndexChanged, but Grid.Connection is still Nothing here, so the
        ' refresh guard exits without querying.
        cmbWorkCenter.SelectedIndex = 0

        '初始化表格
        EasyBill.ContructGrid("ProduceMgrMPS", Grid, Easy.Win.EasyWhere.QueryTypeEnum.IsPeriod, 0)
        EasyUser.ReadGridSetting(Grid, "BriroVo.GridProduceMgr")

        ' The filter that cmdRefresh_Click builds starts with "And", so it is meant to extend the
        ' FType<=2 condition ahead of the ordering by start time.
        Grid.SourceString = Grid.SourceString + " Where FType<=2 @ Order by a.FStartTime"
        ' Assigning the connection enables refresh; control events raised before this point are
        ' ignored by the guard in cmdRefresh_Click.
        Grid.Connection = Cnn

        ' Setting the date raises ValueChanged, which performs the first real data load.
        C1DateEdit1.Value = Now.Date
    End Sub

    '刷新
    Private Sub C1DateEdit1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C1DateEdit1.ValueChanged
        cmdRefresh_Click(Nothing, Nothing)
    End Sub
    Private Sub cmbWorkCenter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbWorkCenter.SelectedIndexChanged
        cmdRefresh_Click(Nothing, Nothing)
    End Sub
    Private Sub cmbWP_ValueChanged(ByVal sender As System.Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles cmbWP.ValueChanged
        cmdRefresh_Click(Nothing, Nothing)
    End Sub
    Private Sub cmdRefresh_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRefresh.Click
        ' Skips refreshes raised while the form is still initializing.
        If Grid.Connection Is Nothing Then Exit Sub
        Dim FilterStr As String
        ' Style 102 formats FStartTime as yyyy.MM.dd, matching the Format call, so only the
        ' calendar day is compared and the time of day is ignored.
        FilterStr = "And convert(varchar(10),a.FStartTime,102)='" & Format(C1DateEdit1.Value, "yyyy.MM.dd") & "'"
        If cmbWorkCenter.SelectedIndex > 0 Then
            FilterStr = FilterStr & " And a.FWorkCenterID=" & cmbWorkCenter.SelectedValue
        End If
        ' A value of 0 or less means no procedure is chosen, so no procedure filter is added.
        If cmbWP.Value > 0 Then
            FilterStr = FilterStr & " And a.FWorkingProcedureID=" & cmbWP.Value
        End If
        Grid.Retrieve(FilterStr)
    End Sub

    '工件开工
    Private Sub cmdSetStart_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetStart.Click
        If Grid.Row < 0 Then Exit Sub
        ' A task is identified by its work center ID and start time; only when ModMPS returns True
        ' is that row reread by those two key columns, otherwise the grid stays as it was.
        If ModMPS.SetStart(Grid(Nothing, "FWorkCenterID", Easy.Win.EasyGrid.BufferNameEnum.Primary, True), Grid(Nothing, "FStartTime", Easy.Win.EasyGrid.BufferNameEnum.Primary, True)) = True Then
            Grid.RetrieveRow(Grid.Row, "FWorkCenterID,FStartTime", Nothing)
        End If
    End Sub
    '工件完工
    Private Sub cmdSetFinished_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetFinished.Click
        If Grid.Row < 0 Then Exit Sub
        If ModMPS.SetFinished(Grid(Nothing, "FWorkCenterID", Easy.Win.EasyGrid.BufferNameEnum.Primary, True), Grid(Nothing, "FStartTime", Easy.Win.EasyGrid.BufferNameEnum.Primary, True)) = True Then
            Grid.RetrieveRow(Grid.Row, "FWorkCenterID,FStartTime", Nothing)
        End If
    End Sub
    '撤销开工
    Private Sub cmdSetUnStart_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetUnStart.Click
        If Grid.Row < 0 Then Exit Sub
        If ModMPS.SetUnStart(Grid(Nothing, "FWorkCenterID", Easy.Win.EasyGrid.BufferNameEnum.Primary, True), Grid(Nothing, "FStartTime", Easy.Win.EasyGrid.BufferNameEnum.Primary, True)) = True Then
            Grid.RetrieveRow(Grid.Row, "FWorkCenterID,FStartTime", Nothing)
        End If
    End Sub
    '撤销完工
    Private Sub cmdSetUnFinished_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetUnFinished.Click
        If Grid.Row < 0 Then Exit Sub
        If ModMPS.SetUnFinished(Grid(Nothing, "FWorkCenterID", Easy.Win.EasyGrid.BufferNameEnum.Primary, True), Grid(Nothing, "FStartTime", Easy.Win.EasyGrid.BufferNameEnum.Primary, True)) = True Then
            Grid.RetrieveRow(Grid.Row, "FWorkCenterID,FStartTime", Nothing)
        End If
    End Sub

    '关闭
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    '表格设置
    Private Sub cmdGridSet_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGridSet.Click
        EasyUser.GridSet(Grid, "BriroVo.GridProduceMgr", True, True, True, True)
    End Sub

    '预览
    Private Sub cmdPreview_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPreview.Click
        ' The caption uses the raw date value and the combo's display text, not the IDs that the
        ' query filters on.
        Dim ConditionStr As String = "日期=" & C1DateEdit1.Value
        If cmbWorkCenter.SelectedIndex > 0 Then
            ConditionStr = ConditionStr + " 工作中心=" + cmbWorkCenter.Text
        End If
        If cmbWP.Value > 0 Then
            ConditionStr = ConditionStr & " 工序=" & cmbWP.Field("FName")
        End If
        EasyPrint.Preview("BriroVo.GridProduceMgr", Grid, "生产任务", ConditionStr, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Sub

    '打印
    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrint.Click
        Dim ConditionStr As String = "日期=" & C1DateEdit1.Value
        If cmbWorkCenter.SelectedIndex > 0 Then
            ConditionStr = ConditionStr + " 工作中心=" + cmbWorkCenter.Text
        End If
        If cmbWP.Value > 0 Then
            ConditionStr = ConditionStr & " 工序=" & cmbWP.Field("FName")
        End If
        ' Same caption as Preview; Print differs only by the extra final True argument.
        EasyPrint.Print("BriroVo.GridProduceMgr", Grid, "生产任务", ConditionStr, Nothing, Nothing, Nothing, Nothing, Nothing, True)
    End Sub

    Private Sub Grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right-click first moves the current row to the row under the mouse, so the
            ' context-menu commands shown on MouseUp act on that row.
            Grid.Row = Grid.MouseRow
        End If
    End Sub
    Private Sub Grid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.C1ContextMenu1.ShowContextMenu(sender, e.Location)
        End If
    End Sub

End Class
