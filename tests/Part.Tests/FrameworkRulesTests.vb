' The framework rules that the project's code rests on: its SQL Server statements run on SQLite as
' written, and the pinyin initials.

Public Class FrameworkRulesTests
    ''' <summary>
    ''' Each test object gets its own database file in the temp folder, named by a new GUID, so rows
    ''' written by one test never reach another.
    ''' </summary>
    Private ReadOnly Cnn As New EasyDBConnection(Path.Combine(Path.GetTempPath(), "rules-" & Guid.NewGuid().ToString("N") & ".db"))

    Public Sub New()
        ' The three rows that every test reads: work center 1 has 08:00–09:30 (FPlanNumber NULL)
        ' and 10:00–12:00 on 2026-12-15, and work center 2 has 07:00–08:00 on 2026-12-16.
        Cnn.RunScript("CREATE TABLE T(FID INTEGER PRIMARY KEY, FWorkCenterID INTEGER, FStartTime DATETIME, FEndTime DATETIME, FPlanNumber REAL);")
        Cnn.Execute("Insert into T(FWorkCenterID,FStartTime,FEndTime,FPlanNumber) Values(1,'2026-12-15 08:00:00','2026-12-15 09:30:00',NULL)")
        Cnn.Execute("Insert into T(FWorkCenterID,FStartTime,FEndTime,FPlanNumber) Values(1,'2026-12-15 10:00:00','2026-12-15 12:00:00',5)")
        Cnn.Execute("Insert into T(FWorkCenterID,FStartTime,FEndTime,FPlanNumber) Values(2,'2026-12-16 07:00:00','2026-12-16 08:00:00',3)")
    End Sub

    <Fact>
    Public Sub SqlServerStatementsRunAsWritten()
        ' Of work center 1's two rows, Top 1 by descending start picks 10:00.
        Assert.Equal(New Date(2026, 12, 15, 10, 0, 0), Cnn.GetSingleValue("Select Top 1 FStartTime from T Where FWorkCenterID=1 Order by FStartTime desc"))
        Assert.Equal(2, Cnn.GetDataTable("Select distinct Top 2 FWorkCenterID from T Order by FWorkCenterID").Rows.Count)
        ' The subquery keeps only FID 3, the latest start, so the count is 1.
        Assert.Equal(1, CInt(Cnn.GetSingleValue("Select count(*) from T Where FID In (Select Top 1 FID from T Order by FStartTime desc)")))
        ' FID 1 holds NULL, so IsNull returns the 0.
        Assert.Equal(0.0, CDbl(Cnn.GetSingleValue("Select IsNull(FPlanNumber,0) from T Where FID=1")))
        ' The varchar length cuts style 120's text, giving the date alone at 10 characters and
        ' date and time at 19.
        Assert.Equal("2026-12-15", Cnn.GetSingleValue("Select convert(varchar(10),FStartTime,120) from T Where FID=1"))
        Assert.Equal("2026-12-15 08:00:00", Cnn.GetSingleValue("Select convert(varchar(19),FStartTime,120) from T Where FID=1"))
        Assert.Equal("2026.12.16", Cnn.GetSingleValue("Select convert(varchar(10),FStartTime,102) from T Where FID=3"))
        ' 08:00 to 09:30 is 90 minutes, which is 5400 seconds.
        Assert.Equal(5400, CInt(Cnn.GetSingleValue("Select DATEDIFF(second,FStartTime,FEndTime) from T Where FID=1")))
    End Sub

    <Fact>
    Public Sub ADateWrittenInTheCultureFormatComparesAsADate()
        ' The culture is restored in Finally so later code on this thread keeps its own.
        Dim culture As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("zh-CN")
            Dim nine As Date = New Date(2026, 12, 15, 9, 0, 0)
            ' Here the date is turned into text by the zh-CN culture, and of the three starts only
            ' 08:00 is before 09:00.
            Assert.Equal(1, CInt(Cnn.GetSingleValue("Select count(*) from T Where FStartTime<'" & nine & "'")))
            Cnn.Execute("Update T set FEndTime='" & nine & "' Where FID=2")
            Assert.Equal(nine, Cnn.GetSingleValue("Select FEndTime from T Where FID=2"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub NullsAndMissingRowsReadAsNothing()
        Assert.Null(Cnn.GetSingleValue("Select FPlanNumber from T Where FID=1"))
        ' When there is no row the value comes back as Nothing, and assigning that to a Date gives
        ' its default, year 1.
        Dim noRow As Date = Cnn.GetSingleValue("Select FStartTime from T Where FID=99")
        Assert.Equal(1, noRow.Year)
        Assert.Null(Cnn.GetSingleRow("Select * from T Where FID=99"))
    End Sub

    <Fact>
    Public Sub GetChineseSpellGivesThePinyinInitials()
        Dim fc As New EasyFC
        Assert.Equal("ZS", fc.GetChineseSpell("张三"))
        Assert.Equal("SCPC", fc.GetChineseSpell("生产排程"))
        ' Letters, digits and the hyphen pass through unchanged, and only 张 becomes Z.
        Assert.Equal("A1-Z", fc.GetChineseSpell("A1-张"))
    End Sub
End Class
