' Stand-in for the vendor framework's user component Easy.Win.EasyUser: login (with the 30-day trial that
' stays in force and a serial-number registration that is always refused), the logged-in user's
' rights, skins, grid settings and the application start/exit scripts.
' The login, its connection and user, the skin and the EventHandler are process-wide (Shared): the
' library and the main program each make their own EasyUser but share one login.
Namespace Easy.Win.EasyUser

    Public Enum DBKeyAddOrEdit
        dbeAdd = 0
        dbeEdit = 1
    End Enum

    ''' <summary>A skin: the colours the framework gives its windows and command menus.</summary>
    Public Class EasySkin
        Private ReadOnly m_Name As String, m_BackColor As System.Drawing.Color
        Private ReadOnly m_LookAndFeel As C1.Win.C1Command.LookAndFeelEnum
        Friend Sub New(ByVal name As String, ByVal backColor As System.Drawing.Color, ByVal lookAndFeel As C1.Win.C1Command.LookAndFeelEnum)
            m_Name = name : m_BackColor = backColor : m_LookAndFeel = lookAndFeel
        End Sub
        Friend ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property
        Public ReadOnly Property CommandBackColor() As System.Drawing.Color
            Get
                Return m_BackColor
            End Get
        End Property
        Public ReadOnly Property CommandLookAndFeel() As C1.Win.C1Command.LookAndFeelEnum
            Get
                Return m_LookAndFeel
            End Get
        End Property
        ''' <summary>The fixed skins offered in the framework's menu.</summary>
        Friend Shared ReadOnly All() As EasySkin = { _
            New EasySkin("默认", System.Drawing.SystemColors.Control, C1.Win.C1Command.LookAndFeelEnum.Professional), _
            New EasySkin("蓝色", System.Drawing.Color.FromArgb(191, 219, 255), C1.Win.C1Command.LookAndFeelEnum.Professional), _
            New EasySkin("银色", System.Drawing.Color.FromArgb(221, 226, 232), C1.Win.C1Command.LookAndFeelEnum.Classic)}
    End Class

    Public Class EventHandler
        Public Event SkinChanged(ByVal sender As Object, ByVal e As SkinChangedEventArgs)
        Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)

        Friend Sub RaiseSkinChanged(ByVal sender As Object, ByVal skin As EasySkin)
            RaiseEvent SkinChanged(sender, New SkinChangedEventArgs(skin))
        End Sub
        ''' <summary>Raises OnHelpClick (or OnAboutClick); True when no handler asked to skip the framework's own box.</summary>
        Friend Function RaiseHelpOrAbout(ByVal sender As Object, ByVal about As Boolean) As Boolean
            Dim e As New CommandClickEventArgs
            If about Then RaiseEvent OnAboutClick(sender, e) Else RaiseEvent OnHelpClick(sender, e)
            Return Not e.UnDoDefault
        End Function

        Public Class SkinChangedEventArgs
            Inherits System.EventArgs
            Private ReadOnly m_Skin As EasySkin
            Friend Sub New(ByVal skin As EasySkin)
                m_Skin = skin
            End Sub
            Public ReadOnly Property NewSkin() As EasySkin
                Get
                    Return m_Skin
                End Get
            End Property
        End Class

        Public Class CommandClickEventArgs
            Inherits System.EventArgs
            Public Property UnDoDefault As Boolean
        End Class
    End Class

    Public Class EasyUser
        ' ---- process-wide state ----
        Private Shared s_Cnn As EasyDBConnection
        Private Shared s_UserID As Integer, s_UserName As String = "", s_RealName As String = ""
        Private Shared s_EmployeeID As Integer, s_IsAdmin As Boolean
        Private Shared s_Skin As EasySkin
        Private Shared ReadOnly s_Events As New EventHandler
        Private Shared s_LoginFormText As String = "", s_ProgramName As String = "", s_SoftKey As String = ""
        Private Shared s_TryDays As Integer, s_TryAdvancePromptDays As Integer
        Private Shared s_ProgramVersion As String = "", s_DBName As String = "Easy"
        Private Shared s_StandAloneBySN, s_ClientNameShow, s_RegisterDateShow, s_ScriptEnable As Boolean

        ''' <summary>The login's connection, for the framework's own components (Nothing before login).</summary>
        Friend Shared ReadOnly Property Cnn() As EasyDBConnection
            Get
                Return s_Cnn
            End Get
        End Property
        Friend Shared ReadOnly Property UserID() As Integer
            Get
                Return s_UserID
            End Get
        End Property

        Public Property LoginFormText() As String
            Get
                Return s_LoginFormText
            End Get
            Set(ByVal value As String)
                s_LoginFormText = value
            End Set
        End Property
        Public Property ProgramName() As String
            Get
                Return s_ProgramName
            End Get
            Set(ByVal value As String)
                s_ProgramName = value
            End Set
        End Property
        Public Property SoftKey() As String
            Get
                Return s_SoftKey
            End Get
            Set(ByVal value As String)
                s_SoftKey = value
            End Set
        End Property
        Public Property TryDays() As Integer
            Get
                Return s_TryDays
            End Get
            Set(ByVal value As Integer)
                s_TryDays = value
            End Set
        End Property
        Public Property TryAdvancePromptDays() As Integer
            Get
                Return s_TryAdvancePromptDays
            End Get
            Set(ByVal value As Integer)
                s_TryAdvancePromptDays = value
            End Set
        End Property
        Public Property ProgramVersion() As String
            Get
                Return s_ProgramVersion
            End Get
            Set(ByVal value As String)
                s_ProgramVersion = value
            End Set
        End Property
        Public Property DBName() As String
            Get
                Return s_DBName
            End Get
            Set(ByVal value As String)
                s_DBName = value
            End Set
        End Property
        Public Property StandAloneBySN() As Boolean
            Get
                Return s_StandAloneBySN
            End Get
            Set(ByVal value As Boolean)
                s_StandAloneBySN = value
            End Set
        End Property
        Public Property ClientNameShow() As Boolean
            Get
                Return s_ClientNameShow
            End Get
            Set(ByVal value As Boolean)
                s_ClientNameShow = value
            End Set
        End Property
        Public Property RegisterDateShow() As Boolean
            Get
                Return s_RegisterDateShow
            End Get
            Set(ByVal value As Boolean)
                s_RegisterDateShow = value
            End Set
        End Property
        Public Property ScriptEnable() As Boolean
            Get
                Return s_ScriptEnable
            End Get
            Set(ByVal value As Boolean)
                s_ScriptEnable = value
            End Set
        End Property
        Public ReadOnly Property Connection() As EasyDBConnection
            Get
                Return s_Cnn
            End Get
        End Property
        Public ReadOnly Property LoginUserID() As Integer
            Get
                Return s_UserID
            End Get
        End Property
        Public ReadOnly Property EventHandler() As EventHandler
            Get
                Return s_Events
            End Get
        End Property
        ''' <summary>The chosen skin; Nothing until the user picks one.</summary>
        Public ReadOnly Property Skin() As EasySkin
            Get
                Return s_Skin
            End Get
        End Property
        Friend Shared ReadOnly Property CurrentSkin() As EasySkin
            Get
                Return s_Skin
            End Get
        End Property
        ''' <summary>Sets the skin process-wide and tells every window through SkinChanged.</summary>
        Friend Shared Sub ChangeSkin(ByVal sender As Object, ByVal skin As EasySkin)
            If skin Is s_Skin Then Exit Sub
            s_Skin = skin
            s_Events.RaiseSkinChanged(sender, skin)
        End Sub
        Friend Shared ReadOnly Property Events() As EventHandler
            Get
                Return s_Events
            End Get
        End Property

        ' ---- login and trial ----
        Public Function Login() As Boolean
            Try
                Dim dbFile As String = IO.Path.Combine(Application.StartupPath, s_DBName & ".db")
                Dim isNew As Boolean = Not IO.File.Exists(dbFile)
                If isNew Then
                    Dim schema As String = IO.Path.Combine(Application.StartupPath, "Schema.sql")
                    If Not IO.File.Exists(schema) Then
                        MsgBox("找不到数据库，也找不到建库脚本：" & schema, MsgBoxStyle.Critical, "提示")
                        Return False
                    End If
                    s_Cnn = New EasyDBConnection(dbFile)
                    Try
                        s_Cnn.RunScript(IO.File.ReadAllText(schema, System.Text.Encoding.UTF8))
                    Catch
                        s_Cnn = Nothing : IO.File.Delete(dbFile)
                        Throw
                    End Try
                Else
                    s_Cnn = New EasyDBConnection(dbFile)
                End If
            Catch ex As Exception
                MsgBox("打开数据库失败：" & ex.Message, MsgBoxStyle.Critical, "提示")
                s_Cnn = Nothing
                Return False
            End Try
            If Not CheckTrial() Then s_Cnn = Nothing : Return False
            Dim fm As New frmLogin(Me)
            Dim ok As Boolean = (fm.ShowDialog() = DialogResult.OK)
            fm.Dispose()
            If Not ok Then s_Cnn = Nothing : s_UserID = 0
            Return ok
        End Function

        ''' <summary>
        ''' The trial: the first use of SoftKey is recorded in Sys_Trial; the program may be used for
        ''' TryDays days from that date. Each start records the latest use, so a clock set back before
        ''' it is refused. No registration exists, so nothing else lets the program start.
        ''' </summary>
        Private Function CheckTrial() As Boolean
            Dim nowTime As Date = Now
            Dim dt As DataTable = s_Cnn.GetDataTable("Select FFirstUseDate,FLastUseDate from Sys_Trial Where FSoftKey=@p0", s_SoftKey)
            Dim firstUse As Date, lastUse As Date
            If dt.Rows.Count = 0 Then
                firstUse = nowTime : lastUse = nowTime
                s_Cnn.Execute("Insert into Sys_Trial(FSoftKey,FFirstUseDate,FLastUseDate) Values(@p0,@p1,@p1)", s_SoftKey, Format(nowTime, DB.DBFormat.DateTimeText))
            Else
                firstUse = CDate(dt.Rows(0)("FFirstUseDate")) : lastUse = CDate(dt.Rows(0)("FLastUseDate"))
            End If
            If nowTime < lastUse OrElse nowTime < firstUse Then
                MsgBox("系统日期早于软件上次使用的日期，请校正系统日期后再使用！", MsgBoxStyle.Exclamation, "提示")
                Return False
            End If
            s_Cnn.Execute("Update Sys_Trial set FLastUseDate=@p1 Where FSoftKey=@p0", s_SoftKey, Format(nowTime, DB.DBFormat.DateTimeText))
            Dim endDate As Date = firstUse.Date.AddDays(s_TryDays)
            Dim daysLeft As Integer = CInt((endDate - nowTime.Date).TotalDays)
            If daysLeft <= 0 Then
                MsgBox("软件试用期（" & s_TryDays & "天）已满，请购买正式版本！", MsgBoxStyle.Exclamation, "提示")
                Return False
            End If
            If daysLeft <= s_TryAdvancePromptDays Then
                MsgBox("本软件为试用版，试用期还剩 " & daysLeft & " 天。", MsgBoxStyle.Information, "提示")
            End If
            Return True
        End Function

        ''' <summary>Checks the dialog's user and password against Sys_User; sets the login on success.</summary>
        Friend Function CheckUser(ByVal userName As String, ByVal password As String) As Boolean
            Dim dt As DataTable = s_Cnn.GetDataTable("Select FID,FRealName,FPassword,FEmployeeID,FIsAdmin from Sys_User Where FUserName=@p0 And FDisabled=0", userName.Trim)
            If dt.Rows.Count = 0 OrElse CStr(dt.Rows(0)("FPassword")) <> password Then Return False
            Dim r As DataRow = dt.Rows(0)
            s_UserID = CInt(r("FID")) : s_UserName = userName.Trim : s_RealName = CStr(r("FRealName"))
            s_EmployeeID = CInt(r("FEmployeeID")) : s_IsAdmin = CInt(r("FIsAdmin")) <> 0
            Return True
        End Function

        ''' <summary>Registration by serial number: no serial number is valid.</summary>
        Friend Sub Register()
            Dim sn As String = InputBox("请输入注册序列号：", "注册")
            If sn.Trim <> "" Then MsgBox("序列号无效，注册失败！", MsgBoxStyle.Exclamation, "提示")
        End Sub

        Public Function GetLoginUserRealName() As String
            Return s_RealName
        End Function
        Public Function GetLoginEmployeeID() As Integer
            Return s_EmployeeID
        End Function

        ''' <summary>The user's right to a named function: administrators have all, others need a Sys_UserRight row.</summary>
        Public Function CheckEnabledExtend(ByVal key As String, ByVal showMessage As Boolean, ByVal n As Integer) As Boolean
            If HasRight(key) Then Return True
            If showMessage Then MsgBox("您没有【" & key & "】的权限！", MsgBoxStyle.Exclamation, "提示")
            Return False
        End Function
        Friend Shared Function HasRight(ByVal key As String) As Boolean
            If s_Cnn Is Nothing Then Return False
            If s_IsAdmin OrElse key = "" Then Return True
            Return CInt(s_Cnn.GetDataTable("Select count(*) from Sys_UserRight Where FUserID=@p0 And FRightKey=@p1", s_UserID, key).Rows(0)(0)) > 0
        End Function

        ''' <summary>Gives a window (and its panels, tool and menu strips) the current skin's colours.</summary>
        Public Sub SetSkin(ByVal target As Control)
            If s_Skin Is Nothing OrElse target Is Nothing Then Exit Sub
            ApplySkin(target, s_Skin)
        End Sub
        Friend Shared Sub ApplySkin(ByVal c As Control, ByVal skin As EasySkin)
            If TypeOf c Is Form OrElse TypeOf c Is UserControl OrElse TypeOf c Is Panel OrElse TypeOf c Is GroupBox _
                OrElse TypeOf c Is TabPage OrElse TypeOf c Is ToolStrip Then c.BackColor = skin.CommandBackColor
            For Each child As Control In c.Controls
                ApplySkin(child, skin)
            Next
        End Sub

        ' ---- grid settings (Sys_GridSetting: the visible columns, their order and widths, per user and key) ----
        Public Sub ReadGridSetting(ByVal grid As EasyGrid, ByVal key As String)
            If s_Cnn Is Nothing Then Exit Sub
            Dim dt As DataTable = s_Cnn.GetDataTable("Select FSetting from Sys_GridSetting Where FUserID=@p0 And FKey=@p1", s_UserID, key)
            grid.Setting = If(dt.Rows.Count > 0, CStr(dt.Rows(0)(0)), "")
        End Sub
        ''' <summary>The column settings dialog: which columns show (checked), their order (up/down) and width; kept per user and key.</summary>
        Public Sub GridSet(ByVal grid As EasyGrid, ByVal key As String, ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal b3 As Boolean, ByVal b4 As Boolean)
            Dim fm As New Form, lst As New CheckedListBox, txtWidth As New NumericUpDown
            Dim btnUp As New Button, btnDown As New Button, btnOK As New Button, btnCancel As New Button
            fm.Text = "表格设置" : fm.FormBorderStyle = FormBorderStyle.FixedDialog : fm.StartPosition = FormStartPosition.CenterParent
            fm.MinimizeBox = False : fm.MaximizeBox = False : fm.ClientSize = New System.Drawing.Size(300, 320)
            lst.Name = "lstColumns" : lst.SetBounds(8, 8, 200, 270) : lst.CheckOnClick = True
            txtWidth.Name = "txtWidth" : txtWidth.SetBounds(216, 8, 76, 21) : txtWidth.Maximum = 2000
            btnUp.Name = "btnUp" : btnUp.Text = "上移" : btnUp.SetBounds(216, 40, 76, 26)
            btnDown.Name = "btnDown" : btnDown.Text = "下移" : btnDown.SetBounds(216, 72, 76, 26)
            btnOK.Name = "btnOK" : btnOK.Text = "确定" : btnOK.SetBounds(126, 286, 80, 26) : btnOK.DialogResult = DialogResult.OK
            btnCancel.Name = "btnCancel" : btnCancel.Text = "取消" : btnCancel.SetBounds(212, 286, 80, 26) : btnCancel.DialogResult = DialogResult.Cancel
            fm.Controls.AddRange(New Control() {lst, txtWidth, btnUp, btnDown, btnOK, btnCancel}) : fm.AcceptButton = btnOK : fm.CancelButton = btnCancel
            Dim widths As New Dictionary(Of String, Integer)
            For Each col As DataGridViewColumn In grid.View.Columns
                lst.Items.Add(col.Name, col.Visible) : widths(col.Name) = col.Width
            Next
            AddHandler lst.SelectedIndexChanged, Sub() If lst.SelectedIndex >= 0 Then txtWidth.Value = Math.Min(widths(CStr(lst.SelectedItem)), 2000)
            AddHandler txtWidth.ValueChanged, Sub() If lst.SelectedIndex >= 0 Then widths(CStr(lst.SelectedItem)) = CInt(txtWidth.Value)
            Dim move As Action(Of Integer) = Sub(d)
                                                 Dim i As Integer = lst.SelectedIndex
                                                 If i < 0 OrElse i + d < 0 OrElse i + d >= lst.Items.Count Then Exit Sub
                                                 Dim item As Object = lst.Items(i), chk As Boolean = lst.GetItemChecked(i)
                                                 lst.Items.RemoveAt(i) : lst.Items.Insert(i + d, item)
                                                 lst.SetItemChecked(i + d, chk) : lst.SelectedIndex = i + d
                                             End Sub
            AddHandler btnUp.Click, Sub() move(-1)
            AddHandler btnDown.Click, Sub() move(1)
            SetSkin(fm)
            If fm.ShowDialog() = DialogResult.OK Then
                Dim parts As New List(Of String)
                For i As Integer = 0 To lst.Items.Count - 1
                    If lst.GetItemChecked(i) Then parts.Add(CStr(lst.Items(i)) & ":" & widths(CStr(lst.Items(i))))
                Next
                grid.Setting = String.Join(";", parts.ToArray())
                If s_Cnn IsNot Nothing Then
                    s_Cnn.Execute("Delete from Sys_GridSetting Where FUserID=@p0 And FKey=@p1", s_UserID, key)
                    s_Cnn.Execute("Insert into Sys_GridSetting(FUserID,FKey,FSetting) Values(@p0,@p1,@p2)", s_UserID, key, grid.Setting)
                End If
            End If
            fm.Dispose()
        End Sub

        ' ---- application scripts (Sys_Script) ----
        Public Sub RunApplicationStartScript()
            RunScripts("ApplicationStart")
        End Sub
        Public Sub RunApplicationExitScript()
            RunScripts("ApplicationExit")
        End Sub
        Private Sub RunScripts(ByVal moment As String)
            If Not s_ScriptEnable OrElse s_Cnn Is Nothing Then Exit Sub
            For Each r As DataRow In s_Cnn.GetDataTable("Select FSQL from Sys_Script Where FMoment=@p0 And FEnabled<>0 Order by FID", moment).Rows
                Try
                    s_Cnn.Execute(CStr(r("FSQL")))
                Catch ex As Exception
                    MsgBox("执行脚本出错：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                End Try
            Next
        End Sub

        ''' <summary>The framework's own help / about box, shown when no handler set UnDoDefault.</summary>
        Friend Shared Sub ShowDefaultHelpOrAbout(ByVal about As Boolean)
            If about Then
                MsgBox(s_ProgramName & vbCrLf & "版本：" & s_ProgramVersion & vbCrLf & "试用版（未注册）", MsgBoxStyle.Information, "关于")
            Else
                MsgBox("暂无帮助。", MsgBoxStyle.Information, "帮助")
            End If
        End Sub
        Friend ReadOnly Property InfoText() As String
            Get
                Return s_ProgramName & "  " & s_ProgramVersion & If(s_RegisterDateShow, "  试用版（未注册）", "")
            End Get
        End Property
    End Class

    ''' <summary>The framework's login dialog; tests find its controls by these names.</summary>
    Friend Class frmLogin
        Inherits Form
        Private ReadOnly m_User As EasyUser
        Private WithEvents txtUser As New TextBox, txtPassword As New TextBox
        Private WithEvents btnOK As New Button, btnCancel As New Button, btnRegister As New Button, btnHelp As New Button, btnAbout As New Button

        Friend Sub New(ByVal user As EasyUser)
            m_User = user
            Name = "frmLogin" : Text = user.LoginFormText
            FormBorderStyle = FormBorderStyle.FixedDialog : MaximizeBox = False : MinimizeBox = False
            StartPosition = FormStartPosition.CenterScreen : ClientSize = New System.Drawing.Size(330, 170)
            Dim lblInfo As New Label, lblUser As New Label, lblPassword As New Label
            lblInfo.Text = user.InfoText : lblInfo.SetBounds(12, 10, 306, 20)
            lblUser.Text = "用户名：" : lblUser.SetBounds(20, 42, 70, 20)
            lblPassword.Text = "密  码：" : lblPassword.SetBounds(20, 74, 70, 20)
            txtUser.Name = "txtUser" : txtUser.SetBounds(95, 40, 210, 21)
            txtPassword.Name = "txtPassword" : txtPassword.SetBounds(95, 72, 210, 21) : txtPassword.PasswordChar = "*"c
            Dim buttons() As Button = {btnOK, btnCancel, btnRegister, btnHelp, btnAbout}
            Dim names() As String = {"btnOK", "btnCancel", "btnRegister", "btnHelp", "btnAbout"}
            Dim texts() As String = {"确定", "取消", "注册", "帮助", "关于"}
            For i As Integer = 0 To 4
                buttons(i).Name = names(i) : buttons(i).Text = texts(i)
                buttons(i).SetBounds(12 + i * 62, 120, 58, 26)
            Next
            btnCancel.DialogResult = DialogResult.Cancel
            AcceptButton = btnOK : CancelButton = btnCancel
            Controls.AddRange(New Control() {lblInfo, lblUser, txtUser, lblPassword, txtPassword, btnOK, btnCancel, btnRegister, btnHelp, btnAbout})
            user.SetSkin(Me)
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
            If m_User.CheckUser(txtUser.Text, txtPassword.Text) Then
                DialogResult = DialogResult.OK
            Else
                MsgBox("用户名或密码错误！", MsgBoxStyle.Exclamation, "提示")
                txtPassword.Text = "" : txtPassword.Focus()
            End If
        End Sub
        Private Sub btnRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegister.Click
            m_User.Register()
        End Sub
        Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click, btnAbout.Click
            Dim about As Boolean = sender Is btnAbout
            If EasyUser.Events.RaiseHelpOrAbout(Me, about) Then EasyUser.ShowDefaultHelpOrAbout(about)
        End Sub
    End Class
End Namespace
