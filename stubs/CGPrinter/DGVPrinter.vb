' STAND-IN for the CGPrinter DataGridView printer library, which cannot be had here.
' It holds the members that funzioni_generali.PrintDataGrid sets and calls, written from those calls:
' printDocument prints the grid given to PrintPreviewNoDisplay page by page (title, subtitle, column
' headers, the cells' formatted values, footer, page numbers). Columns keep the grid's widths (capped
' by MaxCellWidth); the columns that do not fit the printable width go on further pages.
' Sizes are in hundredths of an inch, the grid's pixels taken as such (as PrintDataGrid does).
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Namespace CGPrinter

    Public Class DGVPrinter

        Public Enum Alignment
            NotSet
            Left
            Right
            Center
        End Enum

        Public Enum ColumnWidthSetting
            CellWidth
            DataWidth
            Porportional
        End Enum

        Public Enum RowHeightSetting
            DataHeight
            CellHeight
        End Enum

        Public WithEvents printDocument As New PrintDocument()
        Public Property PrinterName As String
        Public Property PrintMargins As Margins
        Public Property Title As String = ""
        Public Property TitleFont As Font
        Public Property TitleSpacing As Single
        Public Property TitleAlignment As StringAlignment
        Public Property SubTitle As String = ""
        Public Property SubTitleFont As Font
        Public Property SubTitleSpacing As Single
        Public Property SubTitleAlignment As StringAlignment
        Public Property SubTitleFormatFlags As StringFormatFlags
        Public Property Footer As String = ""
        Public Property FooterFont As Font
        Public Property FooterSpacing As Single
        Public Property FooterAlignment As StringAlignment
        Public Property PageNumbers As Boolean
        Public Property PageNumberInHeader As Boolean
        Public Property PageNumberAlignment As StringAlignment
        Public Property PorportionalColumns As Boolean
        Public Property TableAlignment As Alignment
        Public Property ColumnWidth As ColumnWidthSetting
        Public Property RowHeight As RowHeightSetting
        Public Property MaxCellWidth As Integer
        Public Property HeaderCellAlignment As StringAlignment
        Public Property HeaderCellFormatFlags As StringFormatFlags

        Private m_grid As DataGridView
        Private m_columns As List(Of DataGridViewColumn)
        Private m_rows As List(Of DataGridViewRow)
        Private m_first_column As Integer   'prima colonna della fascia di colonne in stampa
        Private m_next_row As Integer       'prossima riga da stampare nella fascia
        Private m_page As Integer
        Private m_fonts As New Dictionary(Of Font, Font)

        Public ReadOnly Property PrintSettings As PrinterSettings
            Get
                Return printDocument.PrinterSettings
            End Get
        End Property

        Public ReadOnly Property PageSettings As PageSettings
            Get
                Return printDocument.DefaultPageSettings
            End Get
        End Property

        ' Width of the printed table. multiline_header is set when the table is wider than the printable
        ' width of the page, so the headers cannot all stand side by side on one sheet; it clears once
        ' the paper is wide enough (PrintDataGrid enlarges the paper until it does).
        Public Function GetTotalColumnsWidth(grid As DataGridView, ByRef multiline_header As Boolean) As Integer
            Dim l_total As Integer = 0
            For Each col As DataGridViewColumn In VisibleColumns(grid)
                l_total += CellWidth(col)
            Next
            multiline_header = l_total > PrintableBounds(printDocument.DefaultPageSettings).Width
            Return l_total
        End Function

        Public Function DisplayPrintDialog() As DialogResult
            Using l_dialog As New PrintDialog()
                l_dialog.Document = printDocument
                l_dialog.UseEXDialog = True
                Return l_dialog.ShowDialog()
            End Using
        End Function

        Public Sub PrintPreviewNoDisplay(grid As DataGridView)
            m_grid = grid
            printDocument.Print()
        End Sub

        Private Function VisibleColumns(grid As DataGridView) As List(Of DataGridViewColumn)
            Dim l_list As New List(Of DataGridViewColumn)
            For Each col As DataGridViewColumn In grid.Columns
                If col.Visible Then l_list.Add(col)
            Next
            l_list.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))
            Return l_list
        End Function

        Private Function CellWidth(col As DataGridViewColumn) As Integer
            If MaxCellWidth > 0 Then Return Math.Min(col.Width, MaxCellWidth)
            Return col.Width
        End Function

        ' Page area inside the margins (PrintMargins if set, else the page's own margins). The paper size is
        ' always given upright, so landscape swaps it.
        Private Function PrintableBounds(page As PageSettings) As Rectangle
            Dim l_m As Margins = If(PrintMargins, page.Margins)
            Dim l_w As Integer = If(page.Landscape, page.PaperSize.Height, page.PaperSize.Width)
            Dim l_h As Integer = If(page.Landscape, page.PaperSize.Width, page.PaperSize.Height)
            Return New Rectangle(l_m.Left, l_m.Top, l_w - l_m.Left - l_m.Right, l_h - l_m.Top - l_m.Bottom)
        End Function

        ' Fonts are given in world units (hundredths of an inch) for the point page set in PrintPage.
        Private Function PrintFont(l_font As Font, Optional l_default As Font = Nothing) As Font
            If l_font Is Nothing Then Return l_default
            If Not m_fonts.ContainsKey(l_font) Then
                m_fonts(l_font) = New Font(l_font.FontFamily, l_font.SizeInPoints * 100 / 72, l_font.Style, GraphicsUnit.World)
            End If
            Return m_fonts(l_font)
        End Function

        Private Shared Function TextFormat(align As StringAlignment, Optional flags As StringFormatFlags = 0) As StringFormat
            Dim l_format As New StringFormat(flags)
            l_format.Alignment = align
            l_format.LineAlignment = StringAlignment.Center
            Return l_format
        End Function

        Private Shared Function CellFormat(style As DataGridViewCellStyle) As StringFormat
            Select Case style.Alignment
                Case DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter
                    Return TextFormat(StringAlignment.Center)
                Case DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight
                    Return TextFormat(StringAlignment.Far)
                Case Else
                    Return TextFormat(StringAlignment.Near)
            End Select
        End Function

        ' Text stands 3 hundredths of an inch inside the cell's borders.
        Private Shared Function Inset(l_cell As RectangleF) As RectangleF
            Return New RectangleF(l_cell.X + 3, l_cell.Y, l_cell.Width - 6, l_cell.Height)
        End Function

        ' Draws a line of text across the printable width at l_y and returns the height used.
        Private Shared Function DrawLine(g As Graphics, text As String, l_font As Font, area As Rectangle, l_y As Single,
                                         l_format As StringFormat) As Single
            If String.IsNullOrEmpty(text) Then Return 0
            Dim l_h As Single = g.MeasureString(text, l_font, area.Width, l_format).Height
            g.DrawString(text, l_font, Brushes.Black, New RectangleF(area.Left, l_y, area.Width, l_h), l_format)
            Return l_h
        End Function

        Private Sub printDocument_BeginPrint(sender As Object, e As PrintEventArgs) Handles printDocument.BeginPrint
            m_columns = VisibleColumns(m_grid)
            m_rows = New List(Of DataGridViewRow)
            For Each r As DataGridViewRow In m_grid.Rows
                If r.Visible AndAlso Not r.IsNewRow Then m_rows.Add(r)
            Next
            m_first_column = 0
            m_next_row = 0
            m_page = 0
        End Sub

        Private Sub printDocument_PrintPage(sender As Object, e As PrintPageEventArgs) Handles printDocument.PrintPage
            Dim g As Graphics = e.Graphics
            Dim l_area As Rectangle = PrintableBounds(e.PageSettings)
            Dim l_font As Font = PrintFont(If(m_grid.DefaultCellStyle.Font, m_grid.Font))
            Dim l_header_font As Font = PrintFont(If(m_grid.ColumnHeadersDefaultCellStyle.Font, m_grid.Font))
            m_page += 1
            Dim l_page_text As String = If(PageNumbers, "Pagina " & m_page.ToString, "")
            Dim l_y As Single = l_area.Top
            Dim l_bottom As Single = l_area.Bottom

            ' Drawing is in hundredths of an inch through a page in points scaled by 0.72 (Mono's printer
            ' graphics place text in points whatever the page unit). Margins are measured from the paper's
            ' edge, the graphics start at the hard margin. Mono keeps one graphics for all pages: reset it.
            g.PageUnit = GraphicsUnit.Point
            g.ResetTransform()
            g.ScaleTransform(0.72F, 0.72F)
            g.TranslateTransform(-e.PageSettings.HardMarginX, -e.PageSettings.HardMarginY)

            ' testata: numero di pagina, titolo, sottotitolo
            If PageNumberInHeader Then l_y += DrawLine(g, l_page_text, l_font, l_area, l_y, TextFormat(PageNumberAlignment))
            l_y += DrawLine(g, Title, PrintFont(TitleFont, l_font), l_area, l_y, TextFormat(TitleAlignment)) + TitleSpacing
            l_y += DrawLine(g, SubTitle, PrintFont(SubTitleFont, l_font), l_area, l_y, TextFormat(SubTitleAlignment, SubTitleFormatFlags)) + SubTitleSpacing

            ' piede: footer e, sotto, il numero di pagina
            If Not PageNumberInHeader AndAlso PageNumbers Then
                l_bottom -= g.MeasureString(l_page_text, l_font).Height
                DrawLine(g, l_page_text, l_font, l_area, l_bottom, TextFormat(PageNumberAlignment))
            End If
            If Not String.IsNullOrEmpty(Footer) Then
                l_bottom -= g.MeasureString(Footer, PrintFont(FooterFont, l_font), l_area.Width).Height + FooterSpacing
                DrawLine(g, Footer, PrintFont(FooterFont, l_font), l_area, l_bottom, TextFormat(FooterAlignment))
            End If

            ' fascia di colonne che entra nella larghezza stampabile (almeno una)
            Dim l_last As Integer = m_first_column
            Dim l_width As Integer = CellWidth(m_columns(l_last))
            Do While l_last + 1 < m_columns.Count AndAlso l_width + CellWidth(m_columns(l_last + 1)) <= l_area.Width
                l_last += 1
                l_width += CellWidth(m_columns(l_last))
            Loop
            Dim l_x0 As Single = l_area.Left
            If TableAlignment = Alignment.Center Then l_x0 += (l_area.Width - l_width) / 2
            If TableAlignment = Alignment.Right Then l_x0 += l_area.Width - l_width
            l_x0 = Math.Max(l_x0, l_area.Left)

            ' intestazioni di colonna, alte quanto la più alta
            Dim l_header_h As Single = m_grid.ColumnHeadersHeight
            For c As Integer = m_first_column To l_last
                l_header_h = Math.Max(l_header_h, g.MeasureString(m_columns(c).HeaderText, l_header_font,
                                                                  CellWidth(m_columns(c)) - 6, TextFormat(HeaderCellAlignment, HeaderCellFormatFlags)).Height)
            Next
            Dim l_x As Single = l_x0
            For c As Integer = m_first_column To l_last
                Dim l_cell As New RectangleF(l_x, l_y, CellWidth(m_columns(c)), l_header_h)
                g.FillRectangle(Brushes.LightGray, l_cell)
                g.DrawRectangle(Pens.Black, l_cell.X, l_cell.Y, l_cell.Width, l_cell.Height)
                g.DrawString(m_columns(c).HeaderText, l_header_font, Brushes.Black, Inset(l_cell), TextFormat(HeaderCellAlignment, HeaderCellFormatFlags))
                l_x += l_cell.Width
            Next
            l_y += l_header_h

            ' righe finché entrano nella pagina (almeno una)
            Dim l_first_row As Integer = m_next_row
            Do While m_next_row < m_rows.Count
                Dim l_row As DataGridViewRow = m_rows(m_next_row)
                If m_next_row > l_first_row AndAlso l_y + l_row.Height > l_bottom Then Exit Do
                l_x = l_x0
                For c As Integer = m_first_column To l_last
                    Dim l_c As DataGridViewCell = l_row.Cells(m_columns(c).Index)
                    Dim l_cell As New RectangleF(l_x, l_y, CellWidth(m_columns(c)), l_row.Height)
                    g.DrawRectangle(Pens.Black, l_cell.X, l_cell.Y, l_cell.Width, l_cell.Height)
                    g.DrawString(Convert.ToString(l_c.FormattedValue), PrintFont(l_c.InheritedStyle.Font, l_font), Brushes.Black, Inset(l_cell), CellFormat(l_c.InheritedStyle))
                    l_x += l_cell.Width
                Next
                l_y += l_row.Height
                m_next_row += 1
            Loop

            ' finite le righe si passa alla fascia di colonne seguente
            If m_next_row >= m_rows.Count Then
                m_next_row = 0
                m_first_column = l_last + 1
            End If
            e.HasMorePages = m_first_column < m_columns.Count
        End Sub

    End Class

End Namespace
