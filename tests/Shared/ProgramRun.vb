' Test helper: runs a built program as a user would, in a folder of its own, through FormDriver.exe
' (which answers the program's windows by a script and logs them), and serves FTP folders on this machine.

' The programs share one X display: the tests run them one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module ProgramRun
    ' The folder that the programs build into.
    Public ReadOnly Property BinFolder As String
        Get
            Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
            Do Until IO.File.Exists(IO.Path.Combine(dir, "Directory.Build.props"))
                dir = IO.Path.GetDirectoryName(dir.TrimEnd("/"c))
            Loop
            Return IO.Path.Combine(dir, "bin")
        End Get
    End Property

    ' A new folder holding copies of the given programs of the build folder, with the libraries beside them.
    Public Function NewFolder(ByVal ParamArray programs() As String) As String
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "prog-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim libraries = IO.Directory.GetFiles(BinFolder, "*.dll").Select(Function(f) IO.Path.GetFileName(f))
        For Each name As String In programs.Concat(libraries)
            IO.File.Copy(IO.Path.Combine(BinFolder, name), IO.Path.Combine(dir, name))
        Next
        Return dir
    End Function

    ' Runs program (a file in folder) with args; each script line answers one window (see FormDriver).
    ' Returns the log of the windows that the program showed.
    Public Function Run(ByVal folder As String, ByVal program As String, ByVal script As String, ByVal ParamArray args() As String) As String
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FormDriver.exe"), IO.Path.Combine(folder, "FormDriver.exe"), True)
        Dim logFile As String = IO.Path.Combine(folder, "driver.log")
        Dim scriptFile As String = IO.Path.Combine(folder, "driver.script")
        IO.File.WriteAllText(logFile, "")
        IO.File.WriteAllText(scriptFile, If(script, ""))
        Dim info As New ProcessStartInfo("mono", "FormDriver.exe " & program & String.Concat(args.Select(Function(a) " """ & a & """")))
        info.WorkingDirectory = folder
        info.UseShellExecute = False
        info.RedirectStandardError = True
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("DRIVER_LOG") = logFile
        info.EnvironmentVariables("DRIVER_SCRIPT") = scriptFile
        info.EnvironmentVariables("DRIVER_SCENARIO") = New Uri(Reflection.Assembly.GetExecutingAssembly().CodeBase).LocalPath
        Using p As Process = Process.Start(info)
            Dim errors As Threading.Tasks.Task(Of String) = p.StandardError.ReadToEndAsync()
            If Not p.WaitForExit(90000) Then
                p.Kill()
                Throw New TimeoutException(program & " did not end: " & IO.File.ReadAllText(logFile))
            End If
            Dim log As String = IO.File.ReadAllText(logFile)
            If Not log.EndsWith("EXIT" & vbLf) Then Throw New InvalidOperationException(program & " ended abnormally: " & log & errors.Result)
            Return log
        End Using
    End Function

    Public Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function
End Module

' An FTP server on 127.0.0.1 (Debian's python3-pyftpdlib) serving a folder, anonymous or with one user.
Public Class FtpServer
    Implements IDisposable
    Public ReadOnly Root As String = IO.Path.Combine(IO.Path.GetTempPath(), "ftp-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Port As Integer = FreePort()
    Private ReadOnly _process As Process
    ' What the server printed (its log of logins and transfers).
    Public ReadOnly Log As New Text.StringBuilder

    Public Sub New(Optional ByVal user As String = "", Optional ByVal password As String = "")
        IO.Directory.CreateDirectory(Root)
        Dim args As String = "-m pyftpdlib -i 127.0.0.1 -p " & Port & " -d """ & Root & """"
        If user <> "" Then args &= " -u " & user & " -P """ & password & """"
        Dim info As New ProcessStartInfo("/usr/bin/python3", args) With {.UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True}
        _process = Process.Start(info)
        AddHandler _process.ErrorDataReceived, Sub(sender, e)
                                                   SyncLock Log
                                                       Log.AppendLine(e.Data)
                                                   End SyncLock
                                               End Sub
        _process.BeginErrorReadLine()
        _process.BeginOutputReadLine()
        For i As Integer = 1 To 100
            Try
                Using client As New TcpClient("127.0.0.1", Port)
                    Return
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New InvalidOperationException("the FTP server did not start")
    End Sub

    Public ReadOnly Property Address As String
        Get
            Return "127.0.0.1:" & Port
        End Get
    End Property

    ' Writes a file under the served folder with the given last-write time (UTC).
    Public Sub Put(ByVal path As String, ByVal content As String, ByVal writtenUtc As Date)
        Dim full As String = IO.Path.Combine(Root, path)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(full))
        IO.File.WriteAllText(full, content)
        IO.File.SetLastWriteTimeUtc(full, writtenUtc)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _process.HasExited Then _process.Kill()
        _process.Dispose()
    End Sub
End Class
