' Test helper. Usage: mono FormDriver.exe <program.exe> [args...]
' Copied beside the program, it starts the program's own entry point in this process, so that the
' program's Application.StartupPath is that folder. Each modal window that the program opens is
' written to the log (DRIVER_LOG: type, title and the texts of its controls) and answered by the first
' unused line of the script (DRIVER_SCRIPT) whose first field is the window's type name or title:
'   <type or title> TAB set <control>=<text> TAB click <button> TAB call <Type>.<Method> TAB result OK|Cancel ...
' "call" runs a Public Shared Function (form As Form) As String of the test assembly named by
' DRIVER_SCENARIO inside the program, on its window thread, and logs what it returns (or its error).
' A modal window that no line answers is closed with Cancel (a message box with OK).

Module Driver
    Private ReadOnly Script As New List(Of String())
    Private ReadOnly Seen As New HashSet(Of Form)
    Private LogFile As String

    <STAThread()>
    Public Function Main(ByVal args() As String) As Integer
        LogFile = Environment.GetEnvironmentVariable("DRIVER_LOG")
        Dim scriptFile As String = Environment.GetEnvironmentVariable("DRIVER_SCRIPT")
        If scriptFile <> "" AndAlso IO.File.Exists(scriptFile) Then
            For Each line As String In IO.File.ReadAllLines(scriptFile)
                If line.Trim() <> "" Then Script.Add(line.Split(ControlChars.Tab))
            Next
        End If
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, AddressOf Answer
        timer.Start()
        Dim program As Assembly = Assembly.LoadFrom(IO.Path.Combine(Application.StartupPath, args(0)))
        Dim entry As MethodInfo = program.EntryPoint
        Dim rest() As String = args.Skip(1).ToArray()
        entry.Invoke(Nothing, If(entry.GetParameters().Length = 0, Nothing, New Object() {rest}))
        timer.Stop()
        Log("EXIT")
        Return 0
    End Function

    Private Sub Log(ByVal text As String)
        If LogFile <> "" Then IO.File.AppendAllText(LogFile, text & vbLf)
    End Sub

    Private Function Texts(ByVal parent As Control) As String
        Dim result As String = ""
        For Each c As Control In parent.Controls
            If c.Text <> "" Then result &= " [" & c.Name & "=" & c.Text & "]"
            result &= Texts(c)
        Next
        Return result
    End Function

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not f.Visible OrElse Seen.Contains(f) Then Continue For
            Seen.Add(f)
            Dim kind As String = f.GetType().Name
            Dim message As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Log("FORM " & kind & " | " & f.Text & " |" & If(message Is Nothing, "", " " & CStr(message.GetValue(f))) & Texts(f))
            If Not f.Modal Then Continue For
            Dim rule() As String = Script.FirstOrDefault(Function(r) r(0) = kind OrElse r(0) = f.Text)
            If rule Is Nothing Then
                f.DialogResult = If(kind = "MessageBoxForm", DialogResult.OK, DialogResult.Cancel)
                Continue For
            End If
            Script.Remove(rule)
            ' Acted on after this tick, so that a window that an action opens is answered in turn.
            f.BeginInvoke(New Action(Sub() Perform(f, rule)))
        Next
    End Sub

    ' A control by its name, or else the first one of that type (a window that names none of its controls).
    Private Function Find(ByVal parent As Control, ByVal name As String) As Control
        For Each c As Control In parent.Controls
            If c.Name = name OrElse (c.Name = "" AndAlso c.GetType().Name = name) Then Return c
            Dim inner As Control = Find(c, name)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Private Sub Perform(ByVal f As Form, ByVal rule() As String)
            For Each action As String In rule.Skip(1)
                Dim verb As String = action.Split(" "c)(0)
                Dim arg As String = action.Substring(verb.Length).Trim()
                Select Case verb
                    Case "set"
                        Dim name As String = arg.Split("="c)(0)
                        Find(f, name).Text = arg.Substring(name.Length + 1)
                    Case "click"
                        CType(Find(f, arg), Button).PerformClick()
                    Case "call"
                        Dim dot As Integer = arg.LastIndexOf("."c)
                        Dim scenario As Assembly = Assembly.LoadFrom(Environment.GetEnvironmentVariable("DRIVER_SCENARIO"))
                        Try
                            Log("CALL " & arg & " => " & CStr(scenario.GetType(arg.Substring(0, dot), True).GetMethod(arg.Substring(dot + 1)).Invoke(Nothing, New Object() {f})))
                        Catch ex As TargetInvocationException
                            Log("ERROR " & arg & " => " & ex.InnerException.ToString())
                        End Try
                    Case "result"
                        f.DialogResult = CType([Enum].Parse(GetType(DialogResult), arg), DialogResult)
                End Select
            Next
    End Sub
End Module
