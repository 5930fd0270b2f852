<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GanttMPS
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.components = New System.ComponentModel.Container
        Me.lblProject = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.C1ContextMenu1_Ruler = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.cmdZoomHours24 = New C1.Win.C1Command.C1Command
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdZoomHours12 = New C1.Win.C1Command.C1Command
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.cmdZoomHours6 = New C1.Win.C1Command.C1Command
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.cmdZoomDay = New C1.Win.C1Command.C1Command
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.cmdRefresh = New C1.Win.C1Command.C1Command
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1ContextMenu1_WorkCenter = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.cmdAddBlock = New C1.Win.C1Command.C1Command
        Me.C1ContextMenu1_Block = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.cmdInsertBlockBefore = New C1.Win.C1Command.C1Command
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.cmdInsertBlockAfter = New C1.Win.C1Command.C1Command
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.cmdEditBlock = New C1.Win.C1Command.C1Command
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.cmdDeleteBlock = New C1.Win.C1Command.C1Command
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSetStart = New C1.Win.C1Command.C1Command
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSetUnStart = New C1.Win.C1Command.C1Command
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSetFinished = New C1.Win.C1Command.C1Command
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSetUnFinished = New C1.Win.C1Command.C1Command
        Me.GanttRuler1 = New Global.BriroVo.GanttRuler
        Me.C1ContextMenu1_Block2 = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink16 = New C1.Win.C1Command.C1CommandLink
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblProject
        '
        Me.lblProject.BackColor = System.Drawing.Color.MediumAquamarine
        Me.lblProject.Location = New System.Drawing.Point(0, 0)
        Me.lblProject.Name = "lblProject"
        Me.lblProject.Size = New System.Drawing.Size(60, 43)
        Me.lblProject.TabIndex = 4
        Me.lblProject.Text = "工作中心"
        Me.lblProject.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Location = New System.Drawing.Point(0, 43)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(523, 269)
        Me.Panel1.TabIndex = 5
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "信息"
        '
        'C1ContextMenu1_Ruler
        '
        Me.C1ContextMenu1_Ruler.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink2, Me.C1CommandLink3, Me.C1CommandLink4, Me.C1CommandLink5})
        Me.C1ContextMenu1_Ruler.Name = "C1ContextMenu1_Ruler"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdZoomHours24
        '
        'cmdZoomHours24
        '
        Me.cmdZoomHours24.Name = "cmdZoomHours24"
        Me.cmdZoomHours24.Text = "按时查看-大"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdZoomHours12
        Me.C1CommandLink2.SortOrder = 1
        '
        'cmdZoomHours12
        '
        Me.cmdZoomHours12.Name = "cmdZoomHours12"
        Me.cmdZoomHours12.Text = "按时查看-中(&H)"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdZoomHours6
        Me.C1CommandLink3.SortOrder = 2
        '
        'cmdZoomHours6
        '
        Me.cmdZoomHours6.Name = "cmdZoomHours6"
        Me.cmdZoomHours6.Text = "按时查看-小"
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdZoomDay
        Me.C1CommandLink4.SortOrder = 3
        '
        'cmdZoomDay
        '
        Me.cmdZoomDay.Name = "cmdZoomDay"
        Me.cmdZoomDay.Text = "按日查看(&D)"
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdRefresh
        Me.C1CommandLink5.Delimiter = True
        Me.C1CommandLink5.SortOrder = 4
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Text = "刷新显示(&R)"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1_Ruler)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoomHours24)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoomHours12)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoomHours6)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoomDay)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRefresh)
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1_WorkCenter)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddBlock)
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1_Block)
        Me.C1CommandHolder1.Commands.Add(Me.cmdInsertBlockBefore)
        Me.C1CommandHolder1.Commands.Add(Me.cmdInsertBlockAfter)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEditBlock)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDeleteBlock)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetStart)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetUnStart)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetFinished)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetUnFinished)
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1_Block2)
        Me.C1CommandHolder1.Owner = Me
        '
        'C1ContextMenu1_WorkCenter
        '
        Me.C1ContextMenu1_WorkCenter.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink7})
        Me.C1ContextMenu1_WorkCenter.Name = "C1ContextMenu1_WorkCenter"
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdAddBlock
        '
        'cmdAddBlock
        '
        Me.cmdAddBlock.Name = "cmdAddBlock"
        Me.cmdAddBlock.Text = "增加块"
        '
        'C1ContextMenu1_Block
        '
        Me.C1ContextMenu1_Block.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink8, Me.C1CommandLink9, Me.C1CommandLink6, Me.C1CommandLink10, Me.C1CommandLink11, Me.C1CommandLink12, Me.C1CommandLink13, Me.C1CommandLink14, Me.C1CommandLink15})
        Me.C1ContextMenu1_Block.Name = "C1ContextMenu1_Block"
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdAddBlock
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdInsertBlockBefore
        Me.C1CommandLink9.SortOrder = 1
        '
        'cmdInsertBlockBefore
        '
        Me.cmdInsertBlockBefore.Name = "cmdInsertBlockBefore"
        Me.cmdInsertBlockBefore.Text = "插入块到前面"
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdInsertBlockAfter
        Me.C1CommandLink6.SortOrder = 2
        '
        'cmdInsertBlockAfter
        '
        Me.cmdInsertBlockAfter.Name = "cmdInsertBlockAfter"
        Me.cmdInsertBlockAfter.Text = "插入块到后面"
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdEditBlock
        Me.C1CommandLink10.DefaultItem = True
        Me.C1CommandLink10.SortOrder = 3
        '
        'cmdEditBlock
        '
        Me.cmdEditBlock.Name = "cmdEditBlock"
        Me.cmdEditBlock.Text = "修改块"
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdDeleteBlock
        Me.C1CommandLink11.Delimiter = True
        Me.C1CommandLink11.SortOrder = 4
        '
        'cmdDeleteBlock
        '
        Me.cmdDeleteBlock.Name = "cmdDeleteBlock"
        Me.cmdDeleteBlock.Text = "删除块"
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.cmdSetStart
        Me.C1CommandLink12.Delimiter = True
        Me.C1CommandLink12.SortOrder = 5
        '
        'cmdSetStart
        '
        Me.cmdSetStart.Name = "cmdSetStart"
        Me.cmdSetStart.Text = "设置开工"
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdSetUnStart
        Me.C1CommandLink13.SortOrder = 6
        '
        'cmdSetUnStart
        '
        Me.cmdSetUnStart.Name = "cmdSetUnStart"
        Me.cmdSetUnStart.Text = "撤销开工"
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.cmdSetFinished
        Me.C1CommandLink14.SortOrder = 7
        '
        'cmdSetFinished
        '
        Me.cmdSetFinished.Name = "cmdSetFinished"
        Me.cmdSetFinished.Text = "设置完工"
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Command = Me.cmdSetUnFinished
        Me.C1CommandLink15.SortOrder = 8
        '
        'cmdSetUnFinished
        '
        Me.cmdSetUnFinished.Name = "cmdSetUnFinished"
        Me.cmdSetUnFinished.Text = "撤销完工"
        '
        'GanttRuler1
        '
        Me.GanttRuler1.BackColor = System.Drawing.Color.LightGreen
        Me.GanttRuler1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GanttRuler1.Location = New System.Drawing.Point(60, 0)
        Me.GanttRuler1.Name = "GanttRuler1"
        Me.GanttRuler1.Size = New System.Drawing.Size(384, 43)
        Me.GanttRuler1.TabIndex = 3
        Me.GanttRuler1.Zoom = Global.BriroVo.ZoomEnum.Hours24
        '
        'C1ContextMenu1_Block2
        '
        Me.C1ContextMenu1_Block2.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink16})
        Me.C1ContextMenu1_Block2.Name = "C1ContextMenu1_Block2"
        '
        'C1CommandLink16
        '
        Me.C1CommandLink16.Command = Me.cmdEditBlock
        Me.C1CommandLink16.Text = "修改加班"
        '
        'GanttMPS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblProject)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GanttRuler1)
        Me.Name = "GanttMPS"
        Me.Size = New System.Drawing.Size(525, 312)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblProject As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GanttRuler1 As Global.BriroVo.GanttRuler
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents C1ContextMenu1_Ruler As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdZoomHours24 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdZoomHours12 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdZoomHours6 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdZoomDay As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdRefresh As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1ContextMenu1_WorkCenter As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdAddBlock As C1.Win.C1Command.C1Command
    Friend WithEvents C1ContextMenu1_Block As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdInsertBlockBefore As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdInsertBlockAfter As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdEditBlock As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDeleteBlock As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSetStart As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSetUnStart As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink14 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSetFinished As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink15 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSetUnFinished As C1.Win.C1Command.C1Command
    Friend WithEvents C1ContextMenu1_Block2 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink16 As C1.Win.C1Command.C1CommandLink

End Class
