''' <summary>
''' Schedules work blocks on work centres as rows of WorkCenter_MPS, splitting each task at shift
''' ends and saved breaks. GetOffWorkTime finds where a task must stop. AppendTask writes the main
''' row and hands the rest to AppendTaskNextDay, which writes a break row plus child segments tied
''' to the main row by FParentWorkCenterID and FParentStartTime. InsertTask, DeleteTask, UpdateTask
''' and MoveTask first read the blocks that follow a point and then delete the rows in that span.
''' They then re-append those blocks in order, each starting where the previous one ended. The other
''' functions guard started or finished blocks and open the edit forms, and all database work in the
''' module goes through the shared Cnn connection.
''' </summary>
Module ModMPS
    Public EasyUser As New Win.EasyUser.EasyUser
    Public EasyBase As New Win.EasyBase.EasyBase
    Public EasyBill As New Win.EasyBill.EasyBill
    Public EasyFc As New Win.EasyFC
    Public EasyPrint As New Win.EasyPrint.EasyPrint
    ''' <summary>
    ''' Cnn has no value until it is assigned. Every query, insert and transaction here goes through
    ''' it, so a transaction begun by MoveTask or DeleteBlock also covers the DeleteTask and
    ''' InsertTask calls made inside it.
    ''' </summary>
    Public Cnn As Win.EasyDBConnection
    Public UserID As Integer
    ''' <summary>
    ''' One extra column for an MPS insert or update: the column name, the EasyFc field type that
    ''' chooses the mark placed around the value, and the value itself. SetExpandData fills seven of
    ''' these in a fixed order, and the Type 0 plan lookups rely on that order.
    ''' </summary>
    Structure MPSExpandData
        Public FieldName As String
        Public FieldType As Win.EasyFC.FieldType
        Public Value As Object
    End Structure
    ''' <summary>
    ''' Finds the first shift-section end that a task running from StartDateTime to EndDateTime runs
    ''' past. It returns the default date (Year 1) when the task fits, when the work centre has no
    ''' work class, or when no section ends after StartDateTime. Callers test Year &gt; 1 to
    ''' decide whether to split. On a hit, NextOnWorkDateTime is set to when work resumes.
    ''' </summary>
    Public Function GetNewOffWorkTime(ByVal WorkCenterID As Integer, ByVal StartDateTime As Date, ByVal EndDateTime As Date, ByRef NextOnWorkDateTime As Date) As Date
        Dim WorkClassID As Integer = Cnn.GetSingleValue("Select IsNull(FWorkClassID,0) from Base_WorkCenter Where FID=" & WorkCenterID)
        If WorkClassID > 0 Then
            ' StartDate is the calendar day on which each section's clock times are placed. It
            ' starts as the task's day and moves forward when a section crosses midnight, so all
            ' later sections land on the next day too.
            Dim StartDate As String = Format(StartDateTime, "yyyy-MM-dd")
            Dim OnWorkTime As Date
            Dim OffWorkTime As Date
            ' Disabled sections are ignored. The first section in FCode order whose end lies after
            ' the start is the one tested, so FCode order stands in for clock order.
            Dim dtSect As DataTable = Cnn.GetDataTable("Select * from Base_Work_Sect Where FParentID=" & WorkClassID & " And FDisabled=0 Order by FCode")
            For i As Integer = 0 To dtSect.Rows.Count - 1
                ' Section times are read as clock text and joined to StartDate, then converted to
                ' dates on assignment.
                OnWorkTime = StartDate & " " & dtSect.Rows(i).Item("FOnWorkTime")
                OffWorkTime = StartDate & " " & dtSect.Rows(i).Item("FOffWorkTime")
                ' A section whose on time is later than its off time spans midnight. For 22:00 to
                ' 06:00 the off time becomes 06:00 on the following day.
                If OnWorkTime > OffWorkTime Then
                    OffWorkTime = OffWorkTime.AddDays(1)
                    StartDate = Format(OffWorkTime, "yyyy-MM-dd")
                End If
                ' Sections that end at or before the start are passed over. With sections
                ' 08:00-12:00 and 13:00-17:00 and a start at 14:00, the first section is skipped
                ' and the second is tested.
                If OffWorkTime > StartDateTime Then
                    ' The test is strict, so a task ending exactly at a section end counts as
                    ' running past it. A 10:00-12:00 task against an 08:00-12:00 section returns
                    ' 12:00 as the off-work time.
                    If EndDateTime < OffWorkTime Then
                        Exit For
                    End If
                    GetNewOffWorkTime = OffWorkTime
                    ' Work resumes at the next section's on time on the same StartDate. With
                    ' 08:00-12:00 and 13:00-17:00, a 10:00-14:00 task gets off-work 12:00 and
                    ' resume 13:00.
                    If i < dtSect.Rows.Count - 1 Then
                        NextOnWorkDateTime = StartDate & " " & dtSect.Rows(i + 1).Item("FOnWorkTime")
                    Else
                        ' After the last section, work resumes at the first section's on time.
                        ' When that time is earlier than the task end it moves one day on, so a
                        ' 15:00-19:00 task gets off-work 17:00 and resume 08:00 the next day.
                        NextOnWorkDateTime = StartDate & " " & dtSect.Rows(0).Item("FOnWorkTime")
                        If NextOnWorkDateTime < EndDateTime Then
                            NextOnWorkDateTime = NextOnWorkDateTime.AddDays(1)
                        End If
                    End If
                    Exit For
                End If
            Next
            dtSect.Dispose()
            dtSect = Nothing
        End If
    End Function
    ''' <summary>
    ''' Checks the break rows saved before a reschedule first. A task that starts before a break's
    ''' FStartTime and ends at or after it is cut at that break and resumes at the break's FEndTime.
    ''' The first matching row in table order wins, so callers pass breaks sorted by FStartTime. The
    ''' shift sections decide only when no saved break is crossed.
    ''' </summary>
    Private Function GetOldOffWorkTime(ByVal WorkCenterID As Integer, ByVal StartDateTime As Date, ByVal EndDateTime As Date, ByRef NextOnWorkDateTime As Date, ByVal dtBreakBlock As DataTable) As Date
        Dim dr As DataRow
        For Each dr In dtBreakBlock.Rows
            If StartDateTime < dr.Item("FStartTime") AndAlso EndDateTime >= dr.Item("FStartTime") Then
                NextOnWorkDateTime = dr.Item("FEndTime")
                Return dr.Item("FStartTime")
            End If
        Next
        Return GetNewOffWorkTime(WorkCenterID, StartDateTime, EndDateTime, NextOnWorkDateTime)
    End Function
    ''' <summary>
    ''' Uses the break-aware check when a break table is given and the shift-only check when the
    ''' table is Nothing. An empty table also reaches the shift check, after an empty loop.
    ''' </summary>
    Public Function GetOffWorkTime(ByVal WorkCenterID As Integer, ByVal StartDateTime As Date, ByVal EndDateTime As Date, ByRef NextOnWorkDateTime As Date, ByVal dtBreakBlock As DataTable) As Date
        If dtBreakBlock Is Nothing Then
            Return GetNewOffWorkTime(WorkCenterID, StartDateTime, EndDateTime, NextOnWorkDateTime)
        Else
            Return GetOldOffWorkTime(WorkCenterID, StartDateTime, EndDateTime, NextOnWorkDateTime, dtBreakBlock)
        End If
    End Function
    ''' <summary>
    ''' Writes everything of a split task after its first segment. That is a FType 3 break row from
    ''' OffWorkTime to NextOnWorkDateTime, then the next working segment, recursing while the
    ''' remainder still crosses an off-work time. Every row written here carries the main block's
    ''' centre and MainStartTime as parent keys, which is how UpdateTask and MoveTask find them. It
    ''' returns the end of the last segment, or the default date (Year 1) when OffWorkTime is unset.
    ''' </summary>
    Public Function AppendTaskNextDay(ByVal WorkCenterID As Integer, ByVal MainStartTime As Date, ByVal Type As Integer, ByVal Hours As Double, ByVal LessHours As Double, ByVal StartTime As Date, ByVal OffWorkTime As Date, ByVal NextOnWorkDateTime As Date, ByVal dtBreakBlock As DataTable, ByVal ExpandData() As MPSExpandData) As Date
        If OffWorkTime.Year > 1 Then
            Dim sSQL As String
            Dim OffWorkSeconds As Integer, EndTime As Date
            Dim SubHours As Double, FName As String, FValue As String, Mark As Char
            ' The break row is stored with FHours 0 and no expand columns.
            sSQL = "Insert Into WorkCenter_MPS(FParentWorkCenterID,FParentStartTime,FWorkCenterID,FType,FStartTime,FEndTime,FHours)" _
                & "Values(" & WorkCenterID & ",'" & Format(MainStartTime, "yyyy-MM-dd HH:mm:ss") & "'," & WorkCenterID & ",3,'" _
                & Format(OffWorkTime, "yyyy-MM-dd HH:mm:ss") & "','" & Format(NextOnWorkDateTime, "yyyy-MM-dd HH:mm:ss") & "',0)"
            Cnn.Execute(sSQL)
            ' LessHours is the time still to schedule. Converting it to whole seconds rounds to
            ' the nearest second, so 4.33 h becomes 15588 s.
            OffWorkSeconds = LessHours * 3600
            EndTime = DateAdd(DateInterval.Second, OffWorkSeconds, NextOnWorkDateTime)
            StartTime = NextOnWorkDateTime
            ' The remainder is checked from the resume time. NextOnWorkDateTime is passed by
            ' reference and is overwritten with the next resume time when another cut is found;
            ' the recursive call below then uses that value.
            OffWorkTime = GetOffWorkTime(WorkCenterID, NextOnWorkDateTime, EndTime, NextOnWorkDateTime, dtBreakBlock)
            If OffWorkTime.Year = 1 Then
                ' SubHours is the remainder's length rounded to two decimals by the 0.## format.
                ' For example, 80 minutes gives 1.33.
                SubHours = Format(DateDiff(DateInterval.Second, StartTime, EndTime) / 3600, "0.##")
                ' A remainder of zero writes no segment, as when the previous segment ended
                ' exactly on a shift end. The returned EndTime is then the resume time, so the
                ' next block starts there.
                If SubHours > 0 Then
                    ' Child segments record their own length in FSubHours and the whole task's
                    ' length in FHours.
                    FName = "FParentWorkCenterID,FParentStartTime,FWorkCenterID,FType,FStartTime,FEndTime,FSubHours,FHours"
                    FValue = WorkCenterID & ",'" & Format(MainStartTime, "yyyy-MM-dd HH:mm:ss") & "'," & WorkCenterID & "," & Type & ",'" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") _
                        & "','" & Format(EndTime, "yyyy-MM-dd HH:mm:ss") & "'," & Format(DateDiff(DateInterval.Second, StartTime, EndTime) / 3600, "0.##") & "," & Hours
                    For i As Integer = 0 To ExpandData.GetUpperBound(0)
                        FName = FName & "," & ExpandData(i).FieldName
                        Mark = EasyFc.GetMark(ExpandData(i).FieldType)
                        ' Each expand value is wrapped in the mark that EasyFc.GetMark returns for
                        ' its field type, with any apostrophe doubled. A Nothing value becomes an
                        ' empty string between the marks.
                        FValue = FValue & "," & Mark & Replace(ExpandData(i).Value & "", "'", "''") & Mark
                    Next
                    sSQL = "Insert Into WorkCenter_MPS(" & FName & ")Values(" & FValue & ")"
                    Cnn.Execute(sSQL)
                End If
            Else
                ' The remainder crosses another off-work time, so this segment stops there and the
                ' rest goes to the recursion. Trace with sections 08:00-12:00 and 13:00-17:00: a 6
                ' h task from 10:00 writes 10:00-12:00, then here 13:00-17:00, because ending on
                ' the section end counts as a cut. The recursion with 0 h then writes a break to
                ' 08:00 next day and no segment, and returns 08:00.
                EndTime = OffWorkTime
                SubHours = Format(DateDiff(DateInterval.Second, StartTime, EndTime) / 3600, "0.##")
                FName = "FParentWorkCenterID,FParentStartTime,FWorkCenterID,FType,FStartTime,FEndTime,FSubHours,FHours"
                FValue = WorkCenterID & ",'" & Format(MainStartTime, "yyyy-MM-dd HH:mm:ss") & "'," & WorkCenterID & "," & Type & ",'" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") _
                    & "','" & Format(EndTime, "yyyy-MM-dd HH:mm:ss") & "'," & SubHours & "," & Hours
                For i As Integer = 0 To ExpandData.GetUpperBound(0)
                    FName = FName & "," & ExpandData(i).FieldName
                    Mark = EasyFc.GetMark(ExpandData(i).FieldType)
                    FValue = FValue & "," & Mark & Replace(ExpandData(i).Value & "", "'", "''") & Mark
                Next
                sSQL = "Insert Into WorkCenter_MPS(" & FName & ")Values(" & FValue & ")"
                Cnn.Execute(sSQL)
                ' Each level subtracts its rounded SubHours, so rounding differences carry into
                ' the remainder. The recursion stops once a remainder fits before the next
                ' off-work time.
                EndTime = AppendTaskNextDay(WorkCenterID, MainStartTime, Type, Hours, LessHours - SubHours, StartTime, OffWorkTime, NextOnWorkDateTime, dtBreakBlock, ExpandData)
            End If
            Return EndTime
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Writes one block starting at StartTime and returns where it ends; callers use that as the
    ''' next block's start. Types 0 to 2 are cut at OffWorkTime, and the rest is written by
    ''' AppendTaskNextDay as children of the main row. Other types are written as one row from
    ''' StartTime to EndTime, with no split and no expand columns. OffWorkTime and
    ''' NextOnWorkDateTime come from a prior GetOffWorkTime or GetNewOffWorkTime call for the same
    ''' span.
    ''' </summary>
    Public Function AppendTask(ByVal WorkCenterID As Integer, ByVal Type As Integer, ByVal Hours As Double, ByVal StartTime As Date, ByVal EndTime As Date _
        , ByVal OffWorkTime As Date, ByVal NextOnWorkDateTime As Date, ByVal dtBreakBlock As DataTable, ByVal ExpandData() As MPSExpandData) As Date
        Dim sSQL As String
        If Type <= 2 Then
            ' The main row covers only the first segment: up to the off-work time when one is set,
            ' otherwise the whole span.
            EndTime = IIf(OffWorkTime.Year > 1, OffWorkTime, EndTime)
            Dim SubHours As Double = Format(DateDiff(DateInterval.Second, StartTime, EndTime) / 3600, "0.##")
            ' A zero-length first segment, as when StartTime equals the off-work time, writes no
            ' main row. A shorter one than SubHours can show, under 18 s, still writes it.
            If EndTime > StartTime Then
                ' Main rows leave the parent columns empty. InsertTask, DeleteTask and UpdateTask
                ' pick the blocks to re-append by IsNull(FParentWorkCenterID,0)=0.
                Dim FName As String = "FWorkCenterID,FType,FStartTime,FEndTime,FSubHours,FHours"
                Dim FValue As String = WorkCenterID & "," & Type & ",'" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") _
                    & "','" & Format(EndTime, "yyyy-MM-dd HH:mm:ss") & "'," & SubHours & "," & Hours
                Dim Mark As Char
                For i As Integer = 0 To ExpandData.GetUpperBound(0)
                    FName = FName & "," & ExpandData(i).FieldName
                    Mark = EasyFc.GetMark(ExpandData(i).FieldType)
                    FValue = FValue & "," & Mark & Replace(ExpandData(i).Value & "", "'", "''") & Mark
                Next
                sSQL = "Insert Into WorkCenter_MPS(" & FName & ")Values(" & FValue & ")"
                Cnn.Execute(sSQL)
            End If
            If OffWorkTime.Year > 1 Then
                ' The main row's own StartTime becomes the parent start of every continuation row.
                ' Hours minus the first segment's rounded length is the time still to place.
                EndTime = AppendTaskNextDay(WorkCenterID, StartTime, Type, Hours, Hours - SubHours, StartTime, OffWorkTime, NextOnWorkDateTime, dtBreakBlock, ExpandData)
            End If
            ' For a Type 0 block tied to both a plan and a sales order, the latest end of any MPS
            ' row for the same plan, order, material and procedure becomes the plan line's
            ' FPlanFinishedDate. This relies on ExpandData slots 0 to 3 holding FPlanBillID,
            ' FSaleOrderBillID, FMaterielID and FWorkingProcedureID, as SetExpandData fills them.
            ' It runs after the continuation, so the segments just written are counted.
            If Type = 0 Then
                If ExpandData(0).Value > 0 And ExpandData(1).Value > 0 Then
                    sSQL = "Select Top 1 FEndTime from WorkCenter_MPS Where FPlanBillID=" _
                        & ExpandData(0).Value & " And FSaleOrderBillID=" & ExpandData(1).Value _
                        & " And FMaterielID=" & ExpandData(2).Value & " And FWorkingProcedureID=" & ExpandData(3).Value & " Order by FEndTime desc"
                    Dim FinishedDate As Date = Cnn.GetSingleValue(sSQL)
                    ' The Year > 1 test skips the update when the lookup yields the default date.
                    If FinishedDate.Year > 1 Then
                        sSQL = "Update Bill_MPSPlan_Detail set FPlanFinishedDate='" & Format(FinishedDate, "yyyy-MM-dd HH:mm:ss") _
                            & "' Where FBillID=" & ExpandData(0).Value & " And FSaleOrderBillID=" & ExpandData(1).Value _
                            & " And FMaterielID=" & ExpandData(2).Value & " And FWorkingProcedureID=" & ExpandData(3).Value
                        Cnn.Execute(sSQL)
                    End If
                End If
            End If
        Else
            ' Unsplit types keep the caller's EndTime, which is returned unchanged.
            sSQL = "Insert Into WorkCenter_MPS(FWorkCenterID,FType,FStartTime,FEndTime,FHours)" _
                & "Values(" & WorkCenterID & "," & Type & ",'" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") _
                & "','" & Format(EndTime, "yyyy-MM-dd HH:mm:ss") & "'," & Hours & ")"
            Cnn.Execute(sSQL)
        End If
        Return EndTime
    End Function
    ''' <summary>
    ''' Writes a child segment of an existing main block, identified by WorkCenterID and
    ''' MainStartTime, then continues the remainder the way AppendTask does. LessHours is the time
    ''' still to schedule for that block and Hours is its total. A segment whose length rounds to
    ''' 0.00 hours is not written.
    ''' </summary>
    Public Function AppendSubTask(ByVal WorkCenterID As Integer, ByVal MainStartTime As Date, ByVal Type As Integer, ByVal Hours As Double, ByVal LessHours As Double, ByVal StartTime As Date, ByVal EndTime As Date _
        , ByVal OffWorkTime As Date, ByVal NextOnWorkDateTime As Date, ByVal dtBreakBlock As DataTable, ByVal ExpandData() As MPSExpandData) As Date
        EndTime = IIf(OffWorkTime.Year > 1, OffWorkTime, EndTime)
        Dim SubHours As Double = Format(DateDiff(DateInterval.Second, StartTime, EndTime) / 3600, "0.##")
        If SubHours > 0 Then
            ' Unlike AppendTask's main row, this row carries the parent keys, so it belongs to the
            ' main block at MainStartTime.
            Dim FName As String = "FParentWorkCenterID,FParentStartTime,FWorkCenterID,FType,FStartTime,FEndTime,FSubHours,FHours"
            Dim FValue As String = WorkCenterID & ",'" & Format(MainStartTime, "yyyy-MM-dd HH:mm:ss") & "'," & WorkCenterID & "," & Type & ",'" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") _
                & "','" & Format(EndTime, "yyyy-MM-dd HH:mm:ss") & "'," & SubHours & "," & Hours
            Dim Mark As Char
            For i As Integer = 0 To ExpandData.GetUpperBound(0)
                FName = FName & "," & ExpandData(i).FieldName
                Mark = EasyFc.GetMark(ExpandData(i).FieldType)
                FValue = FValue & "," & Mark & Replace(ExpandData(i).Value & "", "'", "''") & Mark
            Next
            Dim sSQL As String = "Insert Into WorkCenter_MPS(" & FName & ")Values(" & FValue & ")"
            Cnn.Execute(sSQL)
        End If
        If OffWorkTime.Year > 1 Then
            ' The continuation subtracts this segment's rounded hours from LessHours, not from
            ' Hours.
            EndTime = AppendTaskNextDay(WorkCenterID, MainStartTime, Type, Hours, LessHours - SubHours, StartTime, OffWorkTime, NextOnWorkDateTime, dtBreakBlock, ExpandData)
        End If
        If Type = 0 Then
            If ExpandData(0).Value > 0 And ExpandData(1).Value > 0 Then
                Dim sSQL As String = "Select Top 1 FEndTime from WorkCenter_MPS Where FPlanBillID=" _
                    & ExpandData(0).Value & " And FSaleOrderBillID=" & ExpandData(1).Value _
                    & " And FMaterielID=" & ExpandData(2).Value & " And FWorkingProcedureID=" & ExpandData(3).Value & " Order by FEndTime desc"
                Dim FinishedDate As Date = Cnn.GetSingleValue(sSQL)
                If FinishedDate.Year > 1 Then
                    sSQL = "Update Bill_MPSPlan_Detail set FPlanFinishedDate='" & Format(FinishedDate, "yyyy-MM-dd HH:mm:ss") _
                        & "' Where FBillID=" & ExpandData(0).Value & " And FSaleOrderBillID=" & ExpandData(1).Value _
                        & " And FMaterielID=" & ExpandData(2).Value & " And FWorkingProcedureID=" & ExpandData(3).Value
                    Cnn.Execute(sSQL)
                End If
            End If
        End If
        Return EndTime
    End Function
    ''' <summary>
    ''' Fills the seven expand slots from an MPS row in a fixed order and returns the same array.
    ''' The caller's array is therefore changed as well and needs at least seven elements, which is
    ''' why callers use Dim ExpandData(6). Loops reuse one array, so each call overwrites the
    ''' previous row's values. Only these seven columns, plus the FType and FHours the caller
    ''' passes, carry over when a block is re-appended.
    ''' </summary>
    Public Function SetExpandData(ByVal dr As DataRow, ByVal ExpandData() As MPSExpandData) As MPSExpandData()
        ExpandData(0).FieldName = "FPlanBillID" : ExpandData(0).FieldType = Win.EasyFC.FieldType.dbeInteger : ExpandData(0).Value = dr("FPlanBillID")
        ExpandData(1).FieldName = "FSaleOrderBillID" : ExpandData(1).FieldType = Win.EasyFC.FieldType.dbeInteger : ExpandData(1).Value = dr("FSaleOrderBillID")
        ExpandData(2).FieldName = "FMaterielID" : ExpandData(2).FieldType = Win.EasyFC.FieldType.dbeInteger : ExpandData(2).Value = dr("FMaterielID")
        ExpandData(3).FieldName = "FWorkingProcedureID" : ExpandData(3).FieldType = Win.EasyFC.FieldType.dbeInteger : ExpandData(3).Value = dr("FWorkingProcedureID")
        ExpandData(4).FieldName = "FMouldID" : ExpandData(4).FieldType = Win.EasyFC.FieldType.dbeInteger : ExpandData(4).Value = dr("FMouldID")
        ExpandData(5).FieldName = "FNumber" : ExpandData(5).FieldType = Win.EasyFC.FieldType.dbeInteger : ExpandData(5).Value = dr("FNumber")
        ExpandData(6).FieldName = "FComment" : ExpandData(6).FieldType = Win.EasyFC.FieldType.dbeString : ExpandData(6).Value = dr("FComment")
        SetExpandData = ExpandData
    End Function
    ''' <summary>
    ''' Puts a new block at StartTime and pushes every later block of the centre behind it. It first
    ''' reads main rows from StartTime on, including a block starting exactly there, then break rows
    ''' from StartTime on, and only then deletes all rows from StartTime on. The reads must come
    ''' first because the two tables then hold the only copy of the old schedule. The new block uses
    ''' the caller's OffWorkTime, while each re-appended block gets a fresh cut from the saved
    ''' breaks and the shifts.
    ''' </summary>
    Public Sub InsertTask(ByVal WorkCenterID As Integer, ByVal Type As Integer _
        , ByVal Hours As Double, ByVal StartTime As Date, ByVal EndTime As Date, ByVal OffWorkTime As Date _
        , ByVal NextOnWorkDateTime As Date, ByVal ExpandData() As MPSExpandData)
        Dim sSQL As String = "Select * from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>='" _
            & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "' And IsNull(FParentWorkCenterID,0)=0 Order by FStartTime"
        Dim dtMain As DataTable = Cnn.GetDataTable(sSQL)
        sSQL = "Select * from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>='" _
            & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "' And FType=3 Order by FStartTime"
        Dim dtBreak As DataTable = Cnn.GetDataTable(sSQL)
        sSQL = "Delete from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>='" _
            & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'"
        Cnn.Execute(sSQL)
        ' Re-appended blocks are packed end to end: each starts at the end returned for the
        ' previous one.
        StartTime = AppendTask(WorkCenterID, Type, Hours, StartTime, EndTime, OffWorkTime, NextOnWorkDateTime, dtBreak, ExpandData)
        Dim dr As DataRow
        For Each dr In dtMain.Rows
            ' Each block's span is its stored FHours; 2.5 h from 13:00 gives an EndTime of 15:30
            ' before any cut.
            EndTime = DateAdd(DateInterval.Second, dr("FHours") * 3600, StartTime)
            ' NextOnWorkDateTime is reset because GetOffWorkTime writes it only when it finds a
            ' cut.
            NextOnWorkDateTime = Nothing
            OffWorkTime = GetOffWorkTime(WorkCenterID, StartTime, EndTime, NextOnWorkDateTime, dtBreak)
            StartTime = AppendTask(WorkCenterID, dr("FType"), dr("FHours"), StartTime, EndTime, OffWorkTime, NextOnWorkDateTime, dtBreak, SetExpandData(dr, ExpandData))
        Next
        dtMain.Dispose()
        dtMain = Nothing
        dtBreak.Dispose()
        dtBreak = Nothing
    End Sub
    ''' <summary>
    ''' Removes the block starting at StartTime and moves every later block forward to close the
    ''' gap. The main-row query uses &gt;, so the removed block itself is left out, while the break
    ''' query and the delete use &gt;= and so also take its breaks and child segments. Saved breaks
    ''' still cut re-packed blocks that cross them. It opens no transaction of its own; MoveTask and
    ''' DeleteBlock call it inside theirs.
    ''' </summary>
    Public Sub DeleteTask(ByVal WorkCenterID As Integer, ByVal StartTime As Date)
        Dim sSQL As String = "Select * from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>'" _
            & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "' And IsNull(FParentWorkCenterID,0)=0 Order by FStartTime"
        Dim dtMain As DataTable = Cnn.GetDataTable(sSQL)
        sSQL = "Select * from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>='" _
            & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "' And FType=3 Order by FStartTime"
        Dim dtBreak As DataTable = Cnn.GetDataTable(sSQL)
        sSQL = "Delete from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>='" _
            & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'"
        Cnn.Execute(sSQL)
        Dim EndTime As Date, NextOnWorkDateTime As Date, OffWorkTime As Date
        Dim ExpandData(6) As MPSExpandData
        Dim dr As DataRow
        For Each dr In dtMain.Rows
            ' The first re-appended block starts at the removed block's start. Deleting a 3 h
            ' block at 08:00 leaves a following 2 h block at 08:00-10:00 when no cut falls inside.
            EndTime = DateAdd(DateInterval.Second, dr("FHours") * 3600, StartTime)
            NextOnWorkDateTime = Nothing
            OffWorkTime = GetOffWorkTime(WorkCenterID, StartTime, EndTime, NextOnWorkDateTime, dtBreak)
            StartTime = AppendTask(WorkCenterID, dr("FType"), dr("FHours"), StartTime, EndTime, OffWorkTime, NextOnWorkDateTime, dtBreak, SetExpandData(dr, ExpandData))
        Next
        dtMain.Dispose()
        dtMain = Nothing
    End Sub
    ''' <summary>
    ''' Applies an edit to the block stored at MainStartTime. When the first segment keeps its
    ''' hours, start, end and type, only the expand columns are rewritten on the block and its
    ''' children. Otherwise a main block is rebuilt from the new values and every later block is
    ''' re-packed behind it. A changed child segment is not rewritten here, and a MainStartTime with
    ''' no stored row does nothing.
    ''' </summary>
    Public Sub UpdateTask(ByVal WorkCenterID As Integer, ByVal MainStartTime As Date, ByVal Type As Integer, ByVal Hours As Double, ByVal StartTime As Date, ByVal EndTime As Date _
        , ByVal OffWorkTime As Date, ByVal NextOnWorkDateTime As Date, ByVal ExpandData() As MPSExpandData)
        Dim sSQL As String
        ' Only a row at exactly MainStartTime matches. IsNull turns a missing parent into 0 for
        ' the main-or-child test below.
        Dim dr As DataRow = Cnn.GetSingleRow("Select IsNull(FParentWorkCenterID,0) as FParentWorkCenterID,FWorkCenterID,FType,FHours,FStartTime,FEndTime from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" & Format(MainStartTime, "yyyy-MM-dd HH:mm:ss") & "'")
        If dr Is Nothing Then
            Exit Sub
        Else
            Dim ModifyEndTime As Date
            ' The comparison uses the end of the first segment, since that is what the stored main
            ' row holds.
            If OffWorkTime.Year = 1 Then
                ModifyEndTime = EndTime
            Else
                ModifyEndTime = OffWorkTime
            End If
            If Hours = dr.Item("FHours") And StartTime = MainStartTime And ModifyEndTime = dr.Item("FEndTime") And Type = dr.Item("FType") Then
                sSQL = "Update WorkCenter_MPS set "
                Dim Mark As Char
                For i As Integer = 0 To ExpandData.GetUpperBound(0)
                    Mark = EasyFc.GetMark(ExpandData(i).FieldType)
                    sSQL = sSQL & ExpandData(i).FieldName & "=" & Mark & Replace(ExpandData(i).Value & "", "'", "''") & Mark & ","
                Next
                ' SQL binds AND before OR, so the WHERE matches the main row or any row whose
                ' parent keys point at it.
                sSQL = Left(sSQL, Len(sSQL) - 1) & " Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" & Format(MainStartTime, "yyyy-MM-dd HH:mm:ss") _
                    & "' Or FParentWorkCenterID=" & WorkCenterID & " And FParentStartTime='" & Format(MainStartTime, "yyyy-MM-dd HH:mm:ss") & "'"
                Cnn.Execute(sSQL)
            Else
                If dr.Item("FParentWorkCenterID") = 0 Then
                    Dim dtMain As DataTable
                    ' Later main blocks are read strictly after MainStartTime so the edited block
                    ' is not appended twice. Breaks are read from the new StartTime.
                    sSQL = "Select * from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>'" _
                        & Format(MainStartTime, "yyyy-MM-dd HH:mm:ss") & "' And IsNull(FParentWorkCenterID,0)=0 Order by FStartTime"
                    dtMain = Cnn.GetDataTable(sSQL)
                    Dim dtBreak As DataTable
                    sSQL = "Select * from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>='" _
                        & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "' And FType=3 Order by FStartTime"
                    dtBreak = Cnn.GetDataTable(sSQL)
                    sSQL = "Delete from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>='" _
                        & Format(MainStartTime, "yyyy-MM-dd HH:mm:ss") & "'"
                    Cnn.Execute(sSQL)
                    ' An off-work time later than EndTime does not fall inside the block, so it is
                    ' passed as unset; the later blocks keep it until one of them reaches it.
                    StartTime = AppendTask(WorkCenterID, Type, Hours, StartTime, EndTime, IIf(OffWorkTime <= EndTime, OffWorkTime, Nothing), NextOnWorkDateTime, dtBreak, ExpandData)
                    For Each dr In dtMain.Rows
                        ' An unset OffWorkTime (Year 1) also passes this test, so a fresh cut is
                        ' computed for each following block.
                        If OffWorkTime <= EndTime Then
                            EndTime = DateAdd(DateInterval.Second, dr("FHours") * 3600, StartTime)
                            NextOnWorkDateTime = Nothing
                            OffWorkTime = GetOffWorkTime(WorkCenterID, StartTime, EndTime, NextOnWorkDateTime, dtBreak)
                        Else
                            ' Here the saved OffWorkTime and NextOnWorkDateTime are kept instead
                            ' of asking GetOffWorkTime again.
                            EndTime = DateAdd(DateInterval.Second, dr("FHours") * 3600, StartTime)
                        End If
                        StartTime = AppendTask(WorkCenterID, dr("FType"), dr("FHours"), StartTime, EndTime _
                            , IIf(OffWorkTime <= EndTime, OffWorkTime, Nothing), NextOnWorkDateTime, dtBreak, SetExpandData(dr, ExpandData))
                    Next
                    dtMain.Dispose()
                    dtMain = Nothing
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Moves the block at FromStartTime within its centre, before or after the block at
    ''' ToStartTime, or onto another centre. It returns True once the move is committed. Both paths
    ''' refuse when any block from the affected point on has FStart=1. Through SetFinished and
    ''' SetUnStart a finished block keeps FStart=1, so these checks also cover finished blocks.
    ''' Errors inside the transaction roll it back, show the message and return False.
    ''' </summary>
    Public Function MoveTask(ByVal FromWorkCenterID As Integer, ByVal FromStartTime As Date, ByVal ToWorkCenterID As Integer, ByVal ToStartTime As Date) As Boolean
        Dim sSQL As String, dr As DataRow
        If FromWorkCenterID = ToWorkCenterID Then
            ' The started check begins at whichever of the two times is earlier, since that is the
            ' first block the move rewrites.
            If FromStartTime < ToStartTime Then
                If Cnn.GetSingleValue("Select count(*) from WorkCenter_MPS Where FWorkCenterID=" & FromWorkCenterID & " And FStartTime>='" _
                            & Format(FromStartTime, "yyyy-MM-dd HH:mm:ss") & "' And FStart=1") > 0 Then
                    MsgBox("后续有已开工或完工的任务，不能移动！", MsgBoxStyle.Exclamation, "提示")
                    Return False
                End If
            Else
                If Cnn.GetSingleValue("Select count(*) from WorkCenter_MPS Where FWorkCenterID=" & FromWorkCenterID & " And FStartTime>='" _
                            & Format(ToStartTime, "yyyy-MM-dd HH:mm:ss") & "' And FStart=1") > 0 Then
                    MsgBox("后续有已开工或完工的任务，不能移动！", MsgBoxStyle.Exclamation, "提示")
                    Return False
                End If
            End If
            sSQL = "Select * from WorkCenter_MPS Where FWorkCenterID=" & FromWorkCenterID & " And FStartTime='" & Format(FromStartTime, "yyyy-MM-dd HH:mm:ss") & "'"
            Dim drFrom As DataRow = Cnn.GetSingleRow(sSQL)
            ' The moved block and the target block must both exist at exactly their times.
            If drFrom Is Nothing Then Return False
            sSQL = "Select * from WorkCenter_MPS Where FWorkCenterID=" & ToWorkCenterID & " And FStartTime='" & Format(ToStartTime, "yyyy-MM-dd HH:mm:ss") & "'"
            Dim drTo As DataRow = Cnn.GetSingleRow(sSQL)
            If drTo Is Nothing Then Return False
            Cnn.BeginTrans()
            Try
                Dim dtMain As DataTable, dtBreak As DataTable
                ' Moving later: blocks after the source, up to and including the target, are
                ' re-packed from the source's old start, and the moved block then goes after the
                ' target. The target's own child rows start after ToStartTime, outside the deleted
                ' range, so they are deleted by parent key.
                If FromStartTime < ToStartTime Then
                    sSQL = "Select * from WorkCenter_MPS Where FWorkCenterID=" & FromWorkCenterID _
                        & " And FStartTime>'" & Format(FromStartTime, "yyyy-MM-dd HH:mm:ss") _
                        & "' And FStartTime<='" & Format(ToStartTime, "yyyy-MM-dd HH:mm:ss") & "' And IsNull(FParentWorkCenterID,0)=0 order by FStartTime"
                    dtMain = Cnn.GetDataTable(sSQL)
                    ' Only FStartTime and FEndTime are read, which is all GetOldOffWorkTime uses.
                    sSQL = "Select FStartTime,FEndTime from WorkCenter_MPS Where FWorkCenterID=" & FromWorkCenterID _
                        & " And FStartTime between '" & Format(FromStartTime, "yyyy-MM-dd HH:mm:ss") _
                        & "' And '" & Format(ToStartTime, "yyyy-MM-dd HH:mm:ss") & "'" _
                        & " And FType=3 order by FStartTime"
                    dtBreak = Cnn.GetDataTable(sSQL)
                    sSQL = "Delete from WorkCenter_MPS Where FWorkCenterID=" & FromWorkCenterID _
                        & " And FStartTime between '" & Format(FromStartTime, "yyyy-MM-dd HH:mm:ss") _
                        & "' And '" & Format(ToStartTime, "yyyy-MM-dd HH:mm:ss") & "'"
                    Cnn.Execute(sSQL)
                    sSQL = "Delete from WorkCenter_MPS Where FParentWorkCenterID=" & FromWorkCenterID _
                        & " And FParentStartTime='" & Format(ToStartTime, "yyyy-MM-dd HH:mm:ss") & "'"
                    Cnn.Execute(sSQL)
                Else
                    ' Moving earlier: the moved block is placed at the target's start, and the
                    ' blocks from the target up to the source follow it. The source's child rows
                    ' are deleted by parent key. Breaks are read from the target's time on with no
                    ' upper bound.
                    sSQL = "Select * from WorkCenter_MPS Where FWorkCenterID=" & FromWorkCenterID _
                        & " And FStartTime>='" & Format(ToStartTime, "yyyy-MM-dd HH:mm:ss") _
                        & "' And FStartTime<'" & Format(FromStartTime, "yyyy-MM-dd HH:mm:ss") & "' And IsNull(FParentWorkCenterID,0)=0 order by FStartTime"
                    dtMain = Cnn.GetDataTable(sSQL)
                    sSQL = "Select FStartTime,FEndTime from WorkCenter_MPS Where FWorkCenterID=" & FromWorkCenterID _
                        & " And FStartTime >= '" & Format(ToStartTime, "yyyy-MM-dd HH:mm:ss") _
                        & "' And FType=3 order by FStartTime"
                    dtBreak = Cnn.GetDataTable(sSQL)
                    sSQL = "Delete from WorkCenter_MPS Where FWorkCenterID=" & FromWorkCenterID _
                        & " And FStartTime between '" & Format(ToStartTime, "yyyy-MM-dd HH:mm:ss") _
                        & "' And '" & Format(FromStartTime, "yyyy-MM-dd HH:mm:ss") & "'"
                    Cnn.Execute(sSQL)
                    sSQL = "Delete from WorkCenter_MPS Where FParentWorkCenterID=" & FromWorkCenterID _
                        & " And FParentStartTime='" & Format(FromStartTime, "yyyy-MM-dd HH:mm:ss") & "'"
                    Cnn.Execute(sSQL)
                End If
                Dim ExpandData(6) As MPSExpandData
                Dim StartTime As Date, EndTime As Date, OffWorkTime As Date, NextOnWorkDateTime As Date
                If FromStartTime < ToStartTime Then
                    StartTime = FromStartTime
                    For Each dr In dtMain.Rows
                        EndTime = DateAdd(DateInterval.Second, dr("FHours") * 3600, StartTime)
                        NextOnWorkDateTime = Nothing
                        OffWorkTime = GetOffWorkTime(FromWorkCenterID, StartTime, EndTime, NextOnWorkDateTime, dtBreak)
                        StartTime = AppendTask(FromWorkCenterID, dr("FType"), dr("FHours"), StartTime, EndTime, OffWorkTime, NextOnWorkDateTime, dtBreak, SetExpandData(dr, ExpandData))
                    Next
                    ' The moved block keeps its FType, FHours and expand fields and is appended
                    ' after the last re-packed block.
                    EndTime = DateAdd(DateInterval.Second, drFrom("FHours") * 3600, StartTime)
                    NextOnWorkDateTime = Nothing
                    OffWorkTime = GetOffWorkTime(FromWorkCenterID, StartTime, EndTime, NextOnWorkDateTime, dtBreak)
                    AppendTask(FromWorkCenterID, drFrom("FType"), drFrom("FHours"), StartTime, EndTime, OffWorkTime, NextOnWorkDateTime, dtBreak, SetExpandData(drFrom, ExpandData))
                Else
                    StartTime = ToStartTime
                    EndTime = DateAdd(DateInterval.Second, drFrom("FHours") * 3600, StartTime)
                    NextOnWorkDateTime = Nothing
                    OffWorkTime = GetOffWorkTime(FromWorkCenterID, StartTime, EndTime, NextOnWorkDateTime, dtBreak)
                    StartTime = AppendTask(FromWorkCenterID, drFrom("FType"), drFrom("FHours"), StartTime, EndTime, OffWorkTime, NextOnWorkDateTime, dtBreak, SetExpandData(drFrom, ExpandData))
                    For Each dr In dtMain.Rows
                        EndTime = DateAdd(DateInterval.Second, dr("FHours") * 3600, StartTime)
                        NextOnWorkDateTime = Nothing
                        OffWorkTime = GetOffWorkTime(FromWorkCenterID, StartTime, EndTime, NextOnWorkDateTime, dtBreak)
                        StartTime = AppendTask(FromWorkCenterID, dr("FType"), dr("FHours"), StartTime, EndTime, OffWorkTime, NextOnWorkDateTime, dtBreak, SetExpandData(dr, ExpandData))
                    Next
                End If
                Cnn.CommitTrans()
                dtMain.Dispose()
                dtMain = Nothing
                dtBreak.Dispose()
                dtBreak = Nothing
                Return True
            Catch ex As Exception
                Cnn.RollbackTrans()
                MsgBox("移动块失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Return False
            End Try
        Else
            ' Across centres, no block from the source block on in the source centre, and none
            ' from ToStartTime on in the target centre, may be started. With an unset ToStartTime
            ' the whole target centre is checked.
            If Cnn.GetSingleValue("Select count(*) from WorkCenter_MPS Where FWorkCenterID=" & FromWorkCenterID & " And FStartTime>='" _
                        & Format(FromStartTime, "yyyy-MM-dd HH:mm:ss") & "' And FStart=1") > 0 Then
                MsgBox("源工作中心后续有已开工或完工的任务，不能移动！", MsgBoxStyle.Exclamation, "提示")
                Return False
            End If
            If Cnn.GetSingleValue("Select count(*) from WorkCenter_MPS Where FWorkCenterID=" & ToWorkCenterID & " And FStartTime>='" _
                        & Format(ToStartTime, "yyyy-MM-dd HH:mm:ss") & "' And FStart=1") > 0 Then
                MsgBox("目标工作中心后续有已开工或完工的任务，不能移动！", MsgBoxStyle.Exclamation, "提示")
                Return False
            End If
            sSQL = "Select * from WorkCenter_MPS Where FWorkCenterID=" & FromWorkCenterID & " And FStartTime='" & Format(FromStartTime, "yyyy-MM-dd HH:mm:ss") & "'"
            Dim dr1 As DataRow = Cnn.GetSingleRow(sSQL)
            If dr1 Is Nothing Then Return False
            ' Routing check: when the procedure has centre-specific WP_Hours rows for this
            ' material, one of them must name the target centre. A procedure with only centre-0
            ' rows may move to any centre.
            If EasyFc.IsNull(dr1.Item("FWorkingProcedureID"), 0, "", False) > 0 Then
                sSQL = "Select count(*) from WP_Hours Where FID=" & dr1.Item("FWorkingProcedureID") & " And FMaterielID=" & dr1.Item("FMaterielID") & " And FWorkCenterID>0"
                If Cnn.GetSingleValue(sSQL) > 0 Then
                    sSQL = "Select count(*) from WP_Hours Where FID=" & dr1.Item("FWorkingProcedureID") & " And FMaterielID=" & dr1.Item("FMaterielID") & " And FWorkCenterID=" & ToWorkCenterID
                    If Cnn.GetSingleValue(sSQL) = 0 Then
                        MsgBox("指定物料的工序不能在目标工作中心，请查看工序的工艺设置！", MsgBoxStyle.Exclamation, "提示")
                        Return False
                    End If
                End If
            End If
            Cnn.BeginTrans()
            Try
                ' The source block is removed and its later blocks re-packed before the target
                ' centre is touched, all inside this transaction.
                DeleteTask(FromWorkCenterID, FromStartTime)
                Dim ExpandData(6) As MPSExpandData
                ' A set ToStartTime inserts the block there and pushes the target's later blocks
                ' back. The moved block's first cut comes from shifts only, while the later blocks
                ' also use the target's saved breaks. The block keeps its source FHours rather
                ' than a value from GetHours.
                If ToStartTime.Year > 1 Then
                    Dim EndTime As Date, NextOnWorkDateTime As Date, OffWorkTime As Date
                    NextOnWorkDateTime = Nothing
                    EndTime = DateAdd(DateInterval.Second, dr1.Item("FHours") * 3600, ToStartTime)
                    OffWorkTime = GetNewOffWorkTime(ToWorkCenterID, ToStartTime, EndTime, NextOnWorkDateTime)
                    InsertTask(ToWorkCenterID, dr1.Item("FType"), dr1.Item("FHours"), ToStartTime, EndTime, OffWorkTime, NextOnWorkDateTime, SetExpandData(dr1, ExpandData))
                Else
                    Dim StartTime As Date, EndTime As Date, OffWorkTime As Date, NextDateTime As Date
                    ' Without a target time the block goes after the target's block with the
                    ' latest FStartTime, or at Now when that lookup yields the default date. No
                    ' break rows are consulted here.
                    StartTime = Cnn.GetSingleValue("Select Top 1 FEndTime from WorkCenter_MPS Where FWorkCenterID=" & ToWorkCenterID & " Order by FStartTime desc")
                    If StartTime.Year = 1 Then
                        StartTime = Now
                    End If
                    EndTime = DateAdd(DateInterval.Second, dr1.Item("FHours") * 3600, StartTime)
                    OffWorkTime = GetNewOffWorkTime(ToWorkCenterID, StartTime, EndTime, NextDateTime)
                    AppendTask(ToWorkCenterID, dr1.Item("FType"), dr1.Item("FHours"), StartTime, EndTime, OffWorkTime, NextDateTime, Nothing, SetExpandData(dr1, ExpandData))
                End If
                Cnn.CommitTrans()
                Return True
            Catch ex As Exception
                Cnn.RollbackTrans()
                MsgBox("移动块失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Return False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Looks up a procedure's standard hours in three steps: the exact centre and material, then
    ''' the material with FWorkCenterID 0, then the procedure with both 0. A result of 0 moves on to
    ''' the next step, so a stored 0 counts the same as a missing row.
    ''' </summary>
    Public Function GetHours(ByVal WorkProcedureID As Integer, ByVal WorkCenterID As Integer, ByVal MaterielID As Integer) As Double
        Dim Hours As Double
        Hours = Cnn.GetSingleValue("Select FHours from WP_Hours Where FID=" & WorkProcedureID _
            & " And FWorkCenterID=" & WorkCenterID & " And FMaterielID=" & MaterielID)
        If Hours = 0 Then
            Hours = Cnn.GetSingleValue("Select FHours from WP_Hours Where FID=" & WorkProcedureID _
            & " And FWorkCenterID=0 And FMaterielID=" & MaterielID)
            If Hours = 0 Then
                Hours = Cnn.GetSingleValue("Select FHours from WP_Hours Where FID=" & WorkProcedureID _
                & " And FWorkCenterID=0 And FMaterielID=0")
            End If
        End If
        Return Hours
    End Function
    Public Sub CheckMPS(ByVal WorkCenterID As Integer, ByVal StartTime As Date)
    End Sub
    ''' <summary>
    ''' Opens the start dialog for one block after a SetStart permission check, refusing a block
    ''' that is already started or finished. It returns True only when the dialog closes with OK. A
    ''' failed permission check returns False with no message from this function.
    ''' </summary>
    Public Function SetStart(ByVal WorkCenterID As Integer, ByVal StartTime As Date) As Boolean
        If EasyUser.CheckEnabledExtend("SetStart", True, 0) = False Then Exit Function
        Dim sSQL As String = "Select IsNull(FStart,0) from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'"
        ' IsNull(FStart,0) makes a missing flag read as not started.
        If Cnn.GetSingleValue(sSQL) Then
            MsgBox("指定工作块已经开工！", MsgBoxStyle.Exclamation, "提示")
        Else
            sSQL = "Select IsNull(FFinished,0) from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'"
            If Cnn.GetSingleValue(sSQL) Then
                MsgBox("指定工作块已经完工！", MsgBoxStyle.Exclamation, "提示")
            Else
                Dim fm As New frmSetStart
                fm.WorkCenterID = WorkCenterID
                fm.StartTime = StartTime
                If fm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    SetStart = True
                End If
                fm.Dispose()
                fm = Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' After a confirmation and the SetStart permission check, clears a block's start flag,
    ''' starter, actual start time and worker, unless the block is finished. Keeping finished blocks
    ''' started is what lets the later FStart=1 checks also catch finished work.
    ''' </summary>
    Public Function SetUnStart(ByVal WorkCenterID As Integer, ByVal StartTime As Date) As Boolean
        If MsgBox("确定撤销开工指定工作块？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Function
        If EasyUser.CheckEnabledExtend("SetStart", True, 0) = False Then Exit Function
        Dim sSQL As String = "Select IsNull(FFinished,0) from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'"
        If Cnn.GetSingleValue(sSQL) Then
            MsgBox("指定工作块已经完工，不能再撤销开工状态！", MsgBoxStyle.Exclamation, "提示")
        Else
            sSQL = "Update WorkCenter_MPS set FStart=0,FStarter='',FFactStartTime=null,FWorkerEmpID=0 Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" _
                & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'"
            Cnn.Execute(sSQL)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Requires the block to be started and not yet finished before opening the finish dialog, so
    ''' through this path a block cannot be finished without first being started.
    ''' </summary>
    Public Function SetFinished(ByVal WorkCenterID As Integer, ByVal StartTime As Date) As Boolean
        If EasyUser.CheckEnabledExtend("SetFinished", True, 0) = False Then Exit Function
        Dim sSQL As String = "Select IsNull(FStart,0) from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'"
        If Not CBool(Cnn.GetSingleValue(sSQL)) Then
            MsgBox("指定工作块还未开工，请先置开工！", MsgBoxStyle.Exclamation, "提示")
        Else
            sSQL = "Select IsNull(FFinished,0) from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'"
            If Cnn.GetSingleValue(sSQL) Then
                MsgBox("指定工作块已经完工！", MsgBoxStyle.Exclamation, "提示")
            Else
                Dim fm As New frmSetFinished
                fm.WorkCenterID = WorkCenterID
                fm.StartTime = StartTime
                If fm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    SetFinished = True
                End If
                fm.Dispose()
                fm = Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Clears a block's finish data, using the SetFinished permission. It refuses while any later
    ''' block on the centre is started, and the block's own start flag stays set.
    ''' </summary>
    Public Function SetUnFinished(ByVal WorkCenterID As Integer, ByVal StartTime As Date) As Boolean
        If MsgBox("确定撤销完工指定工作块？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Function
        If EasyUser.CheckEnabledExtend("SetFinished", True, 0) = False Then Exit Function
        Dim sSQL As String = "Select count(*) from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>'" _
            & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "' And FStart=1"
        If Cnn.GetSingleValue(sSQL) > 0 Then
            MsgBox("指定工作块后续工作块已经开工，不能撤销完工！", MsgBoxStyle.Exclamation, "提示")
        Else
            sSQL = "Update WorkCenter_MPS set FFinished=0,FFinisher='',FFactEndTime=null,FFactHours=0 Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" _
                & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'"
            Cnn.Execute(sSQL)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Opens the edit form in add mode for the centre; it returns True only on OK.
    ''' </summary>
    Public Function AddBlock(ByVal WorkCenterID As Integer) As Boolean
        Dim fm As New frmMPSEdit
        fm.AddOrEdit = Win.EasyUser.DBKeyAddOrEdit.dbeAdd
        fm.WorkCenterID = WorkCenterID
        If fm.ShowDialog = Windows.Forms.DialogResult.OK Then
            AddBlock = True
        End If
        fm.Dispose()
        fm = Nothing
    End Function
    ''' <summary>
    ''' Refuses when any block from StartTime on is started. Otherwise it opens the edit form in add
    ''' mode with the block to insert before.
    ''' </summary>
    Public Function InsertBlock(ByVal WorkCenterID As Integer, ByVal StartTime As Date) As Boolean
        Dim sSQL As String = "Select count(*) from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>='" _
            & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "' And FStart=1"
        If Cnn.GetSingleValue(sSQL) > 0 Then
            MsgBox("插入点之后已有已开工或完工的任务，不能插入！", MsgBoxStyle.Exclamation, "提示")
        Else
            Dim fm As New frmMPSEdit
            fm.AddOrEdit = Win.EasyUser.DBKeyAddOrEdit.dbeAdd
            fm.InsertBeforeWorkCenterID = WorkCenterID
            fm.InsertBeforeStartTime = StartTime
            If fm.ShowDialog = Windows.Forms.DialogResult.OK Then
                InsertBlock = True
            End If
            fm.Dispose()
            fm = Nothing
        End If
    End Function
    ''' <summary>
    ''' Refuses started or finished blocks, and blocks that have a started block after them. A main
    ''' block opens the edit form in edit mode, while a child segment (one with a parent centre)
    ''' opens the overtime form instead. A block with no stored row returns False with no message.
    ''' </summary>
    Public Function EditBlock(ByVal WorkCenterID As Integer, ByVal StartTime As Date) As Boolean
        Dim sSQL As String = "Select IsNull(FParentWorkCenterID,0) as FParentWorkCenterID,FStart,FFinished from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'"
        Dim dr As DataRow = Cnn.GetSingleRow(sSQL)
        If Not dr Is Nothing Then
            If dr.Item("FStart") Then
                MsgBox("指定块已开工，不能修改！", MsgBoxStyle.Exclamation, "提示")
                Exit Function
            End If
            If dr.Item("FFinished") Then
                MsgBox("指定块已完工，不能修改！", MsgBoxStyle.Exclamation, "提示")
                Exit Function
            End If
            sSQL = "Select count(*) from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>'" _
                & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "' And FStart=1"
            If Cnn.GetSingleValue(sSQL) > 0 Then
                MsgBox("后续有已开工或完工的任务，不能修改！", MsgBoxStyle.Exclamation, "提示")
            Else
                If dr.Item("FParentWorkCenterID") = 0 Then
                    Dim fm As New frmMPSEdit
                    fm.AddOrEdit = Win.EasyUser.DBKeyAddOrEdit.dbeEdit
                    fm.WorkCenterID = WorkCenterID
                    fm.StartTime = StartTime
                    If fm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        EditBlock = True
                    End If
                    fm.Dispose()
                    fm = Nothing
                Else
                    Dim fm As New frmSetOverTime
                    fm.WorkCenterID = WorkCenterID
                    fm.StartTime = StartTime
                    If fm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        EditBlock = True
                    End If
                    fm.Dispose()
                    fm = Nothing
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Deletes a block after checks, re-packs the later blocks of its centre and, for a Type 0
    ''' block tied to a plan and a sales order, adjusts the plan line. A missing block fails inside
    ''' the first Try, which shows the error and returns False.
    ''' </summary>
    Public Function DeleteBlock(ByVal WorkCenterID As Integer, ByVal StartTime As Date) As Boolean
        Dim sSQL As String, dr As DataRow
        Try
            sSQL = "Select FType,FStart,FFinished,FPlanBillID,FSaleOrderBillID,FMaterielID,FWorkingProcedureID,FNumber from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'"
            dr = Cnn.GetSingleRow(sSQL)
            If dr.Item("FStart") Or dr.Item("FFinished") Then
                MsgBox("指定块已经开工或完工，不能删除！", MsgBoxStyle.Exclamation, "提示")
                Return False
            End If
            sSQL = "Select count(*) from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID _
                & " And FStartTime>'" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "' And FStart=1"
            If Cnn.GetSingleValue(sSQL) > 0 Then
                MsgBox("后续有已开工或完工的任务，不能删除！", MsgBoxStyle.Exclamation, "提示")
                Return False
            End If
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("删除块失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Return False
        End Try
        Cnn.BeginTrans()
        Try
            ' DeleteTask must run before the finish-date lookup so the deleted block's own rows no
            ' longer count.
            DeleteTask(WorkCenterID, StartTime)
            If dr.Item("FType") = 0 AndAlso (dr.Item("FPlanBillID") > 0 And dr.Item("FSaleOrderBillID") > 0) Then
                sSQL = "Select Top 1 FEndTime from WorkCenter_MPS Where FPlanBillID=" _
                    & dr.Item("FPlanBillID") & " And FSaleOrderBillID=" & dr.Item("FSaleOrderBillID") _
                    & " And FMaterielID=" & dr.Item("FMaterielID") & " And FWorkingProcedureID=" & dr.Item("FWorkingProcedureID") & " Order by FEndTime desc"
                Dim FinishedDate As Date = Cnn.GetSingleValue(sSQL)
                ' FPlanNumber is lowered by the block's FNumber, with a Null count read as 0, so a
                ' plan line at 500 with a 120-piece block drops to 380. FPlanFinishedDate becomes
                ' the latest remaining end, or Null when no rows remain.
                sSQL = "Update Bill_MPSPlan_Detail set FPlanNumber=isnull(FPlanNumber,0)-" & dr.Item("FNumber") & ",FPlanFinishedDate=" _
                    & IIf(FinishedDate.Year = 1, "Null", "'" & Format(FinishedDate, "yyyy-MM-dd HH:mm:ss") & "'") & " Where FBillID=" & dr.Item("FPlanBillID") & " And FSaleOrderBillID=" & dr.Item("FSaleOrderBillID") _
                    & " And FMaterielID=" & dr.Item("FMaterielID") & " And FWorkingProcedureID=" & dr.Item("FWorkingProcedureID")
                Cnn.Execute(sSQL)
            End If
            Cnn.CommitTrans()
            Return True
        Catch ex As Exception
            ' After the rollback the function falls through and returns its default False.
            Cnn.RollbackTrans()
            MsgBox("删除块失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Function
End Module
