''' <summary>
''' Lets the user move the start of one WorkCenter_MPS schedule row and, when the task runs past the
''' end of a shift, choose its off-work time, then rebuilds the schedule from that row onward. Load
''' reads the row and its neighbours into fields that the OK handler uses as limits. Each change of
''' the new start runs dtNewOnWorkTime_ValueChanged, which recomputes the end, shows the off-work
''' picker only when a shift ends before the task does, and sets NextOnWorkDateTime. On OK, inside
''' one transaction, the preceding row's end is moved, rows from StartTime on are deleted and
''' re-created through AppendSubTask and AppendTask.
''' </summary>
Friend Class frmSetOverTime

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' WorkCenterID and StartTime must be set by the caller before the form loads; together they
    ''' identify the edited WorkCenter_MPS row.
    ''' </summary>
    Friend WorkCenterID As Integer
    Friend StartTime As Date
    Private EndTime As Date
    Private MinNewOnWorkTime, MaxNewOffWorkTime As Date
    ''' <summary>
    ''' Hours still left for this task, for example FHours 8 with 5 sub-hours already scheduled
    ''' leaves 3.
    ''' </summary>
    Private LessHours As Double
    ''' <summary>
    ''' Start of the next working period after the chosen off-work time; set in
    ''' dtNewOnWorkTime_ValueChanged and passed to AppendSubTask.
    ''' </summary>
    Private NextOnWorkDateTime As Date

    Private Sub frmSetOverTime_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)

        Dim aRow As DataRow = Cnn.GetSingleRow("Select FHours,FParentStartTime,FStartTime,FEndTime from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'")
        dtOldOnWorkTime.Value = aRow("FStartTime")
        dtEndWorkTime.Value = aRow("FEndTime")
        EndTime = aRow("FEndTime")
        ' Sums only pieces from the parent's start up to, not including, the edited row, so the
        ' edited piece itself is not counted.
        Dim SumHours As Double = Cnn.GetSingleValue("Select sum(FSubHours) from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>='" & Format(aRow("FParentStartTime"), "yyyy-MM-dd HH:mm:ss") & "' And FStartTime<'" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'")
        LessHours = aRow("FHours") - SumHours
        ' Changing this value can raise dtNewOnWorkTime_ValueChanged, which decides whether
        ' dtOffWorkTime is visible; the next line depends on that.
        dtNewOnWorkTime.Value = aRow("FStartTime")

        If dtOffWorkTime.Visible Then dtOffWorkTime.Value = aRow("FEndTime")

        ' The nearest earlier row; its start is the lowest allowed new start and its FEndTime is
        ' the one moved on OK.
        MinNewOnWorkTime = Cnn.GetSingleValue("Select Top 1 FStartTime from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime<'" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "' Order by FStartTime desc")

        ' A following FType 3 row bounds how late the off-work time may go; any other following
        ' row, or none, locks the off-work picker.
        aRow = Cnn.GetSingleRow("Select Top 1 FEndTime,FType from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>'" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "' Order by FStartTime")
        If Not aRow Is Nothing Then
            If aRow("FType") = 3 Then
                MaxNewOffWorkTime = aRow("FEndTime")
            Else
                dtOffWorkTime.Enabled = False
            End If
        Else
            dtOffWorkTime.Enabled = False
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If dtNewOnWorkTime.Value < MinNewOnWorkTime Then
            MsgBox("提前加班时间不能小于{" & MinNewOnWorkTime & "}！", MsgBoxStyle.Exclamation, "提示")
            dtNewOnWorkTime.Focus()
            Exit Sub
        End If

        If dtOffWorkTime.Visible Then
            If dtNewOnWorkTime.Value >= dtOffWorkTime.Value Then
                MsgBox("不允许没有工作时间！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            If dtOffWorkTime.Enabled AndAlso dtOffWorkTime.Value > MaxNewOffWorkTime Then
                MsgBox("延后加班时间不能大于{" & MaxNewOffWorkTime & "}！", MsgBoxStyle.Exclamation, "提示")
                dtOffWorkTime.Focus()
                Exit Sub
            End If
            ' With LessHours 3 at most 10800 seconds fit, so 08:00 to 12:00 is refused and the
            ' message suggests 11:00.
            If DateDiff(DateInterval.Second, dtNewOnWorkTime.Value, dtOffWorkTime.Value) > LessHours * 3600 Then
                MsgBox("无需这么多的工作时间，只需到[" & DateAdd(DateInterval.Second, LessHours * 3600, dtNewOnWorkTime.Value) & "]即可结束！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
        End If

        ' When neither the start nor a visible off-work time changed, nothing is written and
        ' DialogResult stays unset.
        If dtNewOnWorkTime.Value <> StartTime Or (dtOffWorkTime.Visible AndAlso dtOffWorkTime.Value <> EndTime) Then
            Cnn.BeginTrans()

            Dim Sql As String
            ' Only a moved start touches the earlier row, keeping its end adjacent to the new
            ' start.
            If dtNewOnWorkTime.Value <> dtOldOnWorkTime.Value Then
                Sql = "Update WorkCenter_MPS set FEndTime='" & Format(dtNewOnWorkTime.Value, "yyyy-MM-dd HH:mm:ss") & "' Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" & Format(MinNewOnWorkTime, "yyyy-MM-dd HH:mm:ss") & "'"
                Cnn.Execute(Sql)
            End If

            ' These rows are read before the delete below removes them, because the rebuild needs
            ' the edited row, the following top-level tasks and the FType 3 periods.
            Dim aRow As DataRow = Cnn.GetSingleRow("Select * from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime='" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'")
            Dim dt As DataTable = Cnn.GetDataTable("Select * from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>'" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "' And IsNull(FParentWorkCenterID,0)=0 Order By FStartTime")
            Dim dtBreak As DataTable = Cnn.GetDataTable("Select FStartTime,FEndTime from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>'" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "' And FType=3 order by FStartTime")
            Sql = "Delete from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>='" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "'"
            Cnn.Execute(Sql)

            Dim Expands(6) As MPSExpandData
            ' Re-creates the edited piece from the new start and returns where it ends; the
            ' off-work time is Nothing when the picker is hidden.
            Dim LastEndTime As Date = AppendSubTask(WorkCenterID, aRow("FParentStartTime"), aRow("FType"), aRow("FHours"), LessHours, dtNewOnWorkTime.Value, dtEndWorkTime.Value, IIf(dtOffWorkTime.Visible, dtOffWorkTime.Value, Nothing), NextOnWorkDateTime, dtBreak, SetExpandData(aRow, Expands))
            Dim TaskEndTime, TaskNextOnWorkTime, TaskOffWorkTime As Date
            ' Each following task is placed back to back from the previous end, with
            ' GetOffWorkTime finding a shift end inside its span.
            For Each aRow In dt.Rows
                ' TaskEndTime is LastEndTime plus the task's hours. For example, FHours 2.5
                ' adds 9000 seconds, so 08:00 becomes 10:30.
                TaskEndTime = DateAdd(DateInterval.Second, aRow("FHours") * 3600, LastEndTime)
                ' Cleared so no value from the previous task is passed into GetOffWorkTime.
                TaskNextOnWorkTime = Nothing
                TaskOffWorkTime = GetOffWorkTime(WorkCenterID, LastEndTime, TaskEndTime, TaskNextOnWorkTime, dtBreak)
                LastEndTime = AppendTask(WorkCenterID, aRow("FType"), aRow("FHours"), LastEndTime, TaskEndTime, TaskOffWorkTime, TaskNextOnWorkTime, dtBreak, SetExpandData(aRow, Expands))
            Next
            Cnn.CommitTrans()

            dt.Dispose() : dt = Nothing

            DialogResult = Windows.Forms.DialogResult.OK
        End If
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub dtNewOnWorkTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtNewOnWorkTime.ValueChanged
        ' Starts hidden; it is shown again only if a shift ends before the task does.
        lblOffWorkTime.Visible = False
        dtOffWorkTime.Visible = False
        dtOffWorkTime.Value = Nothing

        Dim dEnd As Date = DateAdd(DateInterval.Second, LessHours * 3600, dtNewOnWorkTime.Value)
        dtEndWorkTime.Value = dEnd

        ' A work class of 0 means no shift table applies, so the off-work picker stays hidden.
        Dim WorkClassID As Integer = Cnn.GetSingleValue("Select IsNull(FWorkClassID,0) from Base_WorkCenter Where FID=" & WorkCenterID)
        If WorkClassID > 0 Then
            Dim DateStr As String = Format(dtNewOnWorkTime.Value, "yyyy-MM-dd")
            Dim dtOnOffWorkTime As DataTable = Cnn.GetDataTable("Select * from Base_Work_Sect Where FParentID=" & WorkClassID & " And FDisabled=0 Order by FCode")
            Dim i As Integer
            Dim OnWorkTime, OffWorkTime As Date
            For i = 0 To dtOnOffWorkTime.Rows.Count - 1
                OnWorkTime = DateStr & " " & dtOnOffWorkTime.Rows(i)("FOnWorkTime")
                OffWorkTime = DateStr & " " & dtOnOffWorkTime.Rows(i)("FOffWorkTime")
                ' Overnight shift, for example 22:00 to 06:00: the off time moves to the next day
                ' and later shifts are dated from that day.
                If OnWorkTime > OffWorkTime Then
                    OffWorkTime = OffWorkTime.AddDays(1)
                    DateStr = Format(OffWorkTime, "yyyy-MM-dd")
                End If
                ' Only the first shift ending after the new start matters; the loop exits there
                ' whether or not the task outlasts it.
                If OffWorkTime > dtNewOnWorkTime.Value Then
                    If dEnd >= OffWorkTime Then
                        dtOffWorkTime.Value = OffWorkTime
                        lblOffWorkTime.Visible = True
                        dtOffWorkTime.Visible = True
                        If i < dtOnOffWorkTime.Rows.Count - 1 Then
                            NextOnWorkDateTime = DateStr & " " & dtOnOffWorkTime.Rows(i + 1)("FOnWorkTime")
                        Else
                            ' After the last shift the next start is the first shift, moved one
                            ' day ahead if it falls before the task end.
                            NextOnWorkDateTime = DateStr & " " & dtOnOffWorkTime.Rows(0)("FOnWorkTime")
                            If NextOnWorkDateTime < dEnd Then NextOnWorkDateTime = NextOnWorkDateTime.AddDays(1)
                        End If
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next
            dtOnOffWorkTime.Dispose() : dtOnOffWorkTime = Nothing

            dEnd = Cnn.GetSingleValue("Select Top 1 FEndTime from WorkCenter_MPS Where FWorkCenterID=" & WorkCenterID & " And FStartTime>'" & Format(StartTime, "yyyy-MM-dd HH:mm:ss") & "' And FType=3 Order By FStartTime")
            ' A following FType 3 row, when found, overrides the shift-based next start with its
            ' FEndTime; the default Date has year 1.
            If dEnd.Year > 1 Then
                NextOnWorkDateTime = dEnd
            End If
        End If
    End Sub
End Class
