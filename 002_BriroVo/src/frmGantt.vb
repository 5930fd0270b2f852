' Draws a Gantt chart of the production schedule for the chosen sale order. Choosing an order or
' pressing refresh calls the chart's DrawGanttChart, and the OnDrawGanttChart handler then fills
' the chart from the database. It adds one row per material and one work block per scheduled
' entry, and it widens the chart's date range to fit them. The skin is applied on load and again
' on every SkinChanged event from the shared user handler.
Imports Easy.Win.EasyUser
Imports Easy.Win.Input

Friend Class frmGantt
    ''' <summary>
    ''' Holds the shared handler from ModMPS.EasyUser so that SkinChanged reaches this form. It is
    ''' set on Load and cleared on Disposed.
    ''' </summary>
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler

    Private Sub cmbSaleOrder_ValueChanged(ByVal sender As System.Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles cmbSaleOrder.ValueChanged
        ' A value of 0 means no sale order is chosen, so nothing is drawn.
        If cmbSaleOrder.Value > 0 Then
            GanttChart1.DrawGanttChart()
        End If
    End Sub

    Private Sub frmGantt_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        ' Clearing the WithEvents field unhooks SkinChanged, so the shared handler no longer calls
        ' into this disposed form.
        UserEvent = Nothing
    End Sub

    Private Sub frmGantt_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ModMPS.EasyUser.SetSkin(Me)
        UserEvent = ModMPS.EasyUser.EventHandler
    End Sub

    Private Sub GanttChart1_OnDrawGanttChart(ByVal sender As Object, ByVal e As EventArgs) Handles GanttChart1.OnDrawGanttChart
        Dim sql As String
        Dim rowIndex As Integer
        Dim dt, dtMO As DataTable
        Dim dr, drMO As DataRow
        Dim lastTime As Date

        If cmbSaleOrder.Value = 0 Then
            Exit Sub
        End If

        ' The earliest scheduled start for the order, with its time cut off, becomes the chart's
        ' first day.
        sql = "Select Top 1 FStartTime from WorkCenter_MPS Where FSaleOrderBillID=" & CLng(cmbSaleOrder.Value) & " Order by FStartTime"
        GanttChart1.StartDate = CDate(ModMPS.Cnn.GetSingleValue(sql)).Date
        ' Year 1 is the default Date value. It is taken to mean the order has no schedule, so the
        ' chart is left unfilled.
        If GanttChart1.StartDate.Year = 1 Then
            Exit Sub
        End If

        ' Builds one chart row for each distinct material on checked plans (FCheck1=1) for this
        ' order.
        sql = "Select b.FMaterielID,m.FName as FMaterielName from Bill_MPSPlan_Base a inner join Bill_MPSPlan_Detail b on a.FBillID=b.FBillID left outer join Base_Materiel m on b.FMaterielID=m.FID Where a.FCheck1=1 And b.FSaleOrderBillID=" & CLng(cmbSaleOrder.Value) & " Group by b.FMaterielID,m.FName"
        dt = ModMPS.Cnn.GetDataTable(sql)
        For Each dr In dt.Rows
            ' Appending "" turns a null material name into an empty string.
            rowIndex = GanttChart1.AddRowHeader(dr.Item("FMaterielID"), dr.Item("FMaterielName") & "")
            ' At day zoom, blocks are whole days with no tooltip. Other zooms draw each schedule
            ' entry as it is stored.
            If GanttChart1.Zoom = ZoomEnum.Day Then
                ' Style 120 cut to 10 characters keeps only the date part, so DISTINCT merges
                ' entries that fall on the same days.
                dtMO = ModMPS.Cnn.GetDataTable("Select distinct convert(varchar(10),FStartTime,120) as FStartTime,convert(varchar(10),FEndTime,120) as FEndTime from WorkCenter_MPS Where FSaleOrderBillID=" & CLng(cmbSaleOrder.Value) & " And FMaterielID=" & CLng(dr.Item("FMaterielID")) & " Order by FStartTime,FEndTime")
                ' lastTime starts as the default Date (year 1) for each material, so its first row
                ' only records its start. The previous row's start day is drawn as a one-day block
                ' when a row ending on a later day follows it, and the last row's after the loop.
                lastTime = Nothing
                For Each drMO In dtMO.Rows
                    If lastTime.Year > 1 Then
                        ' For example, a previous start on day 1 and this row ending on day 3
                        ' gives 2, so day 1 is drawn. A row ending on day 1 gives 0, and day 1 is
                        ' not drawn here.
                        If DateDiff(DateInterval.Day, lastTime, CDate(drMO.Item("FEndTime"))) >= 1 Then
                            GanttChart1.AddWorkBlock(rowIndex, lastTime, lastTime.AddDays(1), Nothing, Nothing)
                        End If
                    End If
                    lastTime = drMO.Item("FStartTime")
                    ' Stretches the chart's end date to the latest end among this material's
                    ' entries.
                    If drMO.Item("FEndTime") > GanttChart1.EndDate Then
                        GanttChart1.EndDate = drMO.Item("FEndTime")
                    End If
                Next
                If lastTime.Year > 1 Then GanttChart1.AddWorkBlock(rowIndex, lastTime, lastTime.AddDays(1), Nothing, Nothing)
                dtMO.Dispose()
                dtMO = Nothing
            Else
                dtMO = ModMPS.Cnn.GetDataTable("Select p.FBillNo as FPlanBillNo,o.FBillNo as FSaleOrderBillNo,mt.FName as FMaterielName,md.FName as FMouldName,wp.FName as FWPName,a.FComment,a.FStartTime,a.FEndTime from WorkCenter_MPS a left outer join Base_Mould md on a.FMouldID=md.FID left outer join Base_Materiel mt on a.FMaterielID=mt.FID left outer join Base_WorkingProcedure wp on a.FWorkingProcedureID=wp.FID left outer join Bill_MPSPlan_Base p on a.FPlanBillID=p.FBillID left outer join Bill_SaleOrder_Base o on a.FSaleOrderBillID=o.FBillID Where a.FSaleOrderBillID=" & CLng(cmbSaleOrder.Value) & " And FMaterielID=" & CLng(dr.Item("FMaterielID")))
                For Each drMO In dtMO.Rows
                    Dim strTips As String
                    ' The tooltip has five lines: time range, material, working procedure, mould
                    ' and remark.
                    strTips = "时间:" & drMO.Item("FStartTime") & "至" & drMO.Item("FEndTime") & vbLf _
                    & "物料:" & drMO.Item("FMaterielName") & vbLf _
                    & "工序:" & drMO.Item("FWPName") & vbLf _
                    & "模具:" & drMO.Item("FMouldName") & vbLf _
                    & "备注:" & drMO.Item("FComment")
                    GanttChart1.AddWorkBlock(rowIndex, drMO.Item("FStartTime"), drMO.Item("FEndTime"), Nothing, strTips)
                    If drMO.Item("FEndTime") > GanttChart1.EndDate Then
                        GanttChart1.EndDate = drMO.Item("FEndTime")
                    End If
                Next
                dtMO.Dispose()
                dtMO = Nothing
            End If
        Next
        ' The material table is disposed only after every row's blocks are added.
        dt.Dispose()
        dt = Nothing
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Uses the same guard as the selection change, so a refresh without an order does nothing.
        If cmbSaleOrder.Value > 0 Then
            GanttChart1.DrawGanttChart()
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        ' Reapplies the current skin whenever the shared user handler reports that it changed.
        ModMPS.EasyUser.SetSkin(Me)
    End Sub
End Class
