Imports System.IO

Partial Public Class ricalcolatore

    ''' <summary>
    ''' Classe per la generazione di un file CSV con i dati della griglia
    ''' </summary>
    ''' <param name="l_DataGrid">L'oggetto DataGridView dal quale estrarre i dati</param>
    ''' <returns> True o False in caso di success o failure.</returns>
    ''' <remarks>
    ''' Copia il contenuto dell'oggetto DataGridView in un file CSV .
    ''' </remarks>
    Public Function Salva_Griglia(ByVal dialog As SaveFileDialog, ByVal l_DataGrid As DataGridView) As Boolean
        ' Exports the grid as tab-separated text, one line per row with a header line first.
        ' Cancelling the dialog returns True, so callers treat it as a non-error.
        Dim outf As StreamWriter = Nothing

        dialog.Filter = "File di testo (*.txt)|*.txt|Tutti i file (*.*)|*.*"
        dialog.FilterIndex = 1
        dialog.RestoreDirectory = True
        dialog.FileName = ""

        Try
            If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The second argument False overwrites an existing file rather than appending to
                ' it.
                outf = My.Computer.FileSystem.OpenTextFileWriter(dialog.FileName, False)
            Else
                Return True
            End If

            Dim stringa_temp As String = ""
            For Each colonna As DataGridViewColumn In l_DataGrid.Columns
                ' A header cell with no value is written as an empty field.
                stringa_temp &= If(colonna.HeaderCell.Value, "").ToString & vbTab
            Next
            ' Line breaks inside headers or cells are flattened to spaces so that each grid row
            ' stays on one output line.
            stringa_temp = stringa_temp.Replace(vbCrLf, " ")
            outf.WriteLine(stringa_temp)

            For Each l_row As DataGridViewRow In l_DataGrid.Rows
                stringa_temp = ""
                For Each cella As DataGridViewCell In l_row.Cells
                    ' FormattedValue writes the text as displayed, not the underlying cell value.
                    ' Every line ends with a trailing tab.
                    stringa_temp = stringa_temp & cella.FormattedValue.ToString & vbTab
                Next
                stringa_temp = stringa_temp.Replace(vbCrLf, " ")

                ' Rows whose cells are all empty, such as the grid's blank new-row line, are not
                ' written.
                If Not String.IsNullOrEmpty(stringa_temp.Trim(vbTab)) Then
                    outf.WriteLine(stringa_temp)
                End If
            Next

        Catch err As Exception
            If Not IsNothing(outf) Then
                outf.Close()
            End If
            Return False
        End Try

        outf.Close()

        Return True
    End Function


    Private Enum tipo_formato
        testo
        data
        giorni
        tasso
        valuta
        numeri
        interessi
        limite
    End Enum

End Class
