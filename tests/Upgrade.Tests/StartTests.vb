' S1-S6: Start.exe run as a user would, against an FTP server on this machine.
Public Class StartTests
    ''' <summary>
    ''' Fixed listing time that every server file gets unless a test changes it; S1 relies on a file
    ''' still listed at this time not being fetched again, while a file listed a day later is
    ''' fetched.
    ''' </summary>
    Private Shared ReadOnly Listed As Date = New Date(2026, 3, 1, 10, 30, 0, DateTimeKind.Utc)
    ' Start's own files: never downloaded or copied over the program's.
    Private Shared ReadOnly OwnFiles() As String = {"Start.exe", "FtpSupport.dll", "Version.ini", "Start.ini", "LogInfo.ini", "User.ini", "EasyConfig.inf"}

    ' A folder with Start.exe and its Start.ini; StartFileName leaves a mark when the program is started.
    Private Function NewStart(ByVal ini As String) As String
        Dim dir As String = NewFolder("Start.exe")
        ' When ini is Nothing no Start.ini is written, which S5 and S6 use; otherwise a
        ' StartFileName line is appended that runs touch on a "started" file in the same folder,
        ' so Started can tell whether the program was launched.
        If ini IsNot Nothing Then File.WriteAllText(Path.Combine(dir, "Start.ini"), ini & vbCrLf & "StartFileName=/usr/bin/touch " & Path.Combine(dir, "started") & vbCrLf)
        Return dir
    End Function

    Private Function RemoteIni(ByVal server As FtpServer, Optional ByVal failureStart As String = "0", Optional ByVal dir As String = "pub") As String
        ' FtpLoginUser is left empty; failureStart defaults to "0", and dir lets S2 point at a
        ' folder the server lacks.
        Return "UpdateMode=remote" & vbCrLf & "FtpServer=" & server.Address & vbCrLf & "FtpDir=" & dir & vbCrLf & "FtpLoginUser=" & vbCrLf & "FtpFailureStart=" & failureStart
    End Function

    ' A server folder "pub" at version 2 with two files to update and a copy of each of Start's own files.
    Private Function NewServer(Optional ByVal updateFailureStart As String = "0") As FtpServer
        Dim server As New FtpServer()
        ' Update.ini carries the server version and the UpdateFailureStart value that S1 varies to
        ' decide what happens after a failed download.
        server.Put("pub/Update.ini", "Version=2" & vbCrLf & "UpdateFailureStart=" & updateFailureStart & vbCrLf, Listed)
        server.Put("pub/a.txt", "server a", Listed)
        server.Put("pub/sub/b.txt", "server b", Listed)
        ' Each of Start's own files is also put on the server with the text "server copy", so
        ' tests can check that none of them reaches the program folder.
        For Each name As String In OwnFiles
            server.Put("pub/" & name, "server copy", Listed)
        Next
        Return server
    End Function

    Private Function Started(ByVal dir As String) As Boolean
        Dim mark As String = Path.Combine(dir, "started")
        ' Polls up to 15 times at 200 ms, about three seconds; deleting the mark on success lets
        ' the same folder be checked again after a second run.
        For i As Integer = 1 To 15
            If File.Exists(mark) Then
                File.Delete(mark)
                Return True
            End If
            Threading.Thread.Sleep(200)
        Next
        Return False
    End Function

    Private Function Read(ByVal dir As String, ByVal name As String) As String
        Dim full As String = Path.Combine(dir, name)
        ' A missing file gives Nothing, so asserts can tell absent from empty; the trim drops a
        ' byte-order mark and line endings, so "2" matches however Version.ini was written.
        Return If(File.Exists(full), File.ReadAllText(full).Trim(ChrW(&HFEFF), ChrW(13), ChrW(10)), Nothing)
    End Function

    <Fact>
    Public Sub S1_ANewerServerIsDownloadedThenTheProgramStarts()
        Using server As FtpServer = NewServer()
            Dim dir As String = NewStart(RemoteIni(server))
            ' The bytes are kept to prove afterwards that the server's copy of Start.exe did not
            ' replace it.
            Dim startExe() As Byte = File.ReadAllBytes(Path.Combine(dir, "Start.exe"))
            Dim log As String = Run(dir, "Start.exe", "frmUpdate" & vbTab & "result OK")
            Assert.Contains("[lblServerVersion=最新版本：2]", log)
            Assert.Contains("升级成功，欢迎您使用最新的应用程序", log)
            Assert.Equal("server a", Read(dir, "a.txt"))
            Assert.Equal("server b", Read(dir, "sub/b.txt"))
            Assert.Equal("2", Read(dir, "Version.ini"))
            Assert.Equal(startExe, File.ReadAllBytes(Path.Combine(dir, "Start.exe")))
            ' Joins the text of every top-level file; no "server copy" in it shows that none of
            ' Start's own files was taken from the server.
            Assert.DoesNotContain("server copy", String.Concat(Directory.GetFiles(dir).Select(Function(f) File.ReadAllText(f))))
            Assert.True(Started(dir))

            ' Up to date now: the program starts at once.
            log = Run(dir, "Start.exe", "")
            ' Version.ini now holds 2, equal to the server's, so the second run shows no update
            ' window.
            Assert.DoesNotContain("frmUpdate", log)
            Assert.True(Started(dir))
        End Using
    End Sub

    <Fact>
    Public Sub S1_OnlyFilesWhoseServerTimeChangedAreDownloadedAgain()
        Using server As FtpServer = NewServer()
            Dim dir As String = NewStart(RemoteIni(server))
            Run(dir, "Start.exe", "frmUpdate" & vbTab & "result OK")
            ' Version 3 forces another update; a.txt keeps the old listing time though its text
            ' changes, while b.txt is listed a day later, so only b.txt should be fetched.
            server.Put("pub/Update.ini", "Version=3", Listed)
            server.Put("pub/a.txt", "same time, other text", Listed)
            server.Put("pub/sub/b.txt", "newer b", Listed.AddDays(1))
            Run(dir, "Start.exe", "frmUpdate" & vbTab & "result OK")
            ' a.txt still holding "server a" shows the decision rests on the listed time, not on
            ' the contents.
            Assert.Equal("server a", Read(dir, "a.txt"))
            Assert.Equal("newer b", Read(dir, "sub/b.txt"))
            Assert.Equal("3", Read(dir, "Version.ini"))
        End Using
    End Sub

    <Fact>
    Public Sub S1_AServerNotNewerThanTheLocalVersionStartsAtOnce()
        Using server As FtpServer = NewServer()
            Dim dir As String = NewStart(RemoteIni(server))
            ' Local version 3 is above the server's 2, so no update runs and a.txt never appears.
            File.WriteAllText(Path.Combine(dir, "Version.ini"), "3")
            Dim log As String = Run(dir, "Start.exe", "")
            Assert.DoesNotContain("frmUpdate", log)
            Assert.False(File.Exists(Path.Combine(dir, "a.txt")))
            Assert.True(Started(dir))
        End Using
    End Sub

    <Fact>
    Public Sub S2_AnUnreachableServerIsCorrectedInTheLoginWindowAndSaved()
        Using server As New FtpServer("tester", "秘密pw")
            server.Put("pub/Update.ini", "Version=1", Listed)
            Dim dir As String = NewStart("FtpServer=127.0.0.1:" & FreePort() & vbCrLf & "FtpDir=pub" & vbCrLf & "FtpLoginUser=tester" & vbCrLf & "FtpFailureStart=0")
            ' Version 1 equals the server's, so once logged in no download follows.
            File.WriteAllText(Path.Combine(dir, "Version.ini"), "1")
            ' The script types the real address and password into the login window and presses OK.
            Dim log As String = Run(dir, "Start.exe", "frmFTPLogin" & vbTab & "set txtFtpServer=" & server.Address & vbTab & "set txtPWD=秘密pw" & vbTab & "result OK")
            Assert.Contains("指定的服务器资源不存在或无法访问", log)
            Assert.Contains("[txtUser=tester]", log)
            ' Afterwards Start.ini must hold the corrected address but not the password in plain
            ' text, nor in the form checked below.
            Dim ini As String = File.ReadAllText(Path.Combine(dir, "Start.ini"))
            Assert.Contains("FtpServer=" & server.Address, ini)
            Assert.DoesNotContain("秘密pw", ini)
            Assert.DoesNotContain("FtpLoginPwd=uQ0leXIJm9pCiADf9ft67A==", ini)   ' the single-DES form with the key that Start carries
            Assert.True(Started(dir))

            ' The saved, encrypted password is read back and logs in.
            log = Run(dir, "Start.exe", "")
            ' The second run reads the saved address and stored password and connects without
            ' showing the login window.
            Assert.DoesNotContain("frmFTPLogin", log)
            Assert.True(Started(dir))
        End Using
    End Sub

    <Fact>
    Public Sub S2_FtpFailureStartDecidesWhetherTheProgramStartsWhenTheLoginIsCancelled()
        ' Each value gets a fresh folder and an unreachable server; cancelling the login starts
        ' the program only when FtpFailureStart is "1".
        For Each failureStart As String In {"1", "0"}
            Dim dir As String = NewStart("FtpServer=127.0.0.1:" & FreePort() & vbCrLf & "FtpDir=pub" & vbCrLf & "FtpFailureStart=" & failureStart)
            Run(dir, "Start.exe", "frmFTPLogin" & vbTab & "result Cancel")
            Assert.Equal(failureStart = "1", Started(dir))
        Next
    End Sub

    <Fact>
    Public Sub S2_AnInvalidFolderOrAMissingUpdateIniIsReported()
        Using server As FtpServer = NewServer()
            ' The server has no "nofolder", and with FtpFailureStart "1" the program still starts
            ' after the message.
            Dim dir As String = NewStart(RemoteIni(server, "1", "nofolder"))
            Assert.Contains("无效的Ftp文件夹！", Run(dir, "Start.exe", ""))
            Assert.True(Started(dir))

            ' With Update.ini gone from the server and FtpFailureStart "0", the program must not
            ' start.
            File.Delete(Path.Combine(server.Root, "pub", "Update.ini"))
            dir = NewStart(RemoteIni(server, "0"))
            Assert.Contains("服务器缺少配置文件", Run(dir, "Start.exe", ""))
            Assert.False(Started(dir))
        End Using
    End Sub

    <Fact>
    Public Sub S1_UpdateFailureStartDecidesWhetherTheProgramStartsAfterAFailedDownload()
        For Each failureStart As String In {"1", "0"}
            Using server As FtpServer = NewServer(failureStart)
                Dim dir As String = NewStart(RemoteIni(server))
                ' A directory named a.txt in the program folder makes writing the downloaded a.txt
                ' fail, so the update fails and the server's UpdateFailureStart decides the start.
                Directory.CreateDirectory(Path.Combine(dir, "a.txt"))
                Assert.Contains("应用程序升级失败！", Run(dir, "Start.exe", "frmUpdate" & vbTab & "result OK"))
                Assert.Equal(failureStart = "1", Started(dir))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub S3_ServerModeDownloadsIntoUpdateTemp()
        Using server As FtpServer = NewServer()
            Dim dir As String = NewStart("UpdateMode=remote")
            ' Server mode takes the address and folder "pub" from the arguments after the script,
            ' as Start.ini here sets only UpdateMode.
            Dim log As String = Run(dir, "Start.exe", "frmUpdate" & vbTab & "result OK", "Server", server.Address, "", "", "pub")
            Assert.Contains("点击【确定】下载最新的版本", log)
            Assert.Contains("下载升级包成功", log)
            ' Downloads land in UpdateTemp with a Version.ini of 2; Start.exe is not fetched and
            ' the program is not started.
            Dim temp As String = Path.Combine(dir, "UpdateTemp")
            Assert.Equal("server b", Read(temp, "sub/b.txt"))
            Assert.Equal("Version=2", Read(temp, "Update.ini"))
            Assert.Equal("2", Read(temp, "Version.ini"))
            Assert.False(File.Exists(Path.Combine(temp, "Start.exe")))
            Assert.False(Started(dir))

            ' A second run with the same arguments reports the version as already current instead
            ' of downloading.
            Assert.Contains("当前应用程序已经是最新版本！", Run(dir, "Start.exe", "", "Server", server.Address, "", "", "pub"))
        End Using
    End Sub

    <Fact>
    Public Sub S4_LocalModeCopiesUpdateTempOverTheProgram()
        Dim dir As String = NewStart("UpdateMode=local")
        Dim temp As String = Path.Combine(dir, "UpdateTemp")
        Directory.CreateDirectory(Path.Combine(temp, "sub"))
        File.WriteAllText(Path.Combine(temp, "Update.ini"), "Version=2")
        File.WriteAllText(Path.Combine(temp, "a.txt"), "temp a")
        File.WriteAllText(Path.Combine(temp, "sub", "b.txt"), "temp b")
        ' Start's own files in UpdateTemp hold "temp copy", so the asserts below can tell whether
        ' any were copied over.
        For Each name As String In OwnFiles
            File.WriteAllText(Path.Combine(temp, name), "temp copy")
        Next
        File.WriteAllText(Path.Combine(dir, "Version.ini"), "1")
        Run(dir, "Start.exe", "")
        Assert.Equal("temp a", Read(dir, "a.txt"))
        Assert.Equal("temp b", Read(dir, "sub/b.txt"))
        ' Version.ini takes 2 from UpdateTemp's Update.ini.
        Assert.Equal("2", Read(dir, "Version.ini"))
        ' Start.ini's first line was written by NewStart, so it must not have become "temp copy".
        Assert.NotEqual("temp copy", Read(dir, "Start.ini").Split(ChrW(13))(0))
        Assert.True(Started(dir))
    End Sub

    <Fact>
    Public Sub S5_DeleteRemovesVersionIni()
        Dim dir As String = NewStart(Nothing)
        File.WriteAllText(Path.Combine(dir, "Version.ini"), "2")
        ' The "Delete" argument needs no Start.ini; it only has to remove Version.ini.
        Run(dir, "Start.exe", "", "Delete")
        Assert.False(File.Exists(Path.Combine(dir, "Version.ini")))
    End Sub

    <Fact>
    Public Sub S6_AMissingStartIniIsReportedAndLinesThatAreNoSettingsAreSkipped()
        Dim dir As String = NewStart(Nothing)
        ' Without Start.ini the missing file is reported and the program is not started.
        Assert.Contains("缺少配置文件Start.ini！", Run(dir, "Start.exe", ""))
        Assert.False(Started(dir))
        ' A section header and a blank line are skipped rather than reported as invalid, and local
        ' mode with no UpdateTemp still starts the program.
        dir = NewStart("[Start]" & vbCrLf & vbCrLf & "UpdateMode=local")
        Assert.DoesNotContain("配置文件Start.ini无效！", Run(dir, "Start.exe", ""))
        Assert.True(Started(dir))
    End Sub
End Class
