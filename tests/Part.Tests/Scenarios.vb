' Test scenarios that FormDriver runs inside part.exe, on its window thread ("call" lines of a script).
Public Module Scenarios
    Private Function Items(ByVal list As ToolStripItemCollection) As IEnumerable(Of ToolStripMenuItem)
        Return list.OfType(Of ToolStripMenuItem)().SelectMany(Function(i) {i}.Concat(Items(i.DropDownItems)))
    End Function

    ' Lists the items of the main window's menu, then chooses 退出 (exit).
    Public Function MenuThenExit(ByVal form As Form) As String
        Dim all = Items(form.MainMenuStrip.Items).ToList()
        Dim texts As String = String.Join(",", all.Select(Function(i) i.Text))
        all.First(Function(i) i.Text = "退出").PerformClick()
        Return texts
    End Function
End Module
