' Stand-in for the ComponentOne menus and toolbars, namespace C1.Win.C1Command: commands kept by a
' command holder, shown through command links as a ContextMenuStrip (C1ContextMenu) or a ToolStrip
' (C1ToolBar).
Namespace C1.Win.C1Command

    <Flags()> Public Enum ButtonLookFlags
        Text = 1
        Image = 2
    End Enum

    ' Look of the holder's menus and toolbars: Professional or Classic (system) drawing.
    Public Enum LookAndFeelEnum
        Professional = 0
        Classic = 1
    End Enum

    ''' <summary>
    ''' In this stub the click arguments carry no data. The ComponentOne class also gives the
    ''' clicked command and the link it was clicked through (CallerLink).
    ''' </summary>
    Public Class ClickEventArgs
        Inherits EventArgs
    End Class

    Public Class C1Command
        Inherits Component
        Private m_Text As String = "", m_Enabled As Boolean = True, m_Checked As Boolean, m_ImageIndex As Integer = -1
        Friend Holder As C1CommandHolder

        Public Event Click(ByVal sender As Object, ByVal e As ClickEventArgs)
        Public Property Name As String

        Public Property Text As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = value : OnChanged()
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return m_Enabled
            End Get
            Set(ByVal value As Boolean)
                m_Enabled = value : OnChanged()
            End Set
        End Property
        Public Property Checked As Boolean
            Get
                Return m_Checked
            End Get
            Set(ByVal value As Boolean)
                m_Checked = value : OnChanged()
            End Set
        End Property
        Public Property ImageIndex As Integer
            Get
                Return m_ImageIndex
            End Get
            Set(ByVal value As Integer)
                m_ImageIndex = value : OnChanged()
            End Set
        End Property

        Private Sub OnChanged()
            If Holder IsNot Nothing Then Holder.OnChanged()
        End Sub
        Friend Sub PerformClick()
            If m_Enabled Then RaiseEvent Click(Me, New ClickEventArgs())
        End Sub
    End Class

    Public Class C1CommandLink
        Inherits Component
        Public Property Command As C1Command
        Public Property SortOrder As Integer
        Public Property Delimiter As Boolean      ' a separator goes before the item
        Public Property DefaultItem As Boolean    ' shown in bold
        Public Property Text As String = ""       ' replaces the command's text when set

        Friend ReadOnly Property ShownText As String
            Get
                Return If(String.IsNullOrEmpty(Text), Command.Text, Text)
            End Get
        End Property

        ' Copies the command's state into the menu item or toolbar button showing this link.
        Friend Sub ApplyTo(ByVal item As ToolStripItem)
            item.Text = ShownText
            item.Enabled = Command.Enabled
            item.ImageIndex = Command.ImageIndex
            If DefaultItem Then item.Font = New Font(item.Font, FontStyle.Bold)
            If TypeOf item Is ToolStripMenuItem Then CType(item, ToolStripMenuItem).Checked = Command.Checked
            If TypeOf item Is ToolStripButton Then CType(item, ToolStripButton).Checked = Command.Checked
        End Sub
    End Class

    Public Class C1CommandLinks
        Inherits ObjectModel.Collection(Of C1CommandLink)
        Friend Event Changed As System.EventHandler

        Public Sub AddRange(ByVal links() As C1CommandLink)
            For Each link As C1CommandLink In links
                Items.Add(link)
            Next
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As C1CommandLink)
            MyBase.InsertItem(index, item) : RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index) : RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems() : RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ' The links that have a command, in SortOrder (equal orders keep their places).
        Friend Function Sorted() As List(Of C1CommandLink)
            Return Me.Where(Function(l) l.Command IsNot Nothing).OrderBy(Function(l) l.SortOrder).ToList()
        End Function
    End Class

    Public Class C1Commands
        Inherits ObjectModel.Collection(Of C1Command)
        Private ReadOnly m_Holder As C1CommandHolder

        Friend Sub New(ByVal holder As C1CommandHolder)
            m_Holder = holder
        End Sub
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As C1Command)
            MyBase.InsertItem(index, item)
            item.Holder = m_Holder
            m_Holder.OnChanged()
        End Sub
    End Class

    Public Class C1CommandHolder
        Inherits Component
        Implements ISupportInitialize
        Private ReadOnly m_Commands As C1Commands
        Private m_ImageList As ImageList, m_LookAndFeel As LookAndFeelEnum, m_Initializing As Boolean
        ' Raised when a command, the images or the look change, so that toolbars redraw.
        Friend Event Changed As System.EventHandler

        Public Sub New()
            m_Commands = New C1Commands(Me)
        End Sub
        Public ReadOnly Property Commands As C1Commands
            Get
                Return m_Commands
            End Get
        End Property
        Public Property Owner As Control
        Public Property ImageList As ImageList
            Get
                Return m_ImageList
            End Get
            Set(ByVal value As ImageList)
                m_ImageList = value : OnChanged()
            End Set
        End Property
        Public Property LookAndFeel As LookAndFeelEnum
            Get
                Return m_LookAndFeel
            End Get
            Set(ByVal value As LookAndFeelEnum)
                m_LookAndFeel = value : OnChanged()
            End Set
        End Property
        Friend ReadOnly Property RenderMode As ToolStripRenderMode
            Get
                Return If(m_LookAndFeel = LookAndFeelEnum.Classic, ToolStripRenderMode.System, ToolStripRenderMode.Professional)
            End Get
        End Property

        Friend Sub OnChanged()
            If Not m_Initializing Then RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            m_Initializing = True
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            m_Initializing = False : OnChanged()
        End Sub
    End Class

    Public Class C1ContextMenu
        Inherits C1Command
        Private ReadOnly m_Links As New C1CommandLinks()
        Private m_Strip As ContextMenuStrip

        Public Event Popup(ByVal sender As Object, ByVal e As EventArgs)
        Public Property BackColor As Color

        Public ReadOnly Property CommandLinks As C1CommandLinks
            Get
                Return m_Links
            End Get
        End Property

        ' Raises Popup (its handlers may enable or check commands), then shows the links as a
        ' context menu at pt, in the client coordinates of control.
        Public Sub ShowContextMenu(ByVal control As Control, ByVal pt As Point)
            RaiseEvent Popup(Me, EventArgs.Empty)
            If m_Strip IsNot Nothing Then m_Strip.Dispose()
            m_Strip = New ContextMenuStrip()
            If Not BackColor.IsEmpty Then m_Strip.BackColor = BackColor
            If Holder IsNot Nothing Then m_Strip.ImageList = Holder.ImageList : m_Strip.RenderMode = Holder.RenderMode
            For Each link As C1CommandLink In m_Links.Sorted()
                If link.Delimiter AndAlso m_Strip.Items.Count > 0 Then m_Strip.Items.Add(New ToolStripSeparator())
                Dim item As New ToolStripMenuItem()
                link.ApplyTo(item)
                Dim cmd As C1Command = link.Command
                AddHandler item.Click, Sub(s, e) cmd.PerformClick()
                m_Strip.Items.Add(item)
            Next
            m_Strip.Show(control, pt)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso m_Strip IsNot Nothing Then m_Strip.Dispose() : m_Strip = Nothing
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ' Hosts toolbars at the top of its form.
    Public Class C1CommandDock
        Inherits Panel
        Implements ISupportInitialize
        Public Property Id As Integer

        Public Sub New()
            Dock = DockStyle.Top
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub
    End Class

    ' A toolbar: one button per command link, its image taken from the holder's ImageList.
    Public Class C1ToolBar
        Inherits ToolStrip
        Private WithEvents m_Links As New C1CommandLinks()
        Private WithEvents m_Holder As C1CommandHolder
        Private m_Look As ButtonLookFlags = ButtonLookFlags.Text Or ButtonLookFlags.Image

        Public Sub New()
            MyBase.New(New ToolStripItem() {})
        End Sub
        Public ReadOnly Property CommandLinks As C1CommandLinks
            Get
                Return m_Links
            End Get
        End Property
        Public Property CommandHolder As C1CommandHolder
            Get
                Return m_Holder
            End Get
            Set(ByVal value As C1CommandHolder)
                m_Holder = value : UpdateButtons()
            End Set
        End Property
        Public Property ButtonLookHorz As ButtonLookFlags
            Get
                Return m_Look
            End Get
            Set(ByVal value As ButtonLookFlags)
                m_Look = value : UpdateButtons()
            End Set
        End Property
        Public Property Movable As Boolean
            Get
                Return GripStyle = ToolStripGripStyle.Visible
            End Get
            Set(ByVal value As Boolean)
                GripStyle = If(value, ToolStripGripStyle.Visible, ToolStripGripStyle.Hidden)
            End Set
        End Property

        ' Links may get their commands after they are added (as the designer does), so the buttons
        ' are made again whenever the links with a command, their order or separators differ from
        ' the items shown.
        Private Sub UpdateButtons() Handles m_Links.Changed, m_Holder.Changed
            Dim wanted As New List(Of Object)   ' the links, with "-" for each separator
            For Each link As C1CommandLink In m_Links.Sorted()
                If link.Delimiter AndAlso wanted.Count > 0 Then wanted.Add("-")
                wanted.Add(link)
            Next
            If Not Items.Cast(Of ToolStripItem)().Select(Function(i) i.Tag).SequenceEqual(wanted) Then
                For Each old As ToolStripItem In Items.Cast(Of ToolStripItem)().ToList()
                    old.Dispose()
                Next
                Items.Clear()
                For Each tag As Object In wanted
                    If TypeOf tag Is String Then Items.Add(New ToolStripSeparator() With {.Tag = tag}) : Continue For
                    Dim button As New ToolStripButton() With {.Tag = tag}
                    AddHandler button.Click, Sub(s, a) CType(CType(s, ToolStripItem).Tag, C1CommandLink).Command.PerformClick()
                    Items.Add(button)
                Next
            End If
            If m_Holder IsNot Nothing Then ImageList = m_Holder.ImageList : RenderMode = m_Holder.RenderMode
            Dim style As ToolStripItemDisplayStyle = ToolStripItemDisplayStyle.ImageAndText
            If (m_Look And ButtonLookFlags.Image) = 0 Then style = ToolStripItemDisplayStyle.Text
            If (m_Look And ButtonLookFlags.Text) = 0 Then style = ToolStripItemDisplayStyle.Image
            For Each item As ToolStripItem In Items
                If TypeOf item.Tag Is C1CommandLink Then
                    CType(item.Tag, C1CommandLink).ApplyTo(item)
                    item.DisplayStyle = style
                End If
            Next
        End Sub
    End Class

End Namespace
