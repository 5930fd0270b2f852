' Draws a Gantt-style schedule: a row header label, a ruler, and Panel1 holding one row control
' per work center plus block controls positioned horizontally by time. DrawGanttChart clears the
' panel and raises OnDrawGanttChart, whose handler must call AddWorkCenter and then AddBlock for
' that row's blocks in chain order. After the handler returns, it sizes the ruler and panel and
' recreates the InsertFlag marker. m_WorkCenterCount drives row positions and grid lines, and
' ParentBlock links each row's blocks into a chain that AddWorkCenter resets. Dragging a top-level
' block moves its child blocks with it, GetMoveToTarget picks a drop row and time, and a
' successful MoveTask triggers a full redraw; menu commands act on ActiveBlock the same way.
Imports Easy.Win.DB
Imports Easy.Win.Input
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyBill
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyUser

''' <summary>
''' Makes OnDrawGanttChart the event the designer wires up when the control is double-clicked.
''' </summary>
<System.ComponentModel.DefaultEvent("OnDrawGanttChart")> _
Public Class GanttMPS
    ''' <summary>
    ''' Raised inside DrawGanttChart after the panel is cleared and before the ruler reads StartDate
    ''' and EndDate, so a handler can both add rows and blocks and change the date range.
    ''' </summary>
    Public Event OnDrawGanttChart(ByVal sender As Object, ByVal e As System.EventArgs)

    '边缘
    Private m_StartDate As Date = Now().Date
    Public Property StartDate() As Date
        Get
            Return m_StartDate
        End Get
        Set(ByVal Value As Date)
            m_StartDate = Value
        End Set
    End Property
    ''' <summary>
    ''' Left unset, this stays at the Date default value when it is handed to the ruler.
    ''' </summary>
    Private m_EndDate As Date
    Public Property EndDate() As Date
        Get
            Return m_EndDate
        End Get
        Set(ByVal Value As Date)
            m_EndDate = Value
        End Set
    End Property
    Public Property ProjectText() As String
        Get
            Return lblProject.Text
        End Get
        Set(ByVal Value As String)
            lblProject.Text = Value
        End Set
    End Property

    '画甘特图
    Public Sub DrawGanttChart()
        ' AutoScrollPosition.X is zero or negative, so the ruler shifts left by the horizontal
        ' scroll amount and stays aligned with the scrolled rows.
        GanttRuler1.Left = lblProject.Width + Me.AutoScrollPosition.X
        ' Clearing first means the event handler always starts from an empty panel with a row
        ' count of zero.
        Me.Clear()
        RaiseEvent OnDrawGanttChart(Me, New System.EventArgs)
        ' Dates are copied to the ruler only after the event, so values set by the handler take
        ' effect in this same draw.
        GanttRuler1.StartDate = m_StartDate
        GanttRuler1.EndDate = m_EndDate
        GanttRuler1.Refresh()
        ' Panel1 is sized from the ruler width after its refresh, so it spans the header plus the
        ' whole time range.
        Panel1.Width = GanttRuler1.Width + lblProject.Width
        ' A new marker is created on each draw because Clear disposed the previous one along with
        ' the other panel controls. The mouse handlers read it, so this method must run before any
        ' drag.
        InsertFlag = New System.Windows.Forms.Label
        InsertFlag.BackColor = Color.Red
        InsertFlag.Width = 5
        ' Its height matches the block height, RowHeight - 6, so it lines up with a block's edge
        ' when shown.
        InsertFlag.Height = Me.RowHeight - 6
        InsertFlag.Visible = False
        Panel1.Controls.Add(InsertFlag)
    End Sub
    Public Property RuleBackColor() As System.Drawing.Color
        Get
            Return GanttRuler1.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            GanttRuler1.BackColor = Value
        End Set
    End Property
    Public Property RowHeaderBackColor() As System.Drawing.Color
        Get
            Return lblProject.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            lblProject.BackColor = Value
        End Set
    End Property
    <System.ComponentModel.Description("甘特图行头的宽度。"), _
    System.ComponentModel.DefaultValue(60)> _
    Public Property RowHeaderWidth() As Integer
        Get
            Return lblProject.Width
        End Get
        Set(ByVal Value As Integer)
            lblProject.Width = Value
            ' Rows and blocks are offset by the header width, so changing it redraws the whole
            ' chart.
            Me.DrawGanttChart()
        End Set
    End Property
    Private m_RowHeight As Integer = 40
    <System.ComponentModel.Description("甘特图行的高度。"), _
    System.ComponentModel.DefaultValue(40)> _
    Public Property RowHeight() As Integer
        Get
            Return m_RowHeight
        End Get
        Set(ByVal Value As Integer)
            ' Not redrawn here; the new height only applies on the next DrawGanttChart.
            m_RowHeight = Value
        End Set
    End Property

    '画边格
    Private m_WorkCenterCount As Integer = 0
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        ' Draws one line under each row at y = i * RowHeight. For example, 3 rows of height 40 get
        ' lines at 40, 80 and 120, spanning the ruler.
        For i As Integer = 1 To m_WorkCenterCount
            e.Graphics.DrawLine(Pens.Gray, lblProject.Width, i * m_RowHeight, lblProject.Width + GanttRuler1.Width, i * m_RowHeight)
        Next
    End Sub

    '加工作中心
    Private ParentBlock As GanttBlock
    ''' <summary>
    ''' Row n (0-based) gets Top n * RowHeight, so with height 40 the third row sits at 80. Setting
    ''' ParentBlock to Nothing makes the next AddBlock start this row's chain.
    ''' </summary>
    Public Function AddWorkCenter(ByVal WorkCenterID As Integer, ByVal WorkCenterName As String) As WorkCenter
        Dim WorkCenter As New WorkCenter
        WorkCenter.BackColor = lblProject.BackColor
        WorkCenter.Width = lblProject.Width
        WorkCenter.Height = RowHeight
        ' Rows stack by count in Panel1, which itself moves when the control is scrolled, so no
        ' scroll offset is added here.
        WorkCenter.Left = 0
        WorkCenter.Top = m_WorkCenterCount * RowHeight
        WorkCenter.WorkCenterName = WorkCenterName
        WorkCenter.WorkCenterID = WorkCenterID
        WorkCenter.lblStartTime.Visible = False
        WorkCenter.lblEndTime.Visible = False
        ' Stores the latest FEndTime recorded for this work center, which the tooltips show as its
        ' deadline.
        WorkCenter.EndTime = Cnn.GetSingleValue("Select top 1 FEndTime from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " Order by FEndTime desc")
        ToolTip1.SetToolTip(WorkCenter, "工作中心:" & WorkCenterName & vbLf & "截止日期:" & WorkCenter.EndTime)
        ToolTip1.SetToolTip(WorkCenter.lblWorkCenterName, "工作中心:" & WorkCenterName & vbLf & "截止日期:" & WorkCenter.EndTime)
        ' Right-click on the row opens the work-center menu, with this row as ActiveBlock.
        AddHandler WorkCenter.MouseUp, AddressOf GanttWorkCenter_MouseUp
        Panel1.Controls.Add(WorkCenter)
        ' Incremented after positioning, so the first row lands at Top 0 and Panel1_Paint draws a
        ' line under each added row.
        m_WorkCenterCount += 1
        ParentBlock = Nothing
        Return WorkCenter
    End Function

    '加块容器
    Public Sub AddBlock(ByVal WorkCenter As WorkCenter, ByVal WorkCenterID As Integer, ByVal BlockType As BlockTypeEnum, ByVal StartTime As Date, ByVal EndTime As Date, ByVal ParentWorkCenterID As Integer, ByVal ParentStartTime As Date, Optional ByVal Text As String = Nothing, Optional ByVal ToolTipText As String = Nothing)
        ' Places a block inside the given row with a 3-pixel margin, and derives Left and Width
        ' from the ruler zoom. It also links the block after the previous block of the same row.
        Dim NewBlock As New GanttBlock
        NewBlock.WorkCenterID = WorkCenterID
        NewBlock.StartTime = StartTime
        NewBlock.EndTime = EndTime
        NewBlock.ParentWorkCenterID = ParentWorkCenterID
        NewBlock.ParentStartTime = ParentStartTime
        NewBlock.Text = Text
        ToolTip1.SetToolTip(NewBlock, ToolTipText)
        NewBlock.Height = m_RowHeight - 6
        NewBlock.Top = WorkCenter.Top + 3
        Select Case GanttRuler1.Zoom
            Case ZoomEnum.Hours24, ZoomEnum.Hours12, ZoomEnum.Hours6
                ' For hour zooms, UnitSpace is one day's width, and minutes add a fraction of it.
                ' With UnitSpace 48 and a start 2 days in at 06:00: 2*48 + CInt(48/1440*360) = 96
                ' + 12 = 108. An end the same day at 18:00 gives 96 + 36 = 132, so Width is 24.
                Dim TempDayLeft As Integer = DateDiff(DateInterval.Day, m_StartDate, StartTime) * GanttRuler1.UnitSpace _
                + CInt(GanttRuler1.UnitSpace / 1440 * (StartTime.Hour * 60 + StartTime.Minute))
                NewBlock.Left = lblProject.Width + TempDayLeft
                NewBlock.Width = DateDiff(DateInterval.Day, m_StartDate, EndTime) * GanttRuler1.UnitSpace _
                + CInt(GanttRuler1.UnitSpace / 1440 * (EndTime.Hour * 60 + EndTime.Minute)) - TempDayLeft
            Case ZoomEnum.Day
                ' Day zoom ignores the time of day, so a block that starts and ends on the same
                ' date gets width 0. For any other Zoom value, neither Left nor Width is set.
                Dim TempDayLeft As Integer = DateDiff(DateInterval.Day, m_StartDate, StartTime) * GanttRuler1.UnitSpace
                NewBlock.Left = lblProject.Width + TempDayLeft
                NewBlock.Width = DateDiff(DateInterval.Day, m_StartDate, EndTime) * GanttRuler1.UnitSpace - TempDayLeft
        End Select
        NewBlock.BlockType = BlockType
        NewBlock.BorderStyle = 1
        ' Blocks added since the last AddWorkCenter are doubly linked in call order. Otherwise
        ' this block becomes the row's first block and sets the row's StartTime, so callers must
        ' add each row's blocks in sequence.
        If ParentBlock Is Nothing = False Then
            NewBlock.m_ParentBlock = ParentBlock
            ParentBlock.m_NextBlock = NewBlock
        Else
            WorkCenter.m_FirstBlock = NewBlock
            WorkCenter.StartTime = StartTime
        End If
        AddHandler NewBlock.DoubleClick, AddressOf Block_DoubleClick
        AddHandler NewBlock.MouseDown, AddressOf Block_MouseDown
        AddHandler NewBlock.MouseMove, AddressOf Block_MouseMove
        AddHandler NewBlock.MouseUp, AddressOf GanttBlock_MouseUp
        Panel1.Controls.Add(NewBlock)
        ' The new block becomes the predecessor of the next AddBlock call for this row.
        ParentBlock = NewBlock
    End Sub

    '清除
    Public Sub Clear()
        ' The removed rows and blocks are disposed, and their tooltips dropped.
        ToolTip1.RemoveAll()
        ' Iterates over a copied array because disposing a control removes it from
        ' Panel1.Controls, which would otherwise shift the collection mid-loop.
        For Each c As Control In Panel1.Controls.Cast(Of Control)().ToArray()
            c.Dispose()
        Next
        Panel1.Controls.Clear()
        ' Resets the count so rows added next start at Top 0 again. ParentBlock is reset by
        ' AddWorkCenter instead.
        m_WorkCenterCount = 0
    End Sub

    '显示设置
    Public Property Zoom() As ZoomEnum
        Get
            Return GanttRuler1.Zoom
        End Get
        Set(ByVal Value As ZoomEnum)
            Me.GanttRuler1.Zoom = Value
            ' Block geometry depends on the zoom, so every zoom change rebuilds the chart.
            Me.DrawGanttChart()
        End Set
    End Property
    Private Sub cmdZoomHours24_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoomHours24.Click
        Me.Zoom = ZoomEnum.Hours24
    End Sub
    Private Sub cmdZoomHours12_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoomHours12.Click
        Me.Zoom = ZoomEnum.Hours12
    End Sub
    Private Sub cmdZoomHours6_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoomHours6.Click
        Me.Zoom = ZoomEnum.Hours6
    End Sub
    Private Sub cmdZoomDay_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoomDay.Click
        Me.Zoom = ZoomEnum.Day
    End Sub
    Private Sub cmdRefresh_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRefresh.Click
        Me.DrawGanttChart()
    End Sub

    '皮肤
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler
    Private Sub GanttMPS_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Setting a WithEvents field to Nothing detaches the SkinChanged handler from the shared
        ' event source.
        UserEvent = Nothing
    End Sub
    Private Sub GanttMPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Subscribes before the skin check, so later skin changes still arrive even when no skin
        ' is set at load.
        UserEvent = ModMPS.EasyUser.EventHandler
        If ModMPS.EasyUser.Skin Is Nothing Then Exit Sub
        Me.C1ContextMenu1_Ruler.BackColor = ModMPS.EasyUser.Skin.CommandBackColor
        Me.C1ContextMenu1_Block.BackColor = ModMPS.EasyUser.Skin.CommandBackColor
        Me.C1ContextMenu1_Block2.BackColor = ModMPS.EasyUser.Skin.CommandBackColor
        Me.C1ContextMenu1_WorkCenter.BackColor = ModMPS.EasyUser.Skin.CommandBackColor
        Me.C1CommandHolder1.LookAndFeel = ModMPS.EasyUser.Skin.CommandLookAndFeel
    End Sub

    '工作中心菜单
    Private ActiveBlock As Object
    ''' <summary>
    ''' Here ActiveBlock is the row control itself; later commands read WorkCenterID from it through
    ''' late binding.
    ''' </summary>
    Private Sub GanttWorkCenter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ActiveBlock = sender
            C1ContextMenu1_WorkCenter.ShowContextMenu(sender, e.Location)
        End If
    End Sub

    '鼠拖块
    Private StartX As Integer
    ''' <summary>
    ''' StartX/StartY hold the press point in the block's own coordinates. DragBlock_Top/Left hold
    ''' its original position, used for snapping back and for the direction test in GetMoveToTarget.
    ''' </summary>
    Private StartY As Integer
    Private _MouseDowned As Boolean
    Private DragBlock_Top As Integer
    Private DragBlock_Left As Integer
    '鼠拖块按下
    Private Sub Block_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' In read-only mode blocks cannot be dragged.
        If m_ReadOnly Then Exit Sub
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' A block whose ParentWorkCenterID is above 0 is a child of another block and cannot
            ' be dragged on its own.
            If sender.ParentWorkCenterID > 0 Then Exit Sub
            sender.BringToFront()
            ' Child blocks carry the dragged block's WorkCenterID and StartTime as their parent
            ' key. The walk stops at the first block without a match, so a block's children must
            ' directly follow it in the chain.
            Dim b As GanttBlock = sender.NextBlock
            While b Is Nothing = False
                If b.ParentWorkCenterID = sender.WorkCenterID And b.ParentStartTime = sender.StartTime Then
                    b.BringToFront()
                    b = b.NextBlock
                Else
                    Exit While
                End If
            End While

            ' Marks the drag as started; MouseMove only acts while this is set.
            _MouseDowned = True
            StartX = e.X
            StartY = e.Y
            DragBlock_Top = sender.Top
            DragBlock_Left = sender.Left
        End If
    End Sub

    '鼠拖块移动
    Private Sub Block_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left And _MouseDowned Then
            sender.Cursor = Cursors.SizeAll
            ' Mouse coordinates are relative to the block, which itself moves, so subtracting the
            ' press point gives the step. Pressing at (10,5) and moving to (14,5) shifts the block
            ' 4 pixels right, after which the same mouse point reads (10,5) again.
            sender.Top = sender.Top + e.Y - StartY
            sender.Left = sender.Left + e.X - StartX
            ' The children get the same step so the group stays together.
            Dim b As GanttBlock = sender.NextBlock
            While b Is Nothing = False
                If b.ParentWorkCenterID = sender.WorkCenterID And b.ParentStartTime = sender.StartTime Then
                    With b
                        .Top = .Top + e.Y - StartY
                        .Left = .Left + e.X - StartX
                    End With
                    b = b.NextBlock
                Else
                    Exit While
                End If
            End While
            ' Recomputed on every move so the red marker follows the drag live.
            GetMoveToTarget(sender)
        End If
    End Sub

    '鼠拖块提起
    Private InsertFlag As System.Windows.Forms.Label
    ''' <summary>
    ''' Output of GetMoveToTarget. MoveToStartTime is the Date default either when no drop is
    ''' possible (marker hidden) or when the target row has no blocks (marker shown).
    ''' </summary>
    Private MoveToWorkCenterID As Integer
    Private MoveToStartTime As Date
    Private Sub GanttBlock_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Cleared for any button, so a drag always ends on release.
        _MouseDowned = False
        sender.Cursor = Cursors.Default
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If m_ReadOnly Then Exit Sub
            If sender.ParentWorkCenterID > 0 Then Exit Sub
            ' Recomputes the target from the final position; a visible marker means a valid drop.
            GetMoveToTarget(sender)
            If InsertFlag.Visible = True Then
                ' On success the full redraw rebuilds every control, so no snap-back is needed.
                If MoveTask(sender.WorkCenterID, sender.StartTime, MoveToWorkCenterID, MoveToStartTime) Then
                    DrawGanttChart()
                    Exit Sub
                Else
                    InsertFlag.Visible = False
                End If
            End If
            ' If the move fails or has no target, the block returns to its original position, or
            ' is placed right after its predecessor's right edge when it has one.
            With sender
                If .ParentBlock Is Nothing Then
                    .Top = DragBlock_Top
                    .Left = DragBlock_Left
                Else
                    .Top = .ParentBlock.Top
                    .Left = .ParentBlock.Left + .ParentBlock.Width
                End If
            End With
            ' Children are placed end to end after their predecessor again.
            Dim b As GanttBlock = sender.NextBlock
            While b Is Nothing = False
                If b.ParentWorkCenterID = sender.WorkCenterID And b.ParentStartTime = sender.StartTime Then
                    With b
                        .Top = .ParentBlock.Top
                        .Left = .ParentBlock.Left + .ParentBlock.Width
                    End With
                    b = b.NextBlock
                Else
                    Exit While
                End If
            End While
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
            ActiveBlock = sender
            ' Top-level blocks get the full block menu. Children get the overtime edit menu, and
            ' break blocks get no menu.
            If sender.ParentWorkCenterID = 0 Then
                C1ContextMenu1_Block.ShowContextMenu(sender, e.Location)
            ElseIf ActiveBlock.BlockType <> BlockTypeEnum.Break Then
                C1ContextMenu1_Block2.ShowContextMenu(sender, e.Location)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Chooses a target row and insertion time from the dragged block's position, sets
    ''' MoveToWorkCenterID and MoveToStartTime, and shows or hides InsertFlag to signal whether the
    ''' drop is allowed.
    ''' </summary>
    Private Sub GetMoveToTarget(ByVal sender As Object)
        Dim ctl As Object
        Dim Block As GanttBlock
        Dim Target As WorkCenter = Nothing
        Dim TopWorkCenter As WorkCenter = Nothing
        Dim BottomWorkCenter As WorkCenter = Nothing
        ' Tracks the topmost and bottommost rows, while any later row passing the threshold
        ' replaces Target.
        For Each ctl In Panel1.Controls
            If TypeOf ctl Is WorkCenter Then
                If TopWorkCenter Is Nothing Then
                    TopWorkCenter = ctl
                ElseIf ctl.Top < TopWorkCenter.Top Then
                    TopWorkCenter = ctl
                End If
                If BottomWorkCenter Is Nothing Then
                    BottomWorkCenter = ctl
                ElseIf ctl.Top > BottomWorkCenter.Top Then
                    BottomWorkCenter = ctl
                End If
                ' A row qualifies once the block's bottom reaches three quarters of the way down
                ' the row. For a row at Top 40 with height 40, the threshold is 70; a block of
                ' height 34 at Top 37 has its bottom at 71 and qualifies.
                If sender.Top + sender.Height >= ctl.Top + ctl.Height / 2 + ctl.Height / 4 Then
                    Target = ctl
                End If
            End If
        Next
        ' If no row qualifies, a block above the top row goes to the top row, and otherwise to the
        ' bottom row.
        If Target Is Nothing Then
            If sender.Top < TopWorkCenter.Top Then
                Target = TopWorkCenter
            Else
                Target = BottomWorkCenter
            End If
        End If
        MoveToWorkCenterID = Target.WorkCenterID
        Block = Target.FirstBlock
        ' Dropping on an empty row is allowed. The marker sits at the header's right edge, and the
        ' start time is left at the Date default.
        If Block Is Nothing Then
            MoveToStartTime = Nothing
            InsertFlag.Left = Target.Left + Target.Width
            InsertFlag.Top = Target.Top
            InsertFlag.BringToFront()
            InsertFlag.Visible = True
        Else
            ' Dropped left of the row's first block: this is no move if that block is the dragged
            ' one, an insert at its StartTime if it is top-level, and refused if it is a child.
            If sender.Left < Block.Left Then
                If sender Is Block Then
                    MoveToStartTime = Nothing
                    InsertFlag.Visible = False
                Else
                    If Block.ParentWorkCenterID = 0 Then
                        MoveToStartTime = Block.StartTime
                        InsertFlag.Left = Target.Left + Target.Width
                        InsertFlag.Top = Target.Top
                        InsertFlag.BringToFront()
                        InsertFlag.Visible = True
                    Else
                        MoveToStartTime = Nothing
                        InsertFlag.Visible = False
                    End If
                End If
            Else
                ' Finds the block just left of the drop point. With Lefts 100, 150 and 220 and the
                ' dragged block at 180, the block at 150 is chosen; past the last block, the last
                ' one is chosen.
                Dim LastBlock As GanttBlock = Block
                Block = Nothing
                While LastBlock Is Nothing = False
                    ' The dragged block is skipped so it never serves as its own reference.
                    If sender Is LastBlock Then
                    ElseIf sender.Left > LastBlock.Left Then
                        If LastBlock.NextBlock Is Nothing = False Then
                            If sender.Left < LastBlock.NextBlock.Left Then
                                Block = LastBlock
                                Exit While
                            End If
                        Else
                            Block = LastBlock
                        End If
                    End If
                    LastBlock = LastBlock.NextBlock
                End While
                If Block Is Nothing Then
                    MoveToStartTime = Nothing
                    InsertFlag.Visible = False
                Else
                    ' A preceding block that is one of the dragged block's own children makes the
                    ' drop a no-op.
                    If Block.ParentWorkCenterID = sender.WorkCenterID AndAlso Block.ParentStartTime = sender.StartTime Then
                        MoveToStartTime = Nothing
                        InsertFlag.Visible = False
                    Else
                        ' Inserting is only allowed where the following block is top-level;
                        ' landing before a child would split another block's group.
                        If Block.NextBlock Is Nothing = False Then
                            If Block.NextBlock.ParentWorkCenterID = 0 Then
                                ' Moving right within the same row targets the block's start time.
                                ' Other moves target its end time.
                                If Block.WorkCenterID = sender.WorkCenterID And sender.Left >= DragBlock_Left Then
                                    MoveToStartTime = Block.StartTime
                                Else
                                    MoveToStartTime = Block.EndTime
                                End If
                            Else
                                MoveToStartTime = Nothing
                                InsertFlag.Visible = False
                                Exit Sub
                            End If
                        Else
                            ' With no block drawn after it, the database is asked for the next
                            ' record in the target row, treating a null parent as 0. The same-row
                            ' case here uses StartTime without the direction test applied above.
                            Dim NextParentWorkCenterID As Integer = Cnn.GetSingleValue("Select Top 1 IsNull(FParentWorkCenterID,0) from WorkCenter_MPS Where FWorkCenterID=" & MoveToWorkCenterID & " And FStartTime>'" & Format(Block.StartTime, "yyyy-MM-dd HH:mm:ss") & "' Order by FStartTime")
                            If NextParentWorkCenterID = 0 Then
                                If Block.WorkCenterID = sender.WorkCenterID Then
                                    MoveToStartTime = Block.StartTime
                                Else
                                    MoveToStartTime = Block.EndTime
                                End If
                            Else
                                MoveToStartTime = Nothing
                                InsertFlag.Visible = False
                                Exit Sub
                            End If
                        End If
                        ' The marker is drawn at the right edge of the block the drop follows.
                        InsertFlag.Left = Block.Left + Block.Width
                        InsertFlag.Top = Block.Top
                        InsertFlag.BringToFront()
                        InsertFlag.Visible = True
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub Block_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ActiveBlock = sender
        ' Passes cmdEditBlock as the sender so its Enabled check blocks editing in read-only mode.
        cmdEditBlock_Click(cmdEditBlock, Nothing)
    End Sub

    '标尺菜单
    Private Sub GanttRuler1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblProject.MouseUp, GanttRuler1.MouseUp, Panel1.MouseUp, MyBase.MouseUp
        ' Right-clicking the header, ruler, empty panel or the control itself syncs the zoom check
        ' marks with the current zoom, then opens the ruler menu.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            cmdZoomHours24.Checked = False
            cmdZoomHours12.Checked = False
            cmdZoomHours6.Checked = False
            cmdZoomDay.Checked = False
            Select Case GanttRuler1.Zoom
                Case ZoomEnum.Hours24
                    cmdZoomHours24.Checked = True
                Case ZoomEnum.Hours12
                    cmdZoomHours12.Checked = True
                Case ZoomEnum.Hours6
                    cmdZoomHours6.Checked = True
                Case ZoomEnum.Day
                    cmdZoomDay.Checked = True
            End Select
            C1ContextMenu1_Ruler.ShowContextMenu(sender, e.Location)
        End If
    End Sub

    '皮肤
    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        ' Applies the new skin to the same menus that GanttMPS_Load styles.
        Me.C1ContextMenu1_Ruler.BackColor = e.NewSkin.CommandBackColor
        Me.C1ContextMenu1_Block.BackColor = e.NewSkin.CommandBackColor
        Me.C1ContextMenu1_Block2.BackColor = e.NewSkin.CommandBackColor
        Me.C1ContextMenu1_WorkCenter.BackColor = e.NewSkin.CommandBackColor
        Me.C1CommandHolder1.LookAndFeel = e.NewSkin.CommandLookAndFeel
    End Sub

    Private m_ReadOnly As Boolean
    <Global.System.ComponentModel.DefaultValue(False)> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            ' Disables the editing menu commands; the drag handlers check m_ReadOnly separately.
            m_ReadOnly = Value
            cmdAddBlock.Enabled = Not Value
            cmdInsertBlockAfter.Enabled = Not Value
            cmdInsertBlockBefore.Enabled = Not Value
            cmdEditBlock.Enabled = Not Value
            cmdDeleteBlock.Enabled = Not Value
        End Set
    End Property

    Private Sub cmdAddBlock_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddBlock.Click
        ' ActiveBlock may be a row or a block here; only its WorkCenterID is used. The chart
        ' redraws only when the call returns True.
        If ModMPS.AddBlock(ActiveBlock.WorkCenterID) Then
            DrawGanttChart()
        End If
    End Sub
    Private Sub cmdInsertBlockAfter_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdInsertBlockAfter.Click
        ' Insert-after uses the active block's EndTime, and insert-before below uses its
        ' StartTime.
        If InsertBlock(ActiveBlock.WorkCenterID, ActiveBlock.EndTime) Then
            DrawGanttChart()
        End If
    End Sub
    Private Sub cmdInsertBlockBefore_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdInsertBlockBefore.Click
        If InsertBlock(ActiveBlock.WorkCenterID, ActiveBlock.StartTime) Then
            DrawGanttChart()
        End If
    End Sub
    Private Sub cmdEditBlock_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEditBlock.Click
        ' Checked because double-click calls this directly, and in read-only mode the command is
        ' disabled.
        If sender.Enabled = False Then Exit Sub
        ' Break blocks are never edited.
        If ActiveBlock.BlockType = BlockTypeEnum.Break Then Exit Sub
        If EditBlock(ActiveBlock.WorkCenterID, ActiveBlock.StartTime) Then
            DrawGanttChart()
        End If
    End Sub
    Private Sub cmdDeleteBlock_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDeleteBlock.Click
        If MsgBox("确定删除选定信息段?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            ' Only top-level blocks (ParentWorkCenterID 0) can be deleted; everything else gets
            ' the warning.
            If ActiveBlock.ParentWorkCenterID = 0 Then
                If DeleteBlock(ActiveBlock.WorkCenterID, ActiveBlock.StartTime) Then
                    DrawGanttChart()
                End If
            Else
                MsgBox("不能删除由主工作块自动生成的子工作块或下班时段!", MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub
    Private Sub cmdSetStart_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetStart.Click
        ' Each block-specific command identifies a block by its WorkCenterID plus StartTime, and
        ' redraws only when the routine reports success.
        If SetStart(ActiveBlock.WorkCenterID, ActiveBlock.StartTime) Then
            DrawGanttChart()
        End If
    End Sub
    Private Sub cmdSetUnStart_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetUnStart.Click
        If SetUnStart(ActiveBlock.WorkCenterID, ActiveBlock.StartTime) Then
            DrawGanttChart()
        End If
    End Sub
    Private Sub cmdSetFinished_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetFinished.Click
        If SetFinished(ActiveBlock.WorkCenterID, ActiveBlock.StartTime) Then
            DrawGanttChart()
        End If
    End Sub
    Private Sub cmdSetUnFinished_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetUnFinished.Click
        If SetUnFinished(ActiveBlock.WorkCenterID, ActiveBlock.StartTime) Then
            DrawGanttChart()
        End If
    End Sub

End Class
