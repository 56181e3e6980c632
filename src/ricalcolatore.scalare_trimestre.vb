' Fills a Windows Forms DataGridView with a side-by-side comparison, for one quarter, of the
' running-balance statement from the bank and the recalculated one. After its guard checks, the
' method configures the grid, builds sixteen fixed columns and two header rows, and then walks
' both lists in value-date order in a single merge loop. That loop writes one row per date and,
' once both sides have a balance, adds their difference and its ratio. Postponed amounts follow in
' their own row; if nothing was written, the grid is rebuilt with five columns and a "no data"
' message. Cells are placed through the shared m_DataGrid, m_row_index and m_col_index state, and
' the code sets m_col_index to 7 or 14 to jump to the right-hand block or the difference columns.
Imports CGService

Partial Public Class ricalcolatore
    Implements IDisposable

    'variabili private

    'griglia e indici per la scrittura

    '******************************************************************************
    'dati a disposizione 
    '******************************************************************************
    '
    ' i saldi e i numeri sono dati ricalcolati e sono in EURO qualsiasi sia la valuta di conversione selezionata
    ' i postergati sono riportati in EURO qualsiasi sia la valuta di conversione selezionata perche' sono da distribuire
    '  sugli anni successivi
    Public Sub Aggiorna_Griglia_Scalare_Trimestre(ByVal l_DataGrid As Windows.Forms.DataGridView, ByVal l_tipo_valuta As Byte, ByVal l_trimestre As dati_trimestre)
        Dim i_num_colonne As Integer
        ' level holds the bank-side amount used as the denominator of the percentage, both in the
        ' merge loop and in the postponed row.
        Dim level As Double
        ' rate is reused: it holds the ratio of the difference to the bank balance, and in the
        ' postponed section it first accumulates the difference itself.
        Dim rate As Double

        ' A missing grid skips everything and falls through to the final Else.
        If Not IsNothing(l_DataGrid) Then
            ' Nothing is drawn until the recalculation has run, because the right-hand column
            ' reads m_scalare_trimestre and m_postergati_trimestre, which depend on it.
            If Not (m_calcolato) Then
                Exit Sub
            End If
            If IsNothing(l_trimestre) Then
                Exit Sub
            End If
            ' The recalculated rows are indexed by year minus ANNO_OFFSET and by a zero-based
            ' quarter, so quarter 1 maps to slot 0; a missing slot leaves the grid untouched, not
            ' even cleared.
            If IsNothing(m_scalare_trimestre(l_trimestre.anno - ANNO_OFFSET, l_trimestre.quarto - 1)) Then
                Exit Sub
            End If

            ' These fields are the shared target and currency read by the cell-writing helpers, so
            ' they must be set before any row or cell is added.
            m_DataGrid = l_DataGrid
            m_tipo_valuta = l_tipo_valuta

            'pulisco il datagrid
            Pulisci_Griglia(l_DataGrid)

            'setto il datagrid
            With l_DataGrid
                ' The grid is display only: edits are allowed only from code and users cannot add,
                ' delete or reorder rows or columns.
                .ReadOnly = True
                .AllowDrop = True
                .AllowUserToAddRows = False : .AllowUserToDeleteRows = False : .AllowUserToOrderColumns = False
                .AllowUserToResizeColumns = True : .AllowUserToResizeRows = False
                ' Fill mode lets the data columns share the width; the spacer columns below opt
                ' out of it.
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
                .RowHeadersVisible = False
                .EditMode = DataGridViewEditMode.EditProgrammatically
                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                ' Columns are built by hand so their count and order match the fixed layout that
                ' the cell writes depend on.
                .AutoGenerateColumns = False
                .ShowCellErrors = True
                .ShowCellToolTips = variabili_globali.ABILITA_TOOLTIP_INSERIMENTO

                .DefaultCellStyle.WrapMode = DataGridViewTriState.True

            End With 'fine setto il datagrid


            '******************************************************************************
            ' setto lo scadenzario comprendendo i postergati
            '******************************************************************************

            'scrivo la testata di scadenzario con la data di chiusura contabile come ultima data dello scadenzario
            'e i postergati a fine tabella 
            i_num_colonne = 16 ' stabilisco il numero di colonne
            ' Layout: columns 0-5 are the bank side (date, balance, days, debit numbers, credit
            ' numbers, note), 6 is a spacer, 7-12 repeat the same fields for the recalculated
            ' side, 13 is a spacer, 14 is the difference and 15 is the difference as a ratio.
            For i As Integer = 0 To i_num_colonne - 1 ' scrivo le colonne 
                Dim column As New DataGridViewTextBoxColumn
                With column
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    ' Each pair of conditions gives the matching column on both sides the same
                    ' width, so the two blocks line up.
                    If i = 0 Or i = 7 Then
                        .Width = 80
                        .MinimumWidth = 80
                    ElseIf i = 1 Or i = 8 Then
                        .Width = 80
                        .MinimumWidth = 80
                    ElseIf i = 2 Or i = 9 Then
                        .Width = 45
                        .MinimumWidth = 45
                    ElseIf i = 3 Or i = 4 Or i = 10 Or i = 11 Then
                        .Width = 90
                        .MinimumWidth = 90
                    ElseIf i = 5 Or i = 12 Then
                        .Width = 180
                        .MinimumWidth = 180
                    ElseIf i = 14 Then
                        .Width = 80
                        .MinimumWidth = 80
                    ElseIf i = 15 Then
                        .Width = 60
                        .MinimumWidth = 60
                    Else
                        ' Only indexes 6 and 13 fall into this branch: narrow fixed-width
                        ' separators that do not take part in Fill sizing.
                        .Width = 20
                        .MinimumWidth = 20
                        .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                    End If
                End With
                m_DataGrid.Columns.Add(column)
            Next



            ' The first header row is double height because its titles contain a line break.
            Aggiungi_riga()
            m_DataGrid.Rows(m_row_index).Height *= 2


            ' The titles sit in the fourth cell of each block (index 3 and index 11), so the first
            ' three blanks and the later run of blanks position them.
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("CONTO SCALARE" & vbCrLf & "(da Banca)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("CONTO SCALARE" & vbCrLf & "(da Ricalcolo)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

            ' The second header row labels every one of the sixteen columns, including blanks for
            ' the two spacers.
            Aggiungi_riga()
            m_DataGrid.Rows(m_row_index).Height *= 2
            Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Scrivi_cella("SALDI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Scrivi_cella("GIORNI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            'in lire i numeri sono riportati divisi per 1000
            If l_tipo_valuta = VALUTA_LIRE Then ' 0 significa lire
                Scrivi_cella("NUMERI DEBITORI / 1000", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                Scrivi_cella("NUMERI CREDITORI / 1000", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Else
                Scrivi_cella("NUMERI DEBITORI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                Scrivi_cella("NUMERI CREDITORI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            End If
            Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Scrivi_cella("SALDI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Scrivi_cella("GIORNI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            'in lire i numeri sono riportati divisi per 1000
            If l_tipo_valuta = VALUTA_LIRE Then ' 0 significa lire
                Scrivi_cella("NUMERI DEBITORI / 1000", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                Scrivi_cella("NUMERI CREDITORI / 1000", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Else
                Scrivi_cella("NUMERI DEBITORI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                Scrivi_cella("NUMERI CREDITORI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            End If
            Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            ' The last two headings label columns 14 and 15, which are written only when both
            ' sides already have a balance.
            Scrivi_cella("SCOSTAM.", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Scrivi_cella("SCOSTAM. (%)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

            '******************************************************************************
            ' scrivo lo scadenzario comprendendo i postergati
            '******************************************************************************
            '
            ' propongo l'aggiornamento delle colonne : devo distinguere se ho i dati ad una o a due colonne
            Dim elenco_riga_scalare As List(Of riga_scalare) = m_scalare_trimestre(l_trimestre.anno - ANNO_OFFSET, l_trimestre.quarto - 1)

            'imposto la data di confronto ad inizio trimestre
            comparatore.data_confronto = dati_trimestre.data_inizio_contabile(l_trimestre.anno, l_trimestre.quarto)
            'imposto a 0 l'indice sugli scaglioni
            Dim indice_scaglioni_banca As Integer = 0
            Dim indice_scaglioni_ricalcolati As Integer = 0

            'la data di confronto finale e' la fine del trimestre solare
            comparatore.data_confronto = dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto)
            ' The last valid index of each list bounds the merge; an empty list gives -1, so that
            ' side never has elements.
            Dim indice_ultima_nota_banca As Integer = l_trimestre.lista_scalare.Count - 1
            Dim indice_ultima_nota_ricalcolato As Integer = elenco_riga_scalare.Count - 1
            ' trovato records whether any data or postponed row was written; if it stays False,
            ' the grid is replaced by the empty-data layout at the end.
            Dim trovato As Boolean = False
            ' es_banca and es_ricalcolati stay True until their side writes its first row; before
            ' that, a missing entry leaves that side blank instead of repeating a balance.
            Dim es_banca As Boolean = True
            Dim es_ricalcolati As Boolean = True
            ' The livello variables carry the latest balance of each side, in the display
            ' currency, so dates present on only one side can still show the other side's running
            ' balance and a difference.
            Dim livello_banca As Int64 = 0
            Dim livello_ricalcolato As Int64 = 0

            ' Each pass consumes the next entry by value date from one or both lists, like a merge
            ' of two sorted lists, and the loop stops when both are exhausted.
            Do
                'compongo le variabili finestra
                Dim ha_elementi_banca = False
                Dim ha_elementi_ricalcolati = False
                ' While both lists still have entries, the earlier date wins; equal dates take
                ' both entries and produce a single combined row.
                If indice_scaglioni_banca <= indice_ultima_nota_banca And indice_scaglioni_ricalcolati <= indice_ultima_nota_ricalcolato Then ' procedo se ho qualcosa  
                    ' Example: bank entry on the 5th and recalculated entry on the 10th gives a
                    ' bank-only row; the recalculated entry waits for a later pass. With both on
                    ' the 10th, both conditions hold.
                    If (l_trimestre.lista_scalare(indice_scaglioni_banca).valuta <= elenco_riga_scalare(indice_scaglioni_ricalcolati).valuta) Then
                        ha_elementi_banca = True
                        livello_banca = l_trimestre.lista_scalare(indice_scaglioni_banca).saldi
                        ' Bank data carry their own currency, so they are converted only when it
                        ' differs from the one requested for display.
                        If l_tipo_valuta <> l_trimestre.tipo_valuta Then
                            If l_tipo_valuta = VALUTA_LIRE Then ' 0 significa lire
                                riga_scalare.Converti_Euro2Lira(livello_banca)
                            ElseIf l_tipo_valuta = VALUTA_EURO Then
                                riga_scalare.Converti_Lira2Euro(livello_banca)
                            End If
                        End If
                    End If
                    If (l_trimestre.lista_scalare(indice_scaglioni_banca).valuta >= elenco_riga_scalare(indice_scaglioni_ricalcolati).valuta) Then
                        ha_elementi_ricalcolati = True
                        livello_ricalcolato = elenco_riga_scalare(indice_scaglioni_ricalcolati).saldi
                        ' Recalculated amounts are always in euro, so they need converting only
                        ' when lire is chosen.
                        If l_tipo_valuta = VALUTA_LIRE Then ' 0 significa lire
                            riga_valori_competenza.Converti_Euro2Lira(livello_ricalcolato)
                        End If
                    End If
                Else
                    ' Once one list is exhausted, the remaining entries of the other are taken one
                    ' per row.
                    If indice_scaglioni_banca <= indice_ultima_nota_banca Then
                        ha_elementi_banca = True
                        livello_banca = l_trimestre.lista_scalare(indice_scaglioni_banca).saldi
                        If l_tipo_valuta <> l_trimestre.tipo_valuta Then
                            If l_tipo_valuta = VALUTA_LIRE Then ' 0 significa lire
                                riga_scalare.Converti_Euro2Lira(livello_banca)
                            ElseIf l_tipo_valuta = VALUTA_EURO Then
                                riga_scalare.Converti_Lira2Euro(livello_banca)
                            End If
                        End If
                    Else
                        If indice_scaglioni_ricalcolati <= indice_ultima_nota_ricalcolato Then
                            ha_elementi_ricalcolati = True
                            livello_ricalcolato = elenco_riga_scalare(indice_scaglioni_ricalcolati).saldi
                            If l_tipo_valuta = VALUTA_LIRE Then ' 0 significa lire
                                riga_valori_competenza.Converti_Euro2Lira(livello_ricalcolato)
                            End If
                        End If
                    End If
                End If

                ' Neither side produced an entry, meaning both indexes have passed their last
                ' element.
                If Not (ha_elementi_banca Or ha_elementi_ricalcolati) Then ' non c'e' piu' niente da fare
                    Exit Do
                End If
                trovato = True
                Aggiungi_riga()
                'vuol dire che devo scrivere qualcosa 
                If ha_elementi_banca Then 'devo scrivere in colonna sinistra
                    ' From here on the bank side counts as started, so rows without a bank entry
                    ' repeat its carried balance.
                    es_banca = False
                    Dim riga_scalare_attuale As riga_scalare
                    Dim debitivo_att As Int64
                    Dim creditivo_att As Int64
                    ' When conversion is needed, a clone is converted so the row stored in
                    ' l_trimestre.lista_scalare keeps its original currency; debit and credit
                    ' numbers are read from the clone first and converted separately.
                    If l_tipo_valuta <> l_trimestre.tipo_valuta AndAlso l_tipo_valuta = VALUTA_LIRE Then ' 0 significa lire
                        riga_scalare_attuale = l_trimestre.lista_scalare(indice_scaglioni_banca).Clone
                        debitivo_att = riga_scalare_attuale.debitori
                        creditivo_att = riga_scalare_attuale.creditori
                        riga_scalare.Converti_Euro2Lira(riga_scalare_attuale)
                        riga_scalare.Converti_Euro2Lira(debitivo_att)
                        riga_scalare.Converti_Euro2Lira(creditivo_att)
                    ElseIf l_tipo_valuta <> l_trimestre.tipo_valuta AndAlso l_tipo_valuta = VALUTA_EURO Then
                        riga_scalare_attuale = l_trimestre.lista_scalare(indice_scaglioni_banca).Clone
                        debitivo_att = riga_scalare_attuale.debitori
                        creditivo_att = riga_scalare_attuale.creditori
                        riga_scalare.Converti_Lira2Euro(riga_scalare_attuale)
                        riga_scalare.Converti_Lira2Euro(debitivo_att)
                        riga_scalare.Converti_Lira2Euro(creditivo_att)
                    Else
                        ' Without conversion the stored row is used directly and is not modified.
                        riga_scalare_attuale = l_trimestre.lista_scalare(indice_scaglioni_banca)
                        debitivo_att = riga_scalare_attuale.debitori
                        creditivo_att = riga_scalare_attuale.creditori
                    End If
                    Scrivi_cella(riga_scalare_attuale.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(riga_scalare_attuale.saldi, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(riga_scalare_attuale.giorni, tipo_formato.giorni, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(debitivo_att, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(creditivo_att, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(riga_scalare_attuale.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    ' Column 6 is left empty as the spacer between the two blocks.
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet) ' cella vuota serve per visualizzazione dati riclassificati

                    ' Advancing the index only after writing makes the next pass compare the
                    ' following bank date.
                    indice_scaglioni_banca = indice_scaglioni_banca + 1
                Else
                    ' On a date present only on the recalculated side, the bank block shows a
                    ' blank date and the last bank balance, once the bank side has started.
                    If Not es_banca Then
                        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet) ' cella vuota serve per visualizzazione dati riclassificati
                        Scrivi_cella(livello_banca, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    End If
                End If
                Dim diff_scostam As Double

                'distinguo il caso dalla presenza sulle due colonne
                m_col_index = 7


                ' m_col_index was set to 7 above, so the recalculated block always starts at its
                ' own column whatever the bank block wrote.
                If ha_elementi_ricalcolati Then 'devo scrivere nella colonna di destra
                    es_ricalcolati = False
                    Dim riga_scalare_attuale As riga_scalare
                    Dim debitivo_att As Int64
                    Dim creditivo_att As Int64
                    ' Euro needs no conversion because recalculated data are already in euro; any
                    ' other currency clones the row and converts it to lire, leaving the stored
                    ' list unchanged.
                    If l_tipo_valuta = VALUTA_EURO Then
                        riga_scalare_attuale = elenco_riga_scalare(indice_scaglioni_ricalcolati)
                        debitivo_att = riga_scalare_attuale.debitori
                        creditivo_att = riga_scalare_attuale.creditori
                    Else
                        riga_scalare_attuale = elenco_riga_scalare(indice_scaglioni_ricalcolati).Clone
                        debitivo_att = riga_scalare_attuale.debitori
                        creditivo_att = riga_scalare_attuale.creditori
                        riga_scalare.Converti_Euro2Lira(riga_scalare_attuale)
                        riga_scalare.Converti_Euro2Lira(debitivo_att)
                        riga_scalare.Converti_Euro2Lira(creditivo_att)
                    End If
                    Scrivi_cella(riga_scalare_attuale.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(riga_scalare_attuale.saldi, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(riga_scalare_attuale.giorni, tipo_formato.giorni, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(debitivo_att, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(creditivo_att, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(riga_scalare_attuale.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                    ' Advancing here, independently of the bank index, is what lets equal dates
                    ' consume both lists in one pass.
                    indice_scaglioni_ricalcolati = indice_scaglioni_ricalcolati + 1
                Else
                    ' Same carry-over as on the bank side: a date present only at the bank repeats
                    ' the last recalculated balance at columns 7 and 8.
                    If Not es_ricalcolati Then
                        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet) ' cella vuota serve per visualizzazione dati riclassificati
                        Scrivi_cella(livello_ricalcolato, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    End If
                End If
                ' The difference columns are written only once both sides have written at least
                ' one row, so both carried balances are meaningful.
                If Not (es_banca Or es_ricalcolati) Then ' devo scrivere lo scadenzario incrociato
                    m_col_index = 14

                    ' The difference is recalculated minus bank; for example, bank 1000 and
                    ' recalculated 1050 give 50.
                    diff_scostam = livello_ricalcolato - livello_banca
                    level = livello_banca

                    Scrivi_cella(diff_scostam, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    ' The ratio is measured against the bank balance; 50 over 1000 gives 0.05.
                    ' With a zero bank balance the denominator is EPSILON_DIVISION_ZERO alone.
                    rate = Math.Abs(diff_scostam) / (Math.Abs(level) + EPSILON_DIVISION_ZERO)

                    ' An exact match is written as the text "0", ratios up to 1 use the rate
                    ' format, and anything larger is capped at the text ">100".
                    If rate = 0.0 Then
                        Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Else
                        If rate <= 1.0 Then
                            Scrivi_cella(rate, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
                        Else
                            Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                        End If
                    End If
                End If
            Loop

            ' Each postponed amount is shown only when it is non-zero; the recalculated one comes
            ' from m_postergati_trimestre for the same year and quarter slot.
            Dim visualizza_postergati_scalare As Boolean = (indice_ultima_nota_banca = l_trimestre.lista_scalare.Count - 1) And (l_trimestre.postergati_scalare <> 0)
            Dim visualizza_postergati_competenza As Boolean = (indice_ultima_nota_ricalcolato = elenco_riga_scalare.Count - 1) And (m_postergati_trimestre(l_trimestre.anno - ANNO_OFFSET, l_trimestre.quarto - 1) <> 0)

            ' ora aggiungo i postergati 
            rate = 0.0
            ' Two rows are added: the first stays empty as a separator, and the second, double
            ' height, carries the postponed amounts.
            If visualizza_postergati_scalare Or visualizza_postergati_competenza Then
                trovato = True
                Aggiungi_riga()
                Aggiungi_riga()
                m_DataGrid.Rows(m_row_index).Height *= 2
                Dim postergati_valuta As Int64
                If visualizza_postergati_scalare Then
                    Scrivi_cella("VALUTA POSTERGATA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                    postergati_valuta = l_trimestre.postergati_scalare
                    ' The bank's postponed amount follows the same currency rule as its balances:
                    ' converted only when its currency differs from the one requested.
                    If l_tipo_valuta <> l_trimestre.tipo_valuta Then
                        If l_tipo_valuta = VALUTA_LIRE Then ' 0 significa lire
                            riga_scalare.Converti_Euro2Lira(postergati_valuta)
                        ElseIf l_tipo_valuta = VALUTA_EURO Then
                            riga_scalare.Converti_Lira2Euro(postergati_valuta)
                        End If
                    End If
                    Scrivi_cella(postergati_valuta, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    ' rate starts as the negated bank amount so that adding the recalculated
                    ' amount gives recalculated minus bank, matching the loop's difference.
                    rate = -postergati_valuta
                    level = postergati_valuta
                End If
                If visualizza_postergati_competenza Then
                    ' The recalculated postponed amount goes to columns 7 and 8, aligned with the
                    ' right-hand block.
                    m_col_index = 7
                    Scrivi_cella("VALUTA POSTERGATA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                    postergati_valuta = m_postergati_trimestre(l_trimestre.anno - ANNO_OFFSET, l_trimestre.quarto - 1)
                    ' Like the other recalculated amounts, it is in euro and is converted only for
                    ' lire.
                    If l_tipo_valuta = VALUTA_LIRE Then ' 0 significa lire
                        riga_valori_competenza.Converti_Euro2Lira(postergati_valuta)
                    End If
                    Scrivi_cella(postergati_valuta, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    ' Example: bank 200 and recalculated 260 give rate -200 + 260 = 60.
                    rate = rate + postergati_valuta
                End If
                ' The difference and its ratio need both amounts; with only one shown, columns 14
                ' and 15 stay empty.
                If visualizza_postergati_scalare And visualizza_postergati_competenza Then
                    m_col_index = 14
                    Scrivi_cella(rate, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    ' Continuing the example, 60 over 200 gives 0.3, which is written with the
                    ' rate format; level was set to the bank amount above.
                    rate = Math.Abs(rate) / (Math.Abs(level) + EPSILON_DIVISION_ZERO)
                    If rate = 0.0 Then
                        Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Else
                        If rate <= 1.0 Then
                            Scrivi_cella(rate, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
                        Else
                            Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                        End If
                    End If
                End If
            End If

            ' No data row and no postponed row were written, so the sixteen-column layout is
            ' replaced by a message.
            If Not trovato Then
                ' elimino le colonne rimanenti
                For i As Integer = m_DataGrid.Columns.Count - 1 To 0 Step -1
                    ' Each column is disposed before it is removed from the collection.
                    m_DataGrid.Columns(i).Dispose()
                    m_DataGrid.Columns.RemoveAt(i)
                Next
                ' Five plain Fill columns are enough to centre the message in the middle one.
                For i As Integer = 1 To 5
                    Dim column As New DataGridViewTextBoxColumn
                    With column
                        .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                    End With
                    m_DataGrid.Columns.Add(column)
                Next

                ' The cursor is reset so that the rows added next are counted from the start and
                ' cells start at the first column.
                m_row_index = -1
                m_col_index = 0
                Aggiungi_riga()
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet) ' scrivo la cella vuota che serve a fare da correlazione con lo scadenzario dei numeri a cui puo' essere associata
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet) ' cella vuota serve per visualizzazione dati riclassificati
                ' The message lands in the third of the five columns, after the two blank cells
                ' written above.
                Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            End If


        Else ' la griglia e' nothing
            ' Without a grid there is nothing to draw and no field is changed.
            Exit Sub
        End If
    End Sub
End Class
