' P6 (base data) and P7 (help and about): ModMain's base, report, bill and user handlers, raised by the framework's
' windows opened from part.exe's menu, each window doing the steps that the test writes beside the program.

Public Class BaseDataTests
    Private Const Login As String = "set txtUser=admin" & vbTab & "click btnOK"
    Private Const Yes As String = "删除" & vbTab & "result Yes" & vbLf
    Private Const Help As String = "生产排程系统说明.doc"
    Private Cnn As Easy.Win.EasyDBConnection, Dir As String

    ' Runs part.exe on a new database (schema and data): the menu items opened in turn from the main window, each window
    ' doing its steps ("<title or type>.txt"), files put beside the program first; the log.
    Private Function RunPart(ByVal data As String, ByVal menus As String, ByVal steps As Dictionary(Of String, String),
                             Optional ByVal answers As String = "", Optional ByVal files As Dictionary(Of String, String) = Nothing) As String
        Dir = NewFolder("part.exe", "Schema.sql")
        Cnn = New Easy.Win.EasyDBConnection(Path.Combine(Dir, "BriroVo.db"))
        Cnn.RunScript(File.ReadAllText(Path.Combine(Dir, "Schema.sql")) & data)
        steps("menus") = menus.Replace(",", vbLf)
        For Each kv In steps.Select(Function(s) New KeyValuePair(Of String, String)(s.Key & ".txt", s.Value)).Concat(If(files, New Dictionary(Of String, String)))
            File.WriteAllText(Path.Combine(Dir, kv.Key), kv.Value)
            If kv.Value.StartsWith("#!") Then Process.Start("chmod", "+x """ & Path.Combine(Dir, kv.Key) & """").WaitForExit()
        Next
        Dim script As String = "frmLogin" & vbTab & If(steps.ContainsKey("frmLogin"), "call Part.Tests.BaseDataScenarios.DoSteps" & vbTab, "") & Login & vbLf &
            "frmMain" & vbTab & "call Part.Tests.BaseDataScenarios.OpenMenus" & vbTab & "result Cancel" & vbLf & answers
        For Each kv In steps.Where(Function(s) s.Key <> "frmLogin" AndAlso s.Key <> "menus")
            script &= kv.Key & vbTab & "call Part.Tests.BaseDataScenarios.DoSteps" & vbTab & "result Cancel" & vbLf
            script &= String.Concat(Enumerable.Repeat("引入基础资料" & vbTab & "call Part.Tests.BaseDataScenarios.PickFile" & vbLf, kv.Value.Split(vbLf).Count(Function(s) s.StartsWith("import"))))
        Next
        Dim log As String = Run(Dir, "part.exe", script)
        Assert.DoesNotContain("ERROR", log)
        Return log
    End Function

    Private Function Rows(ByVal sql As String) As String
        Return String.Join(";", Cnn.GetDataTable(sql, New Object() {}).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("/", r.ItemArray)))
    End Function

    <Fact>
    Public Sub P6_ANewEmployeeGetsThePinyinInitialsOfHisName()
        RunPart("", "职员", New Dictionary(Of String, String) From {{"基础资料 - 职员", "new" & vbLf & "set FCode=E01" & vbLf & "set FName=张三" & vbLf & "save"}})
        Assert.Equal("E01/张三/ZS/0", Rows("Select FCode,FName,FName_Spell,FDisabled from t_Employee"))
    End Sub

    <Fact>
    Public Sub P6_AClientIsSpelledFromItsShortNameAMaterialFromItsName()
        RunPart("", "客户,物料", New Dictionary(Of String, String) From {
            {"基础资料 - 客户", "new" & vbLf & "set FCode=C01" & vbLf & "set FShortName=华联" & vbLf & "set FName=上海华联有限公司" & vbLf & "save"},
            {"基础资料 - 物料", "new" & vbLf & "set FCode=M01" & vbLf & "set FName=齿轮" & vbLf & "save"}})
        Assert.Equal("C01/上海华联有限公司/华联/HL", Rows("Select FCode,FName,FShortName,FName_Spell from Base_Client"))
        Assert.Equal("M01/齿轮/CL", Rows("Select FCode,FName,FName_Spell from Base_Materiel"))
    End Sub

    <Fact>
    Public Sub P6_ImportedItemsAreAddedOrUpdatedByCodeAndSpelledByTheirClass()
        Dim log As String = RunPart("INSERT INTO t_Employee(FID,FCode,FName,FName_Spell) VALUES (1,'E01','旧名','JM');", "职员,物料,客户",
            New Dictionary(Of String, String) From {{"基础资料 - 职员", "import 职员.csv"}, {"基础资料 - 物料", "import 物料.csv"}, {"基础资料 - 客户", "import 客户.csv"}},
            files:=New Dictionary(Of String, String) From {{"职员.csv", "FCode,FName" & vbLf & "E01,李四" & vbLf & "E02,王五"},
                {"物料.csv", "编码,名称" & vbLf & "M01,齿轮" & vbLf & "M02,""螺丝, 六角"""}, {"客户.csv", "编码,名称,简称" & vbLf & "C01,上海华联有限公司,华联"}})
        Assert.Contains("引入完成：新增 1 条，更新 1 条。", log)
        Assert.Equal("1/E01/李四/LS;2/E02/王五/WW", Rows("Select FID,FCode,FName,FName_Spell from t_Employee Order by FID"))
        Assert.Equal("M01/齿轮/CL;M02/螺丝, 六角/LS, LJ", Rows("Select FCode,FName,FName_Spell from Base_Materiel Order by FID"))
        Assert.Equal("C01/上海华联有限公司/华联/HL", Rows("Select FCode,FName,FShortName,FName_Spell from Base_Client"))
    End Sub

    <Fact>
    Public Sub P6_APhysicalMaterialDeleteTakesItsLinksALogicalOneKeepsThemEitherProcedureDeleteTakesItsHours()
        RunPart("INSERT INTO Base_Materiel(FID,FCode,FName) VALUES (1,'M01','齿轮'),(2,'M02','轴承座');
            INSERT INTO Base_WorkingProcedure(FID,FCode,FName) VALUES (1,'W01','车削'),(2,'W02','铣削');
            INSERT INTO Materiel_WP(FID,FOrder,FWorkingProcedureID) VALUES (1,1,1),(2,1,1),(2,2,2);
            INSERT INTO Materiel_ChildMat(FID,FMaterielID,FNumber) VALUES (1,2,4),(2,1,1);
            INSERT INTO WP_Hours(FID,FWorkCenterID,FMaterielID,FHours) VALUES (1,0,0,0.5),(2,0,1,1.5),(2,0,0,1);",
            "物料,工序", New Dictionary(Of String, String) From {
            {"基础资料 - 物料", "select 0" & vbLf & "delete" & vbLf & "select 0" & vbLf & "disable"},
            {"基础资料 - 工序", "select 1" & vbLf & "delete" & vbLf & "select 0" & vbLf & "disable"}}, Yes & Yes & Yes & Yes)
        Assert.Equal("2/1", Rows("Select FID,FDisabled from Base_Materiel"))
        Assert.Equal("2/1/1;2/2/2", Rows("Select FID,FOrder,FWorkingProcedureID from Materiel_WP Order by FOrder"))
        Assert.Equal("2/1/1", Rows("Select FID,FMaterielID,FNumber from Materiel_ChildMat"))
        Assert.Equal("1/1", Rows("Select FID,FDisabled from Base_WorkingProcedure"))
        Assert.Equal("", Rows("Select * from WP_Hours"))
    End Sub

    ' Help (and about, when asked) from the login window, then from a base, the report and a bill window opened from the menu.
    Private Function RunHelp(ByVal steps As String, ByVal files As Dictionary(Of String, String)) As String
        Return RunPart("", "职员,排程明细表,销售订单", New Dictionary(Of String, String) From {
            {"frmLogin", steps}, {"基础资料 - 职员", steps}, {"报表 - 排程明细表", steps}, {"BillWindow", steps}}, files:=files)
    End Function

    <Fact>
    Public Sub P7_HelpOpensTheDocumentAndAboutShowsFrmAboutFromTheLoginBaseReportAndBillWindows()
        ' A script stands in for the document, so that its start is seen: Mono starts an executable file itself (a
        ' document it would hand to the desktop's opener, which this machine lacks).
        Dim log As String = RunHelp("help" & vbLf & "about", New Dictionary(Of String, String) From {{Help, "#!/bin/sh" & vbLf & "echo started >> help.log" & vbLf}})
        Assert.Equal(4, log.Split({"FORM frmAbout | 关于 |"}, StringSplitOptions.None).Length - 1)
        Assert.DoesNotContain("MessageBoxForm | 关于", log)
        Assert.DoesNotContain("MessageBoxForm | 帮助", log)
        Dim started As String = Path.Combine(Dir, "help.log")
        For i As Integer = 1 To 20
            If File.Exists(started) AndAlso File.ReadAllLines(started).Length = 4 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(4, File.ReadAllLines(started).Length)
    End Sub

    <Fact>
    Public Sub P7_WithoutTheDocumentHelpDoesNothingAndTheFrameworkShowsNoBox()
        Dim log As String = RunHelp("help", Nothing)
        Assert.DoesNotContain("MessageBoxForm | 帮助", log)
        Assert.Contains("FORM BillWindow", log)
        Assert.EndsWith("EXIT" & vbLf, log)
    End Sub
