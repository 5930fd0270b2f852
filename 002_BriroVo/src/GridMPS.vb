''' <summary>
''' Shows production schedule blocks from WorkCenter_MPS in a grid, filtered by a date range and a
''' work center, and lets the user add, insert, edit, delete, reorder and mark the start or finish
''' state of blocks. On load it fills the work-center combo from Base_WorkCenter and sets up the
''' grid and its connection; choosing a combo entry sets WorkCenterID and reloads the grid. Each
''' editing action passes the selected row's FWorkCenterID and FStartTime to a helper such as
''' AddBlock, InsertBlock or MoveTask, and refreshes the grid only when that helper returns True.
''' Rows with a nonzero FParentWorkCenterID are children generated from a main block, and the code
''' refuses to insert before, delete or move them. Context-menu commands call the same handlers as
''' the buttons.
''' </summary>
Public Class GridMPS
    ''' <summary>
    ''' A value of 0 means all work centers: LoadData then adds no work-center filter, and moving or
    ''' dragging rows is refused.
    ''' </summary>
    Private m_WorkCenterID As Integer
    Private m_StartDate As Date
    ''' <summary>
    ''' Left at the default Date (year 1), LoadData puts no upper bound on FStartTime.
    ''' </summary>
    Private m_EndDate As Date
    Private m_ReadOnly As Boolean
    '------------------------------------------------------------
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler
    '------------------------------------------------------------
    Public Property WorkCenterID() As Integer
        Get
            Return m_WorkCenterID
        End Get
        Set(ByVal value As Integer)
            ' Setting this does not reload the grid; callers must call LoadData afterwards, as
            ' cmbWorkCenter_SelectedIndexChanged does.
            m_WorkCenterID = value
        End Set
    End Property
    Public Property StartDate() As Date
        Get
            Return m_StartDate
        End Get
        Set(ByVal value As Date)
            m_StartDate = value
        End Set
    End Property
    Public Property EndDate() As Date
        Get
            Return m_EndDate
        End Get
        Set(ByVal value As Date)
            m_EndDate = value
        End Set
    End Property
    Public Property [ReadOnly]() As Boolean
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal value As Boolean)
            m_ReadOnly = value
            ' Only the editing controls follow read-only mode; the start/finish context commands
            ' stay enabled regardless.
            cmdAdd.Enabled = Not value
            btnAdd.Enabled = Not value
            btnInsert.Enabled = Not value
            btnEdit.Enabled = Not value
            btnDelete.Enabled = Not value
            ' Moving needs one work center, as in cmbWorkCenter_SelectedIndexChanged.
            btnMoveDown.Enabled = cmbWorkCenter.SelectedIndex > 0 And Not value
            ' Move up has no rule of its own and follows move down.
            btnMoveUp.Enabled = btnMoveDown.Enabled
            ' Row dragging is allowed only when moving is allowed, because Grid_BeforeDragRow
            ' performs a real move in the database.
            Grid.AllowDragging = IIf(btnMoveDown.Enabled, C1.Win.C1FlexGrid.AllowDraggingEnum.Rows, C1.Win.C1FlexGrid.AllowDraggingEnum.None)
        End Set
    End Property
    Public Sub LoadData()
        ' Builds an extra condition for the grid query. The end bound gets " 23:59:59" so that
        ' every block starting on the end day is included. With WorkCenterID 5, the condition ends
        ' in " And a.FWorkCenterID=5"; with 0, that part is left out.
        Grid.Retrieve(" And FStartTime>='" & Format(m_StartDate, "yyyy-MM-dd") & "'" & _
                      IIf(m_EndDate.Year > 1, " And FStartTime<='" & Format(m_EndDate, "yyyy-MM-dd") & " 23:59:59'", "") & _
                      IIf(m_WorkCenterID > 0, " And a.FWorkCenterID=" & m_WorkCenterID, ""))
    End Sub
    Public Sub RefreshData()
        Grid.RefreshData()
    End Sub
    Private Sub GridMPS_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Drops the handler link to the shared user event source, so SkinChanged no longer reaches
        ' a disposed control.
        UserEvent = Nothing
    End Sub
    Private Sub GridMPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dt As DataTable
        Dim dr As DataRow
        ' Without a connection the combo, grid layout and grid connection are never set up; only
        ' the skin event is hooked.
        If Not Cnn Is Nothing Then
            dt = Cnn.GetDataTable("Select FID,FName from Base_WorkCenter Where FDisabled=0 Order by FCode")
            ' The first entry carries Nothing as its value, so selecting it gives WorkCenterID 0
            ' (all centers).
            cmbWorkCenter.AddItem("全部", Nothing)
            For Each dr In dt.Rows
                cmbWorkCenter.AddItem(dr("FName"), dr("FID"))
            Next
            dt.Dispose()
            dt = Nothing
            ' The selection is set before the handler is attached, so this does not trigger
            ' LoadData; the host must call LoadData for the first load.
            cmbWorkCenter.SelectedIndex = 0
            AddHandler cmbWorkCenter.SelectedIndexChanged, New EventHandler(AddressOf cmbWorkCenter_SelectedIndexChanged)
            EasyBill.ContructGrid("WorkMPS", Grid, Easy.Win.EasyWhere.QueryTypeEnum.VBoxForStandard, 0)
            EasyUser.ReadGridSetting(Grid, "BriroVo.GridMPS")
            ' Sorting by start time keeps grid order equal to schedule order, which the
            ' move-up/down row checks rely on.
            Grid.SourceString &= " @ Order by a.FStartTime"
            Grid.Connection = Cnn
        End If
        UserEvent = EasyUser.EventHandler
    End Sub
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' Passes the current filter center, which is 0 when "all" is selected.
        If AddBlock(m_WorkCenterID) Then
            Grid.RefreshData()
        End If
    End Sub
    Private Sub btnInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        ' A Row of -1 means no row is selected.
        If Grid.Row = -1 Then Exit Sub
        ' Child rows are generated from a main block, so nothing can be inserted before them.
        If Grid(, "FParentWorkCenterID") > 0 Then Exit Sub
        If InsertBlock(Grid(, "FWorkCenterID"), Grid(, "FStartTime")) Then
            Grid.RefreshData()
        End If
    End Sub
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If Grid.Row < 0 Then Exit Sub
        If MsgBox("确定删除选定信息段?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' Only main blocks can be deleted; children go with the block that produced them.
            If Grid(, "FParentWorkCenterID") = 0 Then
                If DeleteBlock(Grid(, "FWorkCenterID"), Grid(, "FStartTime")) Then
                    Grid.RefreshData()
                End If
            Else
                MsgBox("不能删除由主工作块自动生成的子工作块或下班时段!", MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub
    Private Sub btnMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        Dim dr As DataRow
        ' Moving is defined only within one work center.
        If m_WorkCenterID = 0 Then Exit Sub
        ' The last grid row has nothing below it to swap with.
        If Grid.Row >= 0 AndAlso Grid.Row < Grid.Rows.Count - 1 Then
            If Grid(, "FParentWorkCenterID") = 0 Then
                ' Looks in the database for the next main block of the same center after this
                ' start time, skipping children. For blocks at 08:00, 10:00 (child) and 12:00,
                ' moving 08:00 down targets 12:00.
                dr = Cnn.GetSingleRow("Select Top 1 FWorkCenterID,FStartTime from WorkCenter_MPS Where FWorkCenterID=" & Grid(, "FWorkCenterID") & _
                                      " And FStartTime>'" & Format(Grid(, "FStartTime"), "yyyy-MM-dd HH:mm:ss") & _
                                      "' And IsNull(FParentWorkCenterID,0)=0 Order by FStartTime")
                If Not dr Is Nothing Then
                    If MoveTask(Grid(, "FWorkCenterID"), Grid(, "FStartTime"), dr("FWorkCenterID"), dr("FStartTime")) Then
                        Grid.RefreshData()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        Dim dr As DataRow
        If m_WorkCenterID = 0 Then Exit Sub
        ' Row 0 has nothing above it.
        If Grid.Row > 0 Then
            If Grid(, "FParentWorkCenterID") = 0 Then
                ' Same search as move down, but backwards: the nearest earlier main block, newest
                ' first.
                dr = Cnn.GetSingleRow("Select Top 1 FWorkCenterID,FStartTime from WorkCenter_MPS Where FWorkCenterID=" & Grid(, "FWorkCenterID") & _
                                      " And FStartTime<'" & Format(Grid(, "FStartTime"), "yyyy-MM-dd HH:mm:ss") & _
                                      "' And IsNull(FParentWorkCenterID,0)=0 Order by FStartTime desc")
                If Not dr Is Nothing Then
                    If MoveTask(Grid(, "FWorkCenterID"), Grid(, "FStartTime"), dr("FWorkCenterID"), dr("FStartTime")) Then
                        Grid.RefreshData()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If Grid.Row < 0 Then Exit Sub
        ' Rows of FType 3 are not editable; the context menu is also suppressed for them.
        If Grid(, "FType") = 3 Then Exit Sub
        If EditBlock(Grid(, "FWorkCenterID"), Grid(, "FStartTime")) Then
            Grid.RefreshData()
        End If
    End Sub

    Private Sub Grid_AfterDragRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles Grid.AfterDragRow

        ' Refreshes after every drag whether or not the move succeeded, so the grid shows the
        ' database order rather than the dragged order.
        Grid.RefreshData()

    End Sub

    ''' <summary>
    ''' e.Row is the dragged row and e.Position is the drop row. Any rule broken here cancels the
    ''' drag before MoveTask runs.
    ''' </summary>
    Private Sub Grid_BeforeDragRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles Grid.BeforeDragRow
        Dim NextParentWorkCenterID As Integer
        Dim lngWorkCenterID As Integer
        Dim datStartTime As Date
        ' Dragging is refused when all work centers are shown.
        If m_WorkCenterID = 0 Then
            e.Cancel = True
            Exit Sub
        End If
        ' A child row cannot be dragged by itself.
        If Grid(e.Row, "FParentWorkCenterID") > 0 Then
            e.Cancel = True
            Exit Sub
        End If
        ' Dropping a main block onto one of its own children is refused; times are compared as
        ' formatted text to the second.
        If Grid(e.Position, "FParentWorkCenterID") = Grid(e.Row, "FWorkCenterID") And Format(Grid(e.Position, "FParentStartTime"), "yyyy-MM-dd HH:mm:ss") = Format(Grid(e.Row, "FStartTime"), "yyyy-MM-dd HH:mm:ss") Then
            e.Cancel = True
            Exit Sub
        End If
        ' When moving down, the drop is refused if the record right after the target in the
        ' database is a child, i.e. the target is a main block followed by its children. When
        ' moving up, the target itself must not be a child.
        If e.Position > e.Row Then
            NextParentWorkCenterID = Cnn.GetSingleValue("Select Top 1 IsNull(FParentWorkCenterID,0) from WorkCenter_MPS Where FWorkCenterID=" & Grid(e.Position, "FWorkCenterID") & _
                                                 " And FStartTime>'" & Format(Grid(e.Position, "FStartTime"), "yyyy-MM-dd HH:mm:ss") & "' Order by FStartTime")
            If NextParentWorkCenterID > 0 Then
                e.Cancel = True
                Exit Sub
            End If
        Else
            If Grid(e.Position, "FParentWorkCenterID") > 0 Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        ' If the target is a child (only possible when moving down onto the last child), its
        ' parent block becomes the move destination.
        If Grid(e.Position, "FParentWorkCenterID") = 0 Then
            lngWorkCenterID = Grid(e.Position, "FWorkCenterID")
            datStartTime = Grid(e.Position, "FStartTime")
        Else
            lngWorkCenterID = Grid(e.Position, "FParentWorkCenterID")
            datStartTime = Grid(e.Position, "FParentStartTime")
        End If
        ' The result is ignored because Grid_AfterDragRow reloads in every case.
        MoveTask(Grid(e.Row, "FWorkCenterID"), Grid(e.Row, "FStartTime"), lngWorkCenterID, datStartTime)
    End Sub
    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        EasyUser.SetSkin(Me)
    End Sub
    Private Sub btnGridSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGridSet.Click
        EasyUser.GridSet(Grid, "BriroVo.GridMPS", True, True, True, True)
    End Sub
    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ' The export heading shows only the start date.
        EasyPrint.ExportData("生产排程", "时间：" & m_StartDate, Grid, True, True, Nothing)
    End Sub
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Yes previews, No prints directly, and Cancel does nothing.
        Select Case MsgBox("是否进行预览？", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "提示")
            Case MsgBoxResult.Yes
                EasyPrint.Preview("BriroVo.GridMPS", Grid, "生产排程", "时间：" & m_StartDate, Nothing, Nothing, Nothing, Nothing, Nothing)
            Case MsgBoxResult.No
                EasyPrint.Print("BriroVo.GridMPS", Grid, "生产排程", "时间：" & m_StartDate, Nothing, Nothing, Nothing, Nothing, Nothing, True)
        End Select
    End Sub
    Private Sub cmbWorkCenter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Index 0 yields WorkCenterID 0, meaning all centers.
        WorkCenterID = cmbWorkCenter.ItemValue(cmbWorkCenter.SelectedIndex)
        LoadData()
        ' Index 0 is the all-centers entry. Move buttons and row dragging need one work center and
        ' no read-only mode; the ReadOnly setter updates them too.
        btnMoveDown.Enabled = cmbWorkCenter.SelectedIndex > 0 And Not m_ReadOnly
        btnMoveUp.Enabled = btnMoveDown.Enabled And Not m_ReadOnly
        If btnMoveDown.Enabled Then
            Grid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Else
            Grid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        End If
    End Sub
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAdd.Click
        ' The command-bar and context-menu entries pass Nothing as event args, which the button
        ' handlers never read.
        btnAdd_Click(btnAdd, Nothing)
    End Sub
    Private Sub cmdInsert_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdInsert.Click
        btnInsert_Click(btnInsert, Nothing)
    End Sub


    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEdit.Click
        btnEdit_Click(btnEdit, Nothing)
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDelete.Click
        btnDelete_Click(btnDelete, Nothing)
    End Sub

    Private Sub cmdMoveDown_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdMoveDown.Click
        btnMoveDown_Click(btnMoveDown, Nothing)
    End Sub

    Private Sub cmdMoveUp_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdMoveUp.Click
        btnMoveUp_Click(btnMoveUp, Nothing)
    End Sub

    Private Sub cmdSetStart_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetStart.Click
        ' No row check is needed here because the popup disables this command when no row is
        ' selected.
        If SetStart(Grid(, "FWorkCenterID"), Grid(, "FStartTime")) Then
            Grid.RefreshData()
        End If
    End Sub

    Private Sub cmdSetFinished_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetFinished.Click
        If SetFinished(Grid(, "FWorkCenterID"), Grid(, "FStartTime")) Then
            Grid.RefreshData()
        End If
    End Sub

    Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick
        If btnEdit.Enabled Then
            btnEdit_Click(btnEdit, Nothing)
        End If
    End Sub

    Private Sub Grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right click moves the selection to the row under the mouse, so context commands
            ' act on the clicked row.
            Grid.Row = Grid.MouseRow
        End If
    End Sub

    Private Sub Grid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseUp
        ' The menu is shown only for a selected row that is not of FType 3.
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso Grid.Row >= 0 AndAlso Grid(, "FType") <> 3 Then
            C1ContextMenu1.ShowContextMenu(sender, e.Location)
        End If
    End Sub
    Private Sub C1ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1ContextMenu1.Popup
        If Grid.Row >= 0 Then
            ' Rows with a parent work center can't be inserted before, deleted or moved.
            cmdInsert.Enabled = Not m_ReadOnly And _
                Grid(, "FParentWorkCenterID") = 0
            cmdEdit.Enabled = Not m_ReadOnly
            cmdDelete.Enabled = Not m_ReadOnly And _
                Grid(, "FParentWorkCenterID") = 0
            cmdMoveDown.Enabled = Not m_ReadOnly And m_WorkCenterID > 0 And _
                Grid(, "FParentWorkCenterID") = 0
            cmdMoveUp.Enabled = Not m_ReadOnly And m_WorkCenterID > 0 And _
                Grid(, "FParentWorkCenterID") = 0
            ' Status commands ignore read-only mode and the parent/child distinction.
            cmdSetStart.Enabled = True
            cmdSetFinished.Enabled = True
            cmdSetUnStart.Enabled = True
            cmdSetUnFinished.Enabled = True
        Else
            ' With no row selected, every command is disabled because each one reads the current
            ' row.
            cmdInsert.Enabled = False
            cmdEdit.Enabled = False
            cmdDelete.Enabled = False
            cmdMoveDown.Enabled = False
            cmdMoveUp.Enabled = False
            cmdSetStart.Enabled = False
            cmdSetFinished.Enabled = False
            cmdSetUnStart.Enabled = False
            cmdSetUnFinished.Enabled = False
        End If
    End Sub

    Private Sub cmdSetUnStart_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetUnStart.Click
        ' Same pattern as the other status commands: refresh only when the helper reports success.
        If SetUnStart(Grid(, "FWorkCenterID"), Grid(, "FStartTime")) Then
            Grid.RefreshData()
        End If

    End Sub

    Private Sub cmdSetUnFinished_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetUnFinished.Click
        If SetUnFinished(Grid(, "FWorkCenterID"), Grid(, "FStartTime")) Then
            Grid.RefreshData()
        End If

    End Sub
End Class
