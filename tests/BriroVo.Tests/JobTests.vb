' B1-B7 run in part.exe as a user would: master data inserted into the database first, the windows
' answered by FormDriver, the results read from its log and the database.
Public Class JobTests
    ''' <summary>
    ''' xUnit builds a new instance per test, so each test has its own folder and database.
    ''' </summary>
    Private ReadOnly Dir As String = NewFolder("part.exe", "Schema.sql")
    Private ReadOnly Cnn As EasyDBConnection = NewDb(Path.Combine(Dir, "BriroVo.db"))

    ' Logs in (the trial's box first), then answers the windows by the given lines ("|" between a line's fields).
    Private Function RunPart(ByVal ParamArray lines() As String) As String
        Return RunAs("admin", lines)
    End Function
    Private Function RunAs(ByVal user As String, ByVal ParamArray lines() As String) As String
        ' Script lines are one per window, with tab-split fields: OK for the first box, the user
        ' name for frmLogin, then the caller's lines with each | made a tab.
        Dim log As String = Run(Dir, "part.exe", "MessageBoxForm" & vbTab & "result OK" & vbLf & "frmLogin" & vbTab & "set txtUser=" & user & vbTab & "click btnOK" & vbLf & String.Join(vbLf, lines).Replace("|", vbTab))
        ' Expected refusals must therefore show as message texts, never as ERROR.
        Assert.DoesNotContain("ERROR", log)
        Return log
    End Function
    Private Shared Function Yes(ByVal n As Integer) As String
        ' Yes(2) gives two such lines, one per box to answer.
        Return String.Join(vbLf, Enumerable.Repeat("MessageBoxForm|result Yes", n))
    End Function

    <Fact>
    Public Sub B1_AutoMPSLaysOutAPlanLineOnTheFreeCentreAndSkipsOneWithoutHours()
        ' Centre 1 is free from 11:59:55: the line's first segment, 5 s long, is still its main row.
        Lay(1, 5, 4 - 5 / 3600, At(8))
        Dim log As String = RunPart("frmMain|call BriroVo.Tests.Jobs.AutoMPS|result Cancel", "frmAutoMPS|click btnRefresh|click btnSelAll|click btnAutoToMPS", Yes(1))
        Assert.Contains("钻孔没有设定单位工时！", log)
        Assert.Contains("=> 6 blocks", log)
        ' The new line runs from 11:59:55 (the 5 s segment, shown 12-12) to 33, which is 9:00 next
        ' day, around the 12-13 break and the night 17-32.
        Assert.Equal("5:8-12 0:12-12 3c:12-13 0c:13-17 3c:17-32 0c:32-33", Rows(1))
        Assert.Equal({"10 33", "0"}, {PlanLine(1), PlanLine(2)})
    End Sub

    <Fact>
    Public Sub B2_OrderGanttShowsARowPerMaterialAndRedrawsOnZoom()
        Lay(1, 0, 2, At(8), 1, 1, 10) : Lay(1, 0, 4, At(10), 2, 2, 20)
        Dim log As String = RunPart("frmMain|call BriroVo.Tests.Jobs.OrderGantt|result Cancel")
        ' Tagged labels (1, 2) are row headers and the rest are block widths: 17 and 18 before the
        ' zoom, 32 after.
        Assert.Contains("=> 1,17,2,17,18 | 1,32,2,32,32", log)
    End Sub

    <Fact>
    Public Sub B2_TheDayViewMarksEachWorkDayInTheRowOfItsMaterial()
        ' Material 1 on the second day and then the first (laid out in that order), material 2 on the third and fifth.
        Lay(1, 0, 1, At(24 + 8), 1, 1, 2) : Lay(1, 0, 1, At(8), 1, 1, 2) : Lay(3, 0, 1, At(48 + 8), 2, 2, 10) : Lay(3, 0, 1, At(96 + 8), 2, 2, 10)
        Dim log As String = RunPart("frmMain|call BriroVo.Tests.Jobs.OrderGanttDays|result Cancel")
        ' Days are 15 wide from the row header, so days 1, 2, 3 and 5 sit at 0, 15, 30 and 60;
        ' True means the label taken before the switch is disposed.
        Assert.Contains("=> 1:0+15 1:15+15 2:30+15 2:60+15 | True", log)
    End Sub

    <Fact>
    Public Sub B3_TheEditFormTakesTheHoursOfTheMostSpecificRow()
        Cnn.Execute("Insert into WP_Hours(FID,FWorkCenterID,FMaterielID,FHours) Values(1,0,1,1),(1,0,0,2)")
        Lay(1, 5, 2, At(8))
        Dim log As String = RunPart("frmMain|call BriroVo.Tests.Jobs.GridAdd|result Cancel", "frmMPSEdit|call BriroVo.Tests.Jobs.FillTask")
        Assert.Contains("=> 10 pieces, 5 h", log)
        ' The 5 h task follows the 8-10 block: 2 h to 12, the 12-13 break, then 3 h to 16.
        Assert.Contains("=> 5:8-10 0:10-12 3c:12-13 0c:13-16", log)
        Assert.Equal("10 16", PlanLine(1))
    End Sub

    <Fact>
    Public Sub B4_TasksOfTheDayAreStartedFinishedAndUndoneWithTheirRefusals()
        Dim today As Date = Now.Date.AddHours(8)
        ModMPS.AppendTask(1, 0, 2, today, today.AddHours(2), Nothing, Nothing, Nothing, Data(1, 1, 4))
        ModMPS.AppendTask(1, 0, 1, today.AddHours(2), today.AddHours(3), Nothing, Nothing, Nothing, Data(1, 1, 6))
        ' FNumber 6 is marked started, and as a started later block it makes undoing the first
        ' task's finish refused.
        Cnn.Execute("Update WorkCenter_MPS set FStart=1 Where FNumber=6")
        Dim log As String = RunPart("frmMain|call BriroVo.Tests.Jobs.ProduceMgr|result Cancel", "frmProduceMgr|call BriroVo.Tests.Jobs.Tasks|result Cancel",
            "frmSetStart|click btnOnTime|click btnOK", "frmSetFinished|click btnOnTime|click btnOK", Yes(10))
        Assert.Contains("指定工作块还未开工，请先置开工！", log)
        Assert.Contains("指定工作块已经完工，不能再撤销开工状态！", log)
        Assert.Contains("指定工作块后续工作块已经开工，不能撤销完工！", log)
        ' 1,1,2 means started, finished, and 2 h for 8-10 on time; 0,0,0 is the state once both
        ' are undone.
        Assert.Contains("=> 2 tasks: 1,1,2 | 0,0,0", log)
    End Sub

    <Fact>
    Public Sub B5_GanttBlocksAreDraggedToAnotherCentreAndInsertedBefore()
        Lay(1, 0, 1, At(8), 1, 1, 2) : Lay(1, 0, 1, At(9), 2, 2, 3) : Lay(3, 0, 0.5, At(7))
        Dim log As String = RunPart("frmMain|call BriroVo.Tests.Jobs.GanttMoves|result Cancel", "frmMPSEdit|call BriroVo.Tests.Jobs.Repair")
        Assert.Contains("指定物料的工序不能在目标工作中心，请查看工序的工艺设置！", log)
        ' Centre 1 keeps one block at 8-9, centre 3 gets a 1 h block after 7-7.5, and when
        ' scrolled 200 right the row headers stay at Left 0.
        Assert.Contains("=> 0:8-9 / 0:7-7.5 0:7.5-8.5 / True / 0 at -200", log)
        ' Repair's 0.5 h entry at 7 pushes centre 3's blocks half an hour later.
        Assert.Equal("1:7-7.5 0:7.5-8 0:8-9", Rows(3))
    End Sub

    <Fact>
    Public Sub B5_AnEntryIsInsertedNeitherBeforeTheBreakItFollowsNorInsideASplitBlock()
        ' Centre 3's 2 h from 11 is split by the 12-13 break into 11-12 and 13-14.
        Lay(1, 0, 4, At(8)) : Lay(1, 0, 1, At(13)) : Lay(3, 0, 2, At(11))
        Dim log As String = RunPart("frmMain|call BriroVo.Tests.Jobs.InsertAfterBreak|result Cancel", "frmMPSEdit|call BriroVo.Tests.Jobs.EarlyHoliday",
            "frmMPSEdit|call BriroVo.Tests.Jobs.HourOff")
        Assert.Contains("起始时间不能小于前一个休息块的起始时间!", log)
        Assert.Equal("0:8-12 3c:12-13 0:13-14", Rows(1))
        ' After the first segment of a block split at 12:00, the entry would start at the section's end.
        Assert.Contains("下班时间必须大于起始时间！", log)
        Assert.Equal("0:11-12 3c:12-13 0c:13-14", Rows(3))
    End Sub

    <Fact>
    Public Sub B6_GraphBlocksAreEditedGivenOvertimeAndDeleted()
        Cnn.Execute("Update Bill_MPSPlan_Detail set FPlanNumber=10 Where FOrder=1")
        Lay(1, 0, 2, At(8), 1, 1, 4) : Lay(1, 0, 4, At(10), 1, 1, 6)
        Dim log As String = RunPart("frmMain|call BriroVo.Tests.Jobs.GraphEdits|result Cancel", "frmMPSEdit|call BriroVo.Tests.Jobs.MoreHours",
            "frmSetOverTime|call BriroVo.Tests.Jobs.Overtime", "frmSetOverTime|call BriroVo.Tests.Jobs.LaterOvertime", Yes(1))
        ' 3 h makes 8-11; overtime from 12.5 cuts the break; overtime from 15 lets 2 h run to 17
        ' and puts the last hour at 32-33.
        Assert.Contains("=> 0:8-11 0:11-12 3c:12-13 0c:13-16 / True / 0:8-11 0:11-12 3c:12-12.5 0c:12.5-15.5 / 0:8-11 0:11-12 3c:12-15 0c:15-17 3c:17-32 0c:32-33", log)
        ' One Yes deletes the second block.
        Assert.Equal("0:8-11", Rows(1))
        Assert.Equal("4 11", PlanLine(1))
    End Sub

    <Fact>
    Public Sub B7_GridRowsAreMovedByButtonAndByDragging()
        Lay(1, 0, 1, At(8)) : Lay(1, 0, 1.5, At(9)) : Lay(1, 0, 0.5, At(10.5))
        Dim log As String = RunPart("frmMain|call BriroVo.Tests.Jobs.GridMoves|result Cancel")
        ' 下移 swaps the first two rows; dragging the 0.5 h row onto row 0 puts it first.
        Assert.Contains("=> 0:8-9.5 0:9.5-10.5 0:10.5-11 / 0:8-8.5 0:8.5-10 0:10-11", log)
        Assert.Contains("后续有已开工或完工的任务，不能移动！", log)
        Assert.Equal("0:8-8.5 0:8.5-10 0:10-11", Rows(1))
    End Sub

    <Fact>
    Public Sub ReadOnly_WithoutTheSchedulingRightTheBoardsOnlyShow()
        Cnn.Execute("Insert into Sys_User(FID,FUserName) Values(2,'op')")
        Lay(1, 0, 1, At(9))
        Dim log As String = RunAs("op", "frmMain|call BriroVo.Tests.Jobs.ReadOnlyBoards|result Cancel")
        ' Only the four start and finish items stay enabled, and btnAdd is disabled.
        Assert.Contains("=> 设置开工,撤销开工,设置完工,撤销完工 | False", log)
        ' The refused drag leaves the block at 9-10.
        Assert.Equal("0:9-10", Rows(1))
    End Sub
End Class
