Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

''' <summary>
''' Starts a target program after bringing its folder up to date from an FTP update source, in one
''' of three modes chosen by the command line and Start.ini. A "Delete" argument only removes the
''' local Version.ini. In remote mode Main connects and reads Update.ini on the server. If that
''' version sorts after the local Version.ini, GetServerUpdateFiles walks the server tree and fills
''' the module-level ServerUpdateFiles array, and Main downloads from it. "Server" mode downloads
''' into UpdateTemp and writes an Update.ini there; a later run with any other UpdateMode copies
''' UpdateTemp over the program folder. Protect and Unprotect store the FTP password in Start.ini.
''' </summary>
Module ModMain

    ''' <summary>
    ''' One downloadable server file. Path is relative to the FTP directory, with "/" for the root
    ''' and forms like "/bin/x" below it. LastWriteTime holds the already shifted server time that
    ''' Main compares and stamps onto the local copy.
    ''' </summary>
    Public Structure FtpFile
        Public FileName As String
        Public Path As String
        Public LastWriteTime As Date
    End Structure

    ''' <summary>
    ''' Stays Nothing until GetServerUpdateFiles finds its first eligible file, then grows by one
    ''' slot per file. Main reads it only after that call, so Nothing there means nothing to
    ''' download.
    ''' </summary>
    Private ServerUpdateFiles() As FtpFile

    <STAThread()>
    Public Sub Main(ByVal arg() As String)
        Dim strCurrentVersion As String
        Const strVersionIni As String = "Version.ini"
        Const strClientIni As String = "Start.ini"
        Dim strFileName As String
        Dim fiFile As FileInfo
        Dim strClientMode As String
        Dim strLoginFtpServer As String
        Dim strLoginFtpDir As String
        Dim strLoginFtpUser As String
        Dim strLoginFtpPWD As String
        Dim bolLoginFtpFailureStart As Boolean
        Dim strLoginFtpStartName As String

        Dim strServerVersion As String
        Dim bolServerUpdateFailureStart As Boolean

        Dim strUpdateFilePath As String
        Dim strLine As String
        Dim iPos As Integer
        Dim fs As FtpSupport.FtpStream
        Dim rc As Integer
        Dim strServerIniContent As String
        Dim arrLine As String()
        Dim j As Integer
        Dim pos As Integer
        Dim frmSplash As frmSplash
        Dim ftp As FtpSupport.FtpConnection
        Dim frmLogin As frmFTPLogin
        Dim swFtpStart As StreamWriter
        Dim strVersionLine As String
        Dim frmProgress As frmProgress
        Dim frmUpdate As frmUpdate
        Dim swServerVersion As StreamWriter
        Dim swFtpUpdate As StreamWriter
        Dim i As Integer
        Dim dirCurrent As DirectoryInfo
        Dim dirTemp As DirectoryInfo
        Dim intfilecount As Integer
        Dim finfArray() As FileInfo
        Dim dirTarget As DirectoryInfo


        ' Default mode, kept when Start.ini has no UpdateMode line.
        strClientMode = "remote"

        ' Deleting the local Version.ini leaves strCurrentVersion Nothing on the next run. In the
        ' comparisons below that counts as an empty string, so any non-empty server version is
        ' then treated as newer.
        If arg.Length = 1 AndAlso arg(0) = "Delete" Then
            strFileName = Application.StartupPath & "\" & strVersionIni
            fiFile = New FileInfo(strFileName)

            If fiFile.Exists Then
                fiFile.Delete()
            End If

            fiFile = Nothing
        Else
            ' Start.ini is read as key=value lines. Keys are case-insensitive, lines without "="
            ' are skipped, and a repeated key keeps its last value. Only UpdateMode is trimmed and
            ' lower-cased; every other value is kept exactly as written.
            strFileName = Application.StartupPath & "\" & strClientIni
            fiFile = New FileInfo(strFileName)

            If fiFile.Exists Then
                Try
                    fiFile.Attributes = FileAttributes.Normal
                    Dim srlocalIni As New StreamReader(strFileName, System.Text.Encoding.Default)
                    strLine = srlocalIni.ReadLine
                    While Not strLine Is Nothing
                        iPos = InStr(strLine, "=")
                        If iPos > 0 Then
                            Select Case LCase(Left(strLine, iPos - 1))
                                Case "updatemode"
                                    strClientMode = LCase(Trim(Mid(strLine, iPos + 1)))
                                Case "ftpserver", "server"
                                    strLoginFtpServer = Mid(strLine, iPos + 1)
                                Case "ftpdir"
                                    strLoginFtpDir = Mid(strLine, iPos + 1)
                                Case "ftploginuser"
                                    strLoginFtpUser = Mid(strLine, iPos + 1)
                                Case "ftploginpwd"
                                    ' A password that cannot be decrypted is dropped silently,
                                    ' leaving it Nothing, so the connection attempt proceeds
                                    ' without it.
                                    Try
                                        strLoginFtpPWD = Unprotect(Mid(strLine, iPos + 1))
                                    Catch
                                    End Try
                                Case "ftpfailurestart"
                                    ' Only the exact text "1" turns this on; "true" or " 1" leave
                                    ' it off.
                                    bolLoginFtpFailureStart = (Mid(strLine, iPos + 1) = "1")
                                Case "startfilename"
                                    strLoginFtpStartName = Mid(strLine, iPos + 1)
                            End Select
                        End If
                        strLine = srlocalIni.ReadLine
                    End While

                    srlocalIni.Close()
                    srlocalIni = Nothing
                Catch
                    ' Any read failure, including a locked or unreadable file, ends the program
                    ' without launching anything.
                    MsgBox("配置文件Start.ini无效！", MsgBoxStyle.Exclamation, "提示")
                    Exit Sub
                End Try
            Else
                MsgBox("缺少配置文件Start.ini！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            fiFile = Nothing

            strUpdateFilePath = Application.StartupPath()

            ' With three or more arguments, "Server" mode takes the server, user, optional
            ' password and optional directory from the command line, overriding Start.ini. It also
            ' redirects all downloads and the Version.ini it reads into UpdateTemp. With fewer
            ' arguments, "Server" still selects the Server branches below but keeps the Start.ini
            ' values and the startup folder.
            If arg.Length > 2 AndAlso arg(0) = "Server" Then
                strUpdateFilePath = Application.StartupPath() & "\UpdateTemp"
                If Not Directory.Exists(strUpdateFilePath) Then
                    Directory.CreateDirectory(strUpdateFilePath)
                End If

                strLoginFtpServer = arg(1)
                strLoginFtpUser = arg(2)
                strLoginFtpPWD = If(arg.Length > 3, arg(3), "")
                strLoginFtpDir = If(arg.Length > 4, arg(4), "")

            End If

            ' Only the first line is taken as the version. In Server mode this is UpdateTemp's
            ' Version.ini, so the check compares against the last downloaded package rather than
            ' the installed program.
            strFileName = strUpdateFilePath & "\" & strVersionIni
            fiFile = New FileInfo(strFileName)
            If fiFile.Exists Then
                fiFile.Attributes = FileAttributes.Normal
                Dim srServerIni As New StreamReader(strFileName, System.Text.Encoding.Default)
                strCurrentVersion = srServerIni.ReadLine
                srServerIni.Close()
                srServerIni = Nothing
            End If
            fiFile = Nothing

            ' The remote branch runs for the "remote" mode or any "Server" first argument. Every
            ' other UpdateMode value falls to the local branch, which applies a package already
            ' waiting in UpdateTemp.
            If strClientMode = "remote" Or (arg.Length > 0 AndAlso arg(0) = "Server") Then
                Try
                    If arg.Length > 0 AndAlso arg(0) = "Server" Then
                        ' The splash is shown only while connecting in Server mode and is disposed
                        ' as soon as the connection returns.
                        frmSplash = New frmSplash
                        frmSplash.Show()
                        frmSplash.Refresh()

                        ftp = New FtpSupport.FtpConnection(strLoginFtpServer, strLoginFtpUser, strLoginFtpPWD)
                        frmSplash.Dispose()
                        frmSplash = Nothing
                    Else
                        ftp = New FtpSupport.FtpConnection(strLoginFtpServer, strLoginFtpUser, strLoginFtpPWD)
                    End If
                Catch
                    ' In Server mode a failed connection ends with a message and no login dialog.
                    If arg.Length > 0 AndAlso arg(0) = "Server" Then
                        MsgBox("无法连接远程升级服务器，请正确配置远程升级服务器或者从开发商网站下载最新补丁，谢谢！", MsgBoxStyle.Information, "提示")
                        Exit Sub
                    End If

                    MsgBox("指定的服务器资源不存在或无法访问，这将导致无法检测最新的应用程序版本，请检查服务器设置或网络！", MsgBoxStyle.Information, "提示")
                    ' The dialog is prefilled with the current settings. OK retries with the
                    ' edited values, and Cancel may launch the target program if FtpFailureStart
                    ' is on.
                    frmLogin = New frmFTPLogin
                    frmLogin.txtFtpServer.Text = strLoginFtpServer
                    frmLogin.txtUser.Text = strLoginFtpUser
                    frmLogin.txtPWD.Text = strLoginFtpPWD
                    If frmLogin.ShowDialog = Windows.Forms.DialogResult.OK Then
                        strLoginFtpServer = frmLogin.txtFtpServer.Text
                        strLoginFtpUser = frmLogin.txtUser.Text
                        strLoginFtpPWD = frmLogin.txtPWD.Text

                        Try
                            ftp = New FtpSupport.FtpConnection(strLoginFtpServer, strLoginFtpUser, strLoginFtpPWD)
                            ' After a successful retry, Start.ini is rewritten in
                            ' strUpdateFilePath. FtpDir keeps its earlier value because the dialog
                            ' does not edit it. No UpdateMode line is written, so later runs fall
                            ' back to the "remote" default.
                            swFtpStart = New StreamWriter(strUpdateFilePath & "\" & strClientIni, False, System.Text.Encoding.Default)
                            swFtpStart.WriteLine("FtpServer=" & strLoginFtpServer)
                            swFtpStart.WriteLine("FtpDir=" & strLoginFtpDir)
                            swFtpStart.WriteLine("FtpLoginUser=" & strLoginFtpUser)
                            swFtpStart.WriteLine("FtpLoginPwd=" & Protect(strLoginFtpPWD))
                            swFtpStart.WriteLine("FtpFailureStart=" & IIf(bolLoginFtpFailureStart, "1", "0"))
                            swFtpStart.WriteLine("StartFileName=" & strLoginFtpStartName)
                            swFtpStart.Close()
                            swFtpStart = Nothing
                        Catch
                            MsgBox("指定的服务器资源不存在或无法访问，这将导致无法检测最新的应用程序版本，请检查服务器设置或网络！", MsgBoxStyle.Information, "提示")
                            If bolLoginFtpFailureStart Then
                                Try
                                    Shell(strLoginFtpStartName, AppWinStyle.NormalFocus)
                                Catch
                                    MsgBox("未找到文件：" & strLoginFtpStartName & "。", MsgBoxStyle.Exclamation, "提示")
                                End Try
                            End If
                            Exit Sub
                        End Try
                    Else
                        If bolLoginFtpFailureStart Then
                            Try
                                Shell(strLoginFtpStartName, AppWinStyle.NormalFocus)
                            Catch
                                MsgBox("未找到文件：" & strLoginFtpStartName & "。", MsgBoxStyle.Exclamation, "提示")
                            End Try
                        End If
                        Exit Sub
                    End If
                End Try

                ' An empty FtpDir keeps the login directory. An unusable one ends Server mode
                ' silently; otherwise the target program may still be launched under
                ' FtpFailureStart.
                If strLoginFtpDir <> "" Then
                    Try
                        ftp.SetCurrentDirectory(strLoginFtpDir)
                    Catch
                        If arg.Length > 0 AndAlso arg(0) = "Server" Then
                            Exit Sub
                        Else
                            MsgBox("无效的Ftp文件夹！", MsgBoxStyle.Exclamation, "提示")
                            If bolLoginFtpFailureStart Then
                                Try
                                    Shell(strLoginFtpStartName, AppWinStyle.NormalFocus)
                                Catch
                                    MsgBox("未找到文件：" & strLoginFtpStartName & "。", MsgBoxStyle.Exclamation, "提示")
                                End Try
                            End If
                            Exit Sub
                        End If
                    End Try
                End If

                ' Update.ini is read one byte at a time, each byte mapped through Chr, then split
                ' on LF. Trailing CRs are stripped only from the two lines used, so "Version=2.1"
                ' followed by CR becomes "2.1". Other keys are ignored.
                If ftp.FileExist("Update.ini") Then
                    Try
                        fs = ftp.OpenFile("Update.ini", FtpSupport.GenericRights.Read, FtpSupport.FtpTransferType.Ascii)
                        rc = fs.ReadByte
                        While rc <> -1
                            strServerIniContent += Chr(rc)
                            rc = fs.ReadByte
                        End While
                        fs.Close()
                        fs = Nothing

                        arrLine = Split(strServerIniContent, vbLf)
                        For j = 0 To arrLine.Length - 1
                            pos = InStr(arrLine(j), "=")
                            If pos > 0 Then
                                Select Case LCase(Left(arrLine(j), pos - 1))
                                    Case "version"
                                        Do Until Right(arrLine(j), 1) <> vbCr
                                            arrLine(j) = Left(arrLine(j), Len(arrLine(j)) - 1)
                                        Loop
                                        strServerVersion = Mid(arrLine(j), pos + 1)

                                    Case "updatefailurestart"
                                        Do Until Right(arrLine(j), 1) <> vbCr
                                            arrLine(j) = Left(arrLine(j), Len(arrLine(j)) - 1)
                                        Loop
                                        bolServerUpdateFailureStart = (Mid(arrLine(j), pos + 1) = "1")

                                End Select
                            End If

                        Next

                    Catch ex As Exception
                        MsgBox("读取服务器配置文件时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "升级失败")
                        Exit Sub
                    End Try

                    ' The versions are compared as strings. When the local Version.ini is missing,
                    ' strCurrentVersion is Nothing and compares as empty, so any server version
                    ' such as "1.0" triggers the update.
                    If strCurrentVersion < strServerVersion Then
                        frmUpdate = New frmUpdate
                        If arg.Length > 0 AndAlso arg(0) = "Server" Then
                            frmUpdate.Label1.Text = "    检测到了最新的应用程序版本，点击【确定】下载最新的版本。"
                        End If
                        frmUpdate.lblServerVersion.Text = "最新版本：" & strServerVersion
                        frmUpdate.lblClientVersion.Text = "本地版本：" & strCurrentVersion
                        ' Cancel ends the program without downloading or launching.
                        If frmUpdate.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                            Exit Sub
                        End If
                        frmUpdate.Dispose()
                        frmUpdate = Nothing

                        frmProgress = New frmProgress
                        frmProgress.Show()
                        frmProgress.Refresh()
                        Try
                            ' The walk starts at the FTP directory root. If it finds no eligible
                            ' files, the download loop is skipped, but Version.ini is still
                            ' written below.
                            GetServerUpdateFiles(ftp, strLoginFtpDir, "/")
                            If Not ServerUpdateFiles Is Nothing Then
                                frmProgress.ProgressBar1.Maximum = ServerUpdateFiles.Length

                                For i = 0 To ServerUpdateFiles.Length - 1
                                    If ServerUpdateFiles(i).Path <> "/" Then
                                        ' Server paths keep forward slashes. "/bin" appended to
                                        ' "C:\App" gives "C:\App/bin", which Windows path handling
                                        ' accepts.
                                        dirCurrent = New DirectoryInfo(strUpdateFilePath & ServerUpdateFiles(i).Path)
                                        If Not dirCurrent.Exists Then
                                            dirCurrent.Create()
                                        End If
                                        dirCurrent = Nothing
                                    End If

                                    ' A root file a.dll maps to "C:\App\a.dll", and one in "/bin"
                                    ' maps to "C:\App/bin\a.dll".
                                    strFileName = strUpdateFilePath & IIf(ServerUpdateFiles(i).Path = "/", "", ServerUpdateFiles(i).Path) & "\" & ServerUpdateFiles(i).FileName

                                    fiFile = New FileInfo(strFileName)

                                    ' Times are compared only to the minute, so 10:15:02 against
                                    ' 10:15:59 counts as unchanged and is not downloaded again.
                                    If Not fiFile.Exists OrElse Format(fiFile.LastWriteTime, "yyyy-MM-dd HH:mm") <> Format(ServerUpdateFiles(i).LastWriteTime, "yyyy-MM-dd HH:mm") Then
                                        frmProgress.lblCopyMsg.Text = "正在下载" & IIf(ServerUpdateFiles(i).Path = "/", "", ServerUpdateFiles(i).Path & "/") & ServerUpdateFiles(i).FileName & "..."
                                        frmProgress.Refresh()
                                        ' The remote path is rebuilt from the root. FtpDir "upd",
                                        ' Path "/bin" and a.dll give "/upd/bin/a.dll". The local
                                        ' copy is then stamped with the server time so that the
                                        ' minute comparison above matches on the next run.
                                        ftp.GetFile("/" & strLoginFtpDir & ServerUpdateFiles(i).Path & "/" & ServerUpdateFiles(i).FileName, strFileName, False, FileAttributes.Normal, FtpSupport.FtpTransferType.Binary)
                                        fiFile.LastWriteTime = ServerUpdateFiles(i).LastWriteTime
                                    End If

                                    fiFile = Nothing

                                    frmProgress.ProgressBar1.Value = frmProgress.ProgressBar1.Value + 1

                                Next
                                frmProgress.Dispose()
                            End If

                            ' Version.ini is written only after every download has finished. If a
                            ' download throws, control jumps past this, the old version stays, and
                            ' the next run retries.
                            swServerVersion = New StreamWriter(strUpdateFilePath & "\" & strVersionIni, False, System.Text.Encoding.Default)
                            swServerVersion.WriteLine(strServerVersion)
                            swServerVersion.Close()
                            swServerVersion = Nothing

                            If arg.Length > 0 AndAlso arg(0) = "Server" Then
                                ' This single Version line is what the local branch reads from
                                ' UpdateTemp\Update.ini on a later run.
                                swFtpUpdate = New StreamWriter(strUpdateFilePath & "\" & "Update.ini", False, System.Text.Encoding.Default)
                                swFtpUpdate.WriteLine("Version=" & strServerVersion)
                                swFtpUpdate.Close()
                                swFtpUpdate = Nothing
                                MsgBox("下载升级包成功，请重新启动应用程序以使用最新更新！", MsgBoxStyle.Information, "提示")
                                Exit Sub
                            Else
                                ' Normal mode continues to the final launch of the target program.
                                MsgBox("升级成功，欢迎您使用最新的应用程序，点击【确定】后将启动最新的应用程序！", MsgBoxStyle.Information, "升级成功")
                            End If

                        Catch ex As Exception
                            frmProgress.Dispose()
                            MsgBox("应用程序升级失败！请查看您是否正在使用本应用程序，若是，则请将其关闭后重试！错误信息：" & ex.Message, MsgBoxStyle.Exclamation, "升级失败")
                            ' After a failed download, a server UpdateFailureStart of "1" lets
                            ' normal mode go on to launch the target program without recording the
                            ' new version, while Server mode still exits. Without that setting,
                            ' both modes exit.
                            If bolServerUpdateFailureStart Then
                                If arg.Length > 0 AndAlso arg(0) = "Server" Then Exit Sub
                            Else
                                Exit Sub
                            End If
                        End Try
                    Else
                        ' If the program is already current, Server mode reports it and exits,
                        ' while normal mode goes straight to the launch.
                        If arg.Length > 0 AndAlso arg(0) = "Server" Then
                            MsgBox("当前应用程序已经是最新版本！", MsgBoxStyle.Information, "提示")
                            Exit Sub
                        End If
                    End If
                Else
                    ' If the server has no Update.ini, Server mode exits silently. Normal mode
                    ' warns and launches the target program only when FtpFailureStart is on.
                    If arg.Length > 0 AndAlso arg(0) = "Server" Then Exit Sub

                    MsgBox("服务器缺少配置文件，这将导致无法检测最新的应用程序版本，请检查服务器设置！", MsgBoxStyle.Information, "提示")
                    If Not bolLoginFtpFailureStart Then
                        Exit Sub
                    End If
                End If
            Else
                ' Only the first line of UpdateTemp\Update.ini is read and must be "Version=...".
                ' With no file, the server version equals the current one, so nothing is copied.
                strFileName = Application.StartupPath() & "\UpdateTemp\Update.ini"
                fiFile = New FileInfo(strFileName)
                If fiFile.Exists Then
                    fiFile.Attributes = FileAttributes.Normal
                    Dim srUpdateIni As New StreamReader(strFileName, System.Text.Encoding.Default)
                    strVersionLine = srUpdateIni.ReadLine
                    iPos = InStr(strVersionLine, "=")
                    If iPos > 0 Then
                        Select Case LCase(Left(strVersionLine, iPos - 1))
                            Case "version"
                                strServerVersion = Mid(strVersionLine, iPos + 1)
                        End Select
                    End If
                    srUpdateIni.Close()
                    srUpdateIni = Nothing
                Else
                    strServerVersion = strCurrentVersion
                End If

                fiFile = Nothing

                If strCurrentVersion < strServerVersion Then
                    frmProgress = New frmProgress
                    frmProgress.lblCopyMsg.Text = "正在更新..."
                    frmProgress.Show()
                    frmProgress.Refresh()
                    Try
                        dirTemp = New DirectoryInfo(Application.StartupPath() & "\UpdateTemp")

                        ' Every file under UpdateTemp is collected, at any depth, and each one
                        ' advances the progress bar whether or not it is copied.
                        finfArray = dirTemp.GetFiles("*.*", IO.SearchOption.AllDirectories)

                        frmProgress.ProgressBar1.Maximum = finfArray.Length

                        For intfilecount = 0 To finfArray.Length - 1
                            ' These eight names are never copied, matching the list
                            ' GetServerUpdateFiles skips, so the updater, its config files and
                            ' user settings are left in place.
                            If LCase(finfArray(intfilecount).Name) <> "start.exe" And LCase(finfArray(intfilecount).Name) <> "ftpsupport.dll" And LCase(finfArray(intfilecount).Name) <> "version.ini" And LCase(finfArray(intfilecount).Name) <> "update.ini" And LCase(finfArray(intfilecount).Name) <> "start.ini" And LCase(finfArray(intfilecount).Name) <> "loginfo.ini" And LCase(finfArray(intfilecount).Name) <> "user.ini" And LCase(finfArray(intfilecount).Name) <> "easyconfig.inf" Then
                                ' The length of StartupPath & "UpdateTemp\" is one character short
                                ' of the real prefix, so the slice keeps the leading backslash.
                                ' With "C:\App", "C:\App\UpdateTemp\bin" maps to "C:\App\bin" and
                                ' "C:\App\UpdateTemp" maps to "C:\App".
                                If Not Directory.Exists(Application.StartupPath() & Mid(finfArray(intfilecount).DirectoryName, Len(Application.StartupPath() & "UpdateTemp\") + 1)) Then
                                    Directory.CreateDirectory(Application.StartupPath() & Mid(finfArray(intfilecount).DirectoryName, Len(Application.StartupPath() & "UpdateTemp\") + 1))
                                End If
                                If Right(finfArray(intfilecount).DirectoryName, 1) = "\" Then
                                    dirTarget = New DirectoryInfo(Application.StartupPath() & Mid(finfArray(intfilecount).FullName, Len(Application.StartupPath() & "UpdateTemp\") + 1))
                                    If Not dirTarget.Exists Then
                                        dirTarget.Create()
                                    End If
                                    dirTarget = Nothing
                                End If
                                strFileName = Application.StartupPath() & Mid(finfArray(intfilecount).FullName, Len(Application.StartupPath() & "UpdateTemp\") + 1)

                                fiFile = New FileInfo(strFileName)

                                ' Unlike the download check, this comparison uses the exact
                                ' timestamp. The copy overwrites the existing file and then takes
                                ' the source file's write time.
                                If Not fiFile.Exists OrElse fiFile.LastWriteTime <> finfArray(intfilecount).LastWriteTime Then
                                    frmProgress.lblCopyMsg.Text = "正在更新" & strFileName & "..."
                                    frmProgress.Refresh()
                                    finfArray(intfilecount).CopyTo(strFileName, True)
                                    fiFile.LastWriteTime = finfArray(intfilecount).LastWriteTime
                                End If

                                fiFile = Nothing
                            End If

                            frmProgress.ProgressBar1.Value = frmProgress.ProgressBar1.Value + 1

                        Next

                    Catch ex As Exception
                        frmProgress.Dispose()
                        MsgBox("应用程序升级失败！请查看您是否正在使用本应用程序，若是，则请将其关闭后重试！错误信息：" & ex.Message, MsgBoxStyle.Exclamation, "升级失败")
                        ' With UpdateFailureStart off the program ends here. With it on, execution
                        ' falls through and records the server version even though the copy
                        ' stopped partway.
                        If Not bolServerUpdateFailureStart Then Exit Sub
                    End Try
                    Dim swClientVersion As New StreamWriter(Application.StartupPath() & "\" & strVersionIni, False, System.Text.Encoding.Default)
                    swClientVersion.WriteLine(strServerVersion)
                    swClientVersion.Close()
                    swClientVersion = Nothing
                    frmProgress.Dispose()
                End If
            End If

            Try
                ' The final launch is reached after a successful or up-to-date remote check, after
                ' permitted failures, and after the local copy. Shell runs StartFileName relative
                ' to the current directory unless it holds a full path.
                Shell(strLoginFtpStartName, AppWinStyle.NormalFocus)
            Catch
                MsgBox("未找到文件：" & strLoginFtpStartName & "。", MsgBoxStyle.Exclamation, "提示")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Recursive, depth-first walk of the server tree, appending each eligible file to
    ''' ServerUpdateFiles. Path is "/" at the root and "/a/b" below it, and each call works with
    ''' absolute directories built from FtpDir.
    ''' </summary>
    Private Sub GetServerUpdateFiles(ByVal ftp As FtpSupport.FtpConnection, ByVal FtpDir As String, ByVal Path As String)
        Dim finfo As FtpSupport.Win32FindData
        Dim i As Integer

        ' Each call moves the connection into its own directory, so FindFiles lists that directory
        ' only.
        ftp.SetCurrentDirectory("/" & FtpDir & Path)
        For Each finfo In ftp.FindFiles()
            ' Names starting with "." are skipped, which drops the "." and ".." entries along with
            ' any hidden-style names.
            If Left(finfo.FileName, 1) <> "." Then
                If finfo.FileAttributes = FileAttributes.Directory Then
                    ' The child path is built without a doubled slash: "/" plus "bin" gives
                    ' "/bin", and "/bin" plus "x" gives "/bin/x".
                    GetServerUpdateFiles(ftp, FtpDir, IIf(Path = "/", "", Path) & "/" & finfo.FileName)
                    ' The recursive call leaves the connection in the child directory, so the
                    ' parent's directory is set again before the loop continues.
                    ftp.SetCurrentDirectory("/" & FtpDir & Path)
                ElseIf LCase(finfo.FileName) <> "start.exe" And LCase(finfo.FileName) <> "ftpsupport.dll" And LCase(finfo.FileName) <> "version.ini" And LCase(finfo.FileName) <> "update.ini" And LCase(finfo.FileName) <> "start.ini" And LCase(finfo.FileName) <> "loginfo.ini" And LCase(finfo.FileName) <> "user.ini" And LCase(finfo.FileName) <> "easyconfig.inf" Then
                    If ServerUpdateFiles Is Nothing Then
                        ReDim Preserve ServerUpdateFiles(0)
                    Else
                        ReDim Preserve ServerUpdateFiles(ServerUpdateFiles.Length)
                    End If
                    i = ServerUpdateFiles.Length - 1
                    ServerUpdateFiles(i).FileName = finfo.FileName
                    ServerUpdateFiles(i).Path = Path
                    ' The listed time is moved back eight hours before storing. That shifted value
                    ' is what Main compares and writes onto the downloaded file.
                    ServerUpdateFiles(i).LastWriteTime = finfo.LastWriteTime.AddHours(-8)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Encrypts the FTP password for Start.ini with the key that the system keeps for the current
    ''' user, so that the program holds no key that opens it.
    ''' </summary>
    Public Function Protect(ByVal StrInput As String) As String
        ' The text becomes bytes in the system ANSI code page, is protected under the current
        ' Windows user, and is returned as Base64. Only the same user account can reverse it.
        Return Convert.ToBase64String(ProtectedData.Protect(System.Text.Encoding.Default.GetBytes(StrInput), Nothing, DataProtectionScope.CurrentUser))
    End Function

    ''' <summary>
    ''' Decrypts what Protect wrote; a password that an older Start.ini holds in the DES form is still
    ''' read.
    ''' </summary>
    Public Function Unprotect(ByVal StrInput As String) As String
        Try
            Return System.Text.Encoding.Default.GetString(ProtectedData.Unprotect(Convert.FromBase64String(StrInput), Nothing, DataProtectionScope.CurrentUser))
        Catch ex As CryptographicException
            ' Only a CryptographicException reaches this DES fallback. Invalid Base64 throws
            ' FormatException, which goes to the caller; in Main it is swallowed and the password
            ' stays empty.
            Return Decrypt(StrInput, "KEY_HERE", "IV__HERE")
        End Try
    End Function

    Public Function Encrypt(ByVal StrInput As String, ByVal rgbKey As String, ByVal rgbIV As String) _
    As String
        Dim byKey() As Byte = Nothing
        Dim IV() As Byte = Nothing
        Dim byInput() As Byte
        Dim ms As New IO.MemoryStream
        Dim cst As CryptoStream
        Dim des As New Security.Cryptography.DESCryptoServiceProvider

        byKey = System.Text.Encoding.Default.GetBytes(rgbKey)
        IV = System.Text.Encoding.Default.GetBytes(rgbIV)
        byInput = System.Text.Encoding.Default.GetBytes(StrInput)
        cst = New CryptoStream(ms, des.CreateEncryptor(byKey, IV), CryptoStreamMode.Write)
        cst.Write(byInput, 0, byInput.Length)
        cst.FlushFinalBlock()

        Encrypt = Convert.ToBase64String(ms.ToArray)
    End Function

    ''' <summary>
    ''' Key and IV are the ANSI bytes of the given strings, and DES accepts them only at eight bytes
    ''' each; any other length makes CreateDecryptor throw. The input must be Base64.
    ''' FlushFinalBlock removes the padding and throws when it does not match, and the plaintext is
    ''' read from the memory stream as ANSI text.
    ''' </summary>
    Public Function Decrypt(ByVal StrInput As String, ByVal rgbKey As String, ByVal rgbIV As String) As String
        Dim byKey() As Byte = Nothing
        Dim IV() As Byte = Nothing
        Dim byInput() As Byte
        Dim ms As New IO.MemoryStream
        Dim cst As CryptoStream
        Dim des As New Security.Cryptography.DESCryptoServiceProvider

        byKey = System.Text.Encoding.Default.GetBytes(rgbKey)
        IV = System.Text.Encoding.Default.GetBytes(rgbIV)
        byInput = Convert.FromBase64String(StrInput)
        cst = New CryptoStream(ms, des.CreateDecryptor(byKey, IV), CryptoStreamMode.Write)
        cst.Write(byInput, 0, byInput.Length)
        cst.FlushFinalBlock()
        Decrypt = System.Text.Encoding.Default.GetString(ms.ToArray())
    End Function

End Module
