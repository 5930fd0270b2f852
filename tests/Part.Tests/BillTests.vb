' P2-P5: the bill rules of part.exe (ModMain's bill handlers), raised by the framework's bill window, opened from the menu.

Public Class BillTests
    Private Const Login As String = "frmLogin" & vbTab & "set txtUser=admin" & vbTab & "click btnOK" & vbLf
    ' A product 产品甲 (1) of 2 部件A (2) each, 3 零件B (3) per 部件A; 产品乙 (4) of 1 零件C (5) and 1 零件B; 产品丙 (6) of
    ' 2 零件D (7); procedures
    ' 装配 (1) for 产品甲, 冲压 (2) then 焊接 (3) for 部件A; unit hours; an approved sales order: 10 产品甲, 5 产品乙.
    Private Const Master As String = "
INSERT INTO Base_Materiel(FID,FName) VALUES (1,'产品甲'),(2,'部件A'),(3,'零件B'),(4,'产品乙'),(5,'零件C'),(6,'产品丙'),(7,'零件D');
INSERT INTO Materiel_ChildMat(FID,FMaterielID,FNumber) VALUES (1,2,2),(2,3,3),(4,5,1),(4,3,1),(6,7,2);
INSERT INTO Base_WorkingProcedure(FID,FName) VALUES (1,'装配'),(2,'冲压'),(3,'焊接');
INSERT INTO Materiel_WP(FID,FOrder,FWorkingProcedureID) VALUES (1,1,1),(2,2,3),(2,1,2);
INSERT INTO WP_Hours(FID,FWorkCenterID,FMaterielID,FHours) VALUES (2,0,2,0.2),(2,0,0,0.5),(3,0,0,0.3);
INSERT INTO Bill_SaleOrder_Base(FBillID,FBillNo,FCheck1) VALUES (1,'SO1',1);
INSERT INTO Bill_SaleOrder_Detail(FBillID,FOrder,FMaterielID,FNumber) VALUES (1,1,1,10),(1,2,4,5);"

    ' Runs part.exe (in dir; a new folder and database, with master data and extra, when dir is Nothing): the bill
    ' menuItem opened from the main window and driven by the scenario, the selection window ticked all; the log.
    Private Function RunBill(ByVal extra As String, ByVal menuItem As String, ByVal scenario As String, ByRef cnn As EasyDBConnection,
                             Optional ByVal selection As String = "", Optional ByRef dir As String = Nothing) As String
        If dir Is Nothing Then
            dir = NewFolder("part.exe", "Schema.sql")
            cnn = New EasyDBConnection(Path.Combine(dir, "BriroVo.db"))
            cnn.RunScript(File.ReadAllText(Path.Combine(dir, "Schema.sql")) & Master & extra)
        End If
        File.WriteAllText(Path.Combine(dir, "menu.txt"), menuItem)
        Dim script As String = Login & "frmMain" & vbTab & "call Part.Tests.BillScenarios.OpenBill" & vbTab & "result Cancel" & vbLf &
            "BillWindow" & vbTab & "call Part.Tests.BillScenarios." & scenario & vbLf
        If selection <> "" Then script &= selection & vbTab & "click btnSelAll" & vbTab & "click btnOK" & vbLf
        Dim log As String = Run(dir, "part.exe", script)
        Assert.DoesNotContain("ERROR", log)
        Return log
    End Function

    Private Function Rows(ByVal cnn As EasyDBConnection, ByVal sql As String) As String
        Return String.Join(";", cnn.GetDataTable(sql, New Object() {}).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("/", r.ItemArray.Select(AddressOf BillScenarios.Text))))
    End Function

    <Fact>
    Public Sub P2_TheOrderLinesExplodeIntoTheNeedsOfEveryLevelAndTheBillIsSaved()
        Dim cnn As EasyDBConnection = Nothing
        Dim log As String = RunBill("", "物料需求计划", "P2Explode", cnn, selection:="选择销售订单")
        ' No blank MRP row on a new bill; 10 产品甲: 部件A 20, 零件B 60; 5 产品乙: 零件C 5 and 5 more 零件B, in the same row.
        Assert.Contains("=> 0|2/20/20/0;3/65/65/1;5/5/5/1|2/20/20/0;3/65/65/1;5/5/5/1", log)
        Assert.Equal("1/1/1/1/10;1/2/1/4/5", Rows(cnn, "Select FBillID,FOrder,FSaleOrderBillID,FProductID,FManuNumber from Bill_RequPlan_MPS"))
        Assert.Equal("1/2/20/20;2/3/65/65;3/5/5/5", Rows(cnn, "Select FOrder,FMaterielID,FRequNumber,FManuNumber from Bill_RequPlan_MRP Order by FOrder"))
    End Sub

    <Fact>
    Public Sub P2_QuantityProductAndMrpEditsChangeTheNeedsByTheDifference()
        Dim cnn As EasyDBConnection = Nothing
        Dim log As String = RunBill("", "物料需求计划", "P2Deltas", cnn, selection:="选择销售订单")
        ' 10 -> 15 产品甲 adds 10 部件A, 30 零件B; 产品乙 -> 产品丙 (5) takes 零件C 5 and 零件B 5 out and adds a 零件D row of 10;
        ' 部件A's own quantity 30 -> 40 adds 30 零件B, its requirement staying 30.
        Assert.Contains("=> 2/30/30;3/95/95;5/5/5|2/30/30;3/90/90;5/0/0;7/10/10|2/30/40;3/120/120;5/0/0;7/10/10", log)
    End Sub

    <Fact>
    Public Sub P2_AnMrpRowWithQuantityStaysAndADeletedProductLineTakesItsNeedsOut()
        Dim cnn As EasyDBConnection = Nothing
        Dim log As String = RunBill("", "物料需求计划", "P2Deletes", cnn, selection:="选择销售订单")
        Assert.Contains("不能删除有数量的【MRP】物料！", log)
        ' The 零件B row stays; deleting the 产品乙 line takes 零件C 5 and 零件B 5 out; the 零件C row at 0 can then go.
        Assert.Contains("=> 2/20/20;3/65/65;5/5/5|2/20/20;3/60/60;5/0/0|2/20/20;3/60/60", log)
    End Sub

    <Fact>
    Public Sub P3_PlanLinesGetADetailRowPerProcedureAndScheduledPlansStayApproved()
        Dim cnn As EasyDBConnection = Nothing, dir As String = Nothing
        ' An approved requirement plan: 10 产品甲 (line 1), 部件A 20 and 零件B 60 (lines 2, 3).
        Dim log As String = RunBill("INSERT INTO Bill_RequPlan_Base(FBillID,FBillNo,FCheck1) VALUES (1,'RP1',1);
            INSERT INTO Bill_RequPlan_MPS(FBillID,FOrder,FSaleOrderBillID,FProductID,FManuNumber) VALUES (1,1,1,1,10);
            INSERT INTO Bill_RequPlan_MRP(FBillID,FOrder,FSaleOrderBillID,FMaterielID,FRequNumber,FManuNumber) VALUES (1,1,1,2,20,20),(1,2,1,3,60,60);",
            "生产计划", "P3Plan", cnn, "选择需求计划", dir)
        ' 装配 for 产品甲; 冲压 then 焊接 (FOrder) for 部件A; none for 零件B. 部件A's 20 -> 25 reaches both its rows.
        Assert.Contains("=> 1/1/10;2/2/20;3/3/60|1/1/1/10;2/2/2/20;2/2/3/20|1/1/1/10;2/2/2/25;2/2/3/25|approved|unapproved|approved", log)
        Assert.Equal("1/1/1/1/10;1/2/2/2/25;1/2/2/3/25", Rows(cnn, "Select FBillID,FPlanDetailOrder,FMaterielID,FWorkingProcedureID,FNumber from Bill_MPSPlan_Detail Order by FOrder"))
        ' Once a line is scheduled (AutoMPS books FPlanNumber), un-approval is refused.
        cnn.Execute("Update Bill_MPSPlan_Detail set FPlanNumber=10 Where FOrder=1")
        log = RunBill("", "生产计划", "UnCheckFirstBill", cnn, "", dir)
        Assert.Contains("已存在排程的信息，不能反审核！", log)
        Assert.Equal(1L, cnn.GetSingleValue("Select FCheck1 from Bill_MPSPlan_Base Where FBillID=1"))
    End Sub

    <Fact>
    Public Sub P4_AProcedureGetsItsHoursAndTheDaysAndEndDateFollow()
        Dim cnn As EasyDBConnection = Nothing
        Dim log As String = RunBill("", "工序生产计划", "P4Rows", cnn)
        ' 冲压 for 部件A: 0.2 h (the material's own hours); (20 - 4) / 8 = 2 days from 2026-12-16 08:00.
        Assert.Contains("=> 2/0.2/20/4/2/2026-12-16 08:00/2026-12-18 08:00", log)
        Assert.Equal("1/2/8/1/2/0.2/2/2026-12-18 08:00", Rows(cnn, "Select b.FBillID,b.FMaterielID,b.FHoursPerDay,d.FOrder,d.FWorkingProcedureID,d.FUnitHours,d.FRequDays,d.FPlanEndDate from Bill_MPSPlan2_Base b join Bill_MPSPlan2_WP d on b.FBillID=d.FBillID"))
    End Sub

    <Fact>
    Public Sub P4_ANewHoursPerDayRecomputesEveryRowButZeroLeavesThem()
        Dim cnn As EasyDBConnection = Nothing
        Dim log As String = RunBill("", "工序生产计划", "P4HoursPerDay", cnn)
        ' 8 h a day: 2 and 1.5 days; 4 h a day: 4 and 3 days, the dated row ending 2 days later; 0: unchanged.
        Assert.Contains("=> 2/2026-12-18 08:00;1.5/|4/2026-12-20 08:00;3/|4/2026-12-20 08:00;3/", log)
    End Sub

    <Fact>
    Public Sub P5_TheChosenPlanLinesFillTheDayReport()
        Dim cnn As EasyDBConnection = Nothing
        Dim log As String = RunBill("INSERT INTO Bill_MPSPlan2_Base(FBillID,FBillNo,FCheck1,FMaterielID,FHoursPerDay) VALUES (1,'PP1',1,2,8);
            INSERT INTO Bill_MPSPlan2_WP(FBillID,FOrder,FWorkingProcedureID,FHours) VALUES (1,1,2,20),(1,2,3,12);",
            "生产日报", "P5Report", cnn, selection:="选择工序计划")
        Assert.Contains("=> 1/1/2/2/20;1/2/2/3/12", log)
        Assert.Equal("1/1/1/1/2/2/20/40;1/2/1/2/2/3/12/0", Rows(cnn, "Select FBillID,FOrder,FPlanBillID,FPlanDetailOrder,FMaterielID,FWorkingProcedureID,FPlanHours,FNumber from Bill_ProduceDayReport_Detail Order by FOrder"))
    End Sub
