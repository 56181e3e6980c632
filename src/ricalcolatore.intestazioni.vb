' Builds the header rows for the sections of a report shown in a DataGridView. Each method appends
' one row with Aggiungi_riga and then fills it with Scrivi_cella, writing every caption as centred
' text. Scrivi_cella takes no column index, so the order of its calls sets the column order. Two
' of the methods double the new row's height through m_DataGrid and m_row_index, so those lines
' must come after Aggiungi_riga.
Imports System.Windows.Forms

Partial Public Class ricalcolatore
    Implements IDisposable

    ' ************************* ROUTINE DI RESTITUZIONE DATAGRID ***************************


    Private Sub scrivi_intestazione_debitori(ByVal tipo_valuta As Byte)

        ' The new row has to exist before any Scrivi_cella call. The five captions below then fill
        ' it from left to right, so moving a call moves its column.
        Aggiungi_riga()
        Scrivi_cella("DECORRENZA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("TASSO (%)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

        Dim stringa_tmp As String
        ' Only a tipo_valuta of 0 adds the 1000 divisor to the caption; any other value leaves
        ' the caption bare.
        If tipo_valuta = VALUTA_LIRE Then
            ' (1000 * 1) evaluates to 1000, and & turns it into text, giving "NUMERI DEBITORI /
            ' 1000". The trailing & "" adds nothing.
            stringa_tmp = "NUMERI DEBITORI / " & (1000 * 1) & ""
        Else
            stringa_tmp = "NUMERI DEBITORI"
        End If
        Scrivi_cella(stringa_tmp, tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

        Scrivi_cella("INTERESSI DEBITORI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("LIMITE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
    End Sub


    ''' <summary>
    ''' Uses the same five-cell layout and the same currency test as the debtor header, with
    ''' creditor captions in the third and fourth columns.
    ''' </summary>
    Private Sub scrivi_intestazione_creditori(ByVal tipo_valuta As Byte)

        Aggiungi_riga()
        Scrivi_cella("DECORRENZA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("TASSO (%)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

        Dim stringa_tmp As String
        ' This is the same branch as in the debtor header. It yields "NUMERI CREDITORI / 1000"
        ' when the test holds and the bare caption otherwise.
        If tipo_valuta = VALUTA_LIRE Then
            stringa_tmp = "NUMERI CREDITORI / " & (1000 * 1) & ""
        Else
            stringa_tmp = "NUMERI CREDITORI"
        End If
        Scrivi_cella(stringa_tmp, tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

        Scrivi_cella("INTERESSI CREDITORI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("LIMITE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
    End Sub


    ''' <summary>
    ''' The commission header takes no currency argument, so its base-of-calculation caption never
    ''' carries the divisor.
    ''' </summary>
    Private Sub scrivi_intestazione_CMS()

        Aggiungi_riga()
        Scrivi_cella("DECORRENZA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("ALIQUOTA (%)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("BASE DI CALCOLO", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("IMPORTO COMMISSIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("LIMITE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
    End Sub


    Private Sub scrivi_intestazione_riassunto()

        Aggiungi_riga()
        ' The height is read through m_row_index, so this line must follow Aggiungi_riga to reach
        ' the row just added. Doubling it leaves room for the two-line captions written below.
        m_DataGrid.Rows(m_row_index).Height *= 2
        ' Chr(13) & Chr(10) is a carriage return plus line feed, which splits the caption into two
        ' lines.
        Scrivi_cella("RIEPILOGO COMPETENZE" & Chr(13) & Chr(10) & "(da Banca)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("A DEBITO", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("A CREDITO", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("RIEPILOGO COMPETENZE" & Chr(13) & Chr(10) & "(da Ricalcolo)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("A DEBITO", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("A CREDITO", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        ' Completes an eight-cell row: the bank's debit and credit pair, the recalculated pair,
        ' then the deviation as an amount and as a percentage.
        Scrivi_cella("SCOSTAM.", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("SCOSTAM. (%)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
    End Sub

    Private Sub Scrivi_intestazione_capitalizzazioni()

        Aggiungi_riga()
        ' The empty first cell with NotSet alignment leaves column one blank, so the
        ' capitalisation captions start in the second column.
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("DATA OPERAZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DARE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("AVERE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DESCRIZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
    End Sub

    Private Sub Scrivi_intestazione_rimessa()

        Aggiungi_riga()
        ' The height is doubled here too, although none of these captions contains a line break.
        ' At ten cells, this is the widest header the file writes.
        m_DataGrid.Rows(m_row_index).Height *= 2
        Scrivi_cella("DATA OPERAZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DATA DISPONIBILITA'", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DARE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("AVERE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DESCRIZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("NUMERO COMP.", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("IMP. PAGATO", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("IMP. ASSORBITO", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
    End Sub

End Class
