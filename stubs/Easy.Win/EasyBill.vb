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
        Private ReadOnly m_Grids As New List(Of EasyGrid)
        Private ReadOnly m_Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Friend Sub New(ByVal templateID As String, ByVal mainGrid As EasyGrid)
            m_TemplateID = templateID
            m_Grids.Add(mainGrid)
        End Sub
        Friend ReadOnly Property TemplateID() As String
            Get
                Return m_TemplateID
            End Get
        End Property
        ''' <summary>A grid of the bill by name; without a name the first (main) grid.</summary>
        Public ReadOnly Property Grid(Optional ByVal gridName As String = "") As EasyGrid
            Get
                For Each g As EasyGrid In m_Grids
                    If gridName = "" OrElse String.Equals(g.Name, gridName, StringComparison.OrdinalIgnoreCase) Then Return g
                Next
                Return Nothing
            End Get
        End Property
        ''' <summary>A header field's value; Nothing when the bill has none.</summary>
        Public ReadOnly Property BaseItemValue(ByVal fieldName As String) As Object
            Get
                Dim v As Object = Nothing
                m_Values.TryGetValue(fieldName, v)
                Return v
            End Get
        End Property
    End Class

    Public Class EasyBill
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

        ''' <summary>Opens the bill window of a template (billID 0 = no bill chosen).</summary>
        Public Sub ShowBill(ByVal billType As Object, ByVal show As FormShowConstants, ByVal mode As OperateModeEnum, ByVal billID As Integer, ByVal a As Object, ByVal b As Object, ByVal c As Object)
            Dim templateID As String = CStr(billType)
            Dim fm As New EasyWindow("单据 - " & templateID & If(billID > 0, " [" & billID & "]", ""), AddressOf s_Events.RaiseHelpOrAbout)
            fm.Tag = New DataWindow(templateID, fm.Grid)
            fm.Grid.AllowEditing = False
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
        End Sub

        ''' <summary>A custom selection (key): the rows the user picked, or Nothing when none.</summary>
        Public Function SelCustomData(ByVal key As String, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing, Optional ByVal p4 As Object = Nothing, Optional ByVal p5 As Object = Nothing, Optional ByVal p6 As Boolean = False, Optional ByVal p7 As Boolean = False) As DataTable
            Return Nothing
        End Function

        ''' <summary>Appends the rows of data to a grid, column by column of the same name.</summary>
        Public Sub FillGrid(ByVal grid As EasyGrid, ByVal data As DataTable)
            Dim t As DataTable = grid.Table
            If t.Columns.Count = 0 Then grid.Bind(data.Clone()) : t = grid.Table
            For Each src As DataRow In data.Rows
                Dim r As DataRow = t.NewRow()
                For Each col As DataColumn In data.Columns
                    If t.Columns.Contains(col.ColumnName) Then r(col.ColumnName) = src(col)
                Next
                t.Rows.Add(r)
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
End Namespace
