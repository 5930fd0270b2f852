<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetFinished
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetFinished))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.cmbEmp = New Easy.Win.EasyBase.BasicDataComboBox
        Me.txtPlanEndTime = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtFactEndTime = New C1.Win.C1Input.C1DateEdit
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnNow = New System.Windows.Forms.Button
        Me.btnOnTime = New System.Windows.Forms.Button
        CType(Me.txtFactEndTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(203, 117)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "放弃(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(122, 117)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "完工(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'cmbEmp
        '
        Me.cmbEmp.ColumnInfo = resources.GetString("cmbEmp.ColumnInfo")
        Me.cmbEmp.FixedAttachFilter = ""
        Me.cmbEmp.Format = "FName"
        Me.cmbEmp.LabelText = "生 产 职 工："
        Me.cmbEmp.Location = New System.Drawing.Point(18, 69)
        Me.cmbEmp.Name = "cmbEmp"
        Me.cmbEmp.OriginalValue = 0
        Me.cmbEmp.ShowLabel = True
        Me.cmbEmp.Size = New System.Drawing.Size(260, 21)
        Me.cmbEmp.TabIndex = 7
        Me.cmbEmp.TableName = "t_Employee"
        Me.cmbEmp.TempAttachFilter = ""
        '
        'txtPlanEndTime
        '
        Me.txtPlanEndTime.Location = New System.Drawing.Point(107, 15)
        Me.txtPlanEndTime.Name = "txtPlanEndTime"
        Me.txtPlanEndTime.ReadOnly = True
        Me.txtPlanEndTime.Size = New System.Drawing.Size(171, 21)
        Me.txtPlanEndTime.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "计划完工时间："
        '
        'txtFactEndTime
        '
        Me.txtFactEndTime.FormatType = C1.Win.C1Input.FormatTypeEnum.ExtendedCustom
        Me.txtFactEndTime.Location = New System.Drawing.Point(107, 42)
        Me.txtFactEndTime.Name = "txtFactEndTime"
        Me.txtFactEndTime.Size = New System.Drawing.Size(171, 21)
        Me.txtFactEndTime.TabIndex = 11
        CType(Me.txtFactEndTime, C1.Win.C1Input.C1TextBox).Tag = Nothing
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 12)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "实际完工时间："
        '
        'btnNow
        '
        Me.btnNow.Location = New System.Drawing.Point(325, 42)
        Me.btnNow.Name = "btnNow"
        Me.btnNow.Size = New System.Drawing.Size(39, 23)
        Me.btnNow.TabIndex = 13
        Me.btnNow.Text = "现在"
        Me.btnNow.UseVisualStyleBackColor = True
        '
        'btnOnTime
        '
        Me.btnOnTime.Location = New System.Drawing.Point(281, 42)
        Me.btnOnTime.Name = "btnOnTime"
        Me.btnOnTime.Size = New System.Drawing.Size(39, 23)
        Me.btnOnTime.TabIndex = 12
        Me.btnOnTime.Text = "准时"
        Me.btnOnTime.UseVisualStyleBackColor = True
        '
        'frmSetFinished
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(376, 152)
        Me.Controls.Add(Me.btnNow)
        Me.Controls.Add(Me.btnOnTime)
        Me.Controls.Add(Me.txtFactEndTime)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cmbEmp)
        Me.Controls.Add(Me.txtPlanEndTime)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetFinished"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "完工"
        CType(Me.txtFactEndTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents cmbEmp As Easy.Win.EasyBase.BasicDataComboBox
    Friend WithEvents txtPlanEndTime As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFactEndTime As C1.Win.C1Input.C1DateEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnNow As System.Windows.Forms.Button
    Friend WithEvents btnOnTime As System.Windows.Forms.Button
End Class
