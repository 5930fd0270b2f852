''' <summary>
''' Defines kinds of blocks and zoom levels, plus a WorkCenter class that holds an ID, a name and a
''' start/end time range, showing the name and times in its three labels. Mouse-up events from the
''' class itself and from each of those labels are funnelled into one MouseUp event whose sender is
''' always the WorkCenter.
''' </summary>
Public Enum BlockTypeEnum
    Work
    Repair
    Maintain
    Break
    Holiday
    Other
End Enum

Public Enum ZoomEnum
    Hours24
    Hours12
    Hours6
    Day
End Enum

Public Class WorkCenter

    Private m_WorkCenterID As Integer
    Public Property WorkCenterID() As Integer
        Get
            Return m_WorkCenterID
        End Get
        Set(ByVal value As Integer)
            m_WorkCenterID = value
        End Set
    End Property

    Public Property WorkCenterName() As String
        Get
            Return Me.lblWorkCenterName.Text
        End Get
        Set(ByVal value As String)
            Me.lblWorkCenterName.Text = value
        End Set
    End Property

    Private m_StartTime As DateTime
    Public Property StartTime() As DateTime
        Get
            Return m_StartTime
        End Get
        Set(ByVal value As DateTime)
            m_StartTime = value
            ' The trailing mark after the start time lets the start and end labels read as one
            ' range.
            Me.lblStartTime.Text = Format(m_StartTime, "yy-MM-dd HH:mm") + "～"
        End Set
    End Property

    Private m_EndTime As DateTime
    Public Property EndTime() As DateTime
        Get
            Return m_EndTime
        End Get
        Set(ByVal value As DateTime)
            ' Year 1 means an unset DateTime (for example Nothing gives 0001-01-01), so an unset
            ' end time is stored as the current time instead.
            If value.Year = 1 Then
                value = Now
            End If
            m_EndTime = value
            Me.lblEndTime.Text = Format(m_EndTime, "yy-MM-dd HH:mm")
        End Set
    End Property

    Public Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    Private Sub WorkCenter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        RaiseEvent MouseUp(Me, e)
    End Sub

    Private Sub lbl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblWorkCenterName.MouseUp, lblStartTime.MouseUp, lblEndTime.MouseUp
        ' Label coordinates are offset by the label's position so that listeners get points
        ' relative to this class; a click at X=5 in a label at Left=100 is reported as X=105.
        RaiseEvent MouseUp(Me, New System.Windows.Forms.MouseEventArgs(e.Button, e.Clicks, sender.Left + e.X, sender.Top + e.Y, e.Delta))
    End Sub
    ''' <summary>
    ''' Friend scope lets code in the same assembly set this value, while the FirstBlock property
    ''' exposes it read-only.
    ''' </summary>
    Friend m_FirstBlock As Object
    Public ReadOnly Property FirstBlock() As Object
        Get
            Return m_FirstBlock
        End Get
    End Property
End Class
