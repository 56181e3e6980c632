Imports System.Drawing.Printing
Imports System.IO
Imports CGPrinter

' PrintDataGrid prints to the CUPS printer whose name holds "PDF": these tests need cupsd running
' with the cups-pdf queue (see the README); the PDF lands in ~/PDF.
Public Class PrintTests

    Private Shared Function Griglia(colonne As Integer, larghezza As Integer) As DataGridView
        Dim l_grid As New DataGridView()
        For c As Integer = 1 To colonne
            l_grid.Columns.Add("c" & c, "Colonna " & c)
            l_grid.Columns(c - 1).Width = larghezza
        Next
        l_grid.Columns(0).DefaultCellStyle.Format = "N2"
        l_grid.Rows.Add(1234.5, "alfa")
        l_grid.Rows.Add(-7, "beta")
        Return l_grid
    End Function

    ''' <summary>
    ''' The text of a PDF written since l_start that holds l_atteso (cups-pdf writes the file while
    ''' it converts, so it is read again until the text is there).
    ''' </summary>
    Private Shared Function TestoPdf(l_start As Date, l_atteso As String) As String
        Dim l_dir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim l_text As String = ""
        For l_i As Integer = 1 To 60
            Threading.Thread.Sleep(500)
            If Not Directory.Exists(l_dir) Then Continue For
            For Each l_pdf In Directory.GetFiles(l_dir, "*.pdf").Where(Function(f) File.GetLastWriteTime(f) >= l_start)
                l_text = Process.Start(New ProcessStartInfo("pdftotext", """" & l_pdf & """ -") With {
                                           .UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd()
                If l_text.Contains(l_atteso) AndAlso l_text.Contains("Pagina 1") Then Return l_text
            Next
        Next
        Return l_text
    End Function

    <Fact>
    Public Sub PrintDataGrid_stampa_titolo_e_celle_in_pdf()
        Dim l_start As Date = Date.Now.AddSeconds(-1)
        PrintDataGrid(Griglia(2, 100), "Prova stampa tabella", "sottotitolo", viewDialog:=False)
        Dim l_text As String = TestoPdf(l_start, "Prova stampa tabella")
        For Each l_atteso As String In {"Prova stampa tabella", "sottotitolo", "Colonna 2", (1234.5).ToString("N2"), "beta", "Pagina 1"}
            Assert.Contains(l_atteso, l_text)
        Next
    End Sub

    <Fact>
    Public Sub Stampa_del_conto_storico_produce_il_pdf_della_griglia()
        Dim conto As dati_conto = Nothing
        BankTests.Calcolatore(conto)
        Dim l_start As Date = Date.Now.AddSeconds(-1)
        ' No to the offers of landscape and larger paper, then the print dialog confirmed
        Using catcher As New MessageBoxCatcher(DialogResult.No), principale As New Form_principale(), f As New Form_visual_conto(conto)
            f.Show(principale)
            f.TabControl.SelectedTab = f.TabControl.TabPages("movimenti_TabPage")
            f.stampa_Button.PerformClick()
            Assert.Equal("Print", catcher.Texts.Last)
        End Using
        Dim l_text As String = TestoPdf(l_start, "Movimenti complessivi")
        Assert.Contains("Riepilogo inserimento dati", l_text)
        Assert.Contains("15/02/2021", l_text)
    End Sub

    <Fact>
    Public Sub Griglia_piu_larga_della_pagina_va_su_piu_pagine()
        Dim l_grid As DataGridView = Griglia(12, 200)
        Dim l_printer As New DGVPrinter With {.PrintMargins = New Margins(50, 50, 75, 50), .MaxCellWidth = 250}
        Dim l_multiline As Boolean
        Dim l_preview As New PreviewPrintController()
        Assert.Equal(2400, l_printer.GetTotalColumnsWidth(l_grid, l_multiline))
        Assert.True(l_multiline)

        l_printer.printDocument.PrintController = l_preview
        l_printer.PrintPreviewNoDisplay(l_grid)
        Assert.Equal(4, l_preview.GetPreviewPageInfo().Length) ' 2 righe, fasce di 3 colonne

        ' Paper as wide as the table clears the flag (PrintDataGrid's enlarging loop ends there).
        l_printer.printDocument.DefaultPageSettings.PaperSize = New PaperSize("Custom", 2510, 3500)
        l_printer.GetTotalColumnsWidth(l_grid, l_multiline)
        Assert.False(l_multiline)
    End Sub

End Class
