<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProduceMgr
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProduceMgr))
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdSetStart = New C1.Win.C1Command.C1Command
        Me.cmdSetFinished = New C1.Win.C1Command.C1Command
        Me.cmdClose = New C1.Win.C1Command.C1Command
        Me.cmdRefresh = New C1.Win.C1Command.C1Command
        Me.cmdGridSet = New C1.Win.C1Command.C1Command
        Me.cmdPreview = New C1.Win.C1Command.C1Command
        Me.cmdPrint = New C1.Win.C1Command.C1Command
        Me.cmdSetUnStart = New C1.Win.C1Command.C1Command
        Me.cmdSetUnFinished = New C1.Win.C1Command.C1Command
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.cmbWorkCenter = New Easy.Win.Input.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbWP = New Easy.Win.EasyBase.BasicDataComboBox
        Me.Grid = New Easy.Win.EasyGrid
        Me.C1DateEdit1 = New C1.Win.C1Input.C1DateEdit
        Me.Label2 = New System.Windows.Forms.Label
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1DateEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(935, 32)
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLookHorz = CType((C1.Win.C1Command.ButtonLookFlags.Text Or C1.Win.C1Command.ButtonLookFlags.Image), C1.Win.C1Command.ButtonLookFlags)
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink2, Me.C1CommandLink8, Me.C1CommandLink3, Me.C1CommandLink9, Me.C1CommandLink1, Me.C1CommandLink5, Me.C1CommandLink6, Me.C1CommandLink7, Me.C1CommandLink4})
        Me.C1ToolBar1.Location = New System.Drawing.Point(3, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(660, 24)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetStart)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetFinished)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRefresh)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGridSet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPreview)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetUnStart)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetUnFinished)
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdSetStart
        '
        Me.cmdSetStart.ImageIndex = 0
        Me.cmdSetStart.Name = "cmdSetStart"
        Me.cmdSetStart.Text = "工件开工"
        '
        'cmdSetFinished
        '
        Me.cmdSetFinished.ImageIndex = 1
        Me.cmdSetFinished.Name = "cmdSetFinished"
        Me.cmdSetFinished.Text = "工件完工"
        '
        'cmdClose
        '
        Me.cmdClose.ImageIndex = 2
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "关闭"
        '
        'cmdRefresh
        '
        Me.cmdRefresh.ImageIndex = 3
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Text = "刷新"
        '
        'cmdGridSet
        '
        Me.cmdGridSet.ImageIndex = 4
        Me.cmdGridSet.Name = "cmdGridSet"
        Me.cmdGridSet.Text = "表格设置"
        '
        'cmdPreview
        '
        Me.cmdPreview.ImageIndex = 5
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Text = "预览"
        '
        'cmdPrint
        '
        Me.cmdPrint.ImageIndex = 6
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Text = "打印"
        '
        'cmdSetUnStart
        '
        Me.cmdSetUnStart.ImageIndex = 7
        Me.cmdSetUnStart.Name = "cmdSetUnStart"
        Me.cmdSetUnStart.Text = "撤销开工"
        '
        'cmdSetUnFinished
        '
        Me.cmdSetUnFinished.ImageIndex = 7
        Me.cmdSetUnFinished.Name = "cmdSetUnFinished"
        Me.cmdSetUnFinished.Text = "撤销完工"
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink10, Me.C1CommandLink11, Me.C1CommandLink12, Me.C1CommandLink13, Me.C1CommandLink14})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdSetStart
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdSetUnStart
        Me.C1CommandLink11.SortOrder = 1
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.cmdSetFinished
        Me.C1CommandLink12.Delimiter = True
        Me.C1CommandLink12.SortOrder = 2
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdSetUnFinished
        Me.C1CommandLink13.SortOrder = 3
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.cmdRefresh
        Me.C1CommandLink14.Delimiter = True
        Me.C1CommandLink14.SortOrder = 4
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "AddWebSvcWiz.ico")
        Me.ImageList1.Images.SetKeyName(1, "add.ico")
        Me.ImageList1.Images.SetKeyName(2, "CLOSE.ICO")
        Me.ImageList1.Images.SetKeyName(3, "REFRESH.ICO")
        Me.ImageList1.Images.SetKeyName(4, "Form.ico")
        Me.ImageList1.Images.SetKeyName(5, "tFPrintPreview.ico")
        Me.ImageList1.Images.SetKeyName(6, "tFPrint.ico")
        Me.ImageList1.Images.SetKeyName(7, "26.ICO")
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdSetStart
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdSetUnStart
        Me.C1CommandLink8.SortOrder = 1
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdSetFinished
        Me.C1CommandLink3.SortOrder = 2
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdSetUnFinished
        Me.C1CommandLink9.SortOrder = 3
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdRefresh
        Me.C1CommandLink1.Delimiter = True
        Me.C1CommandLink1.SortOrder = 4
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdGridSet
        Me.C1CommandLink5.SortOrder = 5
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdPreview
        Me.C1CommandLink6.Delimiter = True
        Me.C1CommandLink6.SortOrder = 6
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdPrint
        Me.C1CommandLink7.SortOrder = 7
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdClose
        Me.C1CommandLink4.Delimiter = True
        Me.C1CommandLink4.SortOrder = 8
        '
        'cmbWorkCenter
        '
        Me.cmbWorkCenter.Connection = Nothing
        Me.cmbWorkCenter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWorkCenter.FormattingEnabled = True
        Me.cmbWorkCenter.Location = New System.Drawing.Point(248, 32)
        Me.cmbWorkCenter.Name = "cmbWorkCenter"
        Me.cmbWorkCenter.Size = New System.Drawing.Size(121, 20)
        Me.cmbWorkCenter.SourceString = Nothing
        Me.cmbWorkCenter.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(177, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "工作中心："
        '
        'cmbWP
        '
        Me.cmbWP.ColumnInfo = resources.GetString("cmbWP.ColumnInfo")
        Me.cmbWP.FixedAttachFilter = ""
        Me.cmbWP.Format = "FName"
        Me.cmbWP.LabelText = "工序："
        Me.cmbWP.Location = New System.Drawing.Point(375, 31)
        Me.cmbWP.Name = "cmbWP"
        Me.cmbWP.OriginalValue = 0
        Me.cmbWP.ShowLabel = True
        Me.cmbWP.Size = New System.Drawing.Size(191, 21)
        Me.cmbWP.TabIndex = 3
        Me.cmbWP.TableName = "Base_WorkingProcedure"
        Me.cmbWP.TempAttachFilter = ""
        '
        'Grid
        '
        Me.Grid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Grid.Col = -1
        Me.Grid.ColumnInfo = Nothing
        Me.Grid.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid.FootStyleInfo = resources.GetString("Grid.FootStyleInfo")
        Me.Grid.Location = New System.Drawing.Point(3, 59)
        Me.Grid.Name = "Grid"
        Me.Grid.RowNumberWidth = 32
        Me.Grid.ShowRowNumber = True
        Me.Grid.Size = New System.Drawing.Size(932, 523)
        Me.Grid.StyleInfo = resources.GetString("Grid.StyleInfo")
        Me.Grid.TabIndex = 6
        '
        'C1DateEdit1
        '
        Me.C1DateEdit1.FormatType = C1.Win.C1Input.FormatTypeEnum.ShortDate
        Me.C1DateEdit1.Location = New System.Drawing.Point(57, 32)
        Me.C1DateEdit1.Name = "C1DateEdit1"
        Me.C1DateEdit1.Size = New System.Drawing.Size(114, 21)
        Me.C1DateEdit1.TabIndex = 7
        Me.C1DateEdit1.Tag = Nothing
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "日期："
        '
        'frmProduceMgr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(935, 582)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.C1DateEdit1)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.cmbWP)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbWorkCenter)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Name = "frmProduceMgr"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "生产管理"
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1DateEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSetStart As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSetFinished As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmbWP As Easy.Win.EasyBase.BasicDataComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbWorkCenter As Easy.Win.Input.ComboBox
    Friend WithEvents Grid As Easy.Win.EasyGrid
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents C1DateEdit1 As C1.Win.C1Input.C1DateEdit
    Friend WithEvents cmdRefresh As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdGridSet As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPreview As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPrint As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSetUnStart As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSetUnFinished As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink14 As C1.Win.C1Command.C1CommandLink
End Class
