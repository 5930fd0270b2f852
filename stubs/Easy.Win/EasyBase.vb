' Stand-in for the vendor framework's base-data component Easy.Win.EasyBase: the base-data window, its
' events (delete, field change, import, help, about) and the base-data combo box.
' Connection, user and EventHandler are process-wide (Shared), as in EasyUser.
Namespace Easy.Win.EasyBase

    Public Class EventHandler
        Public Event BasicAfterDelete(ByVal sender As Object, ByVal e As BasicDeleteEventArgs)
        Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event BasicItemPropChanged(ByVal sender As Object, ByVal e As BasicItemPropChangedEventArgs)
        Public Event OnImportBasicDataItemComplete(ByVal sender As Object, ByVal e As OnImportBasicDataItemCompleteEventArgs)

        Friend Function RaiseHelpOrAbout(ByVal sender As Object, ByVal about As Boolean) As Boolean
            Dim e As New CommandClickEventArgs
            If about Then RaiseEvent OnAboutClick(sender, e) Else RaiseEvent OnHelpClick(sender, e)
            Return Not e.UnDoDefault
        End Function
        Friend Sub RaiseBasicAfterDelete(ByVal sender As Object, ByVal e As BasicDeleteEventArgs)
            RaiseEvent BasicAfterDelete(sender, e)
        End Sub
        Friend Sub RaiseBasicItemPropChanged(ByVal sender As Object, ByVal e As BasicItemPropChangedEventArgs)
            RaiseEvent BasicItemPropChanged(sender, e)
        End Sub
        Friend Sub RaiseImportComplete(ByVal sender As Object, ByVal e As OnImportBasicDataItemCompleteEventArgs)
            RaiseEvent OnImportBasicDataItemComplete(sender, e)
        End Sub

        Public Class CommandClickEventArgs
            Inherits System.EventArgs
            Public Property UnDoDefault As Boolean
        End Class

        Public Class BasicDeleteEventArgs
            Inherits System.EventArgs
            Private ReadOnly m_ClassID As String, m_ItemID As Integer, m_Logic As Boolean
            Friend Sub New(ByVal itemClassID As String, ByVal itemID As Integer, ByVal logicDelete As Boolean)
                m_ClassID = itemClassID : m_ItemID = itemID : m_Logic = logicDelete
            End Sub
            Public ReadOnly Property ItemClassID() As String
                Get
                    Return m_ClassID
                End Get
            End Property
            Public ReadOnly Property ItemID() As Integer
                Get
                    Return m_ItemID
                End Get
            End Property
            Public ReadOnly Property LogicDelete() As Boolean
                Get
                    Return m_Logic
                End Get
            End Property
        End Class

        Public Class BasicItemPropChangedEventArgs
            Inherits System.EventArgs
            Private ReadOnly m_ClassID As String, m_Field As String, m_New As Object, m_Editor As Object
            ''' <param name="dataEditor">the editing object; it has a writable ItemValue(fieldName)</param>
            Friend Sub New(ByVal itemClassID As String, ByVal fieldName As String, ByVal newValue As Object, ByVal dataEditor As Object)
                m_ClassID = itemClassID : m_Field = fieldName : m_New = newValue : m_Editor = dataEditor
            End Sub
            Public ReadOnly Property ItemClassID() As String
                Get
                    Return m_ClassID
                End Get
            End Property
            Public ReadOnly Property FieldName() As String
                Get
                    Return m_Field
                End Get
            End Property
            Public ReadOnly Property NewValue() As Object
                Get
                    Return m_New
                End Get
            End Property
            Public ReadOnly Property DataEditor() As Object
                Get
                    Return m_Editor
                End Get
            End Property
        End Class

        Public Class OnImportBasicDataItemCompleteEventArgs
            Inherits System.EventArgs
            Private ReadOnly m_ClassID As String, m_ItemID As Integer
            Friend Sub New(ByVal itemClassID As String, ByVal itemID As Integer)
                m_ClassID = itemClassID : m_ItemID = itemID
            End Sub
            Public ReadOnly Property ItemClassID() As String
                Get
                    Return m_ClassID
                End Get
            End Property
            Public ReadOnly Property ItemID() As Integer
                Get
                    Return m_ItemID
                End Get
            End Property
        End Class
    End Class

    Public Class EasyBase
        Inherits EasyComponent
        Private Shared ReadOnly s_Events As New EventHandler
        Public ReadOnly Property EventHandler() As EventHandler
            Get
                Return s_Events
            End Get
        End Property

        ''' <summary>The framework's base-data window for a base-data class (opened from the menu).</summary>
        Friend Sub ShowBase(ByVal itemClassID As String)
            Dim def As DataTable = Connection.GetDataTable("Select FName,FTableName,FKeyField,FFields from Sys_BaseClass Where FClassID=@p0", itemClassID)
            If def.Rows.Count = 0 Then MsgBox("没有定义基础资料类别：" & itemClassID, MsgBoxStyle.Exclamation, "提示") : Exit Sub
            Dim fm As New BaseWindow(Connection, s_Events, itemClassID, def.Rows(0))
            fm.ShowDialog()
            fm.Dispose()
        End Sub
    End Class

    ''' <summary>The item being edited in a base-data window (BasicItemPropChangedEventArgs.DataEditor).</summary>
    Friend Class BaseItemEditor
        Private ReadOnly m_Row As DataRow
        Friend Sub New(ByVal row As DataRow)
            m_Row = row
        End Sub
        ''' <summary>A field of the item; set, it is written back into the item (saved with it).</summary>
        Public Property ItemValue(ByVal fieldName As String) As Object
            Get
                Return If(IsDBNull(m_Row(fieldName)), Nothing, m_Row(fieldName))
            End Get
            Set(ByVal value As Object)
                m_Row(fieldName) = If(value, DBNull.Value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The framework's base-data window: the items of a class (Sys_BaseClass: a table, its key FID or rowid, and
    ''' its fields "Field:Caption[:LookupTable]") in an editable grid. New, save, delete (physical), disable
    ''' (logical: FDisabled = 1, where the class has that field), import from a CSV file, refresh. An edited
    ''' field raises BasicItemPropChanged, a delete BasicAfterDelete, each imported item OnImportBasicDataItemComplete.
    ''' </summary>
    Friend Class BaseWindow
        Inherits EasyWindow
        Private ReadOnly m_Cnn As EasyDBConnection, m_Events As EventHandler
        Private ReadOnly m_ClassID As String, m_Table As String, m_Key As String
        Private ReadOnly m_Fields As New List(Of String())   ' {field, caption, lookup table}
        Private m_Loading As Boolean

        Friend Sub New(ByVal cnn As EasyDBConnection, ByVal events As EventHandler, ByVal classID As String, ByVal def As DataRow)
            MyBase.New("基础资料 - " & CStr(def("FName")), AddressOf events.RaiseHelpOrAbout)
            m_Cnn = cnn : m_Events = events : m_ClassID = classID
            m_Table = CStr(def("FTableName")) : m_Key = CStr(def("FKeyField"))
            For Each f As String In CStr(def("FFields")).Split(","c)
                m_Fields.Add((f.Trim & "::").Split(":"c))
            Next
            AddCommand("新增", "cmdNew", AddressOf AddItem)
            AddCommand("保存", "cmdSave", Sub() SaveItems())
            AddCommand("删除", "cmdDelete", Sub() DeleteItem(False))
            If HasField("FDisabled") Then AddCommand("作废", "cmdDisable", Sub() DeleteItem(True))
            AddCommand("引入", "cmdImport", AddressOf ImportItems)
            AddCommand("刷新", "cmdRefresh", Sub() If ConfirmSave() Then LoadItems())
            Dim v As DataGridView = Grid.View
            AddHandler v.CellValueChanged, AddressOf CellValueChanged
            AddHandler v.DataError, Sub(s, e)
                                        e.ThrowException = False
                                        If (e.Context And (DataGridViewDataErrorContexts.Parsing Or DataGridViewDataErrorContexts.Commit)) <> 0 Then MsgBox(v.Columns(e.ColumnIndex).HeaderText & "：输入的内容格式不对。", MsgBoxStyle.Exclamation, "提示")
                                    End Sub
            v.AutoGenerateColumns = False
            Grid.Bind(m_Cnn.GetDataTable(SelectSql() & " Where 1=0", New Object() {}))
            ' A lookup field is shown and typed as a name, in a text column "<field>$"; the column's Tag holds the looked-up rows.
            For Each f As String() In m_Fields
                Dim col As New DataGridViewTextBoxColumn With {.Name = f(0), .DataPropertyName = f(0), .HeaderText = f(1), .SortMode = DataGridViewColumnSortMode.NotSortable}
                If f(2) <> "" Then
                    col.Tag = m_Cnn.GetDataTable("Select FID,FCode,FName from " & f(2), New Object() {})
                    col.DataPropertyName = f(0) & "$" : Grid.Table.Columns.Add(col.DataPropertyName, GetType(String))
                End If
                v.Columns.Add(col)
            Next
            LoadItems()
        End Sub

        Private Function HasField(ByVal name As String) As Boolean
            Return m_Fields.Exists(Function(f) f(0) = name)
        End Function
        Private Function SelectSql() As String
            Return "Select " & m_Key & " as FItemID," & String.Join(",", m_Fields.Select(Function(f) f(0))) & " from " & m_Table
        End Function

        ''' <summary>Reads the items again (unsaved changes are dropped).</summary>
        Private Sub LoadItems()
            m_Loading = True
            Grid.Table.Rows.Clear()
            For Each r As DataRow In m_Cnn.GetDataTable(SelectSql() & " Order by " & m_Key, New Object() {}).Rows
                Grid.Table.ImportRow(r)
            Next
            For Each col As DataGridViewColumn In Grid.View.Columns
                If col.Tag Is Nothing Then Continue For
                For Each r As DataRow In Grid.Table.Rows
                    r(col.DataPropertyName) = If(LookupRow(col, r(col.Name)), LookupRow(col, ""))("FName")
                Next
            Next
            Grid.Table.AcceptChanges()
            m_Loading = False
        End Sub

        ''' <summary>A field edited by the user: BasicItemPropChanged, with the edited item as DataEditor.</summary>
        Private Sub CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If m_Loading OrElse e.RowIndex < 0 Then Exit Sub
            Dim col As DataGridViewColumn = Grid.View.Columns(e.ColumnIndex)
            Dim r As DataRow = CType(Grid.View.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
            If col.Tag IsNot Nothing Then
                ' A name (or code, or key) typed into a lookup field gives the field its key; an unknown one is refused.
                Dim text As String = CStr(If(IsDBNull(r(col.DataPropertyName)), "", r(col.DataPropertyName))).Trim
                Dim found As DataRow = LookupRow(col, text)
                If found Is Nothing Then MsgBox("找不到" & col.HeaderText & "：" & text, MsgBoxStyle.Exclamation, "提示") : found = If(LookupRow(col, r(col.Name)), LookupRow(col, ""))
                r(col.Name) = found("FID")
                If CStr(found("FName")) <> text Then r(col.DataPropertyName) = found("FName")
            End If
            m_Events.RaiseBasicItemPropChanged(Me, New EventHandler.BasicItemPropChangedEventArgs(m_ClassID, col.Name,
                If(IsDBNull(r(col.Name)), Nothing, r(col.Name)), New BaseItemEditor(r)))
            Grid.View.InvalidateRow(e.RowIndex)
        End Sub
        ''' <summary>The looked-up row of a key, name or code ("" or 0: an empty row); Nothing when none matches.</summary>
        Private Shared Function LookupRow(ByVal col As DataGridViewColumn, ByVal key As Object) As DataRow
            Dim list As DataTable = CType(col.Tag, DataTable), text As String = CStr(If(IsDBNull(key), "", key))
            If text = "" OrElse text = "0" Then
                Dim none As DataRow = list.NewRow : none("FID") = 0 : none("FName") = "" : Return none
            End If
            For Each r As DataRow In list.Rows
                If CStr(r("FID")) = text OrElse CStr(r("FName")) = text OrElse CStr(r("FCode")) = text Then Return r
            Next
            Return Nothing
        End Function

        Private Sub AddItem()
            Dim r As DataRow = Grid.Table.NewRow
            For Each c As DataColumn In Grid.Table.Columns
                If c.ColumnName <> "FItemID" Then r(c) = If(c.DataType Is GetType(String), CObj(""), 0)
            Next
            Grid.Table.Rows.Add(r)
            Grid.View.CurrentCell = Grid.View.Rows(Grid.View.Rows.Count - 1).Cells(0)
            Grid.View.Focus()
        End Sub

        ''' <summary>Ends the edit in progress; True when items are changed and not saved.</summary>
        Private Function Changed() As Boolean
            Grid.View.EndEdit()
            For Each r As DataRow In Grid.Table.Rows
                r.EndEdit()
            Next
            Return Grid.Table.GetChanges() IsNot Nothing
        End Function
        ''' <summary>Asks to save unsaved changes; False when the user cancels (or saving fails).</summary>
        Private Function ConfirmSave() As Boolean
            If Not Changed() Then Return True
            Select Case MsgBox("资料已修改，是否保存？", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "提示")
                Case MsgBoxResult.Yes : Return SaveItems()
                Case MsgBoxResult.No : Return True
            End Select
            Return False
        End Function
        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            If Not ConfirmSave() Then e.Cancel = True
            MyBase.OnFormClosing(e)
        End Sub

        ''' <summary>Writes the new and changed items.</summary>
        Private Function SaveItems() As Boolean
            Changed()
            Try
                For Each r As DataRow In Grid.Table.Rows
                    If r.RowState <> DataRowState.Added AndAlso r.RowState <> DataRowState.Modified Then Continue For
                    Dim values As New Dictionary(Of String, Object)
                    For Each f As String() In m_Fields
                        values(f(0)) = If(IsDBNull(r(f(0))), If(Grid.Table.Columns(f(0)).DataType Is GetType(String), CObj(""), 0), r(f(0)))
                    Next
                    r("FItemID") = WriteItem(If(r.RowState = DataRowState.Added, Nothing, r("FItemID")), values)
                Next
                Grid.Table.AcceptChanges()
                Return True
            Catch ex As Exception
                MsgBox("保存失败：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Return False
            End Try
        End Function
        ''' <summary>Inserts (id Nothing) or updates an item; returns its key.</summary>
        Private Function WriteItem(ByVal id As Object, ByVal values As Dictionary(Of String, Object)) As Integer
            Dim names As New List(Of String)(values.Keys), params As New List(Of Object)(values.Values)
            If id Is Nothing Then
                m_Cnn.Execute("Insert into " & m_Table & "(" & String.Join(",", names) & ") Values(" & String.Join(",", names.Select(Function(n, i) "@p" & i)) & ")", params.ToArray())
                Return CInt(m_Cnn.GetSingleValue("Select last_insert_rowid()", New Object() {}))
            End If
            params.Add(id)
            m_Cnn.Execute("Update " & m_Table & " set " & String.Join(",", names.Select(Function(n, i) n & "=@p" & i)) & " Where " & m_Key & "=@p" & names.Count, params.ToArray())
            Return CInt(id)
        End Function

        ''' <summary>Deletes the selected item: physically, or logically (FDisabled = 1); then BasicAfterDelete.</summary>
        Private Sub DeleteItem(ByVal logic As Boolean)
            Dim gridRow As DataGridViewRow = If(Grid.View.SelectedRows.Count > 0, Grid.View.SelectedRows(0), Grid.View.CurrentRow)
            If gridRow Is Nothing Then Exit Sub
            Dim r As DataRow = CType(gridRow.DataBoundItem, DataRowView).Row
            If r.RowState = DataRowState.Added Then Grid.View.CancelEdit() : r.Delete() : Exit Sub
            If MsgBox(If(logic, "确定要作废这条资料吗？", "确定要删除这条资料吗？删除后不能恢复。"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "删除") <> MsgBoxResult.Yes Then Exit Sub
            Dim id As Integer = CInt(r("FItemID"))
            If logic Then
                m_Cnn.Execute("Update " & m_Table & " set FDisabled=1 Where " & m_Key & "=@p0", id)
                Dim unchanged As Boolean = (r.RowState = DataRowState.Unchanged)
                r("FDisabled") = 1
                If unchanged Then r.AcceptChanges()
            Else
                m_Cnn.Execute("Delete from " & m_Table & " Where " & m_Key & "=@p0", id)
                Grid.View.CancelEdit() : r.Delete() : r.AcceptChanges()
            End If
            m_Events.RaiseBasicAfterDelete(Me, New EventHandler.BasicDeleteEventArgs(m_ClassID, id, logic))
        End Sub

        ''' <summary>
        ''' Imports the items of a CSV (or tab-separated) file the user picks: a header line of field names or
        ''' captions, then one item a line; an item whose FCode exists is updated, else added. A lookup field
        ''' takes the key, the name or the code. Empty values are left out.
        ''' </summary>
        Private Sub ImportItems()
            If Not ConfirmSave() Then Exit Sub
            Dim fileName As String
            Using dlg As New OpenFileDialog With {.Title = "引入基础资料", .Filter = "文本文件(*.csv;*.txt)|*.csv;*.txt|所有文件(*.*)|*.*"}
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                fileName = dlg.FileName
            End Using
            Dim added, updated As Integer
            Try
                Using p As New FileIO.TextFieldParser(New IO.StringReader(ReadText(fileName)))
                    p.SetDelimiters(",", vbTab)
                    Dim head As List(Of String()) = p.ReadFields().Select(Function(h) m_Fields.Find(Function(f) String.Equals(f(0), h.Trim, StringComparison.OrdinalIgnoreCase) OrElse f(1) = h.Trim)).ToList()
                    Do Until p.EndOfData
                        Dim line() As String = p.ReadFields(), values As New Dictionary(Of String, Object)
                        For i As Integer = 0 To Math.Min(line.Length, head.Count) - 1
                            If head(i) IsNot Nothing AndAlso line(i).Trim <> "" Then values(head(i)(0)) = ImportValue(head(i)(2), line(i).Trim)
                        Next
                        If values.Count = 0 Then Continue Do
                        Dim id As Object = Nothing
                        If values.ContainsKey("FCode") Then id = m_Cnn.GetSingleValue("Select " & m_Key & " from " & m_Table & " Where FCode=@p0", values("FCode"))
                        If id Is Nothing Then added += 1 Else updated += 1
                        m_Events.RaiseImportComplete(Me, New EventHandler.OnImportBasicDataItemCompleteEventArgs(m_ClassID, WriteItem(id, values)))
                    Loop
                End Using
            Catch ex As Exception
                MsgBox("引入出错：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            End Try
            LoadItems()
            MsgBox("引入完成：新增 " & added & " 条，更新 " & updated & " 条。", MsgBoxStyle.Information, "引入")
        End Sub
        Private Function ImportValue(ByVal lookup As String, ByVal text As String) As Object
            If lookup = "" OrElse IsNumeric(text) Then Return text
            Return If(m_Cnn.GetSingleValue("Select FID from " & lookup & " Where FName=@p0 Or FCode=@p0", text), 0)
        End Function
        ''' <summary>The file's text: UTF-8, or else GBK (as a Chinese spreadsheet saves it).</summary>
        Private Shared Function ReadText(ByVal fileName As String) As String
            Dim bytes() As Byte = IO.File.ReadAllBytes(fileName)
            Try
                Return New System.Text.UTF8Encoding(False, True).GetString(bytes).TrimStart(ChrW(&HFEFF))
            Catch ex As System.Text.DecoderFallbackException
                Return System.Text.Encoding.GetEncoding(936).GetString(bytes)
            End Try
        End Function
    End Class

    ''' <summary>
    ''' A labelled drop-down of the rows of TableName: the value is the row's key (FID), the text its
    ''' Format field; FixedAttachFilter and TempAttachFilter restrict the rows. 0 = nothing chosen.
    ''' The rows are read once a connection is known (the login's).
    ''' </summary>
    Public Class BasicDataComboBox
        Inherits Input.InputBase
        Private Class Item
            Public Key As Integer, Text As String, Row As DataRow
            Public Overrides Function ToString() As String
                Return Text
            End Function
        End Class
        Private WithEvents m_Combo As System.Windows.Forms.ComboBox
        Private m_Value As Integer, m_Loaded As Boolean
        Private m_TableName As String = "", m_Format As String = "FName"
        Private m_FixedFilter As String = "", m_TempFilter As String = ""
        Friend KeyField As String = "FID"
        Friend OwnConnection As EasyDBConnection

        Public Sub New()
            MyBase.New(New System.Windows.Forms.ComboBox)
            m_Combo = CType(Controls(0), System.Windows.Forms.ComboBox)
            m_Combo.DropDownStyle = ComboBoxStyle.DropDownList
        End Sub

        Public Property ColumnInfo As String
        Public Property TableName() As String
            Get
                Return m_TableName
            End Get
            Set(ByVal value As String)
                m_TableName = If(value, "") : Reload()
            End Set
        End Property
        ''' <summary>The field shown for a row.</summary>
        Public Property Format() As String
            Get
                Return m_Format
            End Get
            Set(ByVal value As String)
                m_Format = If(value, "") : Reload()
            End Set
        End Property
        Public Property FixedAttachFilter() As String
            Get
                Return m_FixedFilter
            End Get
            Set(ByVal value As String)
                m_FixedFilter = If(value, "") : Reload()
            End Set
        End Property
        Public Property TempAttachFilter() As String
            Get
                Return m_TempFilter
            End Get
            Set(ByVal value As String)
                m_TempFilter = If(value, "") : Reload()
            End Set
        End Property

        ''' <summary>A field of the chosen row; Nothing when none is chosen.</summary>
        Public Function Field(ByVal fieldName As String) As Object
            Dim it As Item = TryCast(m_Combo.SelectedItem, Item)
            If it Is Nothing OrElse it.Row Is Nothing Then Return Nothing
            Dim v As Object = it.Row(fieldName)
            Return If(IsDBNull(v), Nothing, v)
        End Function

        Protected Overrides Property EditorValue() As Object
            Get
                Return m_Value
            End Get
            Set(ByVal value As Object)
                m_Value = If(value Is Nothing OrElse IsDBNull(value) OrElse Not IsNumeric(value), 0, CInt(value))
                ShowValue()
            End Set
        End Property

        Private ReadOnly Property Cnn() As EasyDBConnection
            Get
                Return If(OwnConnection, EasyUser.EasyUser.Cnn)
            End Get
        End Property
        ''' <summary>Marks the rows as stale; they are read again at once when the control is shown.</summary>
        Private Sub Reload()
            m_Loaded = False
            If IsHandleCreated Then ShowValue()
        End Sub
        Private Function ListSql() As String
            Dim where As String = ""
            For Each f As String In New String() {m_FixedFilter, m_TempFilter}
                If f.Trim <> "" Then where &= If(where = "", " Where (", " And (") & f & ")"
            Next
            Return "Select * from " & m_TableName & where & " Order by " & m_Format
        End Function
        Private Sub EnsureLoaded()
            If m_Loaded OrElse m_TableName = "" OrElse Cnn Is Nothing Then Exit Sub
            m_Loaded = True
            m_Combo.BeginUpdate()
            m_Combo.Items.Clear()
            m_Combo.Items.Add(New Item With {.Key = 0, .Text = ""})
            For Each r As DataRow In Cnn.GetDataTable(ListSql()).Rows
                m_Combo.Items.Add(NewItem(r))
            Next
            m_Combo.EndUpdate()
        End Sub
        Private Function NewItem(ByVal r As DataRow) As Item
            Return New Item With {.Key = CInt(r(KeyField)), .Text = If(IsDBNull(r(m_Format)), "", CStr(r(m_Format))), .Row = r}
        End Function
        ''' <summary>Selects the item of the value; a value outside the filters is read by its key and shown too.</summary>
        Private Sub ShowValue()
            EnsureLoaded()
            If Not m_Loaded Then Exit Sub
            For Each it As Item In m_Combo.Items
                If it.Key = m_Value Then m_Combo.SelectedItem = it : Exit Sub
            Next
            Dim dt As DataTable = Cnn.GetDataTable("Select * from " & m_TableName & " Where " & KeyField & "=@p0", m_Value)
            If dt.Rows.Count > 0 Then
                m_Combo.SelectedIndex = m_Combo.Items.Add(NewItem(dt.Rows(0)))
            Else
                m_Combo.SelectedIndex = 0
            End If
        End Sub
        Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
            MyBase.OnHandleCreated(e)
            ShowValue()
        End Sub
        Private Sub m_Combo_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Combo.DropDown
            If Not m_Loaded Then ShowValue()
        End Sub
        Private Sub m_Combo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Combo.SelectionChangeCommitted
            Dim it As Item = TryCast(m_Combo.SelectedItem, Item)
            m_Value = If(it Is Nothing, 0, it.Key)
            UserChanged()
        End Sub
    End Class
End Namespace
