' U1 and U2: EasyUpgrade.exe run as a user would.
Public Class EasyUpgradeTests
    Private Const SetServer As String = "frmUpdate" & vbTab & "click btnUpdateSvrSet" & vbTab & "result Cancel" & vbLf
    ' 秘密pw as Upgrade.ini held it before: single DES with the key and IV that the program carries.
    Private Const OldPwd As String = "zMSp592xKcHPbCxCoGzuUQ=="

    <Fact>
    Public Sub U1_SavesTheServerSettingsWithThePasswordEncrypted()
        Dim dir As String = NewFolder("EasyUpgrade.exe")
        Dim log As String = Run(dir, "EasyUpgrade.exe", SetServer &
            "frmUpdateSet" & vbTab & "set txtFtpServer=ftp.local:21" & vbTab & "set txtFtpSoftDir=soft" & vbTab & "set txtFtpUser=tester" & vbTab & "set txtFtpPWD=秘密pw" & vbTab & "click btnOK")
        Dim ini() As String = File.ReadAllLines(Path.Combine(dir, "Upgrade.ini"))
        Assert.Equal({"Server=ftp.local:21", "Dir=soft", "User=tester"}, ini.Take(3).ToArray())
        Assert.StartsWith("Pwd=", ini(3))
        Assert.DoesNotContain("秘密pw", ini(3))
        Assert.NotEqual("Pwd=" & OldPwd, ini(3))

        ' Opened again, the form reads the same settings back, the password decrypted.
        log = Run(dir, "EasyUpgrade.exe", SetServer)
        Assert.Contains("[txtFtpServer=ftp.local:21]", log)
        Assert.Contains("[txtFtpPWD=秘密pw]", log)

        ' An Upgrade.ini saved in the old form is still read.
        File.WriteAllLines(Path.Combine(dir, "Upgrade.ini"), {"Server=ftp.local:21", "Pwd=" & OldPwd})
        Assert.Contains("[txtFtpPWD=秘密pw]", Run(dir, "EasyUpgrade.exe", SetServer))
    End Sub

    <Fact>
    Public Sub U1_AnEmptyServerIsRefused()
        Dim dir As String = NewFolder("EasyUpgrade.exe")
        Dim log As String = Run(dir, "EasyUpgrade.exe", SetServer &
            "frmUpdateSet" & vbTab & "set txtFtpServer= " & vbTab & "click btnOK" & vbTab & "click btnCancel")
        Assert.Contains("服务器名称不可空！", log)
        Assert.False(File.Exists(Path.Combine(dir, "Upgrade.ini")))
    End Sub

    <Fact>
    Public Sub U2_StartsStartExeWithTheSavedServerAndPassword()
        Using server As New FtpServer("tester", "秘密 pw")
            Directory.CreateDirectory(Path.Combine(server.Root, "soft"))
            Dim dir As String = NewFolder("EasyUpgrade.exe", "Start.exe")
            File.WriteAllText(Path.Combine(dir, "Start.ini"), "StartFileName=true" & vbCrLf)
            Run(dir, "EasyUpgrade.exe", SetServer &
                "frmUpdateSet" & vbTab & "set txtFtpServer=" & server.Address & vbTab & "set txtFtpSoftDir=soft" & vbTab & "set txtFtpUser=tester" & vbTab & "set txtFtpPWD=秘密 pw" & vbTab & "click btnOK")
            ' Start.exe, started in server mode, logs in with the decrypted password (one argument, space and all) and reads the folder:
            ' the folder has no Update.ini yet, so it ends quietly with an empty UpdateTemp.
            Dim log As String = Run(dir, "EasyUpgrade.exe", "frmUpdate" & vbTab & "click btnUpdateOnline" & vbTab & "result Cancel")
            Assert.DoesNotContain("MessageBoxForm", log)
            Assert.True(StartEnded(dir))
            Assert.Contains("USER 'tester' logged in", server.Log.ToString())
        End Using
    End Sub

    ' Waits until the Start.exe that EasyUpgrade started has made its UpdateTemp folder and ended.
    Private Function StartEnded(ByVal dir As String) As Boolean
        For i As Integer = 1 To 100
            If Directory.Exists(Path.Combine(dir, "UpdateTemp")) AndAlso Not Process.GetProcesses().Any(Function(p) CommandLine(p).Contains(dir & "/Start.exe")) Then Return True
            Threading.Thread.Sleep(200)
        Next
        Return False
    End Function

    Private Function CommandLine(ByVal p As Process) As String
        Try
            Return File.ReadAllText("/proc/" & p.Id & "/cmdline").Replace(ChrW(0), " ")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    <Fact>
    Public Sub U2_WithoutSettingsOrStartExeGivesItsMessage()
        Dim dir As String = NewFolder("EasyUpgrade.exe")
        Dim script As String = "frmUpdate" & vbTab & "click btnUpdateOnline" & vbTab & "result Cancel"
        Assert.Contains("请先点击【服务器配置】进行在线升级服务器的设置！", Run(dir, "EasyUpgrade.exe", script))
        File.WriteAllText(Path.Combine(dir, "Upgrade.ini"), "Server=127.0.0.1" & vbCrLf)
        Assert.Contains("缺少应用程序升级组件！", Run(dir, "EasyUpgrade.exe", script))
    End Sub
End Class
