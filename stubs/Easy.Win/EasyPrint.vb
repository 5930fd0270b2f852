' Stand-in for the vendor framework's print component Easy.Win.EasyPrint: preview, print and export of
' a grid's visible columns as a plain table under a title and a condition line. A machine without a
' printer prints to image files instead.
' Connection and user are process-wide (Shared), as in EasyUser.
Namespace Easy.Win.EasyPrint

    Public Class EasyPrint
        Inherits EasyComponent

        ''' <summary>Shows the pages (as they print on A4) in a preview window.</summary>
        Public Sub Preview(ByVal key As String, ByVal grid As EasyGrid, ByVal title As String, ByVal condition As String, ByVal a As Object, ByVal b As Object, ByVal c As Object, ByVal d As Object, ByVal e As Object)
            Using doc As New GridDocument(grid, title, condition), fm As New Form, pages As New FlowLayoutPanel
                fm.Text = title & " - 打印预览" : fm.Size = New System.Drawing.Size(900, 700) : fm.StartPosition = FormStartPosition.CenterParent
                pages.Name = "pnlPages" : pages.Dock = DockStyle.Fill : pages.AutoScroll = True : pages.BackColor = System.Drawing.Color.Gray
                For Each page As System.Drawing.Bitmap In doc.Pages()
                    pages.Controls.Add(New PictureBox With {.Image = page, .SizeMode = PictureBoxSizeMode.AutoSize})
                Next
                fm.Controls.Add(pages) : fm.KeyPreview = True
                AddHandler fm.KeyDown, Sub(sender, k) If k.KeyCode = Keys.Escape Then fm.Close()
                fm.ShowDialog()
            End Using
        End Sub
        ''' <param name="showDialog">True: the printer is chosen in the print dialog first</param>
        Public Sub Print(ByVal key As String, ByVal grid As EasyGrid, ByVal title As String, ByVal condition As String, ByVal a As Object, ByVal b As Object, ByVal c As Object, ByVal d As Object, ByVal e As Object, ByVal showDialog As Boolean)
            Using doc As New GridDocument(grid, title, condition), dlg As New PrintDialog
                If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
                    ' No printer on this machine: the pages go to image files in the folder "Print" beside the program.
                    Dim dir As String = IO.Path.Combine(Application.StartupPath, "Print")
                    IO.Directory.CreateDirectory(dir)
                    Dim pages As List(Of System.Drawing.Bitmap) = doc.Pages()
                    For i As Integer = 0 To pages.Count - 1
                        pages(i).Save(IO.Path.Combine(dir, title & "_" & (i + 1) & ".png"), System.Drawing.Imaging.ImageFormat.Png)
                    Next
                    MsgBox("本机没有打印机，已打印到文件：" & IO.Path.Combine(dir, title & "_1.png") & If(pages.Count > 1, " 等 " & pages.Count & " 页", ""), MsgBoxStyle.Information, "提示")
                    Exit Sub
                End If
                dlg.Document = doc
                If showDialog AndAlso dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                doc.Print()
            End Using
        End Sub
        ''' <summary>Saves the grid's visible columns as a CSV file chosen by the user.</summary>
        Public Sub ExportData(ByVal title As String, ByVal condition As String, ByVal grid As EasyGrid, ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal x As Object)
            Using dlg As New SaveFileDialog
                dlg.Filter = "CSV 文件 (*.csv)|*.csv" : dlg.FileName = title & ".csv"
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                Dim sb As New System.Text.StringBuilder
                sb.AppendLine(Csv(title)).AppendLine(Csv(condition))
                For Each line As String() In GridDocument.Lines(grid)
                    sb.AppendLine(String.Join(",", Array.ConvertAll(line, AddressOf Csv)))
                Next
                IO.File.WriteAllText(dlg.FileName, sb.ToString(), System.Text.Encoding.UTF8)
            End Using
            MsgBox("导出完成！", MsgBoxStyle.Information, "提示")
        End Sub
        Private Shared Function Csv(ByVal s As String) As String
            Return """" & Replace(s & "", """", """""") & """"
        End Function
    End Class

    ''' <summary>Prints a grid as a table, page by page.</summary>
    Friend Class GridDocument
        Inherits System.Drawing.Printing.PrintDocument
        Private ReadOnly m_Title As String, m_Condition As String, m_Lines As List(Of String())
        Private m_Next As Integer

        Friend Sub New(ByVal grid As EasyGrid, ByVal title As String, ByVal condition As String)
            m_Title = title & "" : m_Condition = condition & "" : m_Lines = Lines(grid)
            DocumentName = m_Title
        End Sub
        ''' <summary>The header line and the rows of the grid's visible columns, as shown.</summary>
        Friend Shared Function Lines(ByVal grid As EasyGrid) As List(Of String())
            Dim cols As New List(Of DataGridViewColumn)
            For Each col As DataGridViewColumn In grid.View.Columns
                If col.Visible Then cols.Add(col)
            Next
            cols.Sort(Function(x, y) x.DisplayIndex.CompareTo(y.DisplayIndex))
            Dim result As New List(Of String())
            result.Add(cols.ConvertAll(Function(col) col.HeaderText).ToArray())
            For Each r As DataGridViewRow In grid.View.Rows
                result.Add(cols.ConvertAll(Function(col) CStr(r.Cells(col.Index).FormattedValue & "")).ToArray())
            Next
            Return result
        End Function
        ''' <summary>The pages drawn on A4 images (100 dpi, margins of an inch), as the preview shows them.</summary>
        Friend Function Pages() As List(Of System.Drawing.Bitmap)
            Dim result As New List(Of System.Drawing.Bitmap)
            m_Next = 1
            Do
                Dim page As New System.Drawing.Bitmap(827, 1169)
                page.SetResolution(100, 100)
                Dim e As System.Drawing.Printing.PrintPageEventArgs
                Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(page)
                    g.Clear(System.Drawing.Color.White)
                    e = New System.Drawing.Printing.PrintPageEventArgs(g, New System.Drawing.Rectangle(100, 100, 627, 969), New System.Drawing.Rectangle(0, 0, 827, 1169), Nothing)
                    OnPrintPage(e)
                End Using
                result.Add(page)
                If Not e.HasMorePages Then Return result
            Loop
        End Function
        Protected Overrides Sub OnBeginPrint(ByVal e As System.Drawing.Printing.PrintEventArgs)
            MyBase.OnBeginPrint(e)
            m_Next = 1
        End Sub
        Protected Overrides Sub OnPrintPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            Dim g As System.Drawing.Graphics = e.Graphics, m As System.Drawing.Rectangle = e.MarginBounds
            Using titleFont As New System.Drawing.Font("宋体", 14, System.Drawing.FontStyle.Bold), font As New System.Drawing.Font("宋体", 9)
                Dim y As Single = m.Top
                g.DrawString(m_Title, titleFont, System.Drawing.Brushes.Black, m.Left, y) : y += titleFont.GetHeight(g) + 4
                g.DrawString(m_Condition, font, System.Drawing.Brushes.Black, m.Left, y) : y += font.GetHeight(g) + 6
                Dim n As Integer = Math.Max(m_Lines(0).Length, 1), w As Single = CSng(m.Width / n), h As Single = font.GetHeight(g) + 4
                Dim i As Integer = 0
                Do
                    Dim line() As String = If(i = 0, m_Lines(0), m_Lines(m_Next))
                    For j As Integer = 0 To line.Length - 1
                        Dim cell As New System.Drawing.RectangleF(m.Left + j * w, y, w, h)
                        g.DrawRectangle(System.Drawing.Pens.Black, cell.X, cell.Y, cell.Width, cell.Height)
                        g.DrawString(line(j), font, System.Drawing.Brushes.Black, cell)
                    Next
                    y += h
                    If i > 0 Then m_Next += 1
                    i += 1
                Loop While m_Next < m_Lines.Count AndAlso y + h <= m.Bottom
            End Using
            e.HasMorePages = m_Next < m_Lines.Count
        End Sub
    End Class
End Namespace
