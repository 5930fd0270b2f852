' Stand-in for the vendor framework's input controls Easy.Win.Input: a combo box with item values, and
' labelled editors (text box, radio buttons) whose Value(True) = x raises ValueChanged while
' Value(False) = x does not; a change by the user raises it too.
Namespace Easy.Win.Input

    Public Class ValueChangedEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_New As Object, m_Old As Object
        Friend Sub New(ByVal newValue As Object, ByVal oldValue As Object)
            m_New = newValue : m_Old = oldValue
        End Sub
        Public ReadOnly Property NewValue() As Object
            Get
                Return m_New
            End Get
        End Property
        Public ReadOnly Property OldValue() As Object
            Get
                Return m_Old
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The common part of the framework's labelled editors: a label (LabelText, ShowLabel) left of an
    ''' editor, and Value / ValueChanged. A subclass reads and writes its editor through EditorValue
    ''' and calls UserChanged when the user has changed it.
    ''' </summary>
    Public MustInherit Class InputBase
        Inherits Control
        Private ReadOnly m_Label As New Label
        Private m_Editor As Control
        Private m_Last As Object, m_Original As Object, m_ShowLabel As Boolean = True

        Public Event ValueChanged(ByVal sender As Object, ByVal e As ValueChangedEventArgs)

        Protected Sub New(ByVal editor As Control)
            m_Editor = editor
            m_Label.AutoSize = True : m_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Controls.Add(m_Editor) : Controls.Add(m_Label)
            Size = New System.Drawing.Size(230, 21)
        End Sub
        Protected MustOverride Property EditorValue() As Object

        Public Property LabelText() As String
            Get
                Return m_Label.Text
            End Get
            Set(ByVal value As String)
                m_Label.Text = value : PerformLayout()
            End Set
        End Property
        Public Property ShowLabel() As Boolean
            Get
                Return m_ShowLabel
            End Get
            Set(ByVal value As Boolean)
                m_ShowLabel = value : m_Label.Visible = value : PerformLayout()
            End Set
        End Property
        ''' <summary>The value the control starts with.</summary>
        Public Property OriginalValue() As Object
            Get
                Return m_Original
            End Get
            Set(ByVal value As Object)
                m_Original = value
                EditorValue = value : m_Last = EditorValue
            End Set
        End Property

        ''' <summary>The value; setting it with raise = True raises ValueChanged when it changes.</summary>
        Public Property Value(Optional ByVal raise As Boolean = False) As Object
            Get
                Return EditorValue
            End Get
            Set(ByVal v As Object)
                Dim old As Object = m_Last
                EditorValue = v
                m_Last = EditorValue
                If raise AndAlso Not SameValue(old, m_Last) Then RaiseEvent ValueChanged(Me, New ValueChangedEventArgs(m_Last, old))
            End Set
        End Property
        ''' <summary>Called by the subclass after the user changed the editor.</summary>
        Protected Sub UserChanged()
            Dim old As Object = m_Last
            m_Last = EditorValue
            If Not SameValue(old, m_Last) Then RaiseEvent ValueChanged(Me, New ValueChangedEventArgs(m_Last, old))
        End Sub
        Private Shared Function SameValue(ByVal a As Object, ByVal b As Object) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return a Is b
            Return a.Equals(b) OrElse CStr(a) = CStr(b)
        End Function

        Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            Dim x As Integer = If(m_ShowLabel, m_Label.PreferredWidth + 2, 0)
            m_Label.SetBounds(0, 0, x, Height)
            m_Editor.SetBounds(x, 0, Math.Max(Width - x, 10), Height)
            If m_Editor.Height < Height Then m_Editor.Top = (Height - m_Editor.Height) \ 2
        End Sub
        Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
            MyBase.OnEnabledChanged(e)
            m_Editor.Enabled = Enabled
        End Sub
        Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
            MyBase.OnGotFocus(e)
            m_Editor.Focus()
        End Sub
    End Class

    ''' <summary>A labelled text box; with DataType dbeFloat its Value is a number (empty = 0).</summary>
    Public Class EasyTextBox
        Inherits InputBase
        Public Enum FieldTypeEnum
            dbeFloat = 0
        End Enum
        Private WithEvents m_Text As TextBox

        Public Sub New()
            MyBase.New(New TextBox)
            m_Text = CType(Controls(0), TextBox)
        End Sub
        Public Property DataType As FieldTypeEnum
        Public Property PromptChar As Char

        Protected Overrides Property EditorValue() As Object
            Get
                Return Val(m_Text.Text.Trim)
            End Get
            Set(ByVal value As Object)
                m_Text.Text = If(value Is Nothing OrElse IsDBNull(value), "", Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture))
            End Set
        End Property
        Private Sub m_Text_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Text.Validated
            UserChanged()
        End Sub
    End Class

    ''' <summary>
    ''' Labelled radio buttons from RadioButtonInfo: items separated by tabs, each "Name:..;Text:..;Value:..".
    ''' Value is the checked item's value (a number where it reads as one).
    ''' </summary>
    Public Class EasyRadioButton
        Inherits InputBase
        Private ReadOnly m_Panel As FlowLayoutPanel
        Private m_Info As String = ""

        Public Sub New()
            MyBase.New(New FlowLayoutPanel)
            m_Panel = CType(Controls(0), FlowLayoutPanel)
            m_Panel.WrapContents = False : m_Panel.Margin = Padding.Empty
        End Sub
        Public Property RadioButtonInfo() As String
            Get
                Return m_Info
            End Get
            Set(ByVal value As String)
                m_Info = If(value, "")
                m_Panel.Controls.Clear()
                For Each item As String In m_Info.Split(ChrW(9))
                    Dim rb As New RadioButton
                    For Each part As String In item.Split(";"c)
                        Dim i As Integer = part.IndexOf(":"c)
                        If i < 0 Then Continue For
                        Select Case part.Substring(0, i)
                            Case "Name" : rb.Name = part.Substring(i + 1)
                            Case "Text" : rb.Text = part.Substring(i + 1)
                            Case "Value" : rb.Tag = part.Substring(i + 1)
                        End Select
                    Next
                    rb.AutoSize = True : rb.Margin = New Padding(0, 2, 6, 0)
                    AddHandler rb.Click, AddressOf Radio_Click
                    m_Panel.Controls.Add(rb)
                Next
            End Set
        End Property
        Protected Overrides Property EditorValue() As Object
            Get
                For Each rb As RadioButton In m_Panel.Controls
                    If rb.Checked Then Return If(IsNumeric(rb.Tag), CObj(CInt(rb.Tag)), rb.Tag)
                Next
                Return Nothing
            End Get
            Set(ByVal value As Object)
                Dim v As String = If(value Is Nothing OrElse IsDBNull(value), "", CStr(value))
                For Each rb As RadioButton In m_Panel.Controls
                    rb.Checked = (CStr(rb.Tag) = v)
                Next
            End Set
        End Property
        Private Sub Radio_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            UserChanged()
        End Sub
    End Class

    ''' <summary>A drop-down list whose items carry a value (AddItem); SelectedValue is the chosen item's value.</summary>
    Public Class ComboBox
        Inherits System.Windows.Forms.ComboBox
        Private Class ComboItem
            Public Text As String, Value As Object
            Public Overrides Function ToString() As String
                Return Text
            End Function
        End Class

        Public Property Connection As EasyDBConnection
        Public Property SourceString As String

        Public Sub AddItem(ByVal text As Object, ByVal value As Object)
            Items.Add(New ComboItem With {.Text = If(text Is Nothing OrElse IsDBNull(text), "", CStr(text)), .Value = If(IsDBNull(value), Nothing, value)})
        End Sub
        Public Function ItemValue(ByVal index As Integer) As Object
            If index < 0 OrElse index >= Items.Count Then Return Nothing
            Dim item As ComboItem = TryCast(Items(index), ComboItem)
            Return If(item Is Nothing, Items(index), item.Value)
        End Function
        Public Shadows ReadOnly Property SelectedValue() As Object
            Get
                Return ItemValue(SelectedIndex)
            End Get
        End Property
    End Class
End Namespace