End Class

' The scenarios that FormDriver runs inside part.exe for these tests.
Public Module BaseDataScenarios
    Private PendingFile As String

    Private Function Steps(ByVal name As String) As String()
        Return File.ReadAllLines(Path.Combine(Application.StartupPath, name & ".txt"))
    End Function
    Private Function Items(ByVal list As ToolStripItemCollection) As IEnumerable(Of ToolStripItem)
        Return list.Cast(Of ToolStripItem)().SelectMany(Function(i) {i}.Concat(If(TypeOf i Is ToolStripMenuItem, Items(CType(i, ToolStripMenuItem).DropDownItems), {})))
    End Function
    Private Function Find(Of T As Control)(ByVal c As Control) As IEnumerable(Of T)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) If(TypeOf x Is T, {CType(x, T)}, {}).Concat(Find(Of T)(x)))
    End Function
    Private Sub Click(ByVal form As Form, ByVal name As String)
        Dim item As ToolStripItem = Find(Of ToolStrip)(form).SelectMany(Function(s) Items(s.Items)).FirstOrDefault(Function(i) i.Name = "cmd" & name)
        If item IsNot Nothing Then item.PerformClick() Else CType(form.Controls.Find("btn" & name, True)(0), Button).PerformClick()
    End Sub

    ' Chooses the menu items of menus.txt in turn (each opens its window, which the script answers).
    Public Function OpenMenus(ByVal form As Form) As String
        For Each text As String In Steps("menus")
            Items(form.MainMenuStrip.Items).First(Function(i) i.Text = text).PerformClick()
        Next
        Return "ok"
    End Function

    ' The steps of the window ("<title>.txt", else "<type>.txt"), as a user does them: new, save, delete, disable, help,
    ' about (its commands); set Field=text (typed into the current row's cell); select n (row n); import file.
    Public Function DoSteps(ByVal form As Form) As String
        Dim v As DataGridView = Find(Of DataGridView)(form).FirstOrDefault()
        For Each s As String In Steps(If(File.Exists(Path.Combine(Application.StartupPath, form.Text & ".txt")), form.Text, form.GetType().Name))
            Dim verb As String = s.Split(" "c)(0), arg As String = s.Substring(verb.Length).Trim
            Select Case verb
                Case "set"
                    v.CurrentCell = v.CurrentRow.Cells(arg.Split("="c)(0))
                    v.BeginEdit(True) : v.EditingControl.Text = arg.Substring(arg.IndexOf("="c) + 1) : v.EndEdit()
                Case "select"
                    v.CurrentCell = v.Rows(CInt(arg)).Cells(0)
                Case "import"
                    PendingFile = Path.Combine(Application.StartupPath, arg) : Click(form, "Import")
                Case Else
                    Click(form, StrConv(verb, VbStrConv.ProperCase))
            End Select
        Next
        Return "ok"
    End Function

    ' The file dialog of an import: the file's name typed in, then Open.
    Public Function PickFile(ByVal form As Form) As String
        Find(Of ComboBox)(form).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = PendingFile
        CType(form.AcceptButton, Button).PerformClick()
        Return PendingFile
    End Function
End Module
