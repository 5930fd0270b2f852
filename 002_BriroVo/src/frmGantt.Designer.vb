<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGantt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGantt))
        Me.cmbSaleOrder = New Easy.Win.EasyBill.BillDataComboBox
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.GanttChart1 = New Global.BriroVo.GanttChart
        Me.SuspendLayout()
        '
        'cmbSaleOrder
        '
        Me.cmbSaleOrder.ColumnInfo = resources.GetString("cmbSaleOrder.ColumnInfo")
        Me.cmbSaleOrder.FixedAttachFilter = "Bill_SaleOrder_Base.FCheck1=1"
        Me.cmbSaleOrder.LabelText = "销售订单："
        Me.cmbSaleOrder.Location = New System.Drawing.Point(12, 12)
        Me.cmbSaleOrder.Name = "cmbSaleOrder"
        Me.cmbSaleOrder.OriginalValue = 0
        Me.cmbSaleOrder.ShowLabel = True
        Me.cmbSaleOrder.Size = New System.Drawing.Size(203, 21)
        Me.cmbSaleOrder.TabIndex = 0
        Me.cmbSaleOrder.TempAttachFilter = ""
        Me.cmbSaleOrder.TemplateID = "SaleOrder"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(761, 10)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "关闭(&C)"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(241, 10)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(75, 23)
        Me.btnRefresh.TabIndex = 1
        Me.btnRefresh.Text = "刷新(&R)"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'GanttChart1
        '
        Me.GanttChart1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GanttChart1.AutoScroll = True
        Me.GanttChart1.EndDate = New Date(CType(0, Long))
        Me.GanttChart1.Location = New System.Drawing.Point(12, 39)
        Me.GanttChart1.Name = "GanttChart1"
        Me.GanttChart1.ProjectText = "物料"
        Me.GanttChart1.RowHeaderBackColor = System.Drawing.Color.MediumAquamarine
        Me.GanttChart1.RowHeight = 30
        Me.GanttChart1.RuleBackColor = System.Drawing.Color.LightGreen
        Me.GanttChart1.Size = New System.Drawing.Size(824, 486)
        Me.GanttChart1.TabIndex = 3
        Me.GanttChart1.Zoom = Global.BriroVo.ZoomEnum.Hours12
        '
        'frmGantt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(848, 537)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.cmbSaleOrder)
        Me.Controls.Add(Me.GanttChart1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmGantt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "甘特图"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GanttChart1 As Global.BriroVo.GanttChart
    Friend WithEvents cmbSaleOrder As Easy.Win.EasyBill.BillDataComboBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
End Class
