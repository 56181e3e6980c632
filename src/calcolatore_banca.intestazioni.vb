' Builds the header rows of a grid-based report, with separate headers for debit interest, credit
' interest, commission (CMS), summary and capitalisation sections. Each routine first appends a
' row with Aggiungi_riga, then calls Scrivi_cella once per column, in the order the labels should
' appear. Every label is written as text and centred, except one blank leading cell in the
' capitalisation header. The debit and credit headers take a currency code that changes only the
' label of their numbers column.
Partial Public Class calcolatore_banca
    Implements IDisposable


    ''' <summary>
    ''' Writes five labels; the third depends on tipo_valuta.
    ''' </summary>
    Private Sub scrivi_intestazione_debitori(ByVal tipo_valuta As Byte)
        Aggiungi_riga()
        Scrivi_cella("DECORRENZA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("TASSO (%)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Dim num_debit As String
        ' With tipo_valuta = VALUTA_LIRE the third column reads "NUMERI DEBITORI / 1000", so that
        ' column is read as thousands; any other value gives the plain label.
        If tipo_valuta = VALUTA_LIRE Then
            num_debit = "NUMERI DEBITORI / 1000"
        Else
            num_debit = "NUMERI DEBITORI"
        End If
        Scrivi_cella(num_debit, tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("INTERESSI DEBITORI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("LIMITE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
    End Sub

    ''' <summary>
    ''' Mirrors the debit header column for column, so both sections share the same layout.
    ''' </summary>
    Private Sub scrivi_intestazione_creditori(ByVal tipo_valuta As Byte)
        Aggiungi_riga()
        Scrivi_cella("DECORRENZA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("TASSO (%)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Dim num_cred As String
        ' Same currency rule as the debit header: VALUTA_LIRE adds the "/ 1000" suffix.
        If tipo_valuta = VALUTA_LIRE Then
            num_cred = "NUMERI CREDITORI / 1000"
        Else
            num_cred = "NUMERI CREDITORI"
        End If
        Scrivi_cella(num_cred, tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("INTERESSI CREDITORI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("LIMITE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
    End Sub

    ''' <summary>
    ''' Takes no currency code, so this header never varies.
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
        ' Runs after Aggiungi_riga and doubles the height of the row at m_row_index, leaving room
        ' for the labels below that embed a line break.
        With m_DataGrid.Rows(m_row_index)
            .Height *= 2
        End With
        Scrivi_cella("RIEPILOGO COMPETENZE" & ControlChars.NewLine & "(da Banca)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("A DEBITO", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("A CREDITO", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("RIEPILOGO COMPETENZE" & ControlChars.NewLine & "(da Calcolo)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("A DEBITO", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("A CREDITO", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("SCOSTAM.", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("SCOSTAM. (%)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
    End Sub

    ''' <summary>
    ''' Writes seven cells.
    ''' </summary>
    Private Sub Scrivi_intestazione_capitalizzazioni()
        Aggiungi_riga()
        ' Writes an empty, unaligned cell first, so the dated labels start in the second column.
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("DATA OPERAZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DARE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("AVERE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DESCRIZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
    End Sub

End Class
