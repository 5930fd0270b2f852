' Scenarios that FormDriver runs inside part.exe on its window thread ("call" lines): they use the
' windows as a user would (menus, buttons, the boards' mouse events and context menus).

Public Class Jobs
    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Private Shared Function All(ByVal root As Control) As IEnumerable(Of Control)
        Return root.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(All(c)))
    End Function
    Private Shared Function Named(ByVal root As Control, ByVal name As String) As Control
        Return root.Controls.Find(name, True)(0)
    End Function
    Private Shared Sub Menu(ByVal items As ToolStripItemCollection, ByVal text As String)
        For Each item As ToolStripMenuItem In items.OfType(Of ToolStripMenuItem)()
            If item.Text = text Then item.PerformClick() Else Menu(item.DropDownItems, text)
        Next
    End Sub
    ' The mouse as the window system reports it to a control.
    Private Shared Sub Mouse(ByVal c As Control, ByVal what As String, ByVal x As Integer, ByVal y As Integer, Optional ByVal button As MouseButtons = MouseButtons.Left)
        GetType(Control).GetMethod("On" & what, Hidden).Invoke(c, {New MouseEventArgs(button, 1, x, y, 0)})
    End Sub
    Private Shared Sub Drag(ByVal block As Control, ByVal dy As Integer)
        Mouse(block, "MouseDown", 5, 5) : Mouse(block, "MouseMove", 5, 5 + dy) : Mouse(block, "MouseUp", 5, 5 + dy)
    End Sub
    ' Chooses an item of the context menu that a board shows.
    Private Shared Sub ClickMenu(ByVal board As Control, ByVal text As String)
        For Each f As FieldInfo In board.GetType().GetFields(Hidden).Where(Function(x) x.FieldType Is GetType(C1ContextMenu))
            Dim strip As ContextMenuStrip = GetType(C1ContextMenu).GetField("m_Strip", Hidden).GetValue(f.GetValue(board))
            If strip IsNot Nothing AndAlso strip.Visible Then strip.Items.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text = text).PerformClick() : Return
        Next
    End Sub
    Private Shared Function Block(Of T As Control)(ByVal board As Control, ByVal wc As Integer, ByVal start As Date) As T
        Return All(board).OfType(Of T)().First(Function(b) CObj(b).WorkCenterID = wc AndAlso CObj(b).StartTime = start)
    End Function

    ' B1: 自动排产, then the Gantt board's blocks.
    Public Shared Function AutoMPS(ByVal form As Form) As String
        Menu(form.MainMenuStrip.Items, "自动排产")
        Return All(form).OfType(Of GanttBlock)().Count() & " blocks"
    End Function

    ' B2: 甘特图 for SO001: its rows and block widths, then again zoomed in from the ruler's menu.
    Public Shared Function OrderGantt(ByVal form As Form) As String
        Menu(form.MainMenuStrip.Items, "甘特图")
        Dim f As Form = Application.OpenForms.Cast(Of Form)().First(Function(x) x.Name = "frmGantt")
        CType(Named(f, "cmbSaleOrder"), Easy.Win.Input.InputBase).Value(True) = 1
        Dim chart As GanttChart = Named(f, "GanttChart1")
        Dim shown As Func(Of String) = Function() String.Join(",", All(chart).OfType(Of Label)().Where(Function(l) l.Tag IsNot Nothing Or l.BackColor = Color.Blue).Select(Function(l) If(l.Tag, l.Width)))
        Dim result As String = shown()
        Mouse(Named(chart, "GanttRuler1"), "MouseUp", 5, 5, MouseButtons.Right)
        ClickMenu(chart, "按时查看-大")
        result &= " | " & shown()
        f.Close()
        Return result
    End Function
    ' B2: the same in the day view: each block as "row:left+width" from the row headers, and whether the labels of
    ' the view before are disposed.
    Public Shared Function OrderGanttDays(ByVal form As Form) As String
        Menu(form.MainMenuStrip.Items, "甘特图")
        Dim f As Form = Application.OpenForms.Cast(Of Form)().First(Function(x) x.Name = "frmGantt")
        CType(Named(f, "cmbSaleOrder"), Easy.Win.Input.InputBase).Value(True) = 1
        Dim chart As GanttChart = Named(f, "GanttChart1")
        Dim before As Label = All(chart).OfType(Of Label)().First(Function(l) l.Tag IsNot Nothing)
        Mouse(Named(chart, "GanttRuler1"), "MouseUp", 5, 5, MouseButtons.Right)
        ClickMenu(chart, "按日查看(&D)")
        Dim result As String = String.Join(" ", All(chart).OfType(Of Label)().Where(Function(l) l.BackColor = Color.Blue).Select(Function(l) l.Top \ chart.RowHeight + 1 & ":" & l.Left - chart.RowHeaderWidth & "+" & l.Width))
        f.Close()
        Return result & " | " & before.IsDisposed
    End Function

    ' B3: 添加 on the grid board; frmMPSEdit is answered by FillTask.
    Public Shared Function GridAdd(ByVal form As Form) As String
        CType(Named(form, "tabMPS"), TabControl).SelectedIndex = 2
        CType(Named(form, "btnAdd"), Button).PerformClick()
        Return Rows(1)
    End Function
    Public Shared Function FillTask(ByVal form As Form) As String
        For Each name As String In {"cmbWorkCenter", "cmbPlan", "cmbOrder", "cmbMateriel", "cmbWP"}
            CType(Named(form, name), Easy.Win.Input.InputBase).Value(True) = 1
        Next
        Dim result As String = CType(Named(form, "txtNumber"), Easy.Win.Input.InputBase).Value & " pieces, " & CType(Named(form, "txtHours"), Easy.Win.Input.InputBase).Value & " h"
        CType(Named(form, "btnOK"), Button).PerformClick()
        Return result
    End Function

    ' B4: 生产管理; its window is answered by Tasks.
    Public Shared Function ProduceMgr(ByVal form As Form) As String
        Menu(form.MainMenuStrip.Items, "生产管理")
        Return ""
    End Function
    ' B4: the day's tasks: start and finish the first on time, undo both, with each refusal on the way.
    Public Shared Function Tasks(ByVal form As Form) As String
        Dim grid As Easy.Win.EasyGrid = Named(form, "Grid")
        Dim tool As Action(Of Integer, String) = Sub(row, text)
                                                     grid.Row = row
                                                     All(form).OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Text = text).PerformClick()
                                                 End Sub
        Dim state As Func(Of String) = Function() grid(Nothing, "FStart") & "," & grid(Nothing, "FFinished") & "," & grid(Nothing, "FFactHours")
        tool(0, "工件完工") : tool(0, "工件开工") : tool(0, "工件完工")
        Dim result As String = grid.Rows.Count & " tasks: " & state()
        tool(0, "撤销开工") : tool(0, "撤销完工") : tool(1, "撤销开工") : tool(0, "撤销完工") : tool(0, "撤销开工")
        Return result & " | " & state()
    End Function

    ' B5: dragging blocks of centre 1 onto centre 3 after its block (one refused), then 插入块到前面 on centre 3.
    Public Shared Function GanttMoves(ByVal form As Form) As String
        Dim gantt As GanttMPS = All(form).OfType(Of GanttMPS)().First()
        Dim centres As List(Of WorkCenter) = All(gantt).OfType(Of WorkCenter)().ToList()
        Dim dy As Integer = centres.First(Function(r) r.WorkCenterID = 3).Top - centres.First(Function(r) r.WorkCenterID = 1).Top
        Dim first As GanttBlock = Block(Of GanttBlock)(gantt, 1, At(8))
        Drag(first, dy)
        Drag(Block(Of GanttBlock)(gantt, 1, At(9)), dy)
        Dim result As String = Rows(1) & " / " & Rows(3) & " / " & first.IsDisposed
        Mouse(Block(Of GanttBlock)(gantt, 3, At(7)), "MouseUp", 5, 5, MouseButtons.Right)
        ClickMenu(gantt, "插入块到前面")
        ' A narrower window scrolled right, then 刷新显示: the row headers stay where the rows begin.
        form.Width = 600 : gantt.AutoScrollPosition = New Point(200, 0)
        Mouse(Named(gantt, "GanttRuler1"), "MouseUp", 5, 5, MouseButtons.Right)
        ClickMenu(gantt, "刷新显示(&R)")
        Return result & " / " & All(gantt).OfType(Of WorkCenter)().First().Left & " at " & gantt.AutoScrollPosition.X
    End Function
    Public Shared Function Repair(ByVal form As Form) As String
        CType(Named(form, "rdoType"), Easy.Win.Input.InputBase).Value(True) = 1
        CType(Named(form, "txtHours"), Easy.Win.Input.InputBase).Value(True) = 0.5
        CType(Named(form, "btnOK"), Button).PerformClick()
        Return ""
    End Function
    ' B5: 插入块到前面 on the block that follows a break, answered by EarlyHoliday; then 插入块到后面 on the
    ' first segment of centre 3's split block, answered by HourOff.
    Public Shared Function InsertAfterBreak(ByVal form As Form) As String
        Dim gantt As GanttMPS = All(form).OfType(Of GanttMPS)().First()
        Mouse(Block(Of GanttBlock)(gantt, 1, At(13)), "MouseUp", 5, 5, MouseButtons.Right)
        ClickMenu(gantt, "插入块到前面")
        Mouse(Block(Of GanttBlock)(gantt, 3, At(11)), "MouseUp", 5, 5, MouseButtons.Right)
        ClickMenu(gantt, "插入块到后面")
        Return ""
    End Function
    ' A holiday from 11 to 12, before the start of the break (12-13) that it follows; given up when refused.
    Public Shared Function EarlyHoliday(ByVal form As Form) As String
        CType(Named(form, "rdoType"), Easy.Win.Input.InputBase).Value(True) = 4
        CType(Named(form, "C1DateEdit1"), C1.Win.C1Input.C1DateEdit).Value = At(11)
        CType(Named(form, "C1DateEdit2"), C1.Win.C1Input.C1DateEdit).Value = At(12)
        CType(Named(form, "btnOK"), Button).PerformClick()
        If form.DialogResult = DialogResult.None Then CType(Named(form, "btnCancel"), Button).PerformClick()
        Return ""
    End Function
    ' 放假 for 1 h from where the form starts it; given up when refused.
    Public Shared Function HourOff(ByVal form As Form) As String
        CType(Named(form, "rdoType"), Easy.Win.Input.InputBase).Value(True) = 4
        CType(Named(form, "txtHours"), Easy.Win.Input.InputBase).Value(True) = 1
        CType(Named(form, "btnOK"), Button).PerformClick()
        If form.DialogResult = DialogResult.None Then CType(Named(form, "btnCancel"), Button).PerformClick()
        Return ""
    End Function

    ' B6: on the graph board, edit the first block's hours, give a segment overtime twice, delete the second block.
    Public Shared Function GraphEdits(ByVal form As Form) As String
        Dim graph As GraphMPS = All(form).OfType(Of GraphMPS)().First()
        Dim edited As GraphBlock = Block(Of GraphBlock)(graph, 1, At(8))
        GetType(Control).GetMethod("OnDoubleClick", Hidden).Invoke(edited, {EventArgs.Empty})
        Dim result As String = Rows(1) & " / " & edited.IsDisposed
        GetType(Control).GetMethod("OnDoubleClick", Hidden).Invoke(Block(Of GraphBlock)(graph, 1, At(13)), {EventArgs.Empty})
        result &= " / " & Rows(1)
        GetType(Control).GetMethod("OnDoubleClick", Hidden).Invoke(Block(Of GraphBlock)(graph, 1, At(12.5)), {EventArgs.Empty})
        result &= " / " & Rows(1)
        Mouse(Block(Of GraphBlock)(graph, 1, At(11)), "MouseUp", 5, 5, MouseButtons.Right)
        ClickMenu(graph, "删除块")
        Return result
    End Function
    Public Shared Function MoreHours(ByVal form As Form) As String
        CType(Named(form, "txtHours"), Easy.Win.Input.InputBase).Value(True) = 3
        CType(Named(form, "btnOK"), Button).PerformClick()
        Return ""
    End Function
    Public Shared Function Overtime(ByVal form As Form) As String
        CType(Named(form, "dtNewOnWorkTime"), C1.Win.C1Input.C1DateEdit).Value = At(12.5)
        CType(Named(form, "btnOK"), Button).PerformClick()
        Return ""
    End Function
    ' The last segment put later, so that it runs past the end of the shift.
    Public Shared Function LaterOvertime(ByVal form As Form) As String
        CType(Named(form, "dtNewOnWorkTime"), C1.Win.C1Input.C1DateEdit).Value = At(15)
        CType(Named(form, "btnOK"), Button).PerformClick()
        Return ""
    End Function

    ' B7: on the grid board for centre 1: 下移, a row dragged onto the first, 上移 past a started block.
    Public Shared Function GridMoves(ByVal form As Form) As String
        CType(Named(form, "tabMPS"), TabControl).SelectedIndex = 2
        CType(Named(form, "cmbWorkCenter"), ComboBox).SelectedIndex = 1
        Dim grid As Easy.Win.EasyGrid = Named(form, "Grid")
        grid.Row = 0 : CType(Named(form, "btnMoveDown"), Button).PerformClick()
        Dim result As String = Rows(1)
        Dim view As DataGridView = grid.Controls(0)
        Dim from As Rectangle = view.GetRowDisplayRectangle(2, False), onto As Rectangle = view.GetRowDisplayRectangle(0, False)
        Mouse(view, "MouseDown", from.X + 40, from.Y + 5) : Mouse(view, "MouseUp", onto.X + 40, onto.Y + 5)
        result &= " / " & Rows(1)
        ModMPS.Cnn.Execute("Update WorkCenter_MPS set FStart=1 Where FStartTime=@p0", At(10))
        grid.Row = 1 : CType(Named(form, "btnMoveUp"), Button).PerformClick()
        Return result
    End Function

    ' Read-only boards: what a user without the scheduling right may do.
    Public Shared Function ReadOnlyBoards(ByVal form As Form) As String
        Dim gantt As GanttMPS = All(form).OfType(Of GanttMPS)().First()
        Dim centres As List(Of WorkCenter) = All(gantt).OfType(Of WorkCenter)().ToList()
        Drag(Block(Of GanttBlock)(gantt, 1, At(9)), centres.First(Function(r) r.WorkCenterID = 3).Top - centres.First(Function(r) r.WorkCenterID = 1).Top)
        Mouse(Block(Of GanttBlock)(gantt, 1, At(9)), "MouseUp", 5, 5, MouseButtons.Right)
        Dim strip As ContextMenuStrip = GetType(C1ContextMenu).GetField("m_Strip", Hidden).GetValue(gantt.GetType().GetField("_C1ContextMenu1_Block", Hidden).GetValue(gantt))
        Return String.Join(",", strip.Items.OfType(Of ToolStripMenuItem)().Where(Function(i) i.Enabled).Select(Function(i) i.Text)) & " | " & Named(form, "btnAdd").Enabled
    End Function
End Class
