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
        Private Shared s_Cnn As EasyDBConnection, s_UserID As Integer
        Private Shared ReadOnly s_Events As New EventHandler

        ''' <summary>The connection given by the program, else the login's.</summary>
        Public Property Connection() As EasyDBConnection
            Get
                Return If(s_Cnn, EasyUser.EasyUser.Cnn)
            End Get
            Set(ByVal value As EasyDBConnection)
                s_Cnn = value
            End Set
        End Property
        Public Property UserID() As Integer
            Get
                Return If(s_UserID <> 0, s_UserID, EasyUser.EasyUser.UserID)
            End Get
            Set(ByVal value As Integer)
                s_UserID = value
            End Set
        End Property
        Public ReadOnly Property EventHandler() As EventHandler
            Get
                Return s_Events
            End Get
        End Property

        ''' <summary>The framework's base-data window for a base-data class (opened from the menu).</summary>
        Friend Sub ShowBase(ByVal itemClassID As String)
            Dim fm As New EasyWindow("基础资料 - " & itemClassID, AddressOf s_Events.RaiseHelpOrAbout)
            fm.ShowDialog()
            fm.Dispose()
        End Sub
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
