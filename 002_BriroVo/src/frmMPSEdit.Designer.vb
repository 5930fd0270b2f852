<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMPSEdit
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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMPSEdit))
        Me.cmbMateriel = New Easy.Win.EasyBase.BasicDataComboBox
        Me.cmbMould = New Easy.Win.EasyBase.BasicDataComboBox
        Me.cmbWorkCenter = New Easy.Win.EasyBase.BasicDataComboBox
        Me.cmbWP = New Easy.Win.EasyBase.BasicDataComboBox
        Me.txtNumber = New Easy.Win.Input.EasyTextBox
        Me.C1DateEdit1 = New C1.Win.C1Input.C1DateEdit
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtHours = New Easy.Win.Input.EasyTextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblOffWorkTime = New System.Windows.Forms.Label
        Me.dtOffWorkTime = New C1.Win.C1Input.C1DateEdit
        Me.txtComment = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.C1DateEdit2 = New C1.Win.C1Input.C1DateEdit
        Me.cmbPlan = New Easy.Win.EasyBill.BillDataComboBox
        Me.rdoType = New Easy.Win.Input.EasyRadioButton
        Me.cmbOrder = New Easy.Win.EasyBill.BillDataComboBox
        CType(Me.C1DateEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtOffWorkTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1DateEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbMateriel
        '
        Me.cmbMateriel.ColumnInfo = resources.GetString("cmbMateriel.ColumnInfo")
        Me.cmbMateriel.FixedAttachFilter = "Base_Materiel.FDisabled=0"
        Me.cmbMateriel.Format = "FName"
        Me.cmbMateriel.LabelText = "物    料："
        Me.cmbMateriel.Location = New System.Drawing.Point(12, 93)
        Me.cmbMateriel.Name = "cmbMateriel"
        Me.cmbMateriel.OriginalValue = 0
        Me.cmbMateriel.ShowLabel = True
        Me.cmbMateriel.Size = New System.Drawing.Size(466, 21)
        Me.cmbMateriel.TabIndex = 1
        Me.cmbMateriel.TableName = "Base_Materiel"
        Me.cmbMateriel.TempAttachFilter = ""
        '
        'cmbMould
        '
        Me.cmbMould.ColumnInfo = resources.GetString("cmbMould.ColumnInfo")
        Me.cmbMould.FixedAttachFilter = "Base_Mould.FDisabled=0"
        Me.cmbMould.Format = "FCode"
        Me.cmbMould.LabelText = "模    号："
        Me.cmbMould.Location = New System.Drawing.Point(253, 120)
        Me.cmbMould.Name = "cmbMould"
        Me.cmbMould.OriginalValue = 0
        Me.cmbMould.ShowLabel = True
        Me.cmbMould.Size = New System.Drawing.Size(225, 21)
        Me.cmbMould.TabIndex = 1
        Me.cmbMould.TableName = "Base_Mould"
        Me.cmbMould.TempAttachFilter = ""
        '
        'cmbWorkCenter
        '
        Me.cmbWorkCenter.ColumnInfo = resources.GetString("cmbWorkCenter.ColumnInfo")
        Me.cmbWorkCenter.FixedAttachFilter = "Base_WorkCenter.FDisabled=0"
        Me.cmbWorkCenter.Format = "FCode"
        Me.cmbWorkCenter.LabelText = "工作中心："
        Me.cmbWorkCenter.Location = New System.Drawing.Point(12, 12)
        Me.cmbWorkCenter.Name = "cmbWorkCenter"
        Me.cmbWorkCenter.OriginalValue = 0
        Me.cmbWorkCenter.ShowLabel = True
        Me.cmbWorkCenter.Size = New System.Drawing.Size(230, 21)
        Me.cmbWorkCenter.TabIndex = 1
        Me.cmbWorkCenter.TableName = "Base_WorkCenter"
        Me.cmbWorkCenter.TempAttachFilter = ""
        '
        'cmbWP
        '
        Me.cmbWP.ColumnInfo = resources.GetString("cmbWP.ColumnInfo")
        Me.cmbWP.FixedAttachFilter = "Base_WorkingProcedure.FDisabled=0"
        Me.cmbWP.Format = "FName"
        Me.cmbWP.LabelText = "工    序："
        Me.cmbWP.Location = New System.Drawing.Point(12, 120)
        Me.cmbWP.Name = "cmbWP"
        Me.cmbWP.OriginalValue = 0
        Me.cmbWP.ShowLabel = True
        Me.cmbWP.Size = New System.Drawing.Size(230, 21)
        Me.cmbWP.TabIndex = 1
        Me.cmbWP.TableName = "Base_WorkingProcedure"
        Me.cmbWP.TempAttachFilter = ""
        '
        'txtNumber
        '
        Me.txtNumber.DataType = Easy.Win.Input.EasyTextBox.FieldTypeEnum.dbeFloat
        Me.txtNumber.LabelText = "数    量："
        Me.txtNumber.Location = New System.Drawing.Point(12, 147)
        Me.txtNumber.Name = "txtNumber"
        Me.txtNumber.OriginalValue = 0
        Me.txtNumber.PromptChar = Global.Microsoft.VisualBasic.ChrW(95)
        Me.txtNumber.ShowLabel = True
        Me.txtNumber.Size = New System.Drawing.Size(230, 21)
        Me.txtNumber.TabIndex = 2
        '
        'C1DateEdit1
        '
        Me.C1DateEdit1.Location = New System.Drawing.Point(83, 174)
        Me.C1DateEdit1.Name = "C1DateEdit1"
        Me.C1DateEdit1.Size = New System.Drawing.Size(159, 21)
        Me.C1DateEdit1.TabIndex = 3
        Me.C1DateEdit1.Tag = Nothing
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 177)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "开始时间："
        '
        'txtHours
        '
        Me.txtHours.DataType = Easy.Win.Input.EasyTextBox.FieldTypeEnum.dbeFloat
        Me.txtHours.LabelText = "工 时(H)："
        Me.txtHours.Location = New System.Drawing.Point(253, 147)
        Me.txtHours.Name = "txtHours"
        Me.txtHours.OriginalValue = 0
        Me.txtHours.PromptChar = Global.Microsoft.VisualBasic.ChrW(95)
        Me.txtHours.ShowLabel = True
        Me.txtHours.Size = New System.Drawing.Size(225, 21)
        Me.txtHours.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(247, 265)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(348, 265)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "放弃(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblOffWorkTime
        '
        Me.lblOffWorkTime.AutoSize = True
        Me.lblOffWorkTime.Location = New System.Drawing.Point(12, 204)
        Me.lblOffWorkTime.Name = "lblOffWorkTime"
        Me.lblOffWorkTime.Size = New System.Drawing.Size(65, 12)
        Me.lblOffWorkTime.TabIndex = 9
        Me.lblOffWorkTime.Text = "下班时间："
        Me.lblOffWorkTime.Visible = False
        '
        'dtOffWorkTime
        '
        Me.dtOffWorkTime.Location = New System.Drawing.Point(83, 201)
        Me.dtOffWorkTime.Name = "dtOffWorkTime"
        Me.dtOffWorkTime.Size = New System.Drawing.Size(159, 21)
        Me.dtOffWorkTime.TabIndex = 8
        Me.dtOffWorkTime.Tag = Nothing
        Me.dtOffWorkTime.Visible = False
        '
        'txtComment
        '
        Me.txtComment.FormattingEnabled = True
        Me.txtComment.Items.AddRange(New Object() {"加班", "休息", "其它"})
        Me.txtComment.Location = New System.Drawing.Point(82, 228)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(396, 20)
        Me.txtComment.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 231)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "备    注："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(253, 177)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "结束时间："
        '
        'C1DateEdit2
        '
        Me.C1DateEdit2.Enabled = False
        Me.C1DateEdit2.Location = New System.Drawing.Point(322, 174)
        Me.C1DateEdit2.Name = "C1DateEdit2"
        Me.C1DateEdit2.Size = New System.Drawing.Size(156, 21)
        Me.C1DateEdit2.TabIndex = 11
        Me.C1DateEdit2.Tag = Nothing
        '
        'cmbPlan
        '
        Me.cmbPlan.ColumnInfo = resources.GetString("cmbPlan.ColumnInfo")
        Me.cmbPlan.FixedAttachFilter = "Bill_MPSPlan_Base.FCheck1=1"
        Me.cmbPlan.LabelText = "生产计划："
        Me.cmbPlan.Location = New System.Drawing.Point(12, 66)
        Me.cmbPlan.Name = "cmbPlan"
        Me.cmbPlan.OriginalValue = 0
        Me.cmbPlan.ShowLabel = True
        Me.cmbPlan.Size = New System.Drawing.Size(230, 21)
        Me.cmbPlan.TabIndex = 14
        Me.cmbPlan.TempAttachFilter = "Bill_MPSPlan_Base.FBillID In (Select distinct FBillID from Bill_MPSPlan_Detail Wh" & _
            "ere FNumber>IsNull(FPlanNumber,0))"
        Me.cmbPlan.TemplateID = "MPSPlan"
        '
        'rdoType
        '
        Me.rdoType.LabelText = "类    别："
        Me.rdoType.Location = New System.Drawing.Point(12, 39)
        Me.rdoType.Name = "rdoType"
        Me.rdoType.OriginalValue = 0
        Me.rdoType.RadioButtonInfo = "Name:;Text:工作;Value:0" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Text:维修;Value:1" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Text:保养;Value:" & _
            "2" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Text:下班;Value:3" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Text:放假;Value:4" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Tex" & _
            "t:其它;Value:5"
        Me.rdoType.ShowLabel = True
        Me.rdoType.Size = New System.Drawing.Size(354, 21)
        Me.rdoType.TabIndex = 15
        '
        'cmbOrder
        '
        Me.cmbOrder.ColumnInfo = resources.GetString("cmbOrder.ColumnInfo")
        Me.cmbOrder.FixedAttachFilter = "Bill_SaleOrder_Base.FCheck1=1"
        Me.cmbOrder.LabelText = "销售订单："
        Me.cmbOrder.Location = New System.Drawing.Point(253, 66)
        Me.cmbOrder.Name = "cmbOrder"
        Me.cmbOrder.OriginalValue = 0
        Me.cmbOrder.ShowLabel = True
        Me.cmbOrder.Size = New System.Drawing.Size(225, 21)
        Me.cmbOrder.TabIndex = 16
        Me.cmbOrder.TempAttachFilter = ""
        Me.cmbOrder.TemplateID = "SaleOrder"
        '
        'frmMPSEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(493, 305)
        Me.Controls.Add(Me.cmbOrder)
        Me.Controls.Add(Me.rdoType)
        Me.Controls.Add(Me.cmbPlan)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.C1DateEdit2)
        Me.Controls.Add(Me.txtComment)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblOffWorkTime)
        Me.Controls.Add(Me.dtOffWorkTime)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.C1DateEdit1)
        Me.Controls.Add(Me.txtHours)
        Me.Controls.Add(Me.txtNumber)
        Me.Controls.Add(Me.cmbWorkCenter)
        Me.Controls.Add(Me.cmbWP)
        Me.Controls.Add(Me.cmbMould)
        Me.Controls.Add(Me.cmbMateriel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMPSEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "生产排程"
        CType(Me.C1DateEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtOffWorkTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1DateEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbMateriel As Easy.Win.EasyBase.BasicDataComboBox
    Friend WithEvents cmbMould As Easy.Win.EasyBase.BasicDataComboBox
    Friend WithEvents cmbWorkCenter As Easy.Win.EasyBase.BasicDataComboBox
    Friend WithEvents cmbWP As Easy.Win.EasyBase.BasicDataComboBox
    Friend WithEvents txtNumber As Easy.Win.Input.EasyTextBox
    Friend WithEvents C1DateEdit1 As C1.Win.C1Input.C1DateEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtHours As Easy.Win.Input.EasyTextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblOffWorkTime As System.Windows.Forms.Label
    Friend WithEvents dtOffWorkTime As C1.Win.C1Input.C1DateEdit
    Friend WithEvents txtComment As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents C1DateEdit2 As C1.Win.C1Input.C1DateEdit
    Friend WithEvents cmbPlan As Easy.Win.EasyBill.BillDataComboBox
    Friend WithEvents rdoType As Easy.Win.Input.EasyRadioButton
    Friend WithEvents cmbOrder As Easy.Win.EasyBill.BillDataComboBox
End Class
