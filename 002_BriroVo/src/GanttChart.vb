' A user control that draws a Gantt chart as a column of row-header labels beside a time ruler,
' with work blocks placed as coloured labels on Panel1. DrawGanttChart clears the panel and raises
' OnDrawGanttChart; the handler of that event is where rows are added with AddRowHeader and blocks
' with AddWorkBlock. Block positions are computed from StartDate, RowHeight, the header width and
' the ruler's zoom and unit spacing, so these must be set before drawing. Changing the zoom or the
' header width redraws the whole chart. A right-click anywhere on the chart opens a context menu
' for switching the zoom.
Imports Easy.Win.EasyUser, C1.Win.C1Command

<System.ComponentModel.DefaultEvent("OnDrawGanttChart")> _
Public Class GanttChart

    Public Event OnDrawGanttChart(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Block x positions are measured from this date; Now.Date drops the time of day, so the chart
    ''' starts at midnight.
    ''' </summary>
    Private m_StartDate As Date = Now.Date
    Private m_EndDate As Date
    Private m_RowHeight As Integer = 40
    Private m_RowCount As Integer = 0

    Public Property StartDate() As Date
        Get
            Return m_StartDate
        End Get
        Set(ByVal Value As Date)
            m_StartDate = Value
        End Set
    End Property

    Public Property EndDate() As Date
        Get
            Return m_EndDate
        End Get
        Set(ByVal Value As Date)
            m_EndDate = Value
        End Set
    End Property

    Public Property ProjectText() As String
        Get
            Return lblProject.Text
        End Get
        Set(ByVal Value As String)
            lblProject.Text = Value
        End Set
    End Property


    ''' <summary>
    ''' StartDate, EndDate and RowHeight are plain fields with no redraw of their own, so changes to
    ''' them show only after the next call here.
    ''' </summary>
    Public Sub DrawGanttChart()
        ' AutoScrollPosition.X is zero or negative when scrolled horizontally, so the ruler moves
        ' left with the scrolled content and stays lined up with the blocks.
        GanttRuler1.Left = lblProject.Width + Me.AutoScrollPosition.X
        Call Clear()
        ' Handlers rebuild rows and blocks here, after Clear has emptied the panel and reset the
        ' row count.
        RaiseEvent OnDrawGanttChart(Me, New System.EventArgs())
        GanttRuler1.StartDate = m_StartDate
        GanttRuler1.EndDate = m_EndDate
        GanttRuler1.Refresh()

        ' The panel is sized after the ruler has taken the new dates and zoom, so it spans the
        ' header plus the full ruler.
        Panel1.Width = GanttRuler1.Width + lblProject.Width
    End Sub

    Public Property RuleBackColor() As System.Drawing.Color
        Get
            Return GanttRuler1.BackColor
        End Get
        Set(value As System.Drawing.Color)
            GanttRuler1.BackColor = value
        End Set
    End Property

    Public Property RowHeaderBackColor() As System.Drawing.Color
        Get
            Return lblProject.BackColor
        End Get
        Set(value As System.Drawing.Color)
            lblProject.BackColor = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(60), System.ComponentModel.Description("甘特图行头的宽度。")> _
    Public Property RowHeaderWidth() As Integer
        Get
            Return lblProject.Width
        End Get
        Set(ByVal value As Integer)
            lblProject.Width = value
            ' Header width shifts every block's Left, so the chart is rebuilt.
            Call DrawGanttChart()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(40), System.ComponentModel.Description("甘特图行的高度。")> _
    Public Property RowHeight() As Integer
        Get
            Return m_RowHeight
        End Get
        Set(ByVal Value As Integer)
            m_RowHeight = Value
        End Set
    End Property

    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        ' Draws a separator at the bottom of each row, across the ruler area only; with RowHeight
        ' 40 the first line sits at y = 40.
        For i As Integer = 1 To m_RowCount
            Call e.Graphics.DrawLine(Pens.Gray, lblProject.Width, i * m_RowHeight, lblProject.Width + GanttRuler1.Width, i * m_RowHeight)
        Next
    End Sub

    ''' <summary>
    ''' Returns the new row count, which is the 1-based row number that AddWorkBlock expects for
    ''' this row.
    ''' </summary>
    Public Function AddRowHeader(ByVal DataID As Integer, ByVal Text As String) As Integer
        Dim l As New Label
        l.Tag = DataID

        l.BorderStyle = BorderStyle.FixedSingle
        l.TextAlign = ContentAlignment.MiddleCenter
        l.Text = Text
        l.BackColor = lblProject.BackColor
        l.Width = lblProject.Width
        l.Height = m_RowHeight
        l.Left = 0
        ' Top is taken before m_RowCount is incremented, so the first header sits at 0.
        l.Top = m_RowCount * m_RowHeight
        ' Headers and blocks share the right-click handler, so the zoom menu opens wherever the
        ' user clicks.
        AddHandler l.MouseUp, AddressOf GanttRuler1_MouseUp
        Panel1.Controls.Add(l)
        m_RowCount += 1

        Return m_RowCount
    End Function

    Public Sub AddWorkBlock(ByVal Row As Integer, ByVal StartTime As Date, ByVal EndTime As Date, Optional ByVal Text As String = Nothing, Optional ByVal ToolTipText As String = Nothing)
        Dim l As New Label
        l.Text = Text
        ToolTip1.SetToolTip(l, ToolTipText)
        l.Height = m_RowHeight - 6
        ' Row is 1-based; with RowHeight 40, row 1 gets Top 3 and Height 34, leaving a 3-pixel
        ' margin above and below.
        l.Top = (Row - 1) * m_RowHeight + 3

        Select Case GanttRuler1.Zoom
            Case ZoomEnum.Hours24, ZoomEnum.Hours12, ZoomEnum.Hours6
                ' Whole days from StartDate give UnitSpace each, plus the fraction of a day by
                ' minutes. With UnitSpace 48 and StartTime one day after StartDate at 06:30: 48 +
                ' CInt(48 / 1440 * 390) = 48 + 13 = 61.
                Dim nStartX As Integer = DateDiff(DateInterval.Day, m_StartDate, StartTime) * GanttRuler1.UnitSpace + CInt((GanttRuler1.UnitSpace / 1440) * (StartTime.Hour * 60 + StartTime.Minute))
                l.Left = lblProject.Width + nStartX
                ' Width is the end position by the same rule minus the start; ending that same day
                ' at 12:00 gives 48 + 24 - 61 = 11.
                l.Width = DateDiff(DateInterval.Day, m_StartDate, EndTime) * GanttRuler1.UnitSpace + CInt((GanttRuler1.UnitSpace / 1440) * (EndTime.Hour * 60 + EndTime.Minute)) - nStartX
            Case ZoomEnum.Day
                ' Day zoom counts only calendar days crossed, so the time of day is ignored.
                Dim nStartX As Integer = DateDiff(DateInterval.Day, m_StartDate, StartTime) * GanttRuler1.UnitSpace
                l.Left = lblProject.Width + nStartX
                l.Width = DateDiff(DateInterval.Day, m_StartDate, EndTime) * GanttRuler1.UnitSpace - nStartX
        End Select

        l.BackColor = Color.Blue
        AddHandler l.MouseUp, AddressOf GanttRuler1_MouseUp
        Panel1.Controls.Add(l)
    End Sub

    Public Sub Clear()
        ' The removed headers and blocks are disposed, and their tooltips dropped.
        ToolTip1.RemoveAll()
        ' The controls are copied to an array first, because disposing a control removes it from
        ' Panel1.Controls while the loop runs.
        For Each c As Control In Panel1.Controls.Cast(Of Control)().ToArray()
            c.Dispose()
        Next
        Panel1.Controls.Clear()
        m_RowCount = 0
    End Sub

    Public Property Zoom() As ZoomEnum
        Get
            Return GanttRuler1.Zoom
        End Get
        Set(value As ZoomEnum)
            GanttRuler1.Zoom = value
            Call DrawGanttChart()
        End Set
    End Property

    ''' <summary>
    ''' Held WithEvents so skin changes reach UserEvent_SkinChanged; Load assigns it and Disposed
    ''' releases it.
    ''' </summary>
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler

    Private Sub cmdZoomHours24_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoomHours24.Click
        Zoom = ZoomEnum.Hours24
    End Sub

    Private Sub cmdZoomHours12_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoomHours12.Click
        Zoom = ZoomEnum.Hours12
    End Sub

    Private Sub cmdZoomHours6_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoomHours6.Click
        Zoom = ZoomEnum.Hours6
    End Sub

    Private Sub cmdZoomDay_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoomDay.Click
        Zoom = ZoomEnum.Day
    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRefresh.Click
        Call DrawGanttChart()
    End Sub

    Private Sub GanttChart_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Setting the WithEvents field to Nothing unhooks the SkinChanged handler.
        UserEvent = Nothing

    End Sub

    Private Sub GanttChart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UserEvent = ModMPS.EasyUser.EventHandler
        ' With no skin set, the menu keeps its designer look.
        If Not ModMPS.EasyUser.Skin Is Nothing Then
            C1ContextMenu1.BackColor = ModMPS.EasyUser.Skin.CommandBackColor

            C1CommandHolder1.LookAndFeel = ModMPS.EasyUser.Skin.CommandLookAndFeel
        End If
    End Sub

    ''' <summary>
    ''' Only the right button acts. The menu items are cleared first and then the one matching the
    ''' current zoom is checked. The menu opens at the click point in the coordinates of the control
    ''' that was clicked.
    ''' </summary>
    Private Sub GanttRuler1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GanttRuler1.MouseUp, lblProject.MouseUp, Panel1.MouseUp, Me.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            cmdZoomHours24.Checked = False
            cmdZoomHours12.Checked = False
            cmdZoomHours6.Checked = False
            cmdZoomDay.Checked = False


            Select Case Zoom
                Case ZoomEnum.Hours24
                    cmdZoomHours24.Checked = True
                Case ZoomEnum.Hours12
                    cmdZoomHours12.Checked = True
                Case ZoomEnum.Hours6
                    cmdZoomHours6.Checked = True
                Case ZoomEnum.Day
                    cmdZoomDay.Checked = True

            End Select
            Call C1ContextMenu1.ShowContextMenu(CType(sender, Control), e.Location)
        End If
    End Sub

    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        ' Applies the same two settings as Load, so a new skin reaches an already open chart.
        C1ContextMenu1.BackColor = e.NewSkin.CommandBackColor

        C1CommandHolder1.LookAndFeel = e.NewSkin.CommandLookAndFeel
    End Sub
End Class
