' Stand-in for the vendor framework's main menu Easy.Win.MainMenu.EasyMenu: builds a window's menu from
' the Sys_Menu rows the user may see. 'Program' rows are handed to the program (MenuClick); 'Bill',
' 'Base' and 'Report' rows open the framework's own windows; the framework's own menu "系统" offers
' the skins.
Namespace Easy.Win.MainMenu

    Public Class MenuClickEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_Key As String
        Friend Sub New(ByVal key As String)
            m_Key = key
        End Sub
        ''' <summary>The FKey of the clicked 'Program' row.</summary>
        Public ReadOnly Property Key() As String
            Get
                Return m_Key
            End Get
        End Property
    End Class

    Public Class EasyMenu
        Inherits EasyComponent
        Private m_Strip As MenuStrip

        Public Event MenuClick(ByVal sender As Object, ByVal e As MenuClickEventArgs)

        Public Sub CreateMenu(ByVal form As Form)
            m_Strip = New MenuStrip With {.Name = "EasyMenu"}
            Dim rows As DataTable = Connection.GetDataTable("Select FID,FParentID,FText,FType,FKey,FRightKey from Sys_Menu Order by FParentID,FOrder,FID")
            AddItems(m_Strip.Items, rows, 0)
            Dim sys As New ToolStripMenuItem("系统") With {.Name = "mnuEasySystem"}
            Dim skins As New ToolStripMenuItem("皮肤") With {.Name = "mnuEasySkin"}
            For Each skin As EasyUser.EasySkin In EasyUser.EasySkin.All
                Dim item As New ToolStripMenuItem(skin.Name) With {.Tag = skin, .Checked = skin Is EasyUser.EasyUser.CurrentSkin}
                AddHandler item.Click, AddressOf Skin_Click
                skins.DropDownItems.Add(item)
            Next
            sys.DropDownItems.Add(skins)
            m_Strip.Items.Add(sys)
            form.Controls.Add(m_Strip)
            form.MainMenuStrip = m_Strip
            ApplySkin()
        End Sub

        ''' <summary>Adds the visible rows under parentID, recursively; a group left empty is dropped.</summary>
        Private Sub AddItems(ByVal items As ToolStripItemCollection, ByVal rows As DataTable, ByVal parentID As Integer)
            For Each r As DataRow In rows.Select("FParentID=" & parentID, "")
                If Not EasyUser.EasyUser.HasRight(CStr(r("FRightKey"))) Then Continue For
                Select Case CStr(r("FType"))
                    Case "Separator"
                        items.Add(New ToolStripSeparator)
                    Case "Group"
                        Dim group As New ToolStripMenuItem(CStr(r("FText")))
                        AddItems(group.DropDownItems, rows, CInt(r("FID")))
                        If group.DropDownItems.Count > 0 Then items.Add(group)
                    Case Else
                        Dim item As New ToolStripMenuItem(CStr(r("FText"))) With {.Tag = r}
                        AddHandler item.Click, AddressOf Item_Click
                        items.Add(item)
                End Select
            Next
        End Sub

        Private Sub Item_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim r As DataRow = CType(CType(sender, ToolStripMenuItem).Tag, DataRow)
            Dim key As String = CStr(r("FKey"))
            Select Case CStr(r("FType"))
                Case "Program"
                    RaiseEvent MenuClick(Me, New MenuClickEventArgs(key))
                Case "Bill"
                    Call New EasyBill.EasyBill().ShowBill(key, EasyBill.FormShowConstants.EasyDialog, EasyBill.OperateModeEnum.View, 0, Nothing, Nothing, Nothing)
                Case "Base"
                    Call New EasyBase.EasyBase().ShowBase(key)
                Case "Report"
                    Call New EasyReport.EasyReport().ShowReport(key)
            End Select
        End Sub

        Private Sub Skin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            For Each other As ToolStripMenuItem In CType(item.OwnerItem, ToolStripMenuItem).DropDownItems
                other.Checked = other Is item
            Next
            EasyUser.EasyUser.ChangeSkin(Me, CType(item.Tag, EasyUser.EasySkin))
            ApplySkin()
        End Sub
        Private Sub ApplySkin()
            Dim skin As EasyUser.EasySkin = EasyUser.EasyUser.CurrentSkin
            If skin Is Nothing OrElse m_Strip Is Nothing Then Exit Sub
            m_Strip.RenderMode = If(skin.CommandLookAndFeel = C1.Win.C1Command.LookAndFeelEnum.Classic, ToolStripRenderMode.System, ToolStripRenderMode.Professional)
            m_Strip.BackColor = skin.CommandBackColor
        End Sub
    End Class
End Namespace
