<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetOverTime
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.dtOldOnWorkTime = New C1.Win.C1Input.C1DateEdit
        Me.dtNewOnWorkTime = New C1.Win.C1Input.C1DateEdit
        Me.dtEndWorkTime = New C1.Win.C1Input.C1DateEdit
        Me.dtOffWorkTime = New C1.Win.C1Input.C1DateEdit
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblOffWorkTime = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        CType(Me.dtOldOnWorkTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtNewOnWorkTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtEndWorkTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtOffWorkTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtOldOnWorkTime
        '
        Me.dtOldOnWorkTime.Location = New System.Drawing.Point(95, 12)
        Me.dtOldOnWorkTime.Name = "dtOldOnWorkTime"
        Me.dtOldOnWorkTime.ReadOnly = True
        Me.dtOldOnWorkTime.Size = New System.Drawing.Size(194, 21)
        Me.dtOldOnWorkTime.TabIndex = 0
        Me.dtOldOnWorkTime.Tag = Nothing
        '
        'dtNewOnWorkTime
        '
        Me.dtNewOnWorkTime.Location = New System.Drawing.Point(95, 39)
        Me.dtNewOnWorkTime.Name = "dtNewOnWorkTime"
        Me.dtNewOnWorkTime.Size = New System.Drawing.Size(194, 21)
        Me.dtNewOnWorkTime.TabIndex = 0
        Me.dtNewOnWorkTime.Tag = Nothing
        '
        'dtEndWorkTime
        '
        Me.dtEndWorkTime.Location = New System.Drawing.Point(95, 77)
        Me.dtEndWorkTime.Name = "dtEndWorkTime"
        Me.dtEndWorkTime.ReadOnly = True
        Me.dtEndWorkTime.Size = New System.Drawing.Size(194, 21)
        Me.dtEndWorkTime.TabIndex = 0
        Me.dtEndWorkTime.Tag = Nothing
        '
        'dtOffWorkTime
        '
        Me.dtOffWorkTime.Location = New System.Drawing.Point(95, 104)
        Me.dtOffWorkTime.Name = "dtOffWorkTime"
        Me.dtOffWorkTime.Size = New System.Drawing.Size(194, 21)
        Me.dtOffWorkTime.TabIndex = 0
        Me.dtOffWorkTime.Tag = Nothing
        Me.dtOffWorkTime.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "原上班时间："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "新上班时间："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "结束时间："
        '
        'lblOffWorkTime
        '
        Me.lblOffWorkTime.AutoSize = True
        Me.lblOffWorkTime.Location = New System.Drawing.Point(24, 107)
        Me.lblOffWorkTime.Name = "lblOffWorkTime"
        Me.lblOffWorkTime.Size = New System.Drawing.Size(65, 12)
        Me.lblOffWorkTime.TabIndex = 1
        Me.lblOffWorkTime.Text = "下班时间："
        Me.lblOffWorkTime.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(114, 165)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "确定(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(214, 165)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "放弃(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmSetOverTime
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(305, 200)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblOffWorkTime)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtOffWorkTime)
        Me.Controls.Add(Me.dtEndWorkTime)
        Me.Controls.Add(Me.dtNewOnWorkTime)
        Me.Controls.Add(Me.dtOldOnWorkTime)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetOverTime"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "设置临时加班"
        CType(Me.dtOldOnWorkTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtNewOnWorkTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtEndWorkTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtOffWorkTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtOldOnWorkTime As C1.Win.C1Input.C1DateEdit
    Friend WithEvents dtNewOnWorkTime As C1.Win.C1Input.C1DateEdit
    Friend WithEvents dtEndWorkTime As C1.Win.C1Input.C1DateEdit
    Friend WithEvents dtOffWorkTime As C1.Win.C1Input.C1DateEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblOffWorkTime As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
