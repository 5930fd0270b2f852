' P1 (login, main window, menu, exit), the trial, and the framework rules that part.exe rests on.

Public Class PartTests
    ''' <summary>
    ''' Tab-separated steps for one window; the closing vbLf lets a next window's line follow.
    ''' </summary>
    Private Const Login As String = "frmLogin" & vbTab & "set txtUser=admin" & vbTab & "click btnOK" & vbLf

    ' A folder with part.exe and its database made from the schema script, as on first use.
    Private Function NewPart(ByRef cnn As EasyDBConnection) As String
        Dim dir As String = NewFolder("part.exe", "Schema.sql")
        cnn = New EasyDBConnection(Path.Combine(dir, "BriroVo.db"))
        ' Only the schema is loaded, so each test adds the rows it needs.
        cnn.RunScript(File.ReadAllText(Path.Combine(dir, "Schema.sql")))
        Return dir
    End Function

    <Fact>
    Public Sub P1_LoginOpensTheMainWindowWithItsMenuAndRunsTheStartAndExitScripts()
        Dim cnn As EasyDBConnection = Nothing
        Dim dir As String = NewPart(cnn)
        ' Sys_Script rows are keyed by FMoment, and the doubled quotes put a quoted value inside
        ' the stored SQL; this test checks that the start script and the exit script each leave
        ' their mark on user 1.
        cnn.Execute("Insert into Sys_Script(FMoment,FSQL) Values('ApplicationStart','Update Sys_User set FRealName=''started'' Where FID=1')")
        cnn.Execute("Insert into Sys_Script(FMoment,FSQL) Values('ApplicationExit','Update Sys_User set FPassword=''exited'' Where FID=1')")
        Dim log As String = Run(dir, "part.exe", Login & "frmMain" & vbTab & "call Part.Tests.Scenarios.MenuThenExit")
        ' The database is new with no Sys_Trial row, so the whole 30 days remain.
        Assert.Contains("本软件为试用版，试用期还剩 30 天。", log)
        Assert.Contains("FORM frmMain | 中易生产排程管理系统 |", log)
        ' Menu items are listed depth-first, each item before its subitems.
        Assert.Contains("=> 生产排程,自动排产,甘特图,生产管理,", log)
        Assert.DoesNotContain("ERROR", log)
        Assert.Equal("started", cnn.GetSingleValue("Select FRealName from Sys_User Where FID=1"))
        Assert.Equal("exited", cnn.GetSingleValue("Select FPassword from Sys_User Where FID=1"))
    End Sub

    <Fact>
    Public Sub P1_AWrongPasswordIsRefused()
        Dim cnn As EasyDBConnection = Nothing
        Dim dir As String = NewPart(cnn)
        ' Password x makes OK fail, the login window then ends with Cancel, and no main window
        ' should appear.
        Dim log As String = Run(dir, "part.exe", "frmLogin" & vbTab & "set txtUser=admin" & vbTab & "set txtPassword=x" & vbTab & "click btnOK" & vbTab & "result Cancel")
        Assert.DoesNotContain("frmMain", log)
    End Sub

    <Fact>
    Public Sub Trial_PastItsDaysLoginIsRefused()
        Dim cnn As EasyDBConnection = Nothing
        Dim dir As String = NewPart(cnn)
        ' First and last use are both 30 days ago, with the same @p0 value bound twice.
        cnn.Execute("Insert into Sys_Trial(FSoftKey,FFirstUseDate,FLastUseDate) Values('生产排程',@p0,@p0)", Now.AddDays(-30).ToString("yyyy-MM-dd HH:mm:ss"))
        Dim log As String = Run(dir, "part.exe", Login)
        Assert.Contains("软件试用期（30天）已满", log)
        ' The trial check refuses the run before the login window is shown.
        Assert.DoesNotContain("frmLogin", log)
    End Sub

    <Fact>
    Public Sub Trial_ASerialNumberIsRefused()
        Dim cnn As EasyDBConnection = Nothing
        Dim dir As String = NewPart(cnn)
        ' The register click opens the 注册 window, which takes 1234-5678 and OK, and then the login
        ' window ends with Cancel.
        Dim log As String = Run(dir, "part.exe", "frmLogin" & vbTab & "click btnRegister" & vbTab & "result Cancel" & vbLf & "注册" & vbTab & "set TextBox=1234-5678" & vbTab & "result OK")
        Assert.Contains("序列号无效，注册失败！", log)
        Assert.DoesNotContain("frmMain", log)
    End Sub
End Class
