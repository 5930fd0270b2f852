' Stand-in for the ComponentOne input controls, namespace C1.Win.C1Input: a text box, and a date
' edit built on it that shows a DateTimePicker over the text box.
Namespace C1.Win.C1Input

    Public Enum FormatTypeEnum
        ShortDate = 1        ' date only
        DateTimeCustom = 2   ' date and time to the minute
        ExtendedCustom = 3   ' date and time to the second
    End Enum

    Public Class C1TextBox
        Inherits TextBox
    End Class

    ' Value is a Date, or DBNull while empty (setting Nothing, DBNull or "" empties it); a string is
    ' read as a date. ValueChanged follows every change of Value, by the user or by code.
    Public Class C1DateEdit
        Inherits C1TextBox
        Implements ISupportInitialize
        Private WithEvents m_Picker As New DateTimePicker()
        Private m_Value As Object = DBNull.Value
        Private m_FormatType As FormatTypeEnum = FormatTypeEnum.DateTimeCustom
        Private m_Showing As Boolean

        Public Event ValueChanged(ByVal sender As Object, ByVal e As EventArgs)

        Public Sub New()
            m_Picker.Format = DateTimePickerFormat.Custom
            m_Picker.Dock = DockStyle.Fill
            Controls.Add(m_Picker)
            ShowValue()
        End Sub

        Public Property Value As Object
            Get
                Return m_Value
            End Get
            Set(ByVal v As Object)
                Dim newValue As Object = DBNull.Value
                If v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso CStr(v).Trim() <> "" Then newValue = CDate(v)
                If newValue.Equals(m_Value) Then Exit Property
                m_Value = newValue
                ShowValue()
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property FormatType As FormatTypeEnum
            Get
                Return m_FormatType
            End Get
            Set(ByVal value As FormatTypeEnum)
                m_FormatType = value : ShowValue()
            End Set
        End Property

        Private ReadOnly Property FormatString As String
            Get
                Select Case m_FormatType
                    Case FormatTypeEnum.ShortDate : Return "yyyy-MM-dd"
                    Case FormatTypeEnum.ExtendedCustom : Return "yyyy-MM-dd HH:mm:ss"
                    Case Else : Return "yyyy-MM-dd HH:mm"
                End Select
            End Get
        End Property

        ' The picker shows blank while the value is empty.
        Private Sub ShowValue()
            m_Showing = True
            If IsDBNull(m_Value) Then
                m_Picker.CustomFormat = " "
                MyBase.Text = ""
            Else
                Dim d As Date = m_Value
                If d < DateTimePicker.MinimumDateTime Then d = DateTimePicker.MinimumDateTime
                If d > DateTimePicker.MaximumDateTime Then d = DateTimePicker.MaximumDateTime
                m_Picker.Value = d
                m_Picker.CustomFormat = FormatString
                MyBase.Text = Format(m_Value, FormatString)
            End If
            m_Showing = False
        End Sub

        Private Sub m_Picker_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_Picker.ValueChanged, m_Picker.CloseUp
            If Not m_Showing Then Value = m_Picker.Value
        End Sub
        Private Sub m_Picker_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_Picker.KeyDown
            If (e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back) AndAlso Not [ReadOnly] Then Value = Nothing
        End Sub
        Protected Overrides Sub OnReadOnlyChanged(ByVal e As EventArgs)
            m_Picker.Enabled = Not [ReadOnly]
            MyBase.OnReadOnlyChanged(e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
