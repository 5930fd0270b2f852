Imports System.IO

''' <summary>
''' Edits the FTP upgrade settings kept in Upgrade.ini beside the executable. On load, its key=value
''' lines fill the four text boxes, and OK rewrites the file from those boxes and closes the form.
''' The password is written through Protect and read back through Unprotect, so the two must stay
''' matched.
''' </summary>
Public Class frmUpdateSet

    Private Sub frmUpdateSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim fiFile As New System.IO.FileInfo(Application.StartupPath & "\Upgrade.ini")
        Dim strLine As String
        If fiFile.Exists Then
            ' Resetting the attributes to Normal clears any read-only flag, so the rewrite in
            ' btnOK_Click can open the file.
            fiFile.Attributes = System.IO.FileAttributes.Normal
            Dim oIni As New System.IO.StreamReader(Application.StartupPath & "\Upgrade.ini", System.Text.Encoding.Default)
            strLine = oIni.ReadLine
            Dim lngPosition As Integer
            Dim strItem As String
            While Not strLine Is Nothing
                ' Each line is split at its first "=", so "Pwd=a=b" gives key "pwd" and value
                ' "a=b". Lines without "=" and unknown keys are skipped, and a repeated key's last
                ' line wins.
                lngPosition = InStr(strLine, "=")
                If lngPosition > 0 Then
                    ' Keys are lowercased here, so the "Server=" written on save still matches
                    ' "server".
                    strItem = LCase(Microsoft.VisualBasic.Left(strLine, lngPosition - 1))
                    If strItem = "server" Then
                        txtFtpServer.Text = Mid(strLine, lngPosition + 1)
                    ElseIf strItem = "dir" Then
                        txtFtpSoftDir.Text = Mid(strLine, lngPosition + 1)
                    ElseIf strItem = "user" Then
                        txtFtpUser.Text = Mid(strLine, lngPosition + 1)
                    ElseIf strItem = "pwd" Then
                        ' If Unprotect throws, the password box keeps its current text.
                        Try
                            txtFtpPWD.Text = Unprotect(Mid(strLine, lngPosition + 1))
                        Catch ex As Exception
                        End Try

                    End If
                End If
                strLine = oIni.ReadLine
            End While
            oIni.Close()
            oIni = Nothing
        End If
        fiFile = Nothing
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Only the server is required, and a blank one stops the save before the file is touched.
        If Trim(txtFtpServer.Text) = "" Then
            MsgBox("服务器名称不可空！", MsgBoxStyle.Exclamation, "提示")
            txtFtpServer.Focus()
            Exit Sub
        End If
        ' False overwrites the whole file, and Encoding.Default matches the reader in the Load
        ' handler.
        Dim objWrite As New StreamWriter(Application.StartupPath & "\Upgrade.ini", False, System.Text.Encoding.Default)

        ' Only the server value is trimmed; the other values are written exactly as typed.
        objWrite.WriteLine("Server=" & Trim(txtFtpServer.Text))
        objWrite.WriteLine("Dir=" & txtFtpSoftDir.Text)
        objWrite.WriteLine("User=" & txtFtpUser.Text)
        objWrite.WriteLine("Pwd=" & Protect(txtFtpPWD.Text))

        objWrite.Close()
        objWrite = Nothing
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