End Class

' The scenarios that FormDriver runs inside part.exe: they open a bill from the menu and work in it as a user does
' (toolbar commands, cell edits, drop-downs), returning what the grids show.
Public Module BillScenarios
    ' From the main window: the item of the 单据 menu named in menu.txt.
    Public Function OpenBill(ByVal form As Form) As String
        Dim bills = form.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text = "单据")
        bills.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text = File.ReadAllText(Path.Combine(Application.StartupPath, "menu.txt"))).PerformClick()
        Return ""
    End Function

    Public Function P2Explode(ByVal f As Form) As String
        Dim before As String = CStr(Grid(f, "Bill_RequPlan_MRP").Rows.Count)
        Tool(f, "cmdSelOrderData")
        Dim after As String = Dump(f, "Bill_RequPlan_MRP", "FMaterielID", "FRequNumber", "FManuNumber", "FDetail")
        Tool(f, "cmdSave")
        Tool(f, "cmdNew")
        CType(CType(f.Controls.Find("Tools", True)(0), ToolStrip).Items("cboBills"), ToolStripComboBox).SelectedIndex = 0
        Dim reopened As String = Dump(f, "Bill_RequPlan_MRP", "FMaterielID", "FRequNumber", "FManuNumber", "FDetail")
        f.Close()
        Return before & "|" & after & "|" & reopened
    End Function

    Public Function P2Deltas(ByVal f As Form) As String
        Tool(f, "cmdSelOrderData")
        Edit(f, "Bill_RequPlan_MPS", 0, "FManuNumber", "15")
        Dim result As String = Needs(f)
        Pick(f, "Bill_RequPlan_MPS", 1, "FProductID", 6)
        result &= "|" & Needs(f)
        Edit(f, "Bill_RequPlan_MRP", 0, "FManuNumber", "40")
        f.Close()
        Return result & "|" & Needs(f)
    End Function

    Public Function P2Deletes(ByVal f As Form) As String
        Tool(f, "cmdSelOrderData")
        DeleteRow(f, "Bill_RequPlan_MRP", 1)
        Dim result As String = Needs(f)
        DeleteRow(f, "Bill_RequPlan_MPS", 1)
        result &= "|" & Needs(f)
        DeleteRow(f, "Bill_RequPlan_MRP", 2)
        f.Close()
        Return result & "|" & Needs(f)
    End Function

    Public Function P3Plan(ByVal f As Form) As String
        Tool(f, "cmdSelPlanData")
        Dim result As String = Dump(f, "Bill_MPSPlan_MPS", "FPlanDetailOrder", "FMaterielID", "FNumber") & "|" & Details(f)
        Edit(f, "Bill_MPSPlan_MPS", 1, "FNumber", "25")
        result &= "|" & Details(f)
        For Each command As String In {"cmdCheck", "cmdUnCheck", "cmdCheck"}
            Tool(f, command)
            result &= If(f.Text.Contains("已审核"), "|approved", "|unapproved")
        Next
        f.Close()
        Return result
    End Function

    Public Function UnCheckFirstBill(ByVal f As Form) As String
        CType(CType(f.Controls.Find("Tools", True)(0), ToolStrip).Items("cboBills"), ToolStripComboBox).SelectedIndex = 0
        Tool(f, "cmdUnCheck")
        f.Close()
        Return f.Text
    End Function

    Public Function P4Rows(ByVal f As Form) As String
        Header(f, "FMaterielID", 2L)
        Header(f, "FHoursPerDay", "8")
        Pick(f, "Bill_MPSPlan2_WP", 0, "FWorkingProcedureID", 2)
        Edit(f, "Bill_MPSPlan2_WP", 0, "FHours", "20")
        Edit(f, "Bill_MPSPlan2_WP", 0, "FOverHours", "4")
        Edit(f, "Bill_MPSPlan2_WP", 0, "FStartDate", "2026-12-16 08:00")
        Tool(f, "cmdSave")
        f.Close()
        Return Dump(f, "Bill_MPSPlan2_WP", "FWorkingProcedureID", "FUnitHours", "FHours", "FOverHours", "FRequDays", "FStartDate", "FPlanEndDate")
    End Function

    Public Function P4HoursPerDay(ByVal f As Form) As String
        Header(f, "FHoursPerDay", "8")
        Edit(f, "Bill_MPSPlan2_WP", 0, "FHours", "20")
        Edit(f, "Bill_MPSPlan2_WP", 0, "FOverHours", "4")
        Edit(f, "Bill_MPSPlan2_WP", 0, "FStartDate", "2026-12-16 08:00")
        Tool(f, "cmdAddRow")
        Edit(f, "Bill_MPSPlan2_WP", 1, "FHours", "12")
        Dim result As String = Dump(f, "Bill_MPSPlan2_WP", "FRequDays", "FPlanEndDate")
        Header(f, "FHoursPerDay", "4")
        result &= "|" & Dump(f, "Bill_MPSPlan2_WP", "FRequDays", "FPlanEndDate")
        Header(f, "FHoursPerDay", "0")
        f.Close()
        Return result & "|" & Dump(f, "Bill_MPSPlan2_WP", "FRequDays", "FPlanEndDate")
    End Function

    Public Function P5Report(ByVal f As Form) As String
        Tool(f, "cmdSelPlanData")
        Dim result As String = Dump(f, "Bill_ProduceDayReport_Detail", "FPlanBillID", "FPlanDetailOrder", "FMaterielID", "FWorkingProcedureID", "FPlanHours")
        Edit(f, "Bill_ProduceDayReport_Detail", 0, "FNumber", "40")
        Tool(f, "cmdSave")
        f.Close()
        Return result
    End Function

    Private Function Needs(ByVal f As Form) As String
        Return Dump(f, "Bill_RequPlan_MRP", "FMaterielID", "FRequNumber", "FManuNumber")
    End Function
    Private Function Details(ByVal f As Form) As String
        Return Dump(f, "Bill_MPSPlan_Detail", "FPlanDetailOrder", "FMaterielID", "FWorkingProcedureID", "FNumber")
    End Function

    Private Function Grid(ByVal f As Form, ByVal name As String) As Object
        Return f.Controls.Find(name, True)(0)
    End Function
    Private Function View(ByVal f As Form, ByVal name As String) As DataGridView
        Return CType(Grid(f, name).Controls(0), DataGridView)
    End Function
    Private Sub Tool(ByVal f As Form, ByVal name As String)
        CType(f.Controls.Find("Tools", True)(0), ToolStrip).Items(name).PerformClick()
    End Sub
    ' Types into a cell as the user does.
    Private Sub Edit(ByVal f As Form, ByVal grid As String, ByVal row As Integer, ByVal col As String, ByVal text As String)
        Dim v As DataGridView = View(f, grid)
        v.Focus()
        v.CurrentCell = v(col, row)
        v.BeginEdit(True)
        v.EditingControl.Text = text
        v.EndEdit()
    End Sub
    ' Chooses a lookup field's value from the drop-down that the bill window lays over the cell.
    Private Sub Pick(ByVal f As Form, ByVal grid As String, ByVal row As Integer, ByVal col As String, ByVal value As Long)
        Dim v As DataGridView = View(f, grid)
        v.Focus()
        v.CurrentCell = v(col, row)
        v.BeginEdit(True)
        CType(f.Controls.Find("cboLookup", True)(0), ComboBox).SelectedValue = value
    End Sub
    ' A header field: chosen from its drop-down, or typed and left.
    Private Sub Header(ByVal f As Form, ByVal name As String, ByVal value As Object)
        Dim c As Control = f.Controls.Find(name, True)(0)
        If TypeOf c Is ComboBox Then CType(c, ComboBox).SelectedValue = value : Exit Sub
        c.Focus()
        c.Text = CStr(value)
        View(f, "Bill_MPSPlan2_WP").Focus()
    End Sub
    Private Sub DeleteRow(ByVal f As Form, ByVal grid As String, ByVal row As Integer)
        Dim v As DataGridView = View(f, grid)
        v.Focus()
        v.CurrentCell = v(0, row)
        Tool(f, "cmdDeleteRow")
    End Sub

    Private Function Dump(ByVal f As Form, ByVal grid As String, ByVal ParamArray cols() As String) As String
        Dim g As Object = BillScenarios.Grid(f, grid)
        Return String.Join(";", Enumerable.Range(0, CInt(g.Rows.Count)).Select(Function(r) String.Join("/", cols.Select(Function(c) Text(g.Cells(r, c))))))
    End Function
    Public Function Text(ByVal v As Object) As String
        If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-dd HH:mm")
        Return If(v Is Nothing OrElse IsDBNull(v), "", Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
    End Function
End Module
