' What the tests share: the master data, and the library's own rules to lay out and read a schedule.
' Centres 1 and 3 work the day class (08-12, 13-17), centre 2 the night class (22:00-06:00, 07-11);
' procedure 1 takes 0.5 h a piece of material 1, on centre 1 only; the approved plan MP001 of the sale
' order SO001 holds 10 of material 1 by procedure 1 and 20 of material 2 by procedure 2 (no hours).
Friend Module Plan
    Private Const Master As String =
        "INSERT INTO Base_Work_Class(FID,FCode,FName) VALUES (1,'01','白班'),(2,'02','夜班');" &
        "INSERT INTO Base_Work_Sect(FParentID,FCode,FOnWorkTime,FOffWorkTime) VALUES (1,'01','08:00:00','12:00:00'),(1,'02','13:00:00','17:00:00'),(2,'01','22:00:00','06:00:00'),(2,'02','07:00:00','11:00:00');" &
        "INSERT INTO Base_WorkCenter(FID,FCode,FName,FWorkClassID) VALUES (1,'01','一号机',1),(2,'02','二号机',2),(3,'03','三号机',1);" &
        "INSERT INTO Base_WorkingProcedure(FID,FCode,FName) VALUES (1,'01','车削'),(2,'02','钻孔');" &
        "INSERT INTO Base_Materiel(FID,FCode,FName) VALUES (1,'M1','齿轮'),(2,'M2','轴');" &
        "INSERT INTO WP_Hours(FID,FWorkCenterID,FMaterielID,FHours) VALUES (1,1,1,0.5);" &
        "INSERT INTO Bill_SaleOrder_Base(FBillID,FBillNo,FCheck1) VALUES (1,'SO001',1);" &
        "INSERT INTO Bill_MPSPlan_Base(FBillID,FBillNo,FCheck1) VALUES (1,'MP001',1);" &
        "INSERT INTO Bill_MPSPlan_Detail(FBillID,FOrder,FSaleOrderBillID,FMaterielID,FWorkingProcedureID,FNumber) VALUES (1,1,1,1,1,10),(1,2,1,2,2,20);"

    ' Tomorrow: the blocks go there, so that the boards, shown from today, hold them.
    Public ReadOnly Day As Date = Today.AddDays(1)
    Public Function At(ByVal hours As Double) As Date
        Return Day.AddMinutes(hours * 60)
    End Function

    ' A database made from the schema script with the master data; the library's rules use it.
    Public Function NewDb(ByVal file As String) As EasyDBConnection
        Dim cnn As New EasyDBConnection(file)
        cnn.RunScript(IO.File.ReadAllText(Path.Combine(BinFolder, "Schema.sql")))
        cnn.RunScript(Master)
        ModMPS.Cnn = cnn
        Return cnn
    End Function

    ' Lays out a block from start through AppendTask, split around the centre's sections; material and
    ' procedure put it on plan MP001 / order SO001. Returns its end.
    Public Function Lay(ByVal wc As Integer, ByVal type As Integer, ByVal hours As Double, ByVal start As Date, Optional ByVal mat As Integer = 0, Optional ByVal wp As Integer = 0, Optional ByVal number As Double = 0) As Date
        Dim finish As Date = start.AddMinutes(hours * 60), nextOn As Date
        Dim off As Date = ModMPS.GetNewOffWorkTime(wc, start, finish, nextOn)
        Return ModMPS.AppendTask(wc, type, hours, start, finish, off, nextOn, Nothing, Data(mat, wp, number))
    End Function
    Public Function Data(ByVal mat As Integer, ByVal wp As Integer, ByVal number As Double, Optional ByVal comment As String = "") As ModMPS.MPSExpandData()
        Dim names() As String = {"FPlanBillID", "FSaleOrderBillID", "FMaterielID", "FWorkingProcedureID", "FMouldID", "FNumber", "FComment"}
        Dim values() As Object = {If(mat > 0, 1, 0), If(mat > 0, 1, 0), mat, wp, 0, number, comment}
        Dim d(6) As ModMPS.MPSExpandData
        For i As Integer = 0 To 6
            d(i).FieldName = names(i) : d(i).FieldType = If(i = 6, EasyFC.FieldType.dbeString, EasyFC.FieldType.dbeInteger) : d(i).Value = values(i)
        Next
        Return d
    End Function

    ' A centre's schedule as "type:start-end", times in hours from Day, "c" marking the segments of a split block.
    Public Function Rows(ByVal wc As Integer) As String
        Dim parts As New List(Of String)
        For Each r As DataRow In ModMPS.Cnn.GetDataTable("Select FType,FStartTime,FEndTime,FParentWorkCenterID from WorkCenter_MPS Where FWorkCenterID=@p0 Order by FStartTime", wc).Rows
            parts.Add(r(0) & If(r(3) > 0, "c", "") & ":" & Format((CDate(r(1)) - Day).TotalHours, "0.##") & "-" & Format((CDate(r(2)) - Day).TotalHours, "0.##"))
        Next
        Return String.Join(" ", parts)
    End Function
    ' Plan MP001's detail line: scheduled quantity and finish date.
    Public Function PlanLine(ByVal order As Integer) As String
        Dim r As DataRow = ModMPS.Cnn.GetDataTable("Select FPlanNumber,FPlanFinishedDate from Bill_MPSPlan_Detail Where FBillID=1 And FOrder=@p0", order).Rows(0)
        Return r(0) & If(IsDBNull(r(1)), "", " " & Format((CDate(r(1)) - Day).TotalHours, "0.##"))
    End Function

    ' Runs a rule in this process; the message boxes it shows are answered with OK and their texts kept.
    Public Function Answered(ByVal rule As Func(Of Boolean), ByRef texts As String) As Boolean
        Dim shown As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).ToArray()
                                   shown.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                   f.DialogResult = DialogResult.OK
                               Next
                           End Sub
        t.Start()
        Try
            Return rule()
        Finally
            t.Dispose() : texts = String.Join("|", shown.Distinct())
        End Try
    End Function
End Module
