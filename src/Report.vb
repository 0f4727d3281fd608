''' <summary>
''' Report button and Report > Report Out: print preview of the parameter list (abbreviation,
''' name, value, unit, range) headed by the time and the PILC and SerNo texts, in the print font
''' m_prtNewFont, one page at a time; Print sends it to the printer chosen in the print dialog.
''' </summary>
Public Class Report

    Private m_grid As DataGridView
    Private m_pilc As String
    Private m_serNo As String
    ' Next grid row to print; BeginPrint resets it, since the preview and each print run the
    ' document from the start.
    Private m_row As Integer
    ' Pages of the last run of the document, counted by PrintPage.
    Private m_pageCount As Integer

    ' Share of the page width for each column, in the order of m_columnNames.
    Private ReadOnly m_columnNames() As String = {"AbbrName", "Name", "Value", "Unit", "Range"}
    Private ReadOnly m_columnShare() As Single = {0.12!, 0.36!, 0.2!, 0.1!, 0.22!}

    Public Sub New(ByVal grid As DataGridView, ByVal pilc As String, ByVal serNo As String)
        InitializeComponent()
        m_grid = grid
        m_pilc = pilc
        m_serNo = serNo
    End Sub

    Private Sub Report_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim StrToolTip As String = ""
        Me.Icon = My.Resources.PXFLoader
        Me.Text = GetXMLItem("Report", StrToolTip)
        ToolStripButtonPrint.Text = GetXMLItem("ReportPrint", StrToolTip)
        ToolStripButtonClose.Text = GetXMLItem("DialogClose", StrToolTip)
    End Sub

    Private Sub ToolStripButtonPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPrint.Click
        If PrintDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Under Mono the preview leaves its own controller on the document; without this the
            ' pages would only be drawn again for the preview.
            PrintDocument1.PrintController = New System.Drawing.Printing.StandardPrintController
            PrintDocument1.Print()
        End If
    End Sub

    Private Sub ToolStripButtonPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPrev.Click
        If PrintPreviewControl1.StartPage > 0 Then
            PrintPreviewControl1.StartPage -= 1
        End If
    End Sub

    Private Sub ToolStripButtonNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonNext.Click
        If PrintPreviewControl1.StartPage < m_pageCount - 1 Then
            PrintPreviewControl1.StartPage += 1
        End If
    End Sub

    Private Sub ToolStripButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Mono's preview draws through PrintControllerWithStatusDialog, whose hidden status form stays
    ''' open after it and would keep the program from ending; it is closed with the report.
    ''' </summary>
    Private Sub Report_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().DeclaringType Is GetType(PrintControllerWithStatusDialog)).ToArray()
            f.Close()
        Next
    End Sub

    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        m_row = 0
        m_pageCount = 0
    End Sub

    Private Sub ShowPageNumber(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintDocument1.EndPrint, PrintPreviewControl1.StartPageChanged
        ToolStripLabelPage.Text = (PrintPreviewControl1.StartPage + 1).ToString & " / " & m_pageCount.ToString
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim g As Graphics = e.Graphics
        Dim area As RectangleF = e.MarginBounds
        Dim lineH As Single = m_prtNewFont.GetHeight(g)
        If Not PrintDocument1.PrintController.IsPreview Then
            ' On paper, drawn in points: Mono's printer places and sizes text in points whatever the
            ' page unit, so lines and text only agree in that unit, and the line height is measured
            ' as drawn. The margins come in hundredths of an inch.
            g.PageUnit = GraphicsUnit.Point
            area = New RectangleF(area.Left * 0.72!, area.Top * 0.72!, area.Width * 0.72!, area.Height * 0.72!)
            lineH = g.MeasureString("Ag", m_prtNewFont).Height
        End If
        Dim y As Single = area.Top
        Dim i As Integer

        m_pageCount += 1
        ' The first page starts with the time and the controller's PILC and serial number.
        If m_row = 0 Then
            g.DrawString(Format(Now, "yyyy/MM/d HH:mm:ss"), m_prtNewFont, Brushes.Black, area.Left, y)
            y += lineH
            g.DrawString("PILC: " & m_pilc, m_prtNewFont, Brushes.Black, area.Left, y)
            y += lineH
            g.DrawString("SerNo: " & m_serNo, m_prtNewFont, Brushes.Black, area.Left, y)
            y += lineH * 2
        End If

        ' Every page repeats the column headers.
        Dim texts(m_columnNames.Length - 1) As String
        For i = 0 To m_columnNames.Length - 1
            texts(i) = m_grid.Columns(m_columnNames(i)).HeaderText
        Next
        DrawRow(g, area, y, lineH, texts)
        y += lineH
        g.DrawLine(Pens.Black, area.Left, y, area.Right, y)
        y += lineH / 4

        Do While m_row < m_grid.Rows.Count AndAlso y + lineH <= area.Bottom
            For i = 0 To m_columnNames.Length - 1
                texts(i) = ChgDBItemToString(m_grid.Rows(m_row).Cells(m_columnNames(i)).Value)
            Next
            DrawRow(g, area, y, lineH, texts)
            y += lineH
            m_row += 1
        Loop

        e.HasMorePages = (m_row < m_grid.Rows.Count)
    End Sub

    Private Sub DrawRow(ByVal g As Graphics, ByVal area As RectangleF, ByVal y As Single, ByVal lineH As Single, ByVal texts() As String)
        Dim x As Single = area.Left
        Dim w As Single
        Using sf As New StringFormat(StringFormatFlags.NoWrap)
            sf.Trimming = StringTrimming.EllipsisCharacter
            For i As Integer = 0 To texts.Length - 1
                w = area.Width * m_columnShare(i)
                g.DrawString(texts(i), m_prtNewFont, Brushes.Black, New RectangleF(x, y, w - 4, lineH), sf)
                x += w
            Next
        End Using
    End Sub
End Class
