' Starts the application and wires the shared Easy.Win components to one database session, then
' reacts to the events they raise. Main configures the login component. Only after a successful
' login does it hand the connection and user ID to every component and show the main form modally,
' with the start and exit scripts around it. The WithEvents fields bind the handlers below to each
' component's EventHandler. Bill handlers keep derived grid values in step: MRP quantities are
' spread to child materials as signed deltas, and MPS day counts and end dates are recalculated
' from hours. Base-data handlers clean up dependent rows and fill the spelling field.
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyBill
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyPrint
Module ModMain
    ''' <summary>
    ''' Stays Nothing until Main gets past Login; every handler that runs SQL relies on it having
    ''' been set there.
    ''' </summary>
    Public Cnn As Easy.Win.EasyDBConnection
    Public EasyUser As New EasyUser()
    Public EasyBase As New EasyBase()
    Public EasyBill As New EasyBill()
    Public EasyWhere As New EasyWhere()
    Public EasyReport As New EasyReport()
    Public EasyPrint As New EasyPrint()
    ''' <summary>
    ''' Each WithEvents field is initialised from its component's EventHandler, and the Handles
    ''' clauses attach to these objects. Assigning a different object to one of these fields moves
    ''' its handlers to that object.
    ''' </summary>
    Public WithEvents BillEvent As Easy.Win.EasyBill.EventHandler = EasyBill.EventHandler
    Public WithEvents ReportEvent As Easy.Win.EasyReport.EventHandler = EasyReport.EventHandler
    Public WithEvents UserEvent As Easy.Win.EasyUser.EventHandler = EasyUser.EventHandler
    Public WithEvents BaseEvent As Easy.Win.EasyBase.EventHandler = EasyBase.EventHandler
    Public UserID As Integer
    Public EasyFc As New Easy.Win.EasyFC
    Public EasyMenu As New Easy.Win.MainMenu.EasyMenu
    ''' <summary>
    ''' Receives only the connection, not the user ID; the MPSPlan2 grid handler uses it to look up
    ''' unit work hours.
    ''' </summary>
    Public MPS As New BriroVo.BriroVo
    ''' <summary>
    ''' If Login returns False the sub simply ends, so no component is connected and the main form
    ''' is never shown.
    ''' </summary>
    Public Sub Main()
        EasyUser.LoginFormText = "生产排程"
        EasyUser.ProgramName = "中易生产排程管理系统"
        EasyUser.SoftKey = "生产排程"
        EasyUser.TryDays = 30
        EasyUser.TryAdvancePromptDays = 30
        EasyUser.ProgramVersion = "1.0.0"
        EasyUser.DBName = "BriroVo"
        EasyUser.StandAloneBySN = True

        EasyUser.ClientNameShow = False
        EasyUser.RegisterDateShow = True
        EasyUser.ScriptEnable = True
        If EasyUser.Login Then
            ' The same connection object and user ID are copied into every component before the
            ' main form opens, so all bill, base, report and print operations share this one
            ' session.
            Cnn = EasyUser.Connection
            UserID = EasyUser.LoginUserID
            EasyBase.Connection = Cnn : EasyBase.UserID = UserID
            EasyBill.Connection = Cnn : EasyBill.UserID = UserID
            EasyWhere.Connection = Cnn : EasyWhere.UserID = UserID
            EasyReport.Connection = Cnn : EasyReport.UserID = UserID
            EasyPrint.Connection = Cnn : EasyPrint.UserID = UserID

            EasyMenu.UserID = UserID : EasyMenu.Connection = Cnn
            MPS.Connection = Cnn

            ' The start script runs before the main form appears. The exit script runs only after
            ' ShowDialog returns, that is, once the main form has been closed.
            EasyUser.RunApplicationStartScript()
            Dim frmMain As New frmMain
            frmMain.Text = EasyUser.ProgramName
            frmMain.ShowDialog()
            EasyUser.RunApplicationExitScript()
        End If
    End Sub
    ''' <summary>
    ''' Opens the help document from the startup folder with whatever program the shell associates
    ''' with it; if the file is absent nothing happens and no message is shown.
    ''' </summary>
    Public Sub OpenHelp()
        If IO.File.Exists(Application.StartupPath & "\生产排程系统说明.doc") Then
            System.Diagnostics.Process.Start(Application.StartupPath & "\生产排程系统说明.doc")
        End If
    End Sub
    ''' <summary>
    ''' For "Mat", the process and child-material rows are removed only on a physical delete, so a
    ''' logically deleted material keeps its lists. For "WP", the WP_Hours rows are removed whether
    ''' or not the delete is logical.
    ''' </summary>
    Private Sub BaseEvent_BasicAfterDelete(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.BasicDeleteEventArgs) Handles BaseEvent.BasicAfterDelete
        Select Case e.ItemClassID
            Case "Mat"
                If e.LogicDelete = False Then
                    Cnn.Execute("Delete from Materiel_WP Where FID=" & e.ItemID)
                    Cnn.Execute("Delete from Materiel_ChildMat Where FID=" & e.ItemID)
                End If

            Case "WP"
                Cnn.Execute("Delete from WP_Hours Where FID=" & e.ItemID)
        End Select
    End Sub
    ''' <summary>
    ''' Setting UnDoDefault suppresses the component's own help action so only the document opens;
    ''' the bill, report and user help handlers below do the same.
    ''' </summary>
    Private Sub BaseEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.CommandClickEventArgs) Handles BaseEvent.OnHelpClick
        e.UnDoDefault = True
        OpenHelp()
    End Sub
    ''' <summary>
    ''' When FHoursPerDay in an MPSPlan2 header becomes positive, every grid row gets FRequDays =
    ''' (FHours - FOverHours) / hours per day. For example, 20 hours less 4 overtime hours at 8 per
    ''' day gives 2 days. A zero or negative value is skipped and the old day counts stay.
    ''' </summary>
    Private Sub BillEvent_BaseItemValueChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.BaseItemValueChangedEventArgs) Handles BillEvent.BaseItemValueChanged
        Dim I As Integer
        Select Case e.TemplateID
            Case "MPSPlan2"
                Select Case e.Name
                    Case "FHoursPerDay"
                        If e.NewValue > 0 Then
                            With CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid
                                For I = 0 To .Rows.Count - 1
                                    .Cells(I, "FRequDays", , True) = (.Cells(I, "FHours", , True) - .Cells(I, "FOverHours", , True)) / e.NewValue
                                Next
                            End With
                        End If
                End Select
        End Select
    End Sub
    Private Sub BillEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CommandClickEventArgs) Handles BillEvent.OnHelpClick
        OpenHelp()
        e.UnDoDefault = True
    End Sub
    Private Sub ReportEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.EasyReport.EventHandler.CommandClickEventArgs) Handles ReportEvent.OnHelpClick
        OpenHelp()
        e.UnDoDefault = True
    End Sub
    Private Sub UserEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.CommandClickEventArgs) Handles UserEvent.OnHelpClick
        OpenHelp()
        e.UnDoDefault = True
    End Sub
    ''' <summary>
    ''' Each About handler shows frmAbout modally and then sets UnDoDefault, so the component's own
    ''' About action does not also run.
    ''' </summary>
    Private Sub BaseEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.CommandClickEventArgs) Handles BaseEvent.OnAboutClick
        Dim frmAbout As New frmAbout
        frmAbout.ShowDialog()
        frmAbout = Nothing
        e.UnDoDefault = True
    End Sub
    Private Sub BillEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CommandClickEventArgs) Handles BillEvent.OnAboutClick
        Dim frmAbout As New frmAbout
        frmAbout.ShowDialog()
        frmAbout = Nothing
        e.UnDoDefault = True
    End Sub
    Private Sub ReportEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.EasyReport.EventHandler.CommandClickEventArgs) Handles ReportEvent.OnAboutClick
        Dim frmAbout As New frmAbout
        frmAbout.ShowDialog()
        frmAbout = Nothing
        e.UnDoDefault = True
    End Sub
    Private Sub UserEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.CommandClickEventArgs) Handles UserEvent.OnAboutClick
        Dim frmAbout As New frmAbout
        frmAbout.ShowDialog()
        frmAbout = Nothing
        e.UnDoDefault = True
    End Sub
    ''' <summary>
    ''' Explodes MaterielID's child list from Materiel_ChildMat into Grid, adding Number times each
    ''' child's FNumber and recursing so grandchildren accumulate. A negative Number subtracts the
    ''' same amounts, which is how an earlier contribution is undone. A material with no child rows
    ''' leaves the grid untouched. Example: Number 10 and a child FNumber of 2 add 20 to the child;
    ''' a grandchild FNumber of 3 under it adds 60.
    ''' </summary>
    Private Sub GetChildMat(ByVal Grid As Easy.Win.EasyGrid, ByVal SaleOrderBillID As Integer, ByVal MaterielID As Integer, ByVal Number As Double)
        Dim Rows As DataTable, Row As DataRow, I As Integer
        Rows = Cnn.GetDataTable("Select FMaterielID,FNumber from Materiel_ChildMat Where FID=" & MaterielID)
        If Rows.Rows.Count > 0 Then
            ' A parent that has children and is already in the grid gets FDetail 0; rows inserted
            ' below for children start with FDetail 1. FindRow returns -1 when the material is not
            ' present.
            I = Grid.FindRow(MaterielID, 0, "FMaterielID", False, True, True)
            If I >= 0 Then
                Grid.Cells(I, "FDetail") = 0
            End If
            For Each Row In Rows.Rows

                I = Grid.FindRow(Row("FMaterielID"), 0, "FMaterielID", False, True, True)
                If I = -1 Then
                    ' A new row starts FRequNumber and FManuNumber at the amount. An existing row gets the amount added to
                    ' both FRequNumber and FManuNumber.
                    I = Grid.Rows.Insert()
                    Grid.Cells(I, "FSaleOrderBillID", , True) = SaleOrderBillID
                    Grid.Cells(I, "FMaterielID", , True) = Row("FMaterielID")
                    Grid.Cells(I, "FRequNumber") = Number * Row("FNumber")
                    Grid.Cells(I, "FManuNumber") = Number * Row("FNumber")
                    Grid.Cells(I, "FDetail") = 1
                Else
                    Grid.Cells(I, "FRequNumber") = Grid.Cells(I, "FRequNumber", , True) + (Number * Row("FNumber"))
                    Grid.Cells(I, "FManuNumber") = Grid.Cells(I, "FManuNumber", , True) + (Number * Row("FNumber"))
                End If
                ' Passes the child's own amount down, so quantities multiply through each level of
                ' the material tree.
                GetChildMat(Grid, SaleOrderBillID, Row("FMaterielID"), Number * Row("FNumber"))
            Next

        End If

        ' Runs whether or not any child rows were found, so the lookup table is released on every
        ' call.
        Rows.Dispose() : Rows = Nothing
    End Sub
    Private Sub BillEvent_GridItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.GridItemChangedEventArgs) Handles BillEvent.GridItemChanged
        Dim I As Integer, HoursPerDay As Double
        Select Case e.TemplateID
            Case "MRPPlan"
                Select Case e.Name
                    Case "Bill_RequPlan_MPS"
                        Select Case e.Col
                            Case e.Grid.Cols.IndexOf("FProductID", True)
                                ' When the product changes, the old product's children are first
                                ' reduced by the row's FManuNumber and then the new product's
                                ' children are increased by it. With FManuNumber 5, an old child
                                ' at FNumber 2 drops by 10 and a new child at FNumber 1 rises by
                                ' 5. An old value of 0 or less has nothing to undo.
                                If e.OldValue > 0 Then

                                    GetChildMat(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid("Bill_RequPlan_MRP"), e.Grid.Cells(e.Row, "FSaleOrderBillID", , True), e.OldValue, -1 * e.Grid.Cells(e.Row, "FManuNumber", , True))
                                End If
                                GetChildMat(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid("Bill_RequPlan_MRP"), e.Grid.Cells(e.Row, "FSaleOrderBillID", , True), e.NewValue, e.Grid.Cells(e.Row, "FManuNumber", , True))
                            Case e.Grid.Cols.IndexOf("FManuNumber", True)
                                ' Only the difference is exploded, so changing 5 to 8 adds 3 times
                                ' each child's FNumber, and changing 8 to 5 subtracts the same.
                                GetChildMat(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid("Bill_RequPlan_MRP"), e.Grid.Cells(e.Row, "FSaleOrderBillID", , True), e.Grid.Cells(e.Row, "FProductID", , True), e.NewValue - e.OldValue)
                        End Select

                    Case "Bill_RequPlan_MRP"
                        Select Case e.Col
                            Case e.Grid.Cols.IndexOf("FManuNumber", True)
                                ' Editing an MRP row's own FManuNumber explodes that material's
                                ' children by the delta within the same MRP grid, so a
                                ' sub-assembly made in larger numbers raises its components too.
                                GetChildMat(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid("Bill_RequPlan_MRP"), e.Grid.Cells(e.Row, "FSaleOrderBillID", , True), e.Grid.Cells(e.Row, "FMaterielID", , True), e.NewValue - e.OldValue)
                        End Select
                End Select

            Case "MPSPlan"
                Select Case e.Name
                    Case "Bill_MPSPlan_MPS"
                        Select Case e.Col
                            ' The new quantity is copied to every detail row whose FPlanBillID and
                            ' FPlanDetailOrder both match the edited row; the two together
                            ' identify the plan line.
                            Case e.Grid.Cols.IndexOf("FNumber", True)
                                With CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid("Bill_MPSPlan_Detail")
                                    For I = 0 To .Rows.Count - 1
                                        If .Cells(I, "FPlanBillID", , True) = e.Grid.Cells(e.Row, "FPlanBillID", , True) AndAlso .Cells(I, "FPlanDetailOrder", , True) = e.Grid.Cells(e.Row, "FPlanDetailOrder", , True) Then
                                            .Cells(I, "FNumber", , True) = e.NewValue
                                        End If
                                    Next
                                End With

                        End Select
                End Select

            Case "MPSPlan2"
                Select Case e.Name
                    Case "Bill_MPSPlan2_WP"
                        Select Case e.Col
                            Case e.Grid.Cols.IndexOf("FWorkingProcedureID", True)
                                ' Choosing a working procedure fills FUnitHours from
                                ' MPS.GetWorkHours, using that procedure and the material in the
                                ' bill header.
                                e.Grid.Cells(e.Row, "FUnitHours", , True) = MPS.GetWorkHours(e.NewValue, 0, CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FMaterielID"))

                            ' Recomputes this row's FRequDays from the header's FHoursPerDay with
                            ' the same formula as the header handler; it is skipped while that
                            ' value is 0 or less.
                            Case e.Grid.Cols.IndexOf("FHours", True), e.Grid.Cols.IndexOf("FOverHours", True)
                                HoursPerDay = CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).BaseItemValue("FHoursPerDay")
                                If HoursPerDay > 0 Then
                                    e.Grid.Cells(e.Row, "FRequDays", , True) = (e.Grid.Cells(e.Row, "FHours", , True) - e.Grid.Cells(e.Row, "FOverHours", , True)) / HoursPerDay
                                End If
                            ' FPlanEndDate is FStartDate plus FRequDays. AddDays keeps fractions,
                            ' so 2.5 days lands 60 hours after the start. Nothing is set while the
                            ' start date is empty.
                            Case e.Grid.Cols.IndexOf("FStartDate", True), e.Grid.Cols.IndexOf("FRequDays", True)
                                If e.Grid.Cells(e.Row, "FStartDate", , True) <> Nothing Then
                                    e.Grid.Cells(e.Row, "FPlanEndDate", , True) = CDate(e.Grid.Cells(e.Row, "FStartDate", , True)).AddDays(e.Grid.Cells(e.Row, "FRequDays", , True))
                                End If
                        End Select
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' After an MPS row is deleted, its values are read from the Deleted buffer at the last index,
    ''' which holds the row just removed. Its product's children are then exploded with the negated
    ''' FManuNumber, which removes its share from the MRP grid.
    ''' </summary>
    Private Sub BillEvent_GridAfterDeleteRow(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.GridAfterDeleteRowEventArgs) Handles BillEvent.GridAfterDeleteRow
        Select Case e.TemplateID
            Case "MRPPlan"
                Select Case e.Name
                    Case "Bill_RequPlan_MPS"
                        GetChildMat(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid("Bill_RequPlan_MRP"), e.Grid.Cells(e.Grid.Rows.DeletedRows - 1, "FSaleOrderBillID", Easy.Win.EasyGrid.BufferNameEnum.Deleted, True), e.Grid.Cells(e.Grid.Rows.DeletedRows - 1, "FProductID", Easy.Win.EasyGrid.BufferNameEnum.Deleted, True), -1 * e.Grid.Cells(e.Grid.Rows.DeletedRows - 1, "FManuNumber", Easy.Win.EasyGrid.BufferNameEnum.Deleted, True))
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' An MRP row whose FManuNumber is positive cannot be deleted; the message is shown and the
    ''' delete is cancelled. Rows at zero or below may be removed.
    ''' </summary>
    Private Sub BillEvent_GridBeforeDeleteRow(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.GridBeforeDeleteRowEventArgs) Handles BillEvent.GridBeforeDeleteRow
        Select Case e.TemplateID
            Case "MRPPlan"
                Select Case e.Name
                    Case "Bill_RequPlan_MRP"
                        If e.Grid.Cells(e.Row, "FManuNumber", , True) > 0 Then
                            MsgBox("不能删除有数量的【MRP】物料！", MsgBoxStyle.Information, "提示")
                            e.Cancel = True
                        End If
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' When a new MRPPlan bill starts, row 0 of the MRP grid is deleted.
    ''' </summary>
    Private Sub BillEvent_BeginAddNew(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.BeginAddNewEventArgs) Handles BillEvent.BeginAddNew
        Select Case e.TemplateID
            Case "MRPPlan"
                With CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid("Bill_RequPlan_MRP")
                    .Rows.Delete(0)
                End With
        End Select
    End Sub
    Private Sub BillEvent_CommandClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CommandClickEventArgs) Handles BillEvent.CommandClick
        Select Case e.TemplateID
            Case "MRPPlan"
                Select Case e.CommandName
                    Case "cmdSelOrderData"
                        Dim DataTable As DataTable
                        ' Nothing further happens when SelCustomData yields Nothing.
                        DataTable = EasyBill.SelCustomData("SaleOrderToMRPPlan", , , , , True)
                        If DataTable Is Nothing = False Then
                            Dim frmProgress As New frmProgress
                            frmProgress.Label1.Text = "正在计算物料需求......"
                            ' Show is non-modal, and Refresh makes the label paint before FillGrid
                            ' holds the UI thread.
                            frmProgress.Show()
                            frmProgress.Refresh()
                            EasyBill.FillGrid(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid("Bill_RequPlan_MPS"), DataTable)
                            DataTable.Dispose()
                            DataTable = Nothing

                            frmProgress.Close()
                            frmProgress.Dispose()
                            frmProgress = Nothing
                        End If
                End Select

            Case "MPSPlan"
                Select Case e.CommandName
                    Case "cmdSelPlanData"
                        Dim DataTable As DataTable
                        DataTable = EasyBill.SelCustomData("RequPlanToMPSPlan", , , , , , True)
                        If DataTable Is Nothing = False Then
                            Dim frmProgress As New frmProgress
                            frmProgress.Label1.Text = "正在生成生产计划数据......"
                            frmProgress.Show()
                            frmProgress.Refresh()
                            EasyBill.FillGrid(CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid("Bill_MPSPlan_MPS"), DataTable)

                            ' For each selected plan row, the material's working procedures are
                            ' read in FOrder order, and one detail row per procedure is written
                            ' with the plan, sale order, material, procedure and quantity. A
                            ' material with no procedures gets no detail rows.
                            Dim PlanRow As DataRow, Row As DataRow, I As Integer, WPTable As DataTable
                            With CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid("Bill_MPSPlan_Detail")
                                ' Editing is switched off while the detail rows are written and
                                ' switched back on after the loop.
                                .AllowEditing = False
                                For Each PlanRow In DataTable.Rows

                                    WPTable = Cnn.GetDataTable("Select FWorkingProcedureID from Materiel_WP Where FID=" & PlanRow("FMaterielID") & " Order by FOrder")

                                    For Each Row In WPTable.Rows
                                        ' The grid's current row is reused when it has no material
                                        ' yet (FMaterielID 0), so a blank row gets filled instead
                                        ' of being left behind; otherwise a new row is inserted.
                                        If .Row >= 0 AndAlso .Cells(, "FMaterielID", , True) = 0 Then
                                            I = .Row
                                        Else
                                            I = .Rows.Insert()
                                        End If
                                        .Cells(I, "FPlanBillID", , True) = PlanRow("FBillID")
                                        .Cells(I, "FPlanDetailOrder", , True) = PlanRow("FPlanDetailOrder")
                                        .Cells(I, "FSaleOrderBillID", , True) = PlanRow("FSaleOrderBillID")
                                        .Cells(I, "FMaterielID", , True) = PlanRow("FMaterielID")
                                        .Cells(I, "FWorkingProcedureID", , True) = Row("FWorkingProcedureID")
                                        .Cells(I, "FNumber", , True) = PlanRow("FNumber")
                                    Next
                                    WPTable.Dispose() : WPTable = Nothing
                                Next
                                ' Disposed only after the loop, because every pass reads PlanRow
                                ' from it; the MRP branch can release its table right after
                                ' FillGrid.
                                DataTable.Dispose() : DataTable = Nothing
                                .AllowEditing = True
                            End With
                            frmProgress.Close()
                            frmProgress.Dispose()
                            frmProgress = Nothing
                        End If
                End Select

            Case "ProduceDayReport"
                Select Case e.CommandName
                    Case "cmdSelPlanData"
                        Dim DataTable As DataTable
                        DataTable = EasyBill.SelCustomData("Plan2ToDayReport", , , , , True)
                        If DataTable Is Nothing = False Then
                            ' Fills the daily report's main grid, using the FillGrid overload that
                            ' also takes the data window.
                            EasyBill.FillGrid(e.DataWindow, CType(e.DataWindow, Easy.Win.EasyBill.DataWindow).Grid, DataTable)

                            DataTable.Dispose() : DataTable = Nothing
                        End If
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' Blocks un-approving an MPSPlan bill while any of its detail rows has FPlanNumber above zero,
    ''' that is, once scheduling has started on it.
    ''' </summary>
    Private Sub BillEvent_BeforeUnCheck1(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.BeforeUnCheckEventArgs) Handles BillEvent.BeforeUnCheck1
        Select Case e.TemplateID
            Case "MPSPlan"
                If Cnn.GetSingleValue("Select count(*) from Bill_MPSPlan_Detail Where FBillID=" & e.BillID & " And FPlanNumber>0") > 0 Then
                    MsgBox("已存在排程的信息，不能反审核！", MsgBoxStyle.Exclamation, "提示")
                    e.Cancel = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Keeps FName_Spell in the editor in step with GetChineseSpell of the name. "01" and "Mat" use
    ''' FName, while "Client" uses FShortName.
    ''' </summary>
    Private Sub BaseEvent_BasicItemPropChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.BasicItemPropChangedEventArgs) Handles BaseEvent.BasicItemPropChanged
        Select Case e.ItemClassID
            Case "01", "Mat"
                Select Case e.FieldName
                    Case "FName"
                        e.DataEditor.ItemValue("FName_Spell") = EasyFc.GetChineseSpell(e.NewValue)
                End Select
            Case "Client"
                Select Case e.FieldName
                    Case "FShortName"
                        e.DataEditor.ItemValue("FName_Spell") = EasyFc.GetChineseSpell(e.NewValue)
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Imported items get the same spelling written straight to their table. The stored name (or
    ''' short name for clients) is read back by ItemID, converted, and passed through SQLEncode
    ''' before it is placed in the quoted literal.
    ''' </summary>
    Private Sub BaseEvent_OnImportBasicDataItemComplete(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.OnImportBasicDataItemCompleteEventArgs) Handles BaseEvent.OnImportBasicDataItemComplete
        Select Case e.ItemClassID
            Case "01"
                Cnn.Execute("Update t_Employee set FName_Spell='" & EasyFc.SQLEncode(EasyFc.GetChineseSpell(Cnn.GetSingleValue("Select FName from t_Employee Where FID=" & e.ItemID))) & "' Where FID=" & e.ItemID)
            Case "Mat"
                Cnn.Execute("Update Base_Materiel set FName_Spell='" & EasyFc.SQLEncode(EasyFc.GetChineseSpell(Cnn.GetSingleValue("Select FName from Base_Materiel Where FID=" & e.ItemID))) & "' Where FID=" & e.ItemID)
            Case "Client"
                Cnn.Execute("Update Base_Client set FName_Spell='" & EasyFc.SQLEncode(EasyFc.GetChineseSpell(Cnn.GetSingleValue("Select FShortName from Base_Client Where FID=" & e.ItemID))) & "' Where FID=" & e.ItemID)
        End Select
    End Sub
End Module
