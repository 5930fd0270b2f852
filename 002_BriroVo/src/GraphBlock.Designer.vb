Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GraphBlock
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
        Me.lblBlockName = New System.Windows.Forms.Label
        Me.lblHours = New System.Windows.Forms.Label
        Me.lblMessage = New System.Windows.Forms.Label
        Me.lblTimeDescript = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblBlockName
        '
        Me.lblBlockName.Location = New System.Drawing.Point(3, 0)
        Me.lblBlockName.Name = "lblBlockName"
        Me.lblBlockName.Size = New System.Drawing.Size(88, 12)
        Me.lblBlockName.TabIndex = 0
        Me.lblBlockName.Text = "lblBlockName"
        '
        'lblHours
        '
        Me.lblHours.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHours.Location = New System.Drawing.Point(90, 0)
        Me.lblHours.Name = "lblHours"
        Me.lblHours.Size = New System.Drawing.Size(86, 12)
        Me.lblHours.TabIndex = 1
        Me.lblHours.Text = "lblHours"
        '
        'lblMessage
        '
        Me.lblMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMessage.Location = New System.Drawing.Point(2, 18)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(174, 46)
        Me.lblMessage.TabIndex = 2
        '
        'lblTimeDescript
        '
        Me.lblTimeDescript.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblTimeDescript.Location = New System.Drawing.Point(0, 64)
        Me.lblTimeDescript.Name = "lblTimeDescript"
        Me.lblTimeDescript.Size = New System.Drawing.Size(175, 29)
        Me.lblTimeDescript.TabIndex = 3
        Me.lblTimeDescript.Text = "lblTimeDescript"
        '
        'Block
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.lblTimeDescript)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblHours)
        Me.Controls.Add(Me.lblBlockName)
        Me.Name = "Block"
        Me.Size = New System.Drawing.Size(175, 93)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblBlockName As System.Windows.Forms.Label
    Friend WithEvents lblHours As System.Windows.Forms.Label
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lblTimeDescript As System.Windows.Forms.Label

End Class
