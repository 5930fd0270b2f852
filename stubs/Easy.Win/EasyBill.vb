' Stand-in for the vendor framework's bill component Easy.Win.EasyBill: the bill window (a DataWindow
' with its grids), its events (grid edits, row deletes, new bill, commands, un-approval, help,
' about), grid building, custom selections and the bill combo box.
' Connection, user and EventHandler are process-wide (Shared): a bill opened from the library raises
' its events into the main program's handlers.
Namespace Easy.Win.EasyBill

    Public Enum FormShowConstants
        EasyDialog = 1
    End Enum

    Public Enum OperateModeEnum
        View = 0
    End Enum

    Public Class EventHandler
        Public Event BaseItemValueChanged(ByVal sender As Object, ByVal e As BaseItemValueChangedEventArgs)
        Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event GridItemChanged(ByVal sender As Object, ByVal e As GridItemChangedEventArgs)
        Public Event GridAfterDeleteRow(ByVal sender As Object, ByVal e As GridAfterDeleteRowEventArgs)
        Public Event GridBeforeDeleteRow(ByVal sender As Object, ByVal e As GridBeforeDeleteRowEventArgs)
        Public Event BeginAddNew(ByVal sender As Object, ByVal e As BeginAddNewEventArgs)
        Public Event CommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event BeforeUnCheck1(ByVal sender As Object, ByVal e As BeforeUnCheckEventArgs)

        Friend Function RaiseHelpOrAbout(ByVal sender As Object, ByVal about As Boolean) As Boolean
            Dim e As New CommandClickEventArgs(TryCast(sender, EasyWindow))
            If about Then RaiseEvent OnAboutClick(sender, e) Else RaiseEvent OnHelpClick(sender, e)
            Return Not e.UnDoDefault
        End Function
        Friend Sub RaiseBaseItemValueChanged(ByVal sender As Object, ByVal e As BaseItemValueChangedEventArgs)
            RaiseEvent BaseItemValueChanged(sender, e)
        End Sub
        Friend Sub RaiseGridItemChanged(ByVal sender As Object, ByVal e As GridItemChangedEventArgs)
            RaiseEvent GridItemChanged(sender, e)
        End Sub
        Friend Sub RaiseGridAfterDeleteRow(ByVal sender As Object, ByVal e As GridAfterDeleteRowEventArgs)
            RaiseEvent GridAfterDeleteRow(sender, e)
        End Sub
        Friend Sub RaiseGridBeforeDeleteRow(ByVal sender As Object, ByVal e As GridBeforeDeleteRowEventArgs)
            RaiseEvent GridBeforeDeleteRow(sender, e)
        End Sub
        Friend Sub RaiseBeginAddNew(ByVal sender As Object, ByVal e As BeginAddNewEventArgs)
            RaiseEvent BeginAddNew(sender, e)
        End Sub
        Friend Sub RaiseCommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent CommandClick(sender, e)
        End Sub
        Friend Sub RaiseBeforeUnCheck(ByVal sender As Object, ByVal e As BeforeUnCheckEventArgs)
            RaiseEvent BeforeUnCheck1(sender, e)
        End Sub

        ''' <summary>The common part of the bill events: the bill's template and window.</summary>
        Public MustInherit Class BillEventArgs
            Inherits System.EventArgs
            Private ReadOnly m_Window As DataWindow
            Friend Sub New(ByVal window As DataWindow)
                m_Window = window
            End Sub
            Public ReadOnly Property TemplateID() As String
                Get
                    Return If(m_Window Is Nothing, "", m_Window.TemplateID)
                End Get
            End Property
            Public ReadOnly Property DataWindow() As Object
                Get
                    Return m_Window
                End Get
            End Property
        End Class

        Public Class CommandClickEventArgs
            Inherits BillEventArgs
            Private ReadOnly m_Command As String
            Friend Sub New(ByVal window As EasyWindow, Optional ByVal commandName As String = "")
                MyBase.New(If(window Is Nothing, Nothing, TryCast(window.Tag, DataWindow)))
                m_Command = commandName
            End Sub
            Public ReadOnly Property CommandName() As String
                Get
                    Return m_Command
                End Get
            End Property
            Public Property UnDoDefault As Boolean
        End Class

        Public Class BaseItemValueChangedEventArgs
            Inherits BillEventArgs
            Private ReadOnly m_Name As String, m_New As Object
            Friend Sub New(ByVal window As DataWindow, ByVal name As String, ByVal newValue As Object)
                MyBase.New(window)
                m_Name = name : m_New = newValue
            End Sub
            Public ReadOnly Property Name() As String
                Get
                    Return m_Name
                End Get
            End Property
            Public ReadOnly Property NewValue() As Object
                Get
                    Return m_New
                End Get
            End Property
        End Class

        ''' <summary>The common part of the grid events: the grid and its name.</summary>
        Public MustInherit Class GridEventArgs
            Inherits BillEventArgs
            Private ReadOnly m_Grid As EasyGrid
            Friend Sub New(ByVal window As DataWindow, ByVal grid As EasyGrid)
                MyBase.New(window)
                m_Grid = grid
            End Sub
            Public ReadOnly Property Grid() As EasyGrid
                Get
                    Return m_Grid
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return m_Grid.Name
                End Get
            End Property
        End Class

        Public Class GridItemChangedEventArgs
            Inherits GridEventArgs
            Private ReadOnly m_Row As Integer, m_Col As Integer, m_Old As Object, m_New As Object
            Friend Sub New(ByVal window As DataWindow, ByVal grid As EasyGrid, ByVal row As Integer, ByVal col As Integer, ByVal oldValue As Object, ByVal newValue As Object)
                MyBase.New(window, grid)
                m_Row = row : m_Col = col : m_Old = oldValue : m_New = newValue
            End Sub
            Public ReadOnly Property Row() As Integer
                Get
                    Return m_Row
                End Get
            End Property
            Public ReadOnly Property Col() As Integer
                Get
                    Return m_Col
                End Get
            End Property
            Public ReadOnly Property OldValue() As Object
                Get
                    Return m_Old
                End Get
            End Property
            Public ReadOnly Property NewValue() As Object
                Get
                    Return m_New
                End Get
            End Property
        End Class

        Public Class GridAfterDeleteRowEventArgs
            Inherits GridEventArgs
            Friend Sub New(ByVal window As DataWindow, ByVal grid As EasyGrid)
                MyBase.New(window, grid)
            End Sub
        End Class

        Public Class GridBeforeDeleteRowEventArgs
            Inherits GridEventArgs
            Private ReadOnly m_Row As Integer
            Friend Sub New(ByVal window As DataWindow, ByVal grid As EasyGrid, ByVal row As Integer)
                MyBase.New(window, grid)
                m_Row = row
            End Sub
            Public ReadOnly Property Row() As Integer
                Get
                    Return m_Row
                End Get
            End Property
            Public Property Cancel As Boolean
        End Class

        Public Class BeginAddNewEventArgs
            Inherits BillEventArgs
            Friend Sub New(ByVal window As DataWindow)
                MyBase.New(window)
            End Sub
        End Class

        Public Class BeforeUnCheckEventArgs
            Inherits BillEventArgs
            Private ReadOnly m_BillID As Integer
            Friend Sub New(ByVal window As DataWindow, ByVal billID As Integer)
                MyBase.New(window)
                m_BillID = billID
            End Sub
            Public ReadOnly Property BillID() As Integer
                Get
                    Return m_BillID
                End Get
            End Property
            Public Property Cancel As Boolean
        End Class
    End Class

    ''' <summary>The contents of an open bill: its template, header values and grids by name.</summary>
    Public Class DataWindow
        Private ReadOnly m_TemplateID As String
        Friend ReadOnly Grids As New List(Of EasyGrid)
        Friend ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Friend Sub New(ByVal templateID As String)
            m_TemplateID = templateID
        End Sub
        Friend ReadOnly Property TemplateID() As String
            Get
                Return m_TemplateID
            End Get
        End Property
        ''' <summary>A grid of the bill by name; without a name the first (main) grid.</summary>
        Public ReadOnly Property Grid(Optional ByVal gridName As String = "") As EasyGrid
            Get
                For Each g As EasyGrid In Grids
                    If gridName = "" OrElse String.Equals(g.Name, gridName, StringComparison.OrdinalIgnoreCase) Then Return g
                Next
                Return Nothing
            End Get
        End Property
        ''' <summary>A header field's value; Nothing when the bill has none.</summary>
        Public ReadOnly Property BaseItemValue(ByVal fieldName As String) As Object
            Get
                Dim v As Object = Nothing
                Values.TryGetValue(fieldName, v)
                Return v
            End Get
        End Property
    End Class

    Public Class EasyBill
        Inherits EasyComponent
        Private Shared ReadOnly s_Events As New EventHandler
        Public ReadOnly Property EventHandler() As EventHandler
            Get
                Return s_Events
            End Get
        End Property

        ''' <summary>Opens the bill window of a template: billID 0 starts a new bill; a bill id opens that bill read-only (View).</summary>
        Public Sub ShowBill(ByVal billType As Object, ByVal show As FormShowConstants, ByVal mode As OperateModeEnum, ByVal billID As Integer, ByVal a As Object, ByVal b As Object, ByVal c As Object)
            Dim templateID As String = CStr(billType)
            If Connection.GetSingleValue("Select FName from Sys_BillTemplate Where FTemplateID=@p0", templateID) Is Nothing Then
                MsgBox("没有定义单据模板：" & templateID, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            Dim fm As New BillWindow(templateID, Connection, s_Events, billID)
            If show = FormShowConstants.EasyDialog Then
                fm.ShowDialog()
                fm.Dispose()
            Else
                fm.Show()
            End If
        End Sub

        ''' <summary>Prepares a grid for a grid query (key); the query definitions come with the schema's grid queries.</summary>
        Public Sub ContructGrid(ByVal key As String, ByVal grid As EasyGrid, ByVal queryType As EasyWhere.QueryTypeEnum, ByVal n As Integer)
            grid.Connection = Connection
            ' Sys_GridQuery: the query's SQL becomes the grid's SourceString, its columns the grid's (no rows yet).
            Dim sql As Object = Connection.GetSingleValue("Select FSQL from Sys_GridQuery Where FName=@p0", key)
            If sql Is Nothing Then Throw New ArgumentException("没有定义表格查询：" & key)
            grid.SourceString = CStr(sql)
            grid.Bind(Connection.GetDataTable("Select * from (" & Replace(CStr(sql), "@", "") & ") Where 1=0"))
        End Sub

        ''' <summary>A custom selection (Sys_CustomSelection, key): its rows for the user to tick; the ticked rows, or Nothing on cancel or none.</summary>
        Public Function SelCustomData(ByVal key As String, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing, Optional ByVal p4 As Object = Nothing, Optional ByVal p5 As Object = Nothing, Optional ByVal p6 As Boolean = False, Optional ByVal p7 As Boolean = False) As DataTable
            Dim def As DataTable = Connection.GetDataTable("Select FCaption,FSQL from Sys_CustomSelection Where FKey=@p0", key)
            If def.Rows.Count = 0 Then
                MsgBox("没有定义自定义选择：" & key, MsgBoxStyle.Exclamation, "提示")
                Return Nothing
            End If
            Using fm As New SelectWindow(CStr(def.Rows(0)("FCaption")), Connection.GetDataTable(CStr(def.Rows(0)("FSQL")), New Object() {}))
                If fm.ShowDialog() <> DialogResult.OK Then Return Nothing
                Return fm.Picked
            End Using
        End Function

        ''' <summary>Adds one grid row per row of data (a blank last row is filled first), setting the cells of the same
        ''' name in the grid's column order; in a bill window each set raises GridItemChanged.</summary>
        Public Sub FillGrid(ByVal grid As EasyGrid, ByVal data As DataTable)
            Dim t As DataTable = grid.Table
            If t.Columns.Count = 0 Then grid.Bind(data.Clone()) : t = grid.Table
            For Each src As DataRow In data.Rows
                Dim i As Integer = t.Rows.Count - 1
                If i < 0 OrElse Not BillWindow.IsBlank(t.Rows(i)) Then i = grid.Rows.Insert()
                For Each col As DataColumn In t.Columns
                    If data.Columns.Contains(col.ColumnName) Then grid.Cells(i, col.ColumnName, , True) = src(col.ColumnName)
                Next
            Next
        End Sub
        Public Sub FillGrid(ByVal dataWindow As Object, ByVal grid As EasyGrid, ByVal data As DataTable)
            FillGrid(grid, data)
        End Sub
    End Class

    ''' <summary>A labelled drop-down of the bills of a template (TemplateID): value FBillID, text FBillNo.</summary>
    Public Class BillDataComboBox
        Inherits EasyBase.BasicDataComboBox
        Private m_TemplateID As String = ""
        Public Sub New()
            KeyField = "FBillID"
            Format = "FBillNo"
        End Sub
        Public Property Connection() As EasyDBConnection
            Get
                Return OwnConnection
            End Get
            Set(ByVal value As EasyDBConnection)
                OwnConnection = value
            End Set
        End Property
        Public Property TemplateID() As String
            Get
                Return m_TemplateID
            End Get
            Set(ByVal value As String)
                m_TemplateID = If(value, "")
                TableName = "Bill_" & m_TemplateID & "_Base"
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The framework's bill window for a template (Sys_BillTemplate, Sys_BillGrid, Sys_BillField, Sys_BillCommand): the
    ''' header fields over the grids, with the commands new, save, delete, approve (FCheck1), un-approve, the template's
    ''' own commands, add/delete row and the list of saved bills. An approved bill, or one opened by id (View), is
    ''' read-only. The bill events go to EasyBill's EventHandler at the moments they happen.
    ''' </summary>
    Friend Class BillWindow
        Inherits EasyWindow
        Private ReadOnly m_Cnn As EasyDBConnection, m_Events As EventHandler, m_Data As DataWindow
        Private ReadOnly m_Name As String, m_Base As String, m_ViewID As Integer
        Private ReadOnly m_Fields As DataTable, m_Types As DataTable
        Private ReadOnly m_Editors As New Dictionary(Of String, Control)
        Private ReadOnly m_Bills As New ToolStripComboBox With {.Name = "cboBills", .DropDownStyle = ComboBoxStyle.DropDownList, .AutoSize = False, .Width = 140}
        Private m_BillID As Integer, m_Checked As Boolean, m_Grid As EasyGrid, m_Old As Object, m_Loading As Boolean
        ' A grid field with a lookup shows its text, and is chosen from a drop-down laid over the cell (m_Pick).
        Private ReadOnly m_Lookups As New Dictionary(Of String, DataTable)
        Private ReadOnly m_Pick As New ComboBox With {.Name = "cboLookup", .DropDownStyle = ComboBoxStyle.DropDownList, .Visible = False}
        Private m_PickGrid As EasyGrid, m_PickRow As Integer, m_PickField As String

        Friend Sub New(ByVal templateID As String, ByVal cnn As EasyDBConnection, ByVal events As EventHandler, ByVal viewID As Integer)
            MyBase.New("", AddressOf events.RaiseHelpOrAbout)
            m_Cnn = cnn : m_Events = events : m_ViewID = viewID
            m_Data = New DataWindow(templateID) : Tag = m_Data
            Dim t As DataRow = cnn.GetDataTable("Select FName,FBaseTable from Sys_BillTemplate Where FTemplateID=@p0", templateID).Rows(0)
            m_Name = CStr(t("FName")) : m_Base = CStr(t("FBaseTable"))
            m_Fields = cnn.GetDataTable("Select FTable,FField,FCaption,FLookup,FReadOnly from Sys_BillField Where FTemplateID=@p0 Order by FOrder", templateID)
            Size = New Size(900, 620) : Tools.Name = "Tools"

            Dim header As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .Padding = New Padding(4)}
            m_Types = cnn.GetDataTable("Select " & FieldList(m_Base) & " from " & m_Base & " Where 1=0", New Object() {})
            For Each f As DataRow In m_Fields.Select("FTable='" & m_Base & "'")
                header.Controls.Add(New Label With {.Text = CStr(f("FCaption")), .AutoSize = True, .Margin = New Padding(8, 7, 0, 0)})
                Dim ed As Control = NewEditor(CStr(f("FField")), CStr(f("FLookup")))
                header.Controls.Add(ed) : m_Editors(ed.Name) = ed
            Next

            Dim grids As DataTable = cnn.GetDataTable("Select FTable,FCaption from Sys_BillGrid Where FTemplateID=@p0 Order by FOrder", templateID)
            Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 1, .RowCount = grids.Rows.Count}
            Controls.Remove(Grid)
            For Each gr As DataRow In grids.Rows
                Dim g As EasyGrid = If(m_Data.Grids.Count = 0, Grid, New EasyGrid)
                g.Name = CStr(gr("FTable")) : g.Dock = DockStyle.Fill
                g.Bind(cnn.GetDataTable("Select " & FieldList(g.Name) & " from " & g.Name & " Where 1=0", New Object() {}))
                g.View.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                AddHandler g.CellSet, AddressOf Grid_CellSet
                AddHandler g.View.CellBeginEdit, Sub(s, e) BeginCellEdit(g, e)
                ' A click on a lookup field opens its drop-down.
                AddHandler g.View.CellClick, Sub(s, e)
                                                 If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso m_Lookups.ContainsKey(LookupKey(g, e.ColumnIndex)) Then g.View.BeginEdit(True)
                                             End Sub
                AddHandler g.View.CellFormatting, Sub(s, e) FormatCell(g, e)
                AddHandler g.View.CellEndEdit, Sub(s, e) CellEdited(g, e.RowIndex, g.View.Columns(e.ColumnIndex).DataPropertyName)
                AddHandler g.View.Enter, Sub() m_Grid = g
                AddHandler g.View.DataError, Sub(s, e) e.ThrowException = False
                m_Data.Grids.Add(g)
                Dim box As New GroupBox With {.Text = CStr(gr("FCaption")), .Dock = DockStyle.Fill}
                box.Controls.Add(g)
                layout.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0F / grids.Rows.Count))
                layout.Controls.Add(box)
            Next
            m_Grid = m_Data.Grids(0)
            Controls.Add(m_Pick)
            AddHandler m_Pick.SelectedIndexChanged, AddressOf Pick_Changed
            AddHandler m_Pick.Leave, AddressOf HidePick

            Dim at As Integer = 0
            Dim add = Sub(name As String, text As String, action As Action)
                          Tools.Items.Insert(at, New ToolStripButton(text, Nothing, Sub() action()) With {.Name = name}) : at += 1
                      End Sub
            add("cmdNew", "新增", AddressOf NewBill)
            add("cmdSave", "保存", Sub() Save())
            add("cmdDelete", "删除", AddressOf DeleteBill)
            add("cmdCheck", "审核", Sub() SetCheck(True))
            add("cmdUnCheck", "反审核", Sub() SetCheck(False))
            For Each c As DataRow In cnn.GetDataTable("Select FCommand,FCaption from Sys_BillCommand Where FTemplateID=@p0 Order by FOrder", templateID).Rows
                Dim name As String = CStr(c("FCommand"))
                add(name, CStr(c("FCaption")), Sub()
                                                    CommitEdits()
                                                    m_Events.RaiseCommandClick(Me, New EventHandler.CommandClickEventArgs(Me, name))
                                                End Sub)
            Next
            add("cmdAddRow", "增行", Sub()
                                       CommitEdits()
                                       m_Grid.Row = m_Grid.Rows.Insert()
                                   End Sub)
            add("cmdDeleteRow", "删行", AddressOf DeleteRow)
            Tools.Items.Insert(at, New ToolStripLabel("单据：")) : Tools.Items.Insert(at + 1, m_Bills)
            AddHandler m_Bills.SelectedIndexChanged, Sub()
                                                          If Not m_Loading AndAlso m_Bills.SelectedItem IsNot Nothing Then LoadBill(CType(m_Bills.SelectedItem, BillItem).ID)
                                                      End Sub

            Controls.Add(header) : header.BringToFront()
            Controls.Add(layout) : layout.BringToFront()
            If EasyUser.EasyUser.CurrentSkin IsNot Nothing Then EasyUser.EasyUser.ApplySkin(Me, EasyUser.EasyUser.CurrentSkin)
        End Sub

        Private Class BillItem
            Public ID As Integer, No As String
            Public Overrides Function ToString() As String
                Return No
            End Function
        End Class

        Private Function FieldList(ByVal table As String) As String
            Return String.Join(",", m_Fields.Select("FTable='" & table & "'").Select(Function(f) CStr(f("FField"))))
        End Function

        ''' <summary>A row whose cells are all empty or 0 (a new bill's row, or one the user added and left).</summary>
        Friend Shared Function IsBlank(ByVal r As DataRow) As Boolean
            Return r.Table.Columns.Cast(Of DataColumn)().All(Function(c) IsDBNull(r(c)) OrElse r(c).ToString() = "" OrElse (TypeOf r(c) IsNot Date AndAlso IsNumeric(r(c)) AndAlso CDbl(r(c)) = 0))
        End Function

        ' ---- header ----
        Private Function NewEditor(ByVal name As String, ByVal lookup As String) As Control
            Dim ed As Control
            If lookup <> "" Then
                Dim list As DataTable = m_Cnn.GetDataTable(lookup, New Object() {})
                list.Rows.InsertAt(list.NewRow(), 0)
                Dim cb As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 150}
                cb.DisplayMember = list.Columns(1).ColumnName : cb.ValueMember = list.Columns(0).ColumnName : cb.DataSource = list
                AddHandler cb.SelectedIndexChanged, Sub() HeaderChanged(name, cb.SelectedValue)
                ed = cb
            ElseIf m_Types.Columns(name).DataType Is GetType(Date) Then
                Dim dp As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd", .Width = 110}
                AddHandler dp.ValueChanged, Sub() HeaderChanged(name, dp.Value.Date)
                ed = dp
            Else
                Dim tb As New TextBox With {.Width = If(m_Types.Columns(name).DataType Is GetType(String), 140, 70)}
                AddHandler tb.Leave, Sub() HeaderChanged(name, tb.Text)
                ed = tb
            End If
            ed.Name = name
            Return ed
        End Function

        ''' <summary>A header field the user changed: stored in the field's type, then BaseItemValueChanged.</summary>
        Private Sub HeaderChanged(ByVal name As String, ByVal raw As Object)
            If m_Loading Then Exit Sub
            Dim t As Type = m_Types.Columns(name).DataType, v As Object = Nothing
            If raw IsNot Nothing AndAlso Not IsDBNull(raw) AndAlso CStr(raw) <> "" Then
                v = If(t Is GetType(String), CStr(raw), If(t Is GetType(Date), CDate(raw), Convert.ChangeType(Val(raw), t)))
            End If
            If Equals(v, m_Data.BaseItemValue(name)) Then Exit Sub
            m_Data.Values(name) = v
            m_Events.RaiseBaseItemValueChanged(Me, New EventHandler.BaseItemValueChangedEventArgs(m_Data, name, v))
        End Sub

        ' ---- grids ----
        Private Function LookupKey(ByVal g As EasyGrid, ByVal col As Integer) As String
            Return g.Name & "." & g.View.Columns(col).DataPropertyName
        End Function
        Private Sub FormatCell(ByVal g As EasyGrid, ByVal e As DataGridViewCellFormattingEventArgs)
            Dim list As DataTable = Nothing
            If e.RowIndex < 0 OrElse e.Value Is Nothing OrElse IsDBNull(e.Value) OrElse Not m_Lookups.TryGetValue(LookupKey(g, e.ColumnIndex), list) Then Exit Sub
            For Each r As DataRow In list.Rows
                If Equals(r(0), e.Value) Then e.Value = r(1) : e.FormattingApplied = True : Exit Sub
            Next
            If Val(e.Value) = 0 Then e.Value = "" : e.FormattingApplied = True
        End Sub
        ''' <summary>Notes the value before the edit; a lookup field is chosen from the drop-down instead.</summary>
        Private Sub BeginCellEdit(ByVal g As EasyGrid, ByVal e As DataGridViewCellCancelEventArgs)
            Dim name As String = g.View.Columns(e.ColumnIndex).DataPropertyName, list As DataTable = Nothing
            m_Old = g.Cells(e.RowIndex, name)
            If Not m_Lookups.TryGetValue(LookupKey(g, e.ColumnIndex), list) Then Exit Sub
            e.Cancel = True
            m_PickGrid = Nothing
            m_Pick.DataSource = list : m_Pick.DisplayMember = list.Columns(1).ColumnName : m_Pick.ValueMember = list.Columns(0).ColumnName
            m_Pick.SelectedIndex = Math.Max(0, list.Rows.IndexOf(list.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) Equals(r(0), m_Old))))
            Dim cell As Rectangle = g.View.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
            m_Pick.Bounds = New Rectangle(PointToClient(g.View.PointToScreen(cell.Location)), New Size(Math.Max(cell.Width, 120), cell.Height))
            m_Pick.Visible = True : m_Pick.BringToFront() : m_Pick.Focus()
            m_PickGrid = g : m_PickRow = e.RowIndex : m_PickField = name
            m_Pick.DroppedDown = True
        End Sub
        Private Sub HidePick()
            m_PickGrid = Nothing
            If m_Pick.DroppedDown Then m_Pick.DroppedDown = False
            m_Pick.Visible = False
        End Sub
        Private Sub Pick_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim g As EasyGrid = m_PickGrid
            If g Is Nothing Then Exit Sub
            HidePick()
            g.Cells(m_PickRow, m_PickField) = If(IsDBNull(m_Pick.SelectedValue), Nothing, m_Pick.SelectedValue)
            CellEdited(g, m_PickRow, m_PickField)
            g.View.Focus()
        End Sub
        Private Sub CellEdited(ByVal g As EasyGrid, ByVal row As Integer, ByVal name As String)
            Dim v As Object = g.Cells(row, name)
            If Not Equals(v, m_Old) Then m_Events.RaiseGridItemChanged(Me, New EventHandler.GridItemChangedEventArgs(m_Data, g, row, g.Table.Columns.IndexOf(name), m_Old, v))
        End Sub
        Private Sub Grid_CellSet(ByVal g As EasyGrid, ByVal row As Integer, ByVal col As Integer, ByVal oldValue As Object, ByVal newValue As Object)
            m_Events.RaiseGridItemChanged(Me, New EventHandler.GridItemChangedEventArgs(m_Data, g, row, col, oldValue, newValue))
        End Sub
        Private Sub DeleteRow()
            CommitEdits()
            Dim r As Integer = If(m_Grid.View.SelectedRows.Count > 0, m_Grid.View.SelectedRows(0).Index, m_Grid.Row)
            If r < 0 Then Exit Sub
            Dim e As New EventHandler.GridBeforeDeleteRowEventArgs(m_Data, m_Grid, r)
            m_Events.RaiseGridBeforeDeleteRow(Me, e)
            If e.Cancel Then Exit Sub
            m_Grid.Rows.Delete(r)
            m_Events.RaiseGridAfterDeleteRow(Me, New EventHandler.GridAfterDeleteRowEventArgs(m_Data, m_Grid))
        End Sub
        ''' <summary>Ends the edit in progress (a header field, a grid cell) so that its change is raised and kept.</summary>
        Private Sub CommitEdits()
            HidePick()
            For Each ed As Control In m_Editors.Values
                If TypeOf ed Is TextBox Then HeaderChanged(ed.Name, ed.Text)
            Next
            For Each g As EasyGrid In m_Data.Grids
                g.View.EndEdit()
                If g.View.BindingContext IsNot Nothing Then g.View.BindingContext(g.Table).EndCurrentEdit()
            Next
        End Sub

        ' ---- bills ----
        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            MyBase.OnLoad(e)
            For Each g As EasyGrid In m_Data.Grids
                For Each f As DataRow In m_Fields.Select("FTable='" & g.Name & "'")
                    Dim col As DataGridViewColumn = g.View.Columns(CStr(f("FField")))
                    If col Is Nothing Then Continue For
                    If CStr(f("FLookup")) <> "" Then
                        Dim list As DataTable = m_Cnn.GetDataTable(CStr(f("FLookup")), New Object() {})
                        list.Rows.InsertAt(list.NewRow(), 0)
                        m_Lookups(g.Name & "." & col.DataPropertyName) = list
                    End If
                    col.HeaderText = CStr(f("FCaption")) : col.Tag = CInt(f("FReadOnly")) = 1
                Next
            Next
            If m_ViewID > 0 Then LoadBill(m_ViewID) Else NewBill()
        End Sub

        ''' <summary>Starts a new bill: a bill number and today's date, one blank row in each grid; then BeginAddNew.</summary>
        Private Sub NewBill()
            CommitEdits()
            m_BillID = 0 : m_Checked = False
            m_Data.Values.Clear()
            Dim n As Object = m_Cnn.GetSingleValue("Select ifnull(max(FBillID),0)+1 from " & m_Base, New Object() {})
            If m_Types.Columns.Contains("FBillNo") Then m_Data.Values("FBillNo") = Format(Today, "yyyyMMdd") & "-" & Format(CInt(n), "000")
            If m_Types.Columns.Contains("FDate") Then m_Data.Values("FDate") = Today
            For Each g As EasyGrid In m_Data.Grids
                g.Table.Rows.Clear() : g.DeletedTable.Rows.Clear()
                g.Rows.Insert()
            Next
            ShowState()
            m_Events.RaiseBeginAddNew(Me, New EventHandler.BeginAddNewEventArgs(m_Data))
            For Each g As EasyGrid In m_Data.Grids
                If g.Rows.Count > 0 AndAlso g.Visible Then g.Row = 0
            Next
        End Sub

        Private Sub LoadBill(ByVal id As Integer)
            Dim r As DataRow = m_Cnn.GetDataTable("Select * from " & m_Base & " Where FBillID=@p0", id).Rows(0)
            m_BillID = id : m_Checked = CInt(r("FCheck1")) = 1
            m_Data.Values.Clear()
            For Each c As DataColumn In m_Types.Columns
                m_Data.Values(c.ColumnName) = If(IsDBNull(r(c.ColumnName)), Nothing, r(c.ColumnName))
            Next
            For Each g As EasyGrid In m_Data.Grids
                g.Table.Rows.Clear() : g.DeletedTable.Rows.Clear()
                For Each d As DataRow In m_Cnn.GetDataTable("Select " & FieldList(g.Name) & " from " & g.Name & " Where FBillID=@p0 Order by FOrder", id).Rows
                    g.Table.Rows.Add(d.ItemArray)
                Next
            Next
            ShowState()
        End Sub

        ''' <summary>Shows the header values, the title, the bill list and what may be done now.</summary>
        Private Sub ShowState()
            m_Loading = True
            For Each ed As Control In m_Editors.Values
                Dim v As Object = m_Data.BaseItemValue(ed.Name)
                If TypeOf ed Is ComboBox Then
                    If v Is Nothing Then CType(ed, ComboBox).SelectedIndex = 0 Else CType(ed, ComboBox).SelectedValue = v
                ElseIf TypeOf ed Is DateTimePicker Then
                    CType(ed, DateTimePicker).Value = If(v Is Nothing, Today, CDate(v))
                Else
                    ed.Text = If(v Is Nothing, "", CStr(v))
                End If
            Next
            Text = m_Name & " - " & CStr(m_Data.BaseItemValue("FBillNo")) & If(m_Checked, "（已审核）", "")
            m_Bills.Items.Clear()
            For Each b As DataRow In m_Cnn.GetDataTable("Select FBillID,FBillNo from " & m_Base & " Order by FBillID", New Object() {}).Rows
                Dim it As New BillItem With {.ID = CInt(b("FBillID")), .No = CStr(b("FBillNo"))}
                m_Bills.Items.Add(it)
                If it.ID = m_BillID Then m_Bills.SelectedItem = it
            Next
            Dim ro As Boolean = m_Checked OrElse m_ViewID > 0
            For Each it As ToolStripItem In Tools.Items
                Select Case it.Name
                    Case "cmdHelp", "cmdAbout", "cmdClose", ""
                    Case "cmdNew", "cboBills" : it.Enabled = m_ViewID = 0
                    Case "cmdUnCheck" : it.Enabled = m_Checked AndAlso m_ViewID = 0
                    Case Else : it.Enabled = Not ro
                End Select
            Next
            For Each ed As Control In m_Editors.Values
                ed.Enabled = Not ro
            Next
            For Each g As EasyGrid In m_Data.Grids
                g.AllowEditing = Not ro
                For Each col As DataGridViewColumn In g.View.Columns
                    col.ReadOnly = ro OrElse Equals(col.Tag, True)
                Next
            Next
            m_Loading = False
        End Sub

        ''' <summary>A value as stored: an empty number is 0, an empty text '', an empty date NULL.</summary>
        Private Shared Function Stored(ByVal t As Type, ByVal v As Object) As Object
            If v IsNot Nothing AndAlso Not IsDBNull(v) Then Return v
            If t Is GetType(String) Then Return ""
            If t Is GetType(Date) Then Return Nothing
            Return 0
        End Function

        ''' <summary>Writes the header to the base table and each grid's non-blank rows to its table (FOrder 1, 2, ...).</summary>
        Private Function Save() As Boolean
            CommitEdits()
            If CStr(m_Data.BaseItemValue("FBillNo")) = "" Then
                MsgBox("单号不能为空！", MsgBoxStyle.Exclamation, "提示")
                Return False
            End If
            Dim id As Integer = m_BillID
            m_Cnn.BeginTrans()
            Try
                If id = 0 Then
                    id = CInt(m_Cnn.GetSingleValue("Select ifnull(max(FBillID),0)+1 from " & m_Base, New Object() {}))
                    m_Cnn.Execute("Insert into " & m_Base & "(FBillID) Values(@p0)", id)
                End If
                Dim cols = m_Types.Columns.Cast(Of DataColumn)().ToList()
                m_Cnn.Execute("Update " & m_Base & " set " & String.Join(",", cols.Select(Function(c, i) c.ColumnName & "=@p" & (i + 1))) & " Where FBillID=@p0",
                              New Object() {id}.Concat(cols.Select(Function(c) Stored(c.DataType, m_Data.BaseItemValue(c.ColumnName)))).ToArray())
                For Each g As EasyGrid In m_Data.Grids
                    m_Cnn.Execute("Delete from " & g.Name & " Where FBillID=@p0", id)
                    Dim gc = g.Table.Columns.Cast(Of DataColumn)().ToList(), n As Integer = 0
                    Dim sql As String = "Insert into " & g.Name & "(FBillID,FOrder," & FieldList(g.Name) & ") Values(@p0,@p1" & String.Concat(gc.Select(Function(c, i) ",@p" & (i + 2))) & ")"
                    For Each r As DataRow In g.Table.Rows
                        If IsBlank(r) Then Continue For
                        n += 1
                        m_Cnn.Execute(sql, New Object() {id, n}.Concat(gc.Select(Function(c) Stored(c.DataType, r(c)))).ToArray())
                    Next
                Next
                m_Cnn.CommitTrans()
            Catch ex As Exception
                m_Cnn.RollbackTrans()
                MsgBox("保存失败：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Return False
            End Try
            m_BillID = id
            ShowState()
            Return True
        End Function

        Private Sub DeleteBill()
            If m_BillID > 0 Then
                If MsgBox("确定删除单据 " & CStr(m_Data.BaseItemValue("FBillNo")) & " 吗？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
                m_Cnn.Execute("Delete from " & m_Base & " Where FBillID=@p0", m_BillID)
                For Each g As EasyGrid In m_Data.Grids
                    m_Cnn.Execute("Delete from " & g.Name & " Where FBillID=@p0", m_BillID)
                Next
            End If
            NewBill()
        End Sub

        ''' <summary>Approve (saving first) or un-approve; BeforeUnCheck1 may refuse the un-approval.</summary>
        Private Sub SetCheck(ByVal check As Boolean)
            If check Then
                If Not Save() Then Exit Sub
            Else
                Dim e As New EventHandler.BeforeUnCheckEventArgs(m_Data, m_BillID)
                m_Events.RaiseBeforeUnCheck(Me, e)
                If e.Cancel Then Exit Sub
            End If
            m_Cnn.Execute("Update " & m_Base & " set FCheck1=@p1 Where FBillID=@p0", m_BillID, If(check, 1, 0))
            m_Checked = check
            ShowState()
        End Sub
    End Class

    ''' <summary>The framework's selection window: the rows of a custom selection, each with a tick.</summary>
    Friend Class SelectWindow
        Inherits Form
        Private ReadOnly m_Data As DataTable, m_Ticks As DataTable
        Private ReadOnly m_View As New DataGridView With {.Name = "Grid", .Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False}
        Friend Picked As DataTable

        Friend Sub New(ByVal caption As String, ByVal data As DataTable)
            Text = caption : Size = New Size(760, 420) : StartPosition = FormStartPosition.CenterParent : ShowInTaskbar = False
            m_Data = data
            m_Ticks = data.Copy()
            m_Ticks.Columns.Add("选择", GetType(Boolean)).SetOrdinal(0)
            For Each r As DataRow In m_Ticks.Rows
                r(0) = False
            Next
            m_View.DataSource = m_Ticks
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
            Dim cancel As New Button With {.Name = "btnCancel", .Text = "取消", .DialogResult = DialogResult.Cancel}
            Dim ok As New Button With {.Name = "btnOK", .Text = "确定"}
            Dim all As New Button With {.Name = "btnSelAll", .Text = "全选"}
            AddHandler ok.Click, AddressOf OK_Click
            AddHandler all.Click, Sub()
                                      m_View.EndEdit()
                                      For Each r As DataRow In m_Ticks.Rows
                                          r(0) = True
                                      Next
                                  End Sub
            buttons.Controls.AddRange(New Control() {cancel, ok, all})
            Controls.Add(m_View) : Controls.Add(buttons)
            CancelButton = cancel
            If EasyUser.EasyUser.CurrentSkin IsNot Nothing Then EasyUser.EasyUser.ApplySkin(Me, EasyUser.EasyUser.CurrentSkin)
        End Sub
        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            MyBase.OnLoad(e)
            ' The tick and the columns named for the user; the fields (FName...) are there for the program.
            For Each col As DataGridViewColumn In m_View.Columns
                col.ReadOnly = col.Index > 0
                col.Visible = Not System.Text.RegularExpressions.Regex.IsMatch(col.Name, "^F[A-Z]")
            Next
        End Sub
        Private Sub OK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            m_View.EndEdit()
            Picked = m_Data.Clone()
            For i As Integer = 0 To m_Ticks.Rows.Count - 1
                If CBool(m_Ticks.Rows(i)(0)) Then Picked.ImportRow(m_Data.Rows(i))
            Next
            If Picked.Rows.Count = 0 Then Picked = Nothing
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
