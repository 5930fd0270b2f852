Imports System.IO
Public Class frmUpdate

    ''' <summary>
    ''' Parses Upgrade.ini line by line instead of through the profile API. Lines without "=", such
    ''' as section headers, are skipped. Keys are compared case-insensitively, values keep their
    ''' spaces, and a repeated key overwrites the earlier one. For example, "PWD=abc=" gives i=4,
    ''' v="pwd" and the value "abc=".
    ''' </summary>
    Private Sub btnUpdateOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateOnline.Click
        Dim i As Integer
        Dim strPwd As String, strDir As String, strServer As String, strUser As String
        Dim fi As FileInfo = New FileInfo(Application.StartupPath & "\Upgrade.ini")
        If fi.Exists Then
            ' Resetting the attributes clears read-only or hidden flags before the file is opened.
            fi.Attributes = FileAttributes.Normal
            Dim rd As StreamReader = New StreamReader(Application.StartupPath & "\Upgrade.ini", System.Text.Encoding.Default)
            Dim szLine As String = rd.ReadLine
            Dim v As String
            Do While Not (szLine Is Nothing)
                i = InStr(szLine, "=")
                If i > 0 Then
                    v = LCase(Microsoft.VisualBasic.Left(szLine, i - 1))
                    If v = "server" Then
                        strServer = Mid(szLine, i + 1)
                    ElseIf v = "dir" Then
                        strDir = Mid(szLine, i + 1)
                    ElseIf v = "user" Then
                        strUser = Mid(szLine, i + 1)
                    ElseIf v = "pwd" Then
                        ' If decryption fails, strPwd stays Nothing, which concatenates as an
                        ' empty string. Start.exe then receives "" for the password.
                        Try
                            strPwd = Unprotect(Mid(szLine, i + 1))
                        Catch ex As Exception

                        End Try
                    End If
                End If
                szLine = rd.ReadLine
            Loop
            rd.Close()
            rd = Nothing
            If File.Exists(Application.StartupPath & "\Start.exe") Then
                ' Each value is quoted separately after the literal "Server", in the order server,
                ' user, password, dir. A key missing from the file is passed as "".
                System.Diagnostics.Process.Start(Path.Combine(Application.StartupPath, "Start.exe"), "Server """ & strServer & """ """ & strUser & """ """ & strPwd & """ """ & strDir & """")
            Else
                MsgBox("缺少应用程序升级组件！", MsgBoxStyle.Exclamation, "提示")
            End If
        Else
            MsgBox("请先点击【服务器配置】进行在线升级服务器的设置！", MsgBoxStyle.Information, "提示")
        End If
        fi = Nothing
    End Sub

    Private Sub btnUpdateSvrSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateSvrSet.Click
        Dim f As New frmUpdateSet
        f.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
        f.Dispose()
        f = Nothing
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
