' Stand-in for the ComponentOne grid namespace C1.Win.C1FlexGrid: only the enums and the drag-row
' event arguments that the project's grid (Easy.Win.EasyGrid) passes on.
Namespace C1.Win.C1FlexGrid

    ' 0 is the grid's own single-row selection.
    Public Enum SelectionModeEnum
        ListBox = 1
    End Enum

    Public Enum AllowDraggingEnum
        None = 0
        Rows = 1
    End Enum

    ' Raised before and after a row is dragged: Row is the dragged row, Position where it is dropped.
    Public Class DragRowColEventArgs
        Inherits EventArgs
        Private ReadOnly m_Row As Integer, m_Position As Integer
        Public Property Cancel As Boolean

        Public Sub New(ByVal row As Integer, ByVal position As Integer)
            m_Row = row : m_Position = position
        End Sub
        Public ReadOnly Property Row As Integer
            Get
                Return m_Row
            End Get
        End Property
        Public ReadOnly Property Position As Integer
            Get
                Return m_Position
            End Get
        End Property
    End Class

End Namespace
