<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GanttChart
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
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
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
        Me.GanttRuler1 = New Global.BriroVo.GanttRuler
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblProject
        '
        Me.lblProject.BackColor = System.Drawing.Color.MediumAquamarine
        Me.lblProject.Location = New System.Drawing.Point(0, 0)
        Me.lblProject.Name = "lblProject"
        Me.lblProject.Size = New System.Drawing.Size(60, 43)
        Me.lblProject.TabIndex = 1
        Me.lblProject.Text = "工作中心"
        Me.lblProject.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "信息"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Location = New System.Drawing.Point(0, 43)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(523, 251)
        Me.Panel1.TabIndex = 2
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink2, Me.C1CommandLink3, Me.C1CommandLink4, Me.C1CommandLink5})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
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
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoomHours24)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoomHours12)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoomHours6)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoomDay)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRefresh)
        Me.C1CommandHolder1.Owner = Me
        '
        'GanttRuler1
        '
        Me.GanttRuler1.BackColor = System.Drawing.Color.LightGreen
        Me.GanttRuler1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GanttRuler1.Location = New System.Drawing.Point(60, 0)
        Me.GanttRuler1.Name = "GanttRuler1"
        Me.GanttRuler1.Size = New System.Drawing.Size(384, 43)
        Me.GanttRuler1.TabIndex = 0
        Me.GanttRuler1.Zoom = Global.BriroVo.ZoomEnum.Hours24
        '
        'GanttChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblProject)
        Me.Controls.Add(Me.GanttRuler1)
        Me.Name = "GanttChart"
        Me.Size = New System.Drawing.Size(524, 294)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GanttRuler1 As GanttRuler
    Friend WithEvents lblProject As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdZoomHours24 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdZoomHours12 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdZoomHours6 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdZoomDay As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdRefresh As C1.Win.C1Command.C1Command

End Class
