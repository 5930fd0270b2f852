' Stand-in for the vendor framework's data grid Easy.Win.EasyGrid (a grid control that loads its rows
' from SQL): here a Control hosting a DataGridView over a DataTable, with a second table as the buffer
' of deleted rows. Rows are addressed by index (Nothing or omitted = the current row) and columns by name.
Namespace Easy.Win

    <System.Reflection.DefaultMember("Item")> _
    Public Class EasyGrid
        Inherits Control

        Public Enum BufferNameEnum
            Primary = 0
            Deleted = 1
        End Enum

        Private WithEvents m_View As New DataGridView
        Private m_Table As New DataTable, m_Deleted As New DataTable
        Private m_Filter As String = "", m_Setting As String = ""
        Private m_MouseRow As Integer = -1, m_DragRow As Integer = -1
        Private m_AllowDragging As C1.Win.C1FlexGrid.AllowDraggingEnum
        Private ReadOnly m_Rows As EasyGridRows, m_Cols As EasyGridCols

        Public Event AfterDragRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs)
        Public Event BeforeDragRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs)
        Friend Event CellSet(ByVal grid As EasyGrid, ByVal row As Integer, ByVal col As Integer, ByVal oldValue As Object, ByVal newValue As Object)

        Public Sub New()
            m_Rows = New EasyGridRows(Me) : m_Cols = New EasyGridCols(Me)
            m_View.Dock = DockStyle.Fill
            m_View.AllowUserToAddRows = False : m_View.AllowUserToDeleteRows = False
            m_View.SelectionMode = DataGridViewSelectionMode.FullRowSelect : m_View.MultiSelect = False
            m_View.DataSource = m_Table
            Controls.Add(m_View)
        End Sub

        ' ---- data ----
        Public Property Connection As EasyDBConnection
        ''' <summary>The grid's SELECT; an "@" in it marks where Retrieve's filter goes, else the filter is appended.</summary>
        Public Property SourceString As String

        Public Sub Retrieve(Optional ByVal filter As String = "")
            m_Filter = If(filter, "")
            RefreshData()
        End Sub
        ''' <summary>Runs the SourceString again with the last filter, keeping the current row where it can.</summary>
        Public Sub RefreshData()
            If Connection Is Nothing OrElse String.IsNullOrEmpty(SourceString) Then Exit Sub
            Dim keep As Integer = Row
            Bind(Connection.GetDataTable(QuerySql()))
            If keep >= 0 AndAlso keep < m_Table.Rows.Count Then Row = keep
        End Sub
        ''' <summary>Reads one row again: the row of the query (last filter) whose key fields (comma-separated) match it.</summary>
        Public Sub RetrieveRow(ByVal row As Integer, ByVal keyFields As String, ByVal x As Object)
            If Connection Is Nothing OrElse row < 0 OrElse row >= m_Table.Rows.Count Then Exit Sub
            Dim keys() As String = keyFields.Split(","c)
            For Each r As DataRow In Connection.GetDataTable(QuerySql()).Rows
                If Not keys.All(Function(k) Object.Equals(r(k.Trim), m_Table.Rows(row)(k.Trim))) Then Continue For
                For Each c As DataColumn In r.Table.Columns
                    m_Table.Rows(row)(c.ColumnName) = r(c)
                Next
                Exit Sub
            Next
        End Sub
        Private Function QuerySql() As String
            If SourceString.Contains("@") Then Return SourceString.Replace("@", m_Filter)
            Return SourceString & " " & m_Filter
        End Function

        ''' <summary>Shows a table (the framework's own components fill grids through this).</summary>
        Friend Sub Bind(ByVal table As DataTable)
            m_Table = table
            m_Deleted = table.Clone()
            ApplySetting()
        End Sub
        Friend ReadOnly Property Table() As DataTable
            Get
                Return m_Table
            End Get
        End Property
        Friend ReadOnly Property DeletedTable() As DataTable
            Get
                Return m_Deleted
            End Get
        End Property
        Friend ReadOnly Property View() As DataGridView
            Get
                Return m_View
            End Get
        End Property
        ''' <summary>The user's grid setting: "column:width;..." of the visible columns in their order ("" = all).</summary>
        Friend Property Setting() As String
            Get
                Return m_Setting
            End Get
            Set(ByVal value As String)
                m_Setting = If(value, "")
                ApplySetting()
            End Set
        End Property
        ' The set columns go first in the table, in their order (the view's columns follow it), the others are hidden.
        Private Sub ApplySetting()
            Dim widths As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            For Each part As String In m_Setting.Split(";"c)
                Dim kv() As String = part.Split(":"c)
                If Not m_Table.Columns.Contains(kv(0)) Then Continue For
                m_Table.Columns(kv(0)).SetOrdinal(widths.Count)
                widths(kv(0)) = If(kv.Length > 1, CInt(Val(kv(1))), 0)
            Next
            m_View.DataSource = Nothing : m_View.DataSource = m_Table
            For Each col As DataGridViewColumn In m_View.Columns
                col.SortMode = DataGridViewColumnSortMode.NotSortable
                If m_Setting = "" Then Continue For
                col.Visible = widths.ContainsKey(col.Name)
                If col.Visible AndAlso widths(col.Name) > 0 Then col.Width = widths(col.Name)
            Next
        End Sub

        ' ---- cells ----
        Private Function BufferRow(ByVal row As Object, ByVal buffer As BufferNameEnum) As DataRow
            Dim t As DataTable = If(buffer = BufferNameEnum.Deleted, m_Deleted, m_Table)
            Dim r As Integer = If(row Is Nothing, Me.Row, CInt(row))
            If r < 0 OrElse r >= t.Rows.Count Then Throw New IndexOutOfRangeException("行号超出范围：" & r)
            Return t.Rows(r)
        End Function
        Private Shared Function ToValue(ByVal v As Object) As Object
            If v Is Nothing OrElse IsDBNull(v) Then Return Nothing
            Return v
        End Function

        ''' <summary>A cell's value (NULL as Nothing); the grid's default property.</summary>
        Public ReadOnly Property Item(Optional ByVal row As Object = Nothing, Optional ByVal col As Object = Nothing, Optional ByVal buffer As BufferNameEnum = BufferNameEnum.Primary, Optional ByVal b As Boolean = False) As Object
            Get
                Return ToValue(BufferRow(row, buffer)(col))
            End Get
        End Property
        Public Property Cells(Optional ByVal row As Object = Nothing, Optional ByVal col As Object = Nothing, Optional ByVal buffer As BufferNameEnum = BufferNameEnum.Primary, Optional ByVal b As Boolean = False) As Object
            Get
                Return ToValue(BufferRow(row, buffer)(col))
            End Get
            Set(ByVal value As Object)
                Dim r As DataRow = BufferRow(row, buffer)
                Dim old As Object = r(col)
                r(col) = If(value Is Nothing, DBNull.Value, value)
                ' Set with the fourth argument True, a changed cell is reported (the bill window raises GridItemChanged).
                If b AndAlso buffer = BufferNameEnum.Primary AndAlso Not Equals(old, r(col)) Then RaiseEvent CellSet(Me, m_Table.Rows.IndexOf(r), r.Table.Columns(col).Ordinal, ToValue(old), ToValue(r(col)))
            End Set
        End Property

        Public ReadOnly Property Rows() As EasyGridRows
            Get
                Return m_Rows
            End Get
        End Property
        Public ReadOnly Property Cols() As EasyGridCols
            Get
                Return m_Cols
            End Get
        End Property

        ''' <summary>The first row from startRow whose column colName holds value; -1 when none.</summary>
        Public Function FindRow(ByVal value As Object, ByVal startRow As Integer, ByVal colName As String, ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal b3 As Boolean) As Integer
            For i As Integer = Math.Max(startRow, 0) To m_Table.Rows.Count - 1
                Dim v As Object = ToValue(m_Table.Rows(i)(colName))
                If v IsNot Nothing AndAlso value IsNot Nothing AndAlso CStr(v) = CStr(value) Then Return i
            Next
            Return -1
        End Function

        ' ---- current row, mouse row ----
        ''' <summary>The current row; -1 = none.</summary>
        Public Property Row() As Integer
            Get
                If m_View.CurrentRow Is Nothing Then Return -1
                Return m_View.CurrentRow.Index
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= m_View.Rows.Count Then
                    m_View.CurrentCell = Nothing
                Else
                    Dim c As Integer = If(m_View.CurrentCell Is Nothing, FirstVisibleColumn(), m_View.CurrentCell.ColumnIndex)
                    If c >= 0 Then m_View.CurrentCell = m_View.Rows(value).Cells(c)
                    If Not m_View.MultiSelect Then m_View.Rows(value).Selected = True
                End If
            End Set
        End Property
        Public Property Col() As Integer
            Get
                If m_View.CurrentCell Is Nothing Then Return -1
                Return m_View.CurrentCell.ColumnIndex
            End Get
            Set(ByVal value As Integer)
                If value >= 0 AndAlso value < m_View.Columns.Count AndAlso Row >= 0 Then m_View.CurrentCell = m_View.Rows(Row).Cells(value)
            End Set
        End Property
        Private Function FirstVisibleColumn() As Integer
            For Each c As DataGridViewColumn In m_View.Columns
                If c.Visible Then Return c.Index
            Next
            Return -1
        End Function
        ''' <summary>The row under the mouse at the last mouse event; -1 = none.</summary>
        Public ReadOnly Property MouseRow() As Integer
            Get
                Return m_MouseRow
            End Get
        End Property

        ' ---- look ----
        Public Property ColumnInfo As String
        Public Property StyleInfo As String
        Public Property FootStyleInfo As String
        Public Property FooterFont As System.Drawing.Font
        Public Property AllowEditing() As Boolean
            Get
                Return Not m_View.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                m_View.ReadOnly = Not value
            End Set
        End Property
        Public Property RowNumberWidth() As Integer
            Get
                Return m_View.RowHeadersWidth
            End Get
            Set(ByVal value As Integer)
                If value >= 4 Then m_View.RowHeadersWidth = value
            End Set
        End Property
        Public Property ShowRowNumber() As Boolean
            Get
                Return m_View.RowHeadersVisible
            End Get
            Set(ByVal value As Boolean)
                m_View.RowHeadersVisible = value
            End Set
        End Property
        Public Property SelectionMode() As C1.Win.C1FlexGrid.SelectionModeEnum
            Get
                Return If(m_View.MultiSelect, C1.Win.C1FlexGrid.SelectionModeEnum.ListBox, CType(0, C1.Win.C1FlexGrid.SelectionModeEnum))
            End Get
            Set(ByVal value As C1.Win.C1FlexGrid.SelectionModeEnum)
                m_View.MultiSelect = (value = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox)
            End Set
        End Property
        Public Property AllowDragging() As C1.Win.C1FlexGrid.AllowDraggingEnum
            Get
                Return m_AllowDragging
            End Get
            Set(ByVal value As C1.Win.C1FlexGrid.AllowDraggingEnum)
                m_AllowDragging = value
            End Set
        End Property

        ' ---- mouse events of the hosted view, passed on as the grid's own; row dragging ----
        Private Sub m_View_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles m_View.MouseDown
            m_MouseRow = m_View.HitTest(e.X, e.Y).RowIndex
            m_DragRow = If(e.Button = MouseButtons.Left AndAlso m_AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows, m_MouseRow, -1)
            OnMouseDown(e)
        End Sub
        Private Sub m_View_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles m_View.MouseUp
            m_MouseRow = m_View.HitTest(e.X, e.Y).RowIndex
            If m_DragRow >= 0 AndAlso m_MouseRow >= 0 AndAlso m_MouseRow <> m_DragRow Then
                Dim args As New C1.Win.C1FlexGrid.DragRowColEventArgs(m_DragRow, m_MouseRow)
                RaiseEvent BeforeDragRow(Me, args)
                If Not args.Cancel Then
                    Dim values() As Object = m_Table.Rows(m_DragRow).ItemArray
                    m_Table.Rows.RemoveAt(m_DragRow)
                    Dim r As DataRow = m_Table.NewRow : r.ItemArray = values
                    m_Table.Rows.InsertAt(r, m_MouseRow)
                    Row = m_MouseRow
                    RaiseEvent AfterDragRow(Me, New C1.Win.C1FlexGrid.DragRowColEventArgs(m_DragRow, m_MouseRow))
                End If
            End If
            m_DragRow = -1
            OnMouseUp(e)
        End Sub
        Private Sub m_View_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_View.DoubleClick
            OnDoubleClick(e)
        End Sub
    End Class

    ''' <summary>The rows of an EasyGrid (EasyGrid.Rows).</summary>
    Public Class EasyGridRows
        Private ReadOnly m_Grid As EasyGrid
        Friend Sub New(ByVal grid As EasyGrid)
            m_Grid = grid
        End Sub
        Public ReadOnly Property Count() As Integer
            Get
                Return m_Grid.Table.Rows.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal index As Integer) As EasyGridRow
            Get
                Return New EasyGridRow(m_Grid, index)
            End Get
        End Property
        ''' <summary>Adds an empty row at the end and returns its index.</summary>
        Public Function Insert() As Integer
            m_Grid.Table.Rows.Add(m_Grid.Table.NewRow())
            Return m_Grid.Table.Rows.Count - 1
        End Function
        ''' <summary>Moves a row to the Deleted buffer.</summary>
        Public Sub Delete(ByVal row As Integer)
            m_Grid.DeletedTable.ImportRow(m_Grid.Table.Rows(row))
            m_Grid.Table.Rows.RemoveAt(row)
        End Sub
        ''' <summary>How many rows the Deleted buffer holds.</summary>
        Public ReadOnly Property DeletedRows() As Integer
            Get
                Return m_Grid.DeletedTable.Rows.Count
            End Get
        End Property
    End Class

    ''' <summary>One row of an EasyGrid (EasyGrid.Rows(i)).</summary>
    Public Class EasyGridRow
        Private ReadOnly m_Grid As EasyGrid, m_Index As Integer
        Friend Sub New(ByVal grid As EasyGrid, ByVal index As Integer)
            m_Grid = grid : m_Index = index
        End Sub
        Public Property Selected() As Boolean
            Get
                Return m_Grid.View.Rows(m_Index).Selected
            End Get
            Set(ByVal value As Boolean)
                m_Grid.View.Rows(m_Index).Selected = value
            End Set
        End Property
    End Class

    ''' <summary>The columns of an EasyGrid (EasyGrid.Cols).</summary>
    Public Class EasyGridCols
        Private ReadOnly m_Grid As EasyGrid
        Friend Sub New(ByVal grid As EasyGrid)
            m_Grid = grid
        End Sub
        ''' <summary>The index of a column by name; -1 when the grid has none of that name.</summary>
        Public Function IndexOf(ByVal name As String, ByVal b As Boolean) As Integer
            Return m_Grid.Table.Columns.IndexOf(name)
        End Function
    End Class
End Namespace
