' Draws a day-by-day time ruler for a date range, with one column per day whose contents depend on
' the zoom level. Assigning Zoom fixes the column width and tick spacing in m_UnitSpace and
' m_HourSpace. The Paint handler reads those values to place date headers, hour labels and tick
' marks, then sets the control's width to the number of drawn days times the column width.
' StartDate and EndDate are read on every repaint, so a change to either shows on the next Paint.
Imports System.Windows.Forms

Class GanttRuler
    Public StartDate As Date = Now.Date
    ''' <summary>
    ''' Starts as Date.MinValue, whose year is 1; Paint treats any year-1 date as unset and uses
    ''' today instead.
    ''' </summary>
    Public EndDate As Date
    ''' <summary>
    ''' Pixel width of one day column; it stays zero until Zoom is assigned, since only the Zoom
    ''' setter writes this field and m_HourSpace.
    ''' </summary>
    Private m_UnitSpace As Integer
    ''' <summary>
    ''' Pixel distance between adjacent ticks inside a day column: a half hour at Hours24, two hours
    ''' at Hours12 and six hours at Hours6.
    ''' </summary>
    Private m_HourSpace As Integer
    Private m_Zoom As ZoomEnum
    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    ''' <summary>
    ''' Exposes the column width chosen by Zoom, the same value Paint uses to step from one day to
    ''' the next.
    ''' </summary>
    Public ReadOnly Property UnitSpace() As Integer
        Get
            Return m_UnitSpace
        End Get
    End Property


    Private Sub GanttRuler_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim StartDay, EndDay As Date
        If Me.StartDate.Year > 1 Then
            StartDay = Me.StartDate
        Else
            StartDay = Now.Date
        End If
        If Me.EndDate.Year > 1 Then
            EndDay = Me.EndDate
        Else
            EndDay = Now.Date
        End If
        ' A reversed range still draws one column, for the start day.
        If StartDay > EndDay Then
            EndDay = StartDay
        End If
        Select Case m_Zoom
            Case ZoomEnum.Hours24
                Dim I, J As Integer
                Dim Offset As Short
                I = 1
                While StartDay <= EndDay
                    ' The header is the date plus one weekday character from the seven-character
                    ' string, Sunday first, because DayOfWeek runs from 0 for Sunday to 6 and Mid
                    ' is 1-based.
                    e.Graphics.DrawString(Format(StartDay, "yyyy-MM-dd") & " 星期" & Mid("日一二三四五六", StartDay.DayOfWeek + 1, 1), Me.Font, Brushes.Black, (I - 1) * m_UnitSpace + 135, 0)
                    ' 48 half-hour ticks 8 pixels apart; tick 48 falls on the day boundary that is
                    ' drawn after the loop.
                    For J = 1 To 48
                        ' Tick 48 would be labelled 24, so it is skipped and only hours 1 to 23
                        ' are printed.
                        If J <> 48 Then
                            ' Offset shifts a label left by about half its width: ticks below 20
                            ' are hours 1 to 9, with one digit, and the rest have two; e.g. J=20
                            ' in the first column draws 10 at x=20*8-7=153.
                            If J < 20 Then
                                Offset = 4
                            Else
                                Offset = 7
                            End If
                            If J Mod 2 = 0 Then
                                e.Graphics.DrawString(J / 2, Me.Font, Brushes.Blue, (I - 1) * m_UnitSpace + J * m_HourSpace - Offset, 18)
                            End If
                        End If
                        ' Whole hours get a long black tick from y 30, half hours a short grey one
                        ' from y 35.
                        If J Mod 2 = 0 Then
                            e.Graphics.DrawLine(Pens.Black, (I - 1) * m_UnitSpace + J * m_HourSpace, 30, (I - 1) * m_UnitSpace + J * m_HourSpace, 40)
                        Else
                            e.Graphics.DrawLine(Pens.Gray, (I - 1) * m_UnitSpace + J * m_HourSpace, 35, (I - 1) * m_UnitSpace + J * m_HourSpace, 40)
                        End If
                    Next
                    e.Graphics.DrawLine(Pens.Black, I * m_UnitSpace, 0, I * m_UnitSpace, 40)
                    StartDay = StartDay.AddDays(1)
                    I = I + 1
                End While
                ' Width becomes days drawn times column width, e.g. three days at Hours24 give
                ' 3*384=1152 pixels.
                Me.Width = (I - 1) * m_UnitSpace
            Case ZoomEnum.Hours12
                Dim I, J As Integer
                Dim Offset As Short
                I = 1
                While StartDay <= EndDay
                    e.Graphics.DrawString(Format(StartDay, "yyyy-MM-dd") & " 星期" & Mid("日一二三四五六", StartDay.DayOfWeek + 1, 1), Me.Font, Brushes.Black, (I - 1) * m_UnitSpace + 45, 0)
                    ' 12 ticks 17 pixels apart, each worth two hours; only even ticks 2 to 10 are
                    ' labelled, J*2 giving hours 4, 8, 12, 16 and 20.
                    For J = 1 To 12
                        If J Mod 2 = 0 And J <> 12 Then
                            ' Labels 4 and 8 have one digit and the rest two, hence the smaller
                            ' offset for J of 2 and 4.
                            Select Case J
                                Case 2, 4
                                    Offset = 4
                                Case 6, 8, 10
                                    Offset = 7
                            End Select
                            e.Graphics.DrawString(J * 2, Me.Font, Brushes.Blue, (I - 1) * m_UnitSpace + J * m_HourSpace - Offset, 18)
                        End If
                        e.Graphics.DrawLine(Pens.Blue, (I - 1) * m_UnitSpace + J * m_HourSpace, 30, (I - 1) * m_UnitSpace + J * m_HourSpace, 40)
                    Next
                    e.Graphics.DrawLine(Pens.Black, I * m_UnitSpace, 0, I * m_UnitSpace, 40)
                    StartDay = StartDay.AddDays(1)
                    I = I + 1
                End While
                Me.Width = (I - 1) * m_UnitSpace
            Case ZoomEnum.Hours6
                Dim I, J As Integer
                Dim Offset As Short
                I = 1
                While StartDay <= EndDay
                    e.Graphics.DrawString(Format(StartDay, "yyyy-MM-dd"), Me.Font, Brushes.Black, (I - 1) * m_UnitSpace + 5, 0)
                    ' Three labelled ticks at 6, 12 and 18 hours, 18 pixels apart; the fourth tick
                    ' sits on the day boundary and gets no label.
                    For J = 1 To 4
                        If J <> 4 Then
                            Select Case J
                                Case 1
                                    Offset = 4
                                Case Else
                                    Offset = 7
                            End Select
                            e.Graphics.DrawString(J * 6, Me.Font, Brushes.Blue, (I - 1) * m_UnitSpace + J * m_HourSpace - Offset, 18)
                        End If
                        e.Graphics.DrawLine(Pens.Blue, (I - 1) * m_UnitSpace + J * m_HourSpace, 30, (I - 1) * m_UnitSpace + J * m_HourSpace, 40)
                    Next
                    e.Graphics.DrawLine(Pens.Black, I * m_UnitSpace, 0, I * m_UnitSpace, 40)
                    StartDay = StartDay.AddDays(1)
                    I = I + 1
                End While
                Me.Width = (I - 1) * m_UnitSpace
            Case ZoomEnum.Day
                Dim I, SwitchMonth As Integer
                I = 0
                ' SwitchMonth starts at 0, which matches no month, so the first drawn day always
                ' counts as a new month.
                SwitchMonth = 0
                Dim Offset As Short
                While StartDay <= EndDay
                    If StartDay.Month <> SwitchMonth Then
                        ' A month first reached on day 27 or later gets no label; e.g. a range
                        ' starting on the 29th shows its first month label at the next month's day
                        ' 1.
                        If StartDay.Day < 27 Then
                            e.Graphics.DrawString(Format(StartDay, "yyyy-MM"), Me.Font, Brushes.Black, I * m_UnitSpace, 0)
                        End If
                        SwitchMonth = StartDay.Month
                    End If
                    If StartDay.Day < 10 Then
                        Offset = 4
                    Else
                        Offset = 7
                    End If
                    e.Graphics.DrawLine(Pens.Blue, I * m_UnitSpace, 30, I * m_UnitSpace, 40)
                    ' Day 1 is marked by a full-height black line instead of its number.
                    If StartDay.Day = 1 Then
                        e.Graphics.DrawLine(Pens.Black, I * m_UnitSpace, 0, I * m_UnitSpace, 40)
                    Else
                        e.Graphics.DrawString(StartDay.Day, Me.Font, Brushes.Black, I * m_UnitSpace - Offset, 18)
                    End If
                    StartDay = StartDay.AddDays(1)
                    I = I + 1
                End While
                Me.Width = I * m_UnitSpace
        End Select
    End Sub

    Public Property Zoom() As ZoomEnum
        Get
            Return m_Zoom
        End Get
        Set(ByVal Value As ZoomEnum)
            m_Zoom = Value
            ' The setter changes only the spacing fields; the new layout appears on the next
            ' Paint.
            Select Case m_Zoom
                Case ZoomEnum.Hours24
                    m_UnitSpace = 384
                    ' The / operator yields a Double that is converted to Integer; 384/48=8,
                    ' 204/12=17 and 72/4=18 all divide exactly.
                    m_HourSpace = m_UnitSpace / 48
                Case ZoomEnum.Hours12
                    m_UnitSpace = 204
                    m_HourSpace = m_UnitSpace / 12
                Case ZoomEnum.Hours6
                    m_UnitSpace = 72
                    m_HourSpace = m_UnitSpace / 4
                Case ZoomEnum.Day
                    ' Day leaves m_HourSpace at its previous value, which the Day branch of Paint
                    ' never reads.
                    m_UnitSpace = 15
            End Select
        End Set
    End Property
End Class
