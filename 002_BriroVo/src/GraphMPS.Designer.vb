<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GraphMPS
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

    '注意: 以下过程为 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1ContextMenu_WorkCenter = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.cmdAddBlock = New C1.Win.C1Command.C1Command
        Me.C1ContextMenu_Block = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.cmdInsertBlockBefore = New C1.Win.C1Command.C1Command
        Me.C1CommandLink22 = New C1.Win.C1Command.C1CommandLink
        Me.cmdInsertBlockAfter = New C1.Win.C1Command.C1Command
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.cmdEditBlock = New C1.Win.C1Command.C1Command
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.cmdDeleteBlock = New C1.Win.C1Command.C1Command
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSetStart = New C1.Win.C1Command.C1Command
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSetUnStart = New C1.Win.C1Command.C1Command
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSetFinished = New C1.Win.C1Command.C1Command
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSetUnFinished = New C1.Win.C1Command.C1Command
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.C1ContextMenu1_Block2 = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu_WorkCenter)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddBlock)
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu_Block)
        Me.C1CommandHolder1.Commands.Add(Me.cmdInsertBlockBefore)
        Me.C1CommandHolder1.Commands.Add(Me.cmdInsertBlockAfter)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEditBlock)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDeleteBlock)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetStart)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetFinished)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetUnStart)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetUnFinished)
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1_Block2)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'C1ContextMenu_WorkCenter
        '
        Me.C1ContextMenu_WorkCenter.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1})
        Me.C1ContextMenu_WorkCenter.Name = "C1ContextMenu_WorkCenter"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdAddBlock
        '
        'cmdAddBlock
        '
        Me.cmdAddBlock.Name = "cmdAddBlock"
        Me.cmdAddBlock.Text = "新增块"
        '
        'C1ContextMenu_Block
        '
        Me.C1ContextMenu_Block.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink3, Me.C1CommandLink7, Me.C1CommandLink22, Me.C1CommandLink10, Me.C1CommandLink11, Me.C1CommandLink4, Me.C1CommandLink5, Me.C1CommandLink2, Me.C1CommandLink6})
        Me.C1ContextMenu_Block.Name = "C1ContextMenu_Block"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdAddBlock
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdInsertBlockBefore
        Me.C1CommandLink7.SortOrder = 1
        '
        'cmdInsertBlockBefore
        '
        Me.cmdInsertBlockBefore.Name = "cmdInsertBlockBefore"
        Me.cmdInsertBlockBefore.Text = "插入块到前面"
        '
        'C1CommandLink22
        '
        Me.C1CommandLink22.Command = Me.cmdInsertBlockAfter
        Me.C1CommandLink22.SortOrder = 2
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
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdSetStart
        Me.C1CommandLink4.Delimiter = True
        Me.C1CommandLink4.SortOrder = 5
        '
        'cmdSetStart
        '
        Me.cmdSetStart.Name = "cmdSetStart"
        Me.cmdSetStart.Text = "设置开工"
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdSetUnStart
        Me.C1CommandLink5.SortOrder = 6
        '
        'cmdSetUnStart
        '
        Me.cmdSetUnStart.Name = "cmdSetUnStart"
        Me.cmdSetUnStart.Text = "撤销开工"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdSetFinished
        Me.C1CommandLink2.SortOrder = 7
        '
        'cmdSetFinished
        '
        Me.cmdSetFinished.Name = "cmdSetFinished"
        Me.cmdSetFinished.Text = "设置完工"
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdSetUnFinished
        Me.C1CommandLink6.SortOrder = 8
        '
        'cmdSetUnFinished
        '
        Me.cmdSetUnFinished.Name = "cmdSetUnFinished"
        Me.cmdSetUnFinished.Text = "撤销完工"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 100
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "块信息"
        '
        'C1ContextMenu1_Block2
        '
        Me.C1ContextMenu1_Block2.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink8})
        Me.C1ContextMenu1_Block2.Name = "C1ContextMenu1_Block2"
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdEditBlock
        Me.C1CommandLink8.Text = "修改加班"
        '
        'GraphMPS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Name = "GraphMPS"
        Me.Size = New System.Drawing.Size(486, 349)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1ContextMenu_WorkCenter As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdAddBlock As C1.Win.C1Command.C1Command
    Friend WithEvents C1ContextMenu_Block As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdInsertBlockBefore As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink22 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdInsertBlockAfter As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdEditBlock As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDeleteBlock As C1.Win.C1Command.C1Command
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSetStart As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSetFinished As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSetUnStart As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSetUnFinished As C1.Win.C1Command.C1Command
    Friend WithEvents C1ContextMenu1_Block2 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
End Class
