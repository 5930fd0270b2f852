''' <summary>
''' Holds one scheduled block for a work center: its start and end times, a key to a parent block by
''' work center and start time, and a type that also picks its display colours. The m_ParentBlock
''' and m_NextBlock links are Friend fields, so code in the same assembly chains blocks together,
''' while outside callers can only read the links through ParentBlock and NextBlock.
''' </summary>
Public Class GanttBlock
    Private m_WorkCenterID As Integer
    Private m_StartTime As DateTime
    ''' <summary>
    ''' Together with m_ParentStartTime this names the parent block by key, kept separately from the
    ''' m_ParentBlock object reference.
    ''' </summary>
    Private m_ParentWorkCenterID As Integer
    Private m_ParentStartTime As DateTime
    Private m_BlockColor As System.Drawing.Color
    ''' <summary>
    ''' Assigned only when the type is set to Work; other types keep whatever value it already had.
    ''' </summary>
    Private m_MouseInColor As System.Drawing.Color
    Private m_BlockType As BlockTypeEnum
    Private m_EndTime As DateTime

    Friend m_ParentBlock As GanttBlock
    Friend m_NextBlock As GanttBlock

    Public Start As Boolean
    Public Finished As Boolean

    Public Property WorkCenterID() As Integer
        Get
            Return m_WorkCenterID
        End Get
        Set(ByVal Value As Integer)
            m_WorkCenterID = Value
        End Set
    End Property

    Public Property StartTime() As DateTime
        Get
            Return m_StartTime
        End Get
        Set(ByVal Value As DateTime)
            m_StartTime = Value
        End Set
    End Property

    Public Property ParentWorkCenterID() As Integer
        Get
            Return m_ParentWorkCenterID
        End Get
        Set(ByVal Value As Integer)
            m_ParentWorkCenterID = Value
        End Set
    End Property

    Public Property ParentStartTime() As DateTime
        Get
            Return m_ParentStartTime
        End Get
        Set(ByVal Value As DateTime)
            m_ParentStartTime = Value
        End Set
    End Property

    Public Property BlockType() As BlockTypeEnum
        Get
            Return m_BlockType
        End Get
        Set(ByVal Value As BlockTypeEnum)
            m_BlockType = Value
            ' Each case sets m_BlockColor and BackColor to the same colour. Break, Holiday and
            ' Other all share orange, and a value outside these six cases leaves both colours
            ' unchanged.
            Select Case m_BlockType
                Case BlockTypeEnum.Work
                    m_BlockColor = System.Drawing.Color.LightGreen
                    BackColor = System.Drawing.Color.LightGreen
                    m_MouseInColor = System.Drawing.Color.WhiteSmoke
                Case BlockTypeEnum.Repair
                    m_BlockColor = System.Drawing.Color.Red
                    BackColor = System.Drawing.Color.Red
                Case BlockTypeEnum.Maintain
                    m_BlockColor = System.Drawing.Color.Yellow
                    BackColor = System.Drawing.Color.Yellow
                Case BlockTypeEnum.Break
                    m_BlockColor = System.Drawing.Color.Orange
                    BackColor = System.Drawing.Color.Orange
                Case BlockTypeEnum.Holiday
                    m_BlockColor = System.Drawing.Color.Orange
                    BackColor = System.Drawing.Color.Orange
                Case BlockTypeEnum.Other
                    m_BlockColor = System.Drawing.Color.Orange
                    BackColor = System.Drawing.Color.Orange
            End Select
        End Set
    End Property

    Public Property EndTime() As DateTime
        Get
            Return m_EndTime
        End Get
        Set(ByVal Value As DateTime)
            m_EndTime = Value
        End Set
    End Property


    Public ReadOnly Property ParentBlock() As GanttBlock
        Get
            Return m_ParentBlock
        End Get
    End Property

    Public ReadOnly Property NextBlock() As GanttBlock
        Get
            Return m_NextBlock
        End Get
    End Property
End Class
