<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Me.tabMPS = New System.Windows.Forms.TabControl
        Me.tpGantt = New System.Windows.Forms.TabPage
        Me.tpGraph = New System.Windows.Forms.TabPage
        Me.tpGrid = New System.Windows.Forms.TabPage
        Me.GanttMPS1 = New BriroVo.GanttMPS
        Me.GraphMPS1 = New BriroVo.GraphMPS
        Me.GridMPS1 = New BriroVo.GridMPS
        Me.tabMPS.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabMPS
        '
        Me.tabMPS.Controls.Add(Me.tpGantt)
        Me.tabMPS.Controls.Add(Me.tpGraph)
        Me.tabMPS.Controls.Add(Me.tpGrid)
        Me.tabMPS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMPS.Name = "tabMPS"
        '
        'tpGantt
        '
        Me.tpGantt.Controls.Add(Me.GanttMPS1)
        Me.tpGantt.Name = "tpGantt"
        Me.tpGantt.Text = "甘特图排程"
        '
        'tpGraph
        '
        Me.tpGraph.Controls.Add(Me.GraphMPS1)
        Me.tpGraph.Name = "tpGraph"
        Me.tpGraph.Text = "图形排程"
        '
        'tpGrid
        '
        Me.tpGrid.Controls.Add(Me.GridMPS1)
        Me.tpGrid.Name = "tpGrid"
        Me.tpGrid.Text = "表格排程"
        '
        'GanttMPS1
        '
        Me.GanttMPS1.AutoScroll = True
        Me.GanttMPS1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GanttMPS1.Name = "GanttMPS1"
        '
        'GraphMPS1
        '
        Me.GraphMPS1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GraphMPS1.Name = "GraphMPS1"
        '
        'GridMPS1
        '
        Me.GridMPS1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridMPS1.Name = "GridMPS1"
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(1000, 680)
        Me.Controls.Add(Me.tabMPS)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "生产排程"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.tabMPS.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents tabMPS As System.Windows.Forms.TabControl
    Friend WithEvents tpGantt As System.Windows.Forms.TabPage
    Friend WithEvents tpGraph As System.Windows.Forms.TabPage
    Friend WithEvents tpGrid As System.Windows.Forms.TabPage
    Friend WithEvents GanttMPS1 As BriroVo.GanttMPS
    Friend WithEvents GraphMPS1 As BriroVo.GraphMPS
    Friend WithEvents GridMPS1 As BriroVo.GridMPS

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
