<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetStart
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetStart))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPlanStartTime = New System.Windows.Forms.TextBox
        Me.cmbEmp = New Easy.Win.EasyBase.BasicDataComboBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtFactStartTime = New C1.Win.C1Input.C1DateEdit
        Me.btnOnTime = New System.Windows.Forms.Button
        Me.btnNow = New System.Windows.Forms.Button
        CType(Me.txtFactStartTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "计划开工时间："
        '
        'txtPlanStartTime
        '
        Me.txtPlanStartTime.Location = New System.Drawing.Point(105, 15)
        Me.txtPlanStartTime.Name = "txtPlanStartTime"
        Me.txtPlanStartTime.ReadOnly = True
        Me.txtPlanStartTime.Size = New System.Drawing.Size(171, 21)
        Me.txtPlanStartTime.TabIndex = 1
        '
        'cmbEmp
        '
        Me.cmbEmp.ColumnInfo = resources.GetString("cmbEmp.ColumnInfo")
        Me.cmbEmp.FixedAttachFilter = ""
        Me.cmbEmp.Format = "FName"
        Me.cmbEmp.LabelText = "生 产 职 工："
        Me.cmbEmp.Location = New System.Drawing.Point(16, 69)
        Me.cmbEmp.Name = "cmbEmp"
        Me.cmbEmp.OriginalValue = 0
        Me.cmbEmp.ShowLabel = True
        Me.cmbEmp.Size = New System.Drawing.Size(260, 21)
        Me.cmbEmp.TabIndex = 2
        Me.cmbEmp.TableName = "t_Employee"
        Me.cmbEmp.TempAttachFilter = ""
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(120, 113)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "开工(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(201, 113)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "放弃(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "实际开工时间："
        '
        'txtFactStartTime
        '
        Me.txtFactStartTime.FormatType = C1.Win.C1Input.FormatTypeEnum.DateTimeCustom
        Me.txtFactStartTime.Location = New System.Drawing.Point(105, 42)
        Me.txtFactStartTime.Name = "txtFactStartTime"
        Me.txtFactStartTime.Size = New System.Drawing.Size(171, 21)
        Me.txtFactStartTime.TabIndex = 5
        Me.txtFactStartTime.Tag = Nothing
        '
        'btnOnTime
        '
        Me.btnOnTime.Location = New System.Drawing.Point(279, 40)
        Me.btnOnTime.Name = "btnOnTime"
        Me.btnOnTime.Size = New System.Drawing.Size(39, 23)
        Me.btnOnTime.TabIndex = 6
        Me.btnOnTime.Text = "准时"
        Me.btnOnTime.UseVisualStyleBackColor = True
        '
        'btnNow
        '
        Me.btnNow.Location = New System.Drawing.Point(323, 40)
        Me.btnNow.Name = "btnNow"
        Me.btnNow.Size = New System.Drawing.Size(39, 23)
        Me.btnNow.TabIndex = 6
        Me.btnNow.Text = "现在"
        Me.btnNow.UseVisualStyleBackColor = True
        '
        'frmSetStart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(375, 153)
        Me.Controls.Add(Me.btnNow)
        Me.Controls.Add(Me.btnOnTime)
        Me.Controls.Add(Me.txtFactStartTime)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cmbEmp)
        Me.Controls.Add(Me.txtPlanStartTime)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetStart"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "开工"
        CType(Me.txtFactStartTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPlanStartTime As System.Windows.Forms.TextBox
    Friend WithEvents cmbEmp As Easy.Win.EasyBase.BasicDataComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFactStartTime As C1.Win.C1Input.C1DateEdit
    Friend WithEvents btnOnTime As System.Windows.Forms.Button
    Friend WithEvents btnNow As System.Windows.Forms.Button
End Class
