' The scheduling rules of ModMPS, run in this process on a database made from the schema script.

Public Class SchedulingRulesTests
    Public Sub New()
        NewDb(Path.GetTempFileName())
    End Sub

    <Fact>
    Public Sub ShiftSections_ATaskStopsAtTheFirstSectionEndItRunsPast()
        Dim nextOn As Date
        Assert.Equal(1, ModMPS.GetNewOffWorkTime(1, At(8.5), At(10), nextOn).Year)    ' fits
        Assert.Equal(At(12), ModMPS.GetNewOffWorkTime(1, At(10), At(14), nextOn))     ' across a section
        Assert.Equal(At(13), nextOn)
        Assert.Equal(At(17), ModMPS.GetNewOffWorkTime(1, At(15), At(19), nextOn))     ' past the last one of the day
        Assert.Equal(At(24 + 8), nextOn)
        Assert.Equal(At(24 + 6), ModMPS.GetNewOffWorkTime(2, At(23), At(24 + 8), nextOn)) ' a section over midnight
        Assert.Equal(At(24 + 7), nextOn)
        Assert.Equal(1, ModMPS.GetNewOffWorkTime(1, At(12), At(14), nextOn).Year)   ' from the end of a section: not split there
    End Sub

    <Fact>
    Public Sub InsertAndDeleteTask_PushLaterBlocksBackAndPullThemForward()
        Lay(1, 0, 2, At(8))
        Lay(1, 0, 1, At(10))
        Dim nextOn As Date, off As Date = ModMPS.GetNewOffWorkTime(1, At(10), At(13), nextOn)
        ModMPS.InsertTask(1, 1, 3, At(10), At(13), off, nextOn, Data(0, 0, 0))
        Assert.Equal("0:8-10 1:10-12 3c:12-13 1c:13-14 0:14-15", Rows(1))
        ModMPS.DeleteTask(1, At(10))
        Assert.Equal("0:8-10 0:10-11", Rows(1))
    End Sub

    <Fact>
    Public Sub UpdateTask_RewritesTheFieldsOrLaysOutTheLaterBlocksAgain()
        Lay(1, 0, 2, At(8))
        Lay(1, 0, 3, At(10))
        ' The same timing: only the fields change, on the block and on its segments.
        ModMPS.UpdateTask(1, At(10), 0, 3, At(10), At(13), At(12), At(13), Data(0, 0, 0, "改"))
        Assert.Equal(3, CInt(ModMPS.Cnn.GetSingleValue("Select count(*) from WorkCenter_MPS Where FComment='改'")))
        ' More hours on the first block: the later one follows it, split at the same break.
        ModMPS.UpdateTask(1, At(8), 0, 3, At(8), At(11), Nothing, Nothing, Data(0, 0, 0))
        Assert.Equal("0:8-11 0:11-12 3c:12-13 0c:13-15", Rows(1))
        ' An off-work time set past the block's end: the later blocks run on to it, and the one that reaches it is split there.
        Lay(3, 0, 3, At(13)) : Lay(3, 0, 0.5, At(16)) : Lay(3, 0, 1, At(16.5))
        ModMPS.UpdateTask(3, At(13), 0, 5, At(13), At(18), At(19), At(32), Data(0, 0, 0))
        Assert.Equal("0:13-18 0:18-18.5 0:18.5-19 3c:19-32 0c:32-32.5", Rows(3))
    End Sub

    <Fact>
    Public Sub MoveTask_LaterEarlierAndToAnotherCentre()
        Lay(1, 0, 1, At(8)) : Lay(1, 0, 1.5, At(9)) : Lay(1, 0, 0.5, At(10.5))
        Lay(3, 0, 1, At(8))
        Assert.True(ModMPS.MoveTask(1, At(8), 1, At(10.5)))     ' the first block after the last
        Assert.Equal("0:8-9.5 0:9.5-10 0:10-11", Rows(1))
        Assert.True(ModMPS.MoveTask(1, At(10), 1, At(8)))       ' and back before the first
        Assert.Equal("0:8-9 0:9-10.5 0:10.5-11", Rows(1))
        Assert.True(ModMPS.MoveTask(1, At(9), 3, At(9)))        ' the middle one to centre 3
        Assert.Equal("0:8-9 0:9-9.5", Rows(1))
        Assert.Equal("0:8-9 0:9-10.5", Rows(3))
    End Sub

    <Fact>
    Public Sub MoveTask_RefusesStartedBlocksAndCentresThatTheProcedureIsNotSetFor()
        Lay(1, 0, 1, At(8)) : Lay(1, 0, 1, At(9), 1, 1, 2) : Lay(3, 0, 1, At(8))
        Dim texts As String = Nothing
        Assert.False(Answered(Function() ModMPS.MoveTask(1, At(9), 3, At(9)), texts))
        Assert.Equal("指定物料的工序不能在目标工作中心，请查看工序的工艺设置！", texts)
        ModMPS.Cnn.Execute("Update WorkCenter_MPS set FStart=1 Where FWorkCenterID=3")
        Assert.False(Answered(Function() ModMPS.MoveTask(1, At(8), 3, At(8)), texts))
        Assert.Equal("目标工作中心后续有已开工或完工的任务，不能移动！", texts)
        ModMPS.Cnn.Execute("Update WorkCenter_MPS set FStart=1 Where FWorkCenterID=1 And FMaterielID=1")
        Assert.False(Answered(Function() ModMPS.MoveTask(1, At(8), 1, At(9)), texts))
        Assert.Equal("后续有已开工或完工的任务，不能移动！", texts)
        Assert.False(Answered(Function() ModMPS.MoveTask(1, At(8), 2, Nothing), texts))
        Assert.Equal("源工作中心后续有已开工或完工的任务，不能移动！", texts)
        Assert.Equal("0:8-9 0:9-10", Rows(1))
    End Sub

    <Fact>
    Public Sub GetHours_TakesTheMostSpecificRowThatIsNotZero()
        ModMPS.Cnn.Execute("Insert into WP_Hours(FID,FWorkCenterID,FMaterielID,FHours) Values(2,2,2,3),(2,0,2,2),(2,0,0,1),(2,3,2,0)")
        Dim mps As New Global.BriroVo.BriroVo
        Assert.Equal({3.0, 2.0, 1.0, 2.0, 0.0}, {mps.GetWorkHours(2, 2, 2), mps.GetWorkHours(2, 1, 2), mps.GetWorkHours(2, 1, 1), mps.GetWorkHours(2, 3, 2), mps.GetWorkHours(1, 2, 1)})
    End Sub

    <Fact>
    Public Sub DeleteBlock_TakesItsQuantityOffThePlanLineAndMovesTheFinishDate()
        ModMPS.Cnn.Execute("Update Bill_MPSPlan_Detail set FPlanNumber=10 Where FOrder=1")
        Lay(1, 0, 2, At(8), 1, 1, 4) : Lay(1, 0, 1, At(10), 1, 1, 6)
        Assert.Equal("10 11", PlanLine(1))
        Dim texts As String = Nothing
        Assert.True(Answered(Function() ModMPS.DeleteBlock(1, At(10)), texts))
        Assert.Equal("4 10", PlanLine(1))
        ModMPS.Cnn.Execute("Update WorkCenter_MPS set FStart=1")
        Assert.False(Answered(Function() ModMPS.DeleteBlock(1, At(8)), texts))
        Assert.Equal("指定块已经开工或完工，不能删除！", texts)
        ModMPS.Cnn.Execute("Update WorkCenter_MPS set FStart=0")
        Assert.True(Answered(Function() ModMPS.DeleteBlock(1, At(8)), texts))
        Assert.Equal("0", PlanLine(1))
    End Sub
End Class
