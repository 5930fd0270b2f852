' Represents one coloured time block on a work centre, holding the centre ID, start and end times,
' an optional parent centre and start time, and a type that sets its caption and colour. Mouse and
' double-click input on the block or on any of its four labels is re-raised as the block's own
' events, with the block as sender, so a listener handles one source. Hovering recolours the block
' unless it has a parent centre. Other code in the assembly links blocks through m_ParentBlock and
' m_NextBlock, which outside callers see read-only.
Imports System.Windows.Forms

Public Class GraphBlock

    Private m_WorkCenterID As Integer
    Public Property WorkCenterID() As Integer
        Get
            Return m_WorkCenterID
        End Get
        Set(ByVal Value As Integer)
            m_WorkCenterID = Value
        End Set
    End Property

    Private m_StartTime As Date
    Public Property StartTime() As Date
        Get
            Return m_StartTime
        End Get
        Set(ByVal Value As Date)
            m_StartTime = Value
        End Set
    End Property

    ''' <summary>
    ''' A value above zero marks the block as tied to a parent work centre: the BlockType setter
    ''' then prefixes the caption with '&lt;', and hover recolouring is skipped.
    ''' </summary>
    Private m_ParentWorkCenterID As Integer
    Public Property ParentWorkCenterID() As Integer
        Get
            Return m_ParentWorkCenterID
        End Get
        Set(ByVal Value As Integer)
            m_ParentWorkCenterID = Value
        End Set
    End Property

    Private m_ParentStartTime As Date
    Public Property ParentStartTime() As Date
        Get
            Return m_ParentStartTime
        End Get
        Set(ByVal Value As Date)
            m_ParentStartTime = Value
        End Set
    End Property


    ''' <summary>
    ''' m_MouseInColor is written only in the Work branch and never cleared, so it stays Color.Empty
    ''' until the block is first made Work and keeps WhiteSmoke if the type later changes.
    ''' </summary>
    Private m_BlockColor, m_MouseInColor As Drawing.Color
    Private m_BlockType As BlockTypeEnum
    ''' <summary>
    ''' Only Work sets a hover colour; the other types keep theirs while hovered. Break, Holiday and
    ''' Other hide lblHours, and nothing in this setter shows it again.
    ''' </summary>
    Public Property BlockType() As BlockTypeEnum
        Get
            Return m_BlockType
        End Get
        Set(ByVal Value As BlockTypeEnum)
            m_BlockType = Value
            ' Each listed type rewrites the caption from scratch, so assigning the type again does
            ' not stack the '<' prefix added below.
            Select Case m_BlockType
                Case BlockTypeEnum.Work
                    lblBlockName.Text = "工作"
                    m_BlockColor = Drawing.Color.LightGreen
                    Me.BackColor = Drawing.Color.LightGreen
                    m_MouseInColor = Drawing.Color.WhiteSmoke
                Case BlockTypeEnum.Repair
                    lblBlockName.Text = "维修"
                    m_BlockColor = Drawing.Color.Red
                    Me.BackColor = Drawing.Color.Red
                Case BlockTypeEnum.Maintain
                    lblBlockName.Text = "保养"
                    m_BlockColor = Drawing.Color.Yellow
                    Me.BackColor = Drawing.Color.Yellow
                Case BlockTypeEnum.Break
                    lblBlockName.Text = "休息"
                    m_BlockColor = Drawing.Color.Orange
                    Me.BackColor = Drawing.Color.Orange
                    lblHours.Visible = False
                Case BlockTypeEnum.Holiday
                    lblBlockName.Text = "放假"
                    m_BlockColor = Drawing.Color.Orange
                    Me.BackColor = Drawing.Color.Orange
                    lblHours.Visible = False
                Case BlockTypeEnum.Other
                    lblBlockName.Text = "其它"
                    m_BlockColor = Drawing.Color.Orange
                    Me.BackColor = Drawing.Color.Orange
                    lblHours.Visible = False
            End Select
            ' The prefix depends on m_ParentWorkCenterID at this moment, so ParentWorkCenterID
            ' must be set before BlockType; setting the parent afterwards leaves the caption
            ' without the prefix until BlockType is assigned again.
            If m_ParentWorkCenterID > 0 Then
                lblBlockName.Text = "<" & lblBlockName.Text
            End If
        End Set
    End Property


    ''' <summary>
    ''' The getter returns Val of the label text, turned back into a string, so it gives the leading
    ''' number rather than the raw text: '3.5h' reads back as '3.5', and an empty label as '0'.
    ''' </summary>
    Public Property Hours() As String
        Get
            Return Val(lblHours.Text)
        End Get
        Set(ByVal Value As String)
            lblHours.Text = Value
        End Set
    End Property

    Private m_EndTime As Date
    Public Property EndTime() As Date
        Get
            Return m_EndTime
        End Get
        Set(ByVal Value As Date)
            m_EndTime = Value
        End Set
    End Property

    Public Property TimeDescript() As String
        Get
            Return lblTimeDescript.Text
        End Get
        Set(ByVal Value As String)
            lblTimeDescript.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' All four are raised with the block itself as sender, whichever label received the input.
    ''' </summary>
    Public Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' e is passed through unchanged, so when the press lands on a label, X and Y are relative to
    ''' that label and not to the block.
    ''' </summary>
    Private Sub lbl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBlockName.MouseDown, lblHours.MouseDown, lblMessage.MouseDown, lblTimeDescript.MouseDown, MyBase.MouseDown
        RaiseEvent MouseDown(Me, e)
    End Sub

    ''' <summary>
    ''' As with MouseDown, coordinates that come from a label stay relative to that label.
    ''' </summary>
    Private Sub lbl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBlockName.MouseMove, lblHours.MouseMove, lblMessage.MouseMove, lblTimeDescript.MouseMove, MyBase.MouseMove
        RaiseEvent MouseMove(Me, e)
    End Sub

    ''' <summary>
    ''' Input on the block's own surface already has block coordinates, so it is forwarded as is;
    ''' label input is handled by lbl_MouseUp instead.
    ''' </summary>
    Private Sub Block_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        RaiseEvent MouseUp(Me, e)
    End Sub
    Private Sub lbl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBlockName.MouseUp, lblHours.MouseUp, lblMessage.MouseUp, lblTimeDescript.MouseUp
        ' Moves label coordinates into block coordinates by adding the label's Left and Top, read
        ' late-bound from sender; e.g. a label at (5, 20) clicked at (10, 3) reports (15, 23).
        RaiseEvent MouseUp(Me, New System.Windows.Forms.MouseEventArgs(e.Button, e.Clicks, sender.Left + e.X, sender.Top + e.Y, e.Delta))
    End Sub

    Private Sub lbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBlockName.Click, lblHours.Click, lblMessage.Click, lblTimeDescript.Click, Me.Click
    End Sub

    Private Sub lbl_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBlockName.DoubleClick, lblHours.DoubleClick, lblMessage.DoubleClick, lblTimeDescript.DoubleClick, MyBase.DoubleClick
        RaiseEvent DoubleClick(Me, e)
    End Sub

    ''' <summary>
    ''' Blocks with a parent work centre, or without a hover colour, keep their colour while hovered.
    ''' </summary>
    Private Sub Block_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter, lblBlockName.MouseEnter, lblHours.MouseEnter, lblMessage.MouseEnter, lblTimeDescript.MouseEnter
        If m_ParentWorkCenterID = 0 AndAlso Not m_MouseInColor.IsEmpty Then
            Me.BackColor = m_MouseInColor
        End If
    End Sub

    Private Sub Block_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave, lblBlockName.MouseLeave, lblHours.MouseLeave, lblMessage.MouseLeave, lblTimeDescript.MouseLeave
        ' Restores the type colour only when there is no parent, matching MouseEnter; since the
        ' labels share these handlers, moving from the block onto a label leaves and re-enters, so
        ' the hover colour is applied again.
        If m_ParentWorkCenterID = 0 Then
            Me.BackColor = m_BlockColor
        End If
    End Sub

    ''' <summary>
    ''' Set directly by other code in the assembly through this Friend field; the property gives
    ''' outside callers read-only access.
    ''' </summary>
    Friend m_ParentBlock As GraphBlock
    Public ReadOnly Property ParentBlock() As GraphBlock
        Get
            Return m_ParentBlock
        End Get
    End Property

    ''' <summary>
    ''' Same arrangement as m_ParentBlock: other code in the assembly writes the Friend field, and
    ''' outside callers read it through NextBlock.
    ''' </summary>
    Friend m_NextBlock As GraphBlock
    Public ReadOnly Property NextBlock() As GraphBlock
        Get
            Return m_NextBlock
        End Get
    End Property

    Public Start As Boolean
    Public Finished As Boolean
End Class
