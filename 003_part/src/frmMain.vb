''' <summary>
''' The main window: its menu comes from the framework (Sys_Menu); the program's own commands
''' arrive through EasyMenu.MenuClick with the row's key.
''' </summary>
Public Class frmMain
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyMenu.CreateMenu(Me)
        AddHandler EasyMenu.MenuClick, AddressOf EasyMenu_MenuClick
    End Sub

    Private Sub EasyMenu_MenuClick(ByVal sender As Object, ByVal e As Easy.Win.MainMenu.MenuClickEventArgs)
        Select Case e.Key
            Case "AutoMPS"
                MPS.AutoMPS()
            Case "ShowGantt"
                MPS.ShowGantt()
            Case "ProduceMgr"
                MPS.ProduceMgr()
            Case "Help"
                OpenHelp()
            Case "About"
                Dim frmAbout As New frmAbout
                frmAbout.ShowDialog()
                frmAbout.Dispose()
            Case "Exit"
                Me.Close()
        End Select
    End Sub
End Class
