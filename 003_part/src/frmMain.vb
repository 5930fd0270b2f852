''' <summary>
''' The main window: its menu comes from the framework (Sys_Menu); the program's own commands
''' arrive through EasyMenu.MenuClick with the row's key. The library's schedule boards are shown
''' one per tab, from today on, and filled through their own events.
''' </summary>
Public Class frmMain
    ' The schedule rows with the names their blocks show, by work centre and start time.
    Private Const BlockSql As String = "Select a.*,m.FName as FMaterielName,wp.FName as FWPName,md.FCode as FMouldCode from WorkCenter_MPS a" _
        & " left outer join Base_Materiel m on a.FMaterielID=m.FID left outer join Base_WorkingProcedure wp on a.FWorkingProcedureID=wp.FID" _
        & " left outer join Base_Mould md on a.FMouldID=md.FID Order by a.FWorkCenterID,a.FStartTime"

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyMenu.CreateMenu(Me)
        AddHandler EasyMenu.MenuClick, AddressOf EasyMenu_MenuClick
        ' Users without the scheduling right see the boards read-only.
        Dim readOnlyBoards As Boolean = Not EasyUser.CheckEnabledExtend("MPSEdit", False, 0)
        GanttMPS1.ReadOnly = readOnlyBoards : GraphMPS1.ReadOnly = readOnlyBoards : GridMPS1.ReadOnly = readOnlyBoards
        RefreshBoards()
    End Sub

    Private Sub EasyMenu_MenuClick(ByVal sender As Object, ByVal e As Easy.Win.MainMenu.MenuClickEventArgs)
        Select Case e.Key
            Case "AutoMPS"
                If MPS.AutoMPS() Then RefreshBoards()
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

    ''' <summary>Redraws the three boards from today.</summary>
    Public Sub RefreshBoards()
        GanttMPS1.StartDate = Now.Date : GraphMPS1.StartDate = Now.Date : GridMPS1.StartDate = Now.Date
        GanttMPS1.DrawGanttChart()
        GraphMPS1.LoadGraph()
        GridMPS1.LoadData()
    End Sub

    ' GridMPS builds its grid when it loads, so it is first filled then; a board shown again shows
    ' what was changed on the others.
    Private Sub Board_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridMPS1.Load, tabMPS.SelectedIndexChanged
        RefreshBoards()
    End Sub

    Private Sub GanttMPS1_OnDrawGanttChart(ByVal sender As Object, ByVal e As System.EventArgs) Handles GanttMPS1.OnDrawGanttChart
        GanttMPS1.EndDate = GanttMPS1.StartDate
        Dim all As DataTable = Cnn.GetDataTable(BlockSql)
        For Each wc As DataRow In WorkCenters().Rows
            Dim row As BriroVo.WorkCenter = GanttMPS1.AddWorkCenter(wc("FID"), wc("FName"))
            For Each b As DataRow In Blocks(all, wc("FID"), GanttMPS1.StartDate)
                GanttMPS1.AddBlock(row, b("FWorkCenterID"), b("FType"), b("FStartTime"), b("FEndTime"), b("FParentWorkCenterID"), EasyFc.IsNull(b("FParentStartTime"), Nothing), BlockText(b), BlockTip(b))
                If b("FEndTime") > GanttMPS1.EndDate Then GanttMPS1.EndDate = CDate(b("FEndTime")).Date
            Next
        Next
    End Sub

    Private Sub GraphMPS1_OnLoadGraph(ByVal sender As Object, ByVal e As System.EventArgs) Handles GraphMPS1.OnLoadGraph
        Dim all As DataTable = Cnn.GetDataTable(BlockSql)
        For Each wc As DataRow In WorkCenters().Rows
            Dim row As BriroVo.WorkCenter = GraphMPS1.AddWorkCenter(wc("FID"), wc("FName"))
            For Each b As DataRow In Blocks(all, wc("FID"), GraphMPS1.StartDate)
                Dim hours As Double = If(b("FSubHours") > 0, b("FSubHours"), b("FHours"))
                GraphMPS1.AddBlock(row, b("FStartTime"), b("FEndTime"), b("FParentWorkCenterID"), EasyFc.IsNull(b("FParentStartTime"), Nothing), b("FType"), hours & "h", BlockText(b), BlockTip(b), b("FComment"))
            Next
        Next
    End Sub

    Private Function WorkCenters() As DataTable
        Return Cnn.GetDataTable("Select FID,FName from Base_WorkCenter Where FDisabled=0 Order by FCode")
    End Function
    ' A board row's blocks: those of one work centre that end on fromDate or later.
    Private Function Blocks(ByVal all As DataTable, ByVal workCenterID As Integer, ByVal fromDate As Date) As IEnumerable(Of DataRow)
        Return all.Rows.Cast(Of DataRow)().Where(Function(b) b("FWorkCenterID") = workCenterID AndAlso b("FEndTime") >= fromDate)
    End Function
    Private Function BlockText(ByVal b As DataRow) As String
        If b("FType") <= 2 AndAlso b("FMaterielID") > 0 Then Return b("FMaterielName") & " " & b("FWPName")
        Return b("FComment")
    End Function
    Private Function BlockTip(ByVal b As DataRow) As String
        Return "时间:" & b("FStartTime") & "至" & b("FEndTime") & vbLf & "物料:" & b("FMaterielName") & vbLf & "工序:" & b("FWPName") _
            & vbLf & "模具:" & b("FMouldCode") & vbLf & "数量:" & b("FNumber") & vbLf & "备注:" & b("FComment")
    End Function
End Class
