' Stand-in for the windows that the vendor framework shows itself (bill, base data, report): a plain
' form with a tool strip (help, about, close) over a grid. Help and about raise the component's
' OnHelpClick / OnAboutClick; the framework's own box follows only when no handler set UnDoDefault.
Namespace Easy.Win
    Friend Class EasyWindow
        Inherits Form
        Friend ReadOnly Tools As New ToolStrip
        Friend ReadOnly Grid As New EasyGrid
        Private ReadOnly m_RaiseHelpOrAbout As Func(Of Object, Boolean, Boolean)

        ''' <param name="raiseHelpOrAbout">raises the component's event (sender, about); returns True when the default box should follow</param>
        Friend Sub New(ByVal title As String, ByVal raiseHelpOrAbout As Func(Of Object, Boolean, Boolean))
            m_RaiseHelpOrAbout = raiseHelpOrAbout
            Text = title : Size = New System.Drawing.Size(760, 500) : StartPosition = FormStartPosition.CenterParent
            ShowInTaskbar = False
            Grid.Name = "Grid" : Grid.Dock = DockStyle.Fill
            Tools.Items.Add("帮助", Nothing, Sub() HelpOrAbout(False)).Name = "cmdHelp"
            Tools.Items.Add("关于", Nothing, Sub() HelpOrAbout(True)).Name = "cmdAbout"
            Tools.Items.Add("关闭", Nothing, Sub() Close()).Name = "cmdClose"
            Controls.Add(Grid) : Controls.Add(Tools)
            If EasyUser.EasyUser.CurrentSkin IsNot Nothing Then EasyUser.EasyUser.ApplySkin(Me, EasyUser.EasyUser.CurrentSkin)
        End Sub
        ''' <summary>Adds a command to the tool strip, before help / about / close.</summary>
        Friend Sub AddCommand(ByVal text As String, ByVal name As String, ByVal action As Action)
            Dim item As New ToolStripButton(text, Nothing, Sub() action()) With {.Name = name}
            Tools.Items.Insert(Tools.Items.IndexOfKey("cmdHelp"), item)
        End Sub
        Private Sub HelpOrAbout(ByVal about As Boolean)
            If m_RaiseHelpOrAbout(Me, about) Then EasyUser.EasyUser.ShowDefaultHelpOrAbout(about)
        End Sub
    End Class
End Namespace
