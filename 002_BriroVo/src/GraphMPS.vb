''' <summary>
''' Draws a scheduling chart as a WinForms user control, with one gray header per work center
''' stacked RowHeight pixels apart and that center's blocks laid out left to right beside it as a
''' linked chain. LoadGraph disposes every child control and raises OnLoadGraph; the work centers
''' and blocks must then be added through AddWorkCenter and AddBlock, in order, because AddBlock
''' links each new block to the previous one through the shared ParentBlock field. Dragging a main
''' block also moves the generated blocks that follow it, while GetMoveToTarget shows a red
''' InsertFlag where the block would land. On release, MoveTask is tried and the chart is reloaded
''' if it succeeds. Context-menu commands act on ActiveBlock through module routines and call
''' LoadGraph after any of them returns True.
''' </summary>
<System.ComponentModel.DefaultEventAttribute("OnLoadGraph")> _
Public Class GraphMPS
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Held WithEvents so that UserEvent_SkinChanged restyles the menus; setting it to Nothing on
    ''' Disposed detaches that handler.
    ''' </summary>
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler
    Private Sub GraphMPS_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        UserEvent = Nothing
    End Sub

    Private Sub GraphMPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Subscribes to later skin changes, then applies the current skin directly.
        UserEvent = EasyUser.EventHandler

        If EasyUser.Skin IsNot Nothing Then
            Me.C1ContextMenu_Block.BackColor = EasyUser.Skin.CommandBackColor
            Me.C1ContextMenu1_Block2.BackColor = EasyUser.Skin.CommandBackColor
            Me.C1ContextMenu_WorkCenter.BackColor = EasyUser.Skin.CommandBackColor

            Me.C1CommandHolder1.LookAndFeel = EasyUser.Skin.CommandLookAndFeel
        End If
    End Sub

    ''' <summary>
    ''' Layout geometry in pixels: the header is 115 wide and each block is 120 wide, so the first
    ''' block starts at x 115 and the next one at x 235.
    ''' </summary>
    Private Const WorkCenterWidth As Integer = 115
    Private Const RowHeight As Integer = 80
    Private Const BlockWidth As Integer = 120
    ''' <summary>
    ''' Rows added since the last LoadGraph; this sets the next row's Top, so the third center
    ''' (count 2) gets top 160.
    ''' </summary>
    Private m_WorkCenterCount As Integer = 0

    ''' <summary>
    ''' The last block added. AddBlock chains onto it, and AddWorkCenter clears it so that the next
    ''' block starts a new row.
    ''' </summary>
    Private ParentBlock As GraphBlock

    ''' <summary>
    ''' A 5-pixel red bar that shows the drop position during a drag; GetMoveToTarget sets it
    ''' visible only when the drop is allowed.
    ''' </summary>
    Private InsertFlag As Windows.Forms.Label

    Public Function AddWorkCenter(ByVal WorkCenterID As Integer, ByVal WorkCenterName As String) As WorkCenter
        Dim WorkCenter As New WorkCenter
        WorkCenter.BackColor = System.Drawing.Color.LightGray
        WorkCenter.Width = WorkCenterWidth
        WorkCenter.Height = RowHeight
        ' AutoScrollPosition is negative when the control is scrolled, so adding it turns the
        ' logical position into a client position; with count 2 and a 50-pixel scroll, Top = 160 -
        ' 50 = 110.
        WorkCenter.Left = Me.AutoScrollPosition.X
        WorkCenter.Top = m_WorkCenterCount * RowHeight + Me.AutoScrollPosition.Y
        WorkCenter.WorkCenterName = WorkCenterName
        WorkCenter.WorkCenterID = WorkCenterID
        ' StartTime is replaced by the first block's start in AddBlock. EndTime is the latest
        ' FEndTime stored for this center.
        WorkCenter.StartTime = Now
        WorkCenter.EndTime = Cnn.GetSingleValue("Select top 1 FEndTime from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " Order by FEndTime desc")
        AddHandler WorkCenter.MouseUp, AddressOf WorkCenter_MouseUp

        Me.Controls.Add(WorkCenter)
        m_WorkCenterCount += 1

        ' Clearing this makes the next AddBlock treat its block as this center's first block.
        ParentBlock = Nothing

        Return WorkCenter
    End Function

    ''' <summary>
    ''' Creates one block on WorkCenter's row and appends it after the block added before it, so
    ''' calls for a row must come in time order straight after that row's AddWorkCenter.
    ''' </summary>
    Public Sub AddBlock(ByVal WorkCenter As WorkCenter, ByVal StartTime As Date, ByVal EndTime As Date, ByVal ParentWorkCenterID As Integer, ByVal ParentStartTime As Date, ByVal Type As BlockTypeEnum, _
                        ByVal Hours As String, ByVal Text As String, ByVal ToolTipText As String, ByVal Comment As String)
        Dim Block As New GraphBlock
        Block.WorkCenterID = WorkCenter.WorkCenterID
        Block.StartTime = StartTime
        Block.EndTime = EndTime
        Block.ParentWorkCenterID = ParentWorkCenterID
        Block.ParentStartTime = ParentStartTime
        Block.BlockType = Type
        Block.Hours = Hours
        ' Two-line time range, e.g. a block from 08:00 to 12:00 on 03-05 shows "03-05 08:00～"
        ' above "03-05 12:00".
        Block.TimeDescript = Format(StartTime, "MM-dd HH:mm") & "～" & vbLf & Format(EndTime, "MM-dd HH:mm")

        Block.Width = BlockWidth
        Block.Height = RowHeight

        ' Work blocks show Text and carry ToolTipText on all four labels; other block types show
        ' Comment and get no tooltip.
        If Type = BlockTypeEnum.Work Then
            Block.lblMessage.Text = Text

            ToolTip1.SetToolTip(Block.lblBlockName, ToolTipText)
            ToolTip1.SetToolTip(Block.lblHours, ToolTipText)
            ToolTip1.SetToolTip(Block.lblMessage, ToolTipText)
            ToolTip1.SetToolTip(Block.lblTimeDescript, ToolTipText)
        Else
            Block.lblMessage.Text = Comment
        End If

        ' A chained block sits one BlockWidth to the right of its predecessor and is linked in
        ' both directions; a first block starts right of the header and sets the center's
        ' StartTime.
        If ParentBlock IsNot Nothing Then
            Block.Left = ParentBlock.Left + BlockWidth
            Block.m_ParentBlock = ParentBlock

            ParentBlock.m_NextBlock = Block
        Else
            Block.Left = WorkCenterWidth + Me.AutoScrollPosition.X
            WorkCenter.m_FirstBlock = Block
            WorkCenter.StartTime = StartTime
        End If

        Block.Top = WorkCenter.Top

        AddHandler Block.DoubleClick, AddressOf Block_DoubleClick
        AddHandler Block.MouseDown, AddressOf Block_MouseDown
        AddHandler Block.MouseMove, AddressOf Block_MouseMove
        AddHandler Block.MouseUp, AddressOf Block_MouseUp
        Me.Controls.Add(Block)

        ' Becomes the predecessor for the next AddBlock call.
        ParentBlock = Block
    End Sub

    Public Event OnLoadGraph(ByVal sender As Object, ByVal e As EventArgs)
    Public Sub LoadGraph()
        Me.SuspendLayout()

        ToolTip1.RemoveAll()
        ' Iterates over an array copy because disposing a child removes it from Controls; this
        ' also disposes the old InsertFlag.
        For Each c As Control In Me.Controls.Cast(Of Control)().ToArray()
            c.Dispose()
        Next
        Me.Controls.Clear()

        m_WorkCenterCount = 0

        ' Handlers rebuild the rows and blocks here, before InsertFlag is re-created.
        RaiseEvent OnLoadGraph(Me, New EventArgs())

        ' InsertFlag is added after every row and block, then raised with BringToFront whenever it
        ' is shown.
        InsertFlag = New Windows.Forms.Label
        InsertFlag.BackColor = System.Drawing.Color.Red
        InsertFlag.Width = 5
        InsertFlag.Height = RowHeight
        InsertFlag.Visible = False
        Me.Controls.Add(InsertFlag)

        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Untyped holder for the right-clicked or double-clicked control, a block or a work center;
    ''' its members are read late-bound.
    ''' </summary>
    Private ActiveBlock
    Private Sub WorkCenter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ActiveBlock = sender

            Me.C1ContextMenu_WorkCenter.ShowContextMenu(sender, e.Location)
        End If
    End Sub

    Private Sub Block_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Block_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ActiveBlock = sender
        ' Passes cmdEditBlock as sender so its Enabled check applies; ReadOnly disables it.
        cmdEditBlock_Click(cmdEditBlock, Nothing)
    End Sub

    ''' <summary>
    ''' Mouse position inside the block at press time. Because the block moves with the mouse, each
    ''' MouseMove offset from this point is the step still to apply.
    ''' </summary>
    Private StartX As Integer, StartY As Integer, _MouseDowned As Boolean

    ''' <summary>
    ''' Position before the drag, restored when the drop is rejected.
    ''' </summary>
    Private DragBlock_Top As Integer
    Private DragBlock_Left As Integer
    Private Sub Block_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If m_ReadOnly Then Return

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Only main blocks (ParentWorkCenterID 0) can be dragged; generated blocks ignore the
            ' press.
            If sender.ParentWorkCenterID > 0 Then Exit Sub

            sender.BringToFront()

            ' Raises the run of following blocks whose parent key equals this block's WorkCenterID
            ' and StartTime, i.e. those generated from it, so they are drawn above other controls
            ' while moving with it.
            Dim Block As GraphBlock = sender.NextBlock
            While Block IsNot Nothing
                If Not (Block.ParentWorkCenterID = sender.WorkCenterID And Block.ParentStartTime = sender.StartTime) Then
                    Exit While
                End If
                Block.BringToFront()

                Block = Block.NextBlock
            End While

            _MouseDowned = True
            StartX = e.X
            StartY = e.Y
            DragBlock_Top = sender.Top
            DragBlock_Left = sender.Left
        End If
    End Sub

    Private Sub Block_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left And _MouseDowned Then
            sender.Cursor = Cursors.SizeAll
            ' Example: pressed at (10,20) and now at (15,20), so the block moves 5 pixels right
            ' and the mouse is again at (10,20) relative to it.
            sender.Top = sender.Top + e.Y - StartY
            sender.Left = sender.Left + e.X - StartX

            Dim Block As GraphBlock = sender.NextBlock
            While Block IsNot Nothing
                If Not (Block.ParentWorkCenterID = sender.WorkCenterID And Block.ParentStartTime = sender.StartTime) Then
                    Exit While
                End If
                Block.Top = Block.Top + e.Y - StartY
                Block.Left = Block.Left + e.X - StartX

                Block = Block.NextBlock
            End While

            ' Refreshes InsertFlag on every move so the user sees the prospective drop point.
            GetMoveToTarget(sender)
        End If
    End Sub

    Private Sub Block_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Drag state is cleared for any button, so a later move without a new press does nothing.
        _MouseDowned = False
        sender.Cursor = Cursors.Default

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Me.m_ReadOnly Then Exit Sub

            If sender.ParentWorkCenterID > 0 Then Exit Sub

            ' Recomputes the target at the final position, since the last MouseMove may be stale.
            GetMoveToTarget(sender)

            If InsertFlag.Visible = True Then

                ' A visible flag means the drop is allowed. On success the chart reloads and
                ' returns immediately, because LoadGraph has disposed the dragged block.
                If MoveTask(sender.WorkCenterID, sender.StartTime, MoveToWorkCenterID, MoveToStartTime) Then
                    LoadGraph()
                    Exit Sub
                Else
                    InsertFlag.Visible = False
                End If
            End If

            ' Snaps back: a row's first block returns to its saved position, and any other block
            ' returns next to its predecessor.
            With sender
                If .ParentBlock Is Nothing Then
                    .Top = DragBlock_Top
                    .Left = DragBlock_Left
                Else
                    .Top = .ParentBlock.Top
                    .Left = .ParentBlock.Left + BlockWidth
                End If
            End With

            ' Realigns the generated blocks that were dragged along.
            Dim Block As GraphBlock = sender.NextBlock
            While Block IsNot Nothing
                If Not (Block.ParentWorkCenterID = sender.WorkCenterID And Block.ParentStartTime = sender.StartTime) Then
                    Exit While
                End If

                With Block
                    .Top = .ParentBlock.Top
                    .Left = .ParentBlock.Left + BlockWidth
                End With

                Block = Block.NextBlock
            End While
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            Me.ActiveBlock = sender

            ' Main blocks get the full menu. Generated blocks get only the overtime edit, and
            ' break blocks get no menu.
            If sender.ParentWorkCenterID = 0 Then
                Me.C1ContextMenu_Block.ShowContextMenu(sender, e.Location)
            Else
                If Me.ActiveBlock.BlockType <> BlockTypeEnum.Break Then
                    Me.C1ContextMenu1_Block2.ShowContextMenu(sender, e.Location)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Drop target found by GetMoveToTarget. A New Date start time with a visible flag means an
    ''' empty row; with a hidden flag it means no valid drop.
    ''' </summary>
    Private MoveToWorkCenterID As Integer
    Private MoveToStartTime As Date
    ''' <summary>
    ''' Picks the target row from the block's vertical position, then the insertion point from its
    ''' horizontal position in that row's chain. Generated blocks are never split from their source,
    ''' and the flag hides when the drop is not allowed.
    ''' </summary>
    Private Sub GetMoveToTarget(ByVal sender As Object)
        Dim Target As WorkCenter = Nothing
        Dim TopWorkCenter As WorkCenter = Nothing
        Dim BottomWorkCenter As WorkCenter = Nothing

        For Each ctl In Me.Controls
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

                ' A row qualifies when the block's bottom reaches three quarters down the header,
                ' and the last qualifying header in Controls order wins; for a header at top 80
                ' the threshold is 140, so a block at top 61 (bottom 141) qualifies.
                If sender.Top + sender.Height >= ctl.Top + ctl.Height / 2 + ctl.Height / 4 Then Target = ctl
            End If
        Next

        If Target Is Nothing Then
            ' No row qualified: a block above the top row targets the top row, otherwise the
            ' bottom row.
            If sender.Top < TopWorkCenter.Top Then Target = TopWorkCenter Else Target = BottomWorkCenter
        End If

        MoveToWorkCenterID = Target.WorkCenterID

        Dim Block As GraphBlock = Target.FirstBlock

        ' Empty row: the flag appears right of the header.
        If Block Is Nothing Then
            MoveToStartTime = New Date
            InsertFlag.Left = Target.Left + Target.Width
            InsertFlag.Top = Target.Top

            InsertFlag.BringToFront()
            InsertFlag.Visible = True

            Return
        End If

        ' Left of the row's first block: no drop onto itself or before a generated block;
        ' otherwise insert at the first block's start.
        If sender.Left < Block.Left Then
            If Block Is sender Then
                MoveToStartTime = New Date
                InsertFlag.Visible = False

                Return
            Else
                If Block.ParentWorkCenterID <> 0 Then
                    MoveToStartTime = New Date
                    InsertFlag.Visible = False

                    Return
                Else
                    MoveToStartTime = Block.StartTime
                    InsertFlag.Left = Target.Left + Target.Width
                    InsertFlag.Top = Target.Top

                    InsertFlag.BringToFront()
                    InsertFlag.Visible = True

                    Return
                End If
            End If
        End If

        ' Finds the block the dragged block would follow, skipping the dragged block itself: the
        ' one it lies right of with the next one still to its right, or the last block if none.
        Dim LastBlock As GraphBlock = Block
        Block = Nothing

        Do Until LastBlock Is Nothing
            If sender IsNot LastBlock AndAlso sender.Left > LastBlock.Left Then
                If LastBlock.NextBlock Is Nothing Then
                    Block = LastBlock
                    Exit Do
                ElseIf sender.Left < LastBlock.NextBlock.Left Then
                    Block = LastBlock
                    Exit Do
                End If
            End If
            LastBlock = LastBlock.NextBlock
        Loop

        If Block Is Nothing Then
            MoveToStartTime = New Date
            InsertFlag.Visible = False

            Return
        Else
            ' Dropping right after one of its own generated blocks is rejected.
            If Block.ParentWorkCenterID = sender.WorkCenterID AndAlso Block.ParentStartTime = sender.StartTime Then
                MoveToStartTime = New Date
                InsertFlag.Visible = False

                Return
            ElseIf Block.NextBlock IsNot Nothing Then
                ' Only allowed when the following block is a main block. In the same row and moved
                ' right of its origin, the drop uses that block's StartTime; otherwise it uses its
                ' EndTime.
                If Block.NextBlock.ParentWorkCenterID = 0 Then

                    If Block.WorkCenterID = sender.WorkCenterID And sender.Left >= DragBlock_Left Then
                        MoveToStartTime = Block.StartTime
                    Else
                        MoveToStartTime = Block.EndTime
                    End If
                Else
                    MoveToStartTime = New Date
                    InsertFlag.Visible = False

                    Return
                End If
            Else

                ' For the last shown block, reads the parent ID of the next stored record on the
                ' target center (0 when null) to decide whether it is generated.
                Dim NextParentWorkCenterID As Integer = Cnn.GetSingleValue("Select Top 1 IsNull(FParentWorkCenterID,0) from WorkCenter_MPS" & _
                                                         " Where FWorkCenterID=" & MoveToWorkCenterID & " And FStartTime>'" & Format(Block.StartTime, "yyyy-MM-dd HH:mm:ss") & "' Order by FStartTime")
                If NextParentWorkCenterID = 0 Then
                    If Block.WorkCenterID = sender.WorkCenterID Then
                        MoveToStartTime = Block.StartTime
                    Else
                        MoveToStartTime = Block.EndTime
                    End If
                Else
                    MoveToStartTime = New Date
                    InsertFlag.Visible = False

                    Return
                End If
            End If

            ' The flag is placed just right of the block it follows.
            InsertFlag.Left = Block.Left + Block.Width
            InsertFlag.Top = Block.Top

            InsertFlag.BringToFront()
            InsertFlag.Visible = True
        End If
    End Sub

    Private Sub cmdEditBlock_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) _
        Handles cmdEditBlock.Click
        If Not sender.Enabled Then Return

        ' Break blocks cannot be edited.
        If ActiveBlock.BlockType = BlockTypeEnum.Break Then Exit Sub

        If EditBlock(ActiveBlock.WorkCenterID, ActiveBlock.StartTime) Then
            LoadGraph()
        End If
    End Sub

    Private Sub cmdAddBlock_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) _
        Handles cmdAddBlock.Click

        If ModMPS.AddBlock(ActiveBlock.WorkCenterID) Then LoadGraph()
    End Sub

    Private Sub cmdDeleteBlock_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) _
        Handles cmdDeleteBlock.Click
        ' Asks for Yes confirmation before deleting.
        If MsgBox("确定删除选定信息段?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub

        ' Only main blocks can be deleted; generated or break blocks only show a warning.
        If ActiveBlock.ParentWorkCenterID = 0 Then
            If DeleteBlock(ActiveBlock.WorkCenterID, ActiveBlock.StartTime) Then LoadGraph()
        Else
            MsgBox("不能删除由主工作块自动生成的子工作块或下班时段!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub cmdInsertBlockAfter_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) _
        Handles cmdInsertBlockAfter.Click
        ' Insert After uses the active block's EndTime, and Insert Before uses its StartTime.
        If InsertBlock(ActiveBlock.WorkCenterID, ActiveBlock.EndTime) Then LoadGraph()
    End Sub

    Private Sub cmdInsertBlockBefore_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) _
        Handles cmdInsertBlockBefore.Click
        If InsertBlock(Me.ActiveBlock.WorkCenterID, Me.ActiveBlock.StartTime) Then LoadGraph()
    End Sub

    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged

        Me.C1ContextMenu_Block.BackColor = e.NewSkin.CommandBackColor
        Me.C1ContextMenu1_Block2.BackColor = e.NewSkin.CommandBackColor
        Me.C1ContextMenu_WorkCenter.BackColor = e.NewSkin.CommandBackColor

        Me.C1CommandHolder1.LookAndFeel = e.NewSkin.CommandLookAndFeel
    End Sub

    ''' <summary>
    ''' These status commands are not disabled by ReadOnly.
    ''' </summary>
    Private Sub cmdSetStart_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetStart.Click
        If SetStart(Me.ActiveBlock.WorkCenterID, Me.ActiveBlock.StartTime) Then
            LoadGraph()
        End If
    End Sub

    Private Sub cmdSetFinished_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetFinished.Click
        If SetFinished(Me.ActiveBlock.WorkCenterID, Me.ActiveBlock.StartTime) Then
            LoadGraph()
        End If
    End Sub

    Private Sub cmdSetUnStart_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetUnStart.Click
        If SetUnStart(Me.ActiveBlock.WorkCenterID, Me.ActiveBlock.StartTime) Then
            LoadGraph()
        End If
    End Sub

    Private Sub cmdSetUnFinished_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetUnFinished.Click
        If SetUnFinished(Me.ActiveBlock.WorkCenterID, Me.ActiveBlock.StartTime) Then
            LoadGraph()
        End If
    End Sub

    ''' <summary>
    ''' StartDate and EndDate are only stored here; no code in this class reads them.
    ''' </summary>
    Private m_StartDate As Date
    Public Property StartDate() As Date
        Get
            Return m_StartDate
        End Get
        Set(ByVal Value As Date)
            m_StartDate = Value
        End Set
    End Property

    Private m_EndDate As Date
    Public Property EndDate() As Date
        Get
            Return m_EndDate
        End Get
        Set(ByVal Value As Date)
            m_EndDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Blocks dragging in Block_MouseDown and Block_MouseUp, and disables the five editing
    ''' commands.
    ''' </summary>
    Private m_ReadOnly As Boolean
    <System.ComponentModel.DefaultValue(False)> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            m_ReadOnly = Value

            Me.cmdAddBlock.Enabled = Not Value
            Me.cmdInsertBlockAfter.Enabled = Not Value
            Me.cmdInsertBlockBefore.Enabled = Not Value
            Me.cmdEditBlock.Enabled = Not Value
            Me.cmdDeleteBlock.Enabled = Not Value
        End Set
    End Property


End Class
