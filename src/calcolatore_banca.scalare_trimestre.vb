' Fills a DataGridView with one quarter's running-balance statement shown side by side: the bank's
' rows on the left, the rows computed by this class on the right, and the absolute and percentage
' gap between balances at the far right. The fill routine reads the computed rows and
' postponed-value totals from arrays indexed by year offset and quarter. It converts amounts
' between lire and euro for display and writes cells through the shared cursor
' m_row_index/m_col_index with Aggiungi_riga and Scrivi_cella. It does nothing until m_calcolato
' is set. A save routine exports any grid as tab-separated text, and a shared handler builds cell
' tooltips from each cell's Tag and underlying value.
Partial Public Class calcolatore_banca

    Implements IDisposable

#Region " Variabili private "

#End Region 'Private Variables

#Region " Funzioni "

    ''' <summary>
    ''' Rebuilds the grid from scratch for the quarter l_trimestre, showing amounts in the currency
    ''' l_tipo_valuta. The bank rows come from l_trimestre.lista_scalare and the calculated rows
    ''' come from m_scalare_trimestre. The two lists are walked together by value date, and each
    ''' step emits one grid row. When neither list yields a row and there is no postponed total, the
    ''' 16 columns are replaced by a single "no data" message.
    ''' </summary>
    Public Sub Aggiorna_Griglia_Scalare_Trimestre(ByVal l_DataGrid As DataGridView, ByVal l_tipo_valuta As Byte, ByVal l_trimestre As dati_trimestre)

        ' Any of these guards leaves the grid exactly as it was, without clearing it. The last
        ' guard also skips quarters whose calculated list slot is empty, so both lists used below
        ' are non-null once past it.
        If IsNothing(l_DataGrid) Then Exit Sub
        If Not m_calcolato Then Exit Sub
        If IsNothing(l_trimestre) Then Exit Sub
        ' The arrays are indexed by anno - ANNO_OFFSET and by the 1-based quarto minus one, so
        ' quarter 1 maps to column 0.
        If IsNothing(m_scalare_trimestre(l_trimestre.anno - ANNO_OFFSET, l_trimestre.quarto - 1)) Then Exit Sub

        ' Both values are kept in fields so the cursor helpers and other members of the class work
        ' on the same grid and currency.
        m_DataGrid = l_DataGrid
        m_tipo_valuta = l_tipo_valuta

        ' Pulisci_Griglia runs before the column setup, so columns from a previous call do not
        ' pile up with the 16 added below.
        Pulisci_Griglia(l_DataGrid)

        With l_DataGrid

            .ReadOnly = True 'impedisce di alterare i valori mostrati
            .AllowDrop = True
            .AllowUserToAddRows = False 'impedisce di aggiungere righe
            .AllowUserToDeleteRows = False 'impedisce di cancellare righe
            .AllowUserToOrderColumns = False 'impedisce di modificare l'ordine delle colonne
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False 'impedisce di modificare l'altezza delle righe
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill 'ridimensiona automaticamente la larghezza delle colonne in modo da occupare in ampiezza tutto lo spazio del DataGridView
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText 'abilita funzione di copia negli appunti senza la possibilita di copiare anche le intestazioni
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize 'altezza dell'intestazione delle colonne automatica
            .RowHeadersVisible = False 'le intestazioni delle righe non vengono mostrate
            ' Cells change only through code, which matches the read-only setting above.
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing 'larghezza dell'intestazione delle righe non modificabile
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect 'la selezione delle celle avviene per riga
            .AutoGenerateColumns = False
            .ShowCellErrors = True
            .ShowCellToolTips = variabili_globali.ABILITA_TOOLTIP_INSERIMENTO
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True

        End With 'l_DataGrid

        Dim i As Integer
        ' Column layout: 0 to 5 hold the bank side (date, balance, days, debit numbers, credit
        ' numbers, note), and 6 is a narrow spacer. Columns 7 to 12 repeat the same fields for the
        ' calculated side, 13 is a second spacer, and 14 and 15 hold the deviation and the
        ' deviation in percent.
        Dim n_col As Integer = 16

        With m_DataGrid

            'impostazione delle colonne
            For i = 0 To n_col - 1

                Dim column As New DataGridViewTextBoxColumn
                With column
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill 'impostazione predefinita: coprono tutta la larghezza disponibile
                    .SortMode = DataGridViewColumnSortMode.NotSortable 'impostazione predefinita: non ordinabili
                End With 'column

                ' Columns 6 and 13 are the only indices that reach the final Else branch. That
                ' branch gives them a fixed width of 20 and excludes them from Fill sizing, so
                ' they stay thin separators.
                If i = 0 Or i = 7 Then
                    column.Width = 80
                    column.MinimumWidth = 80
                ElseIf i = 1 Or i = 8 Then
                    column.Width = 80
                    column.MinimumWidth = 80
                ElseIf i = 2 Or i = 9 Then
                    column.Width = 45
                    column.MinimumWidth = 45
                ElseIf i = 3 Or i = 4 Or i = 10 Or i = 11 Then
                    column.Width = 90
                    column.MinimumWidth = 90
                ElseIf i = 5 Or i = 12 Then
                    column.Width = 180
                    column.MinimumWidth = 180
                ElseIf i = 14 Then
                    column.Width = 80
                    column.MinimumWidth = 80
                ElseIf i = 15 Then
                    column.Width = 60
                    column.MinimumWidth = 60
                Else
                    column.Width = 20
                    column.MinimumWidth = 20
                    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                End If

                .Columns.Add(column)

            Next i

            'riga di intestazione
            Aggiungi_riga()

            ' Row height is doubled because each title contains a line break.
            .Rows(m_row_index).Height *= 2

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("CONTO SCALARE" & vbNewLine & "(da Banca)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("CONTO SCALARE" & vbNewLine & "(da Calcolo)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

            Aggiungi_riga()

            .Rows(m_row_index).Height *= 2

            ' The second header row fills all 16 columns in the same order as the data rows,
            ' including blank cells for the two spacers.
            Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Scrivi_cella("SALDI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Scrivi_cella("GIORNI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            ' For lire the headers say the numbers are divided by 1000. Only the header text
            ' changes here; any scaling is done elsewhere.
            If l_tipo_valuta = VALUTA_LIRE Then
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
            If l_tipo_valuta = VALUTA_LIRE Then
                Scrivi_cella("NUMERI DEBITORI / 1000", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                Scrivi_cella("NUMERI CREDITORI / 1000", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Else
                Scrivi_cella("NUMERI DEBITORI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                Scrivi_cella("NUMERI CREDITORI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            End If
            Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("SCOSTAM.", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Scrivi_cella("SCOSTAM. (%)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

        End With 'm_DataGrid

        Dim list_max_sc As List(Of riga_scalare) = m_scalare_trimestre(l_trimestre.anno - ANNO_OFFSET, l_trimestre.quarto - 1)
        ' This assignment to comparatore.data_confronto is replaced by the one two lines below
        ' before anything reads it here.
        comparatore.data_confronto = dati_trimestre.data_inizio_contabile(l_trimestre.anno, l_trimestre.quarto)

        Dim index_a As Integer = 0
        Dim index_b As Integer = 0
        comparatore.data_confronto = dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto)
        ' n_a and n_b are the last valid indices, so an empty list gives -1 and that side never
        ' takes part in the walk.
        Dim n_a As Integer = l_trimestre.lista_scalare.Count - 1
        Dim n_b As Integer = list_max_sc.Count - 1

        Dim inserita_riga As Boolean = False
        ' a_minore_b and a_uguale_b stay True until the bank side and the calculated side,
        ' respectively, have printed their first row. Until then a missing side is left blank.
        ' Afterwards a missing side repeats its last balance, and the deviation columns are
        ' written.
        Dim a_minore_b As Boolean = True
        Dim a_uguale_b As Boolean = True
        Dim saldo_count As Boolean
        Dim saldo_banca_count As Boolean
        ' These hold the last balance seen on each side, already converted to the display
        ' currency. They are carried across iterations so rows where only one side moves can still
        ' be compared.
        Dim saldo_banca As Long = 0
        Dim saldo_competenza As Long = 0
        ' Declared outside the loop because the postponed-value section further down reuses it as
        ' a divisor.
        Dim denominatore As Double

        ' Works like a merge. Each pass takes the bank row if its date is not later than the
        ' calculated row, and the calculated row if its date is not earlier, so equal dates
        ' consume both. Example: bank dates 5 and 10, calculated dates 5 and 8. Pass 1 emits both
        ' rows dated 5, pass 2 emits only calculated 8, and pass 3 emits only bank 10.
        Do

            saldo_count = False
            saldo_banca_count = False

            If index_a <= n_a AndAlso index_b <= n_b Then
                If l_trimestre.lista_scalare(index_a).valuta <= list_max_sc(index_b).valuta Then
                    saldo_count = True
                    saldo_banca = l_trimestre.lista_scalare(index_a).saldi
                    ' Bank amounts are converted only when the display currency differs from the
                    ' quarter's own tipo_valuta, in either direction.
                    If l_tipo_valuta <> l_trimestre.tipo_valuta AndAlso l_tipo_valuta = VALUTA_LIRE Then
                        riga_scalare.Converti_Euro2Lira(saldo_banca)
                    ElseIf l_tipo_valuta <> l_trimestre.tipo_valuta AndAlso l_tipo_valuta = VALUTA_EURO Then
                        riga_scalare.Converti_Lira2Euro(saldo_banca)
                    End If
                End If
                If l_trimestre.lista_scalare(index_a).valuta >= list_max_sc(index_b).valuta Then
                    saldo_banca_count = True
                    saldo_competenza = list_max_sc(index_b).saldi
                    ' Calculated amounts are converted only toward lire and never toward euro, so
                    ' they are treated as stored in euro.
                    If l_tipo_valuta = VALUTA_LIRE Then riga_valori_competenza.Converti_Euro2Lira(saldo_competenza)
                End If
            ElseIf index_a <= n_a Then
                saldo_count = True
                saldo_banca = l_trimestre.lista_scalare(index_a).saldi
                If l_tipo_valuta <> l_trimestre.tipo_valuta AndAlso l_tipo_valuta = VALUTA_LIRE Then
                    riga_scalare.Converti_Euro2Lira(saldo_banca)
                ElseIf l_tipo_valuta <> l_trimestre.tipo_valuta AndAlso l_tipo_valuta = VALUTA_EURO Then
                    riga_scalare.Converti_Lira2Euro(saldo_banca)
                End If
            ElseIf index_b <= n_b Then
                saldo_banca_count = True
                saldo_competenza = list_max_sc(index_b).saldi
                If l_tipo_valuta = VALUTA_LIRE Then riga_valori_competenza.Converti_Euro2Lira(saldo_competenza)
            End If

            ' The loop ends only when both lists are used up, since every pass that finds a row
            ' advances at least one index.
            If Not saldo_count And Not saldo_banca_count Then Exit Do 'condizione di uscita dal loop

            inserita_riga = True

            Aggiungi_riga()

            If saldo_count Then

                a_minore_b = False '=> inserisce il dato anche del secondo ciclo (necessaria la variabile 'a_minore_b' affinche' si possa effettuare il confronto tra saldo della banca e saldo competenza e quindi calcolato la differenza e gli interessi riferiti al periodo solo dando precedenza al saldo della banca rispetto al saldo competenza
                Dim n As riga_scalare
                Dim d As Long
                Dim c As Long

                ' The row is cloned before conversion so that converting for display leaves the
                ' stored row in lista_scalare unchanged. Without conversion the stored row itself
                ' is only read.
                With l_trimestre.lista_scalare(index_a)

                    If l_tipo_valuta <> l_trimestre.tipo_valuta AndAlso l_tipo_valuta = VALUTA_LIRE Then
                        n = .Clone
                        d = .debitori
                        c = .creditori
                        riga_scalare.Converti_Euro2Lira(n)
                        riga_scalare.Converti_Euro2Lira(d)
                        riga_scalare.Converti_Euro2Lira(c)
                    ElseIf l_tipo_valuta <> l_trimestre.tipo_valuta AndAlso l_tipo_valuta = VALUTA_EURO Then
                        n = .Clone
                        d = .debitori
                        c = .creditori
                        riga_scalare.Converti_Lira2Euro(n)
                        riga_scalare.Converti_Lira2Euro(d)
                        riga_scalare.Converti_Lira2Euro(c)
                    Else
                        n = l_trimestre.lista_scalare(index_a)
                        d = .debitori
                        c = .creditori
                    End If

                    Scrivi_cella(n.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(n.saldi, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(n.giorni, tipo_formato.giorni, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(d, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(c, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(n.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    ' This blank cell writes the spacer column, so the bank block occupies columns
                    ' 0 to 6.
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

                End With
                index_a += 1
            Else
                ' When there is no bank row on this date, the earlier bank balance is repeated
                ' under the balance header. It follows a blank date cell, but only after the bank
                ' side has appeared at least once.
                If Not a_minore_b Then
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella(saldo_banca, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If
            End If

            ' Moves the cursor to the calculated block, whatever was written on the left.
            m_col_index = 7

            If saldo_banca_count Then

                a_uguale_b = False

                Dim n As riga_scalare
                Dim d As Long
                Dim c As Long

                With list_max_sc(index_b) 'la banca opera dal 7° gg lavorativo

                    If l_tipo_valuta = VALUTA_EURO Then
                        n = list_max_sc(index_b)
                        d = .debitori
                        c = .creditori
                    Else
                        ' Only the lire branch clones the row, so the euro values in
                        ' m_scalare_trimestre are never converted in place.
                        n = list_max_sc(index_b).Clone

                        d = .debitori
                        c = .creditori

                        riga_scalare.Converti_Euro2Lira(n)
                        riga_scalare.Converti_Euro2Lira(d)
                        riga_scalare.Converti_Euro2Lira(c)

                    End If

                    Scrivi_cella(n.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(n.saldi, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(n.giorni, tipo_formato.giorni, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(d, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(c, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(n.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                End With

                index_b += 1
            Else
                ' The same carry rule applies as on the bank side: the last calculated balance is
                ' shown under a blank date cell.
                If Not a_uguale_b Then
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella(saldo_competenza, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If
            End If

            ' Example: bank balance 1000 and calculated balance 1050 give a deviation of 50 and a
            ' ratio of 50 / (1000 + EPSILON_DIVISION_ZERO). The ratio is shown as a rate when it
            ' is at most 1 and as ">100" when it is above 1. Exactly 0 shows as "0". When the bank
            ' balance is 0, the divisor is only the constant.
            If Not a_minore_b And Not a_uguale_b Then 'questa condizione serve per inserire gli scostamenti se la riga e' completata con dati validi provenienti sia dalla banca sia dal mio conto

                'calcolo dello scostamento degli interessi (dato assoluto e percentuale)

                m_col_index = 14

                Dim scostamento As Double = saldo_competenza - saldo_banca
                denominatore = saldo_banca
                Scrivi_cella(scostamento, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                scostamento = Math.Abs(scostamento) / (Math.Abs(denominatore) + EPSILON_DIVISION_ZERO)
                If scostamento = 0 Then
                    Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ElseIf scostamento <= 1 Then
                    Scrivi_cella(scostamento, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                End If

            End If

        Loop ' il DO-loop uscira' dopo aver ciclato e completato tutti i movimenti (il valore minimo delle date delle due colonne

        ' Both flags default to False. Each is set only when its side has a nonzero
        ' postponed-value total for the quarter.
        Dim computa_periodi_postergati_Banca As Boolean
        Dim computa_periodi_postergazione_competenza As Boolean

        If n_a = l_trimestre.lista_scalare.Count - 1 And Not l_trimestre.postergati_scalare = 0 Then

            computa_periodi_postergati_Banca = True

        End If

        If n_b = list_max_sc.Count - 1 And Not m_postergati_trimestre(l_trimestre.anno - ANNO_OFFSET, l_trimestre.quarto - 1) = 0 Then

            computa_periodi_postergazione_competenza = True

        End If

        Dim cmp_valintermedi_postergati As Double = 0
        Dim valintermedi_postergati As Long

        ' Writes two rows, the first left blank. The second, doubled in height, holds the bank
        ' postponed total in columns 0 to 1 and the calculated one in columns 7 to 8.
        If computa_periodi_postergati_Banca Or computa_periodi_postergazione_competenza Then

            inserita_riga = True

            Aggiungi_riga() '=> lascia una riga in bianco
            Aggiungi_riga() '=> lascia una riga in bianco

            m_DataGrid.Rows(m_row_index).Height *= 2

            If computa_periodi_postergati_Banca Then

                Scrivi_cella("VALUTA POSTERGATA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                valintermedi_postergati = l_trimestre.postergati_scalare
                If l_tipo_valuta <> l_trimestre.tipo_valuta AndAlso l_tipo_valuta = VALUTA_LIRE Then
                    riga_scalare.Converti_Euro2Lira(valintermedi_postergati)
                ElseIf l_tipo_valuta <> l_trimestre.tipo_valuta AndAlso l_tipo_valuta = VALUTA_EURO Then
                    riga_scalare.Converti_Lira2Euro(valintermedi_postergati)
                End If
                Scrivi_cella(valintermedi_postergati, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                ' cmp_valintermedi_postergati ends up as the calculated total minus the bank
                ' total, the same sign convention as the per-row deviation.
                cmp_valintermedi_postergati -= valintermedi_postergati
                ' The bank total becomes the divisor for the percentage. When only the calculated
                ' side has a total, the divisor keeps its last loop value, but no percentage is
                ' written in that case.
                denominatore = valintermedi_postergati

            End If

            If computa_periodi_postergazione_competenza Then

                m_col_index = 7

                Scrivi_cella("VALUTA POSTERGATA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                valintermedi_postergati = m_postergati_trimestre(l_trimestre.anno - ANNO_OFFSET, l_trimestre.quarto - 1)
                ' As in the loop, the calculated total is converted only when showing lire.
                If l_tipo_valuta = VALUTA_LIRE Then riga_valori_competenza.Converti_Euro2Lira(valintermedi_postergati)
                Scrivi_cella(valintermedi_postergati, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                cmp_valintermedi_postergati += valintermedi_postergati

            End If

            ' A deviation is written only when both sides have a postponed total. It uses the same
            ' formula and the same "0", rate and ">100" rules as the per-row deviation.
            If computa_periodi_postergati_Banca And computa_periodi_postergazione_competenza Then

                m_col_index = 14

                Scrivi_cella(cmp_valintermedi_postergati, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                cmp_valintermedi_postergati = Math.Abs(cmp_valintermedi_postergati) / (Math.Abs(denominatore) + EPSILON_DIVISION_ZERO)
                If cmp_valintermedi_postergati = 0 Then
                    Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ElseIf cmp_valintermedi_postergati <= 1 Then
                    Scrivi_cella(cmp_valintermedi_postergati, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                End If

            End If

        End If

        ' No data row and no postponed row was produced, so the 16-column layout is torn down and
        ' replaced by five Fill columns showing only a message.
        If Not inserita_riga Then

            With m_DataGrid

                Dim c_index As Integer

                ' Columns are removed from the last index down, so RemoveAt never shifts a column
                ' that has not been visited yet.
                For c_index = .Columns.Count - 1 To 0 Step -1
                    .Columns(c_index).Dispose()
                    .Columns.RemoveAt(c_index)
                Next c_index

                For c_index = 1 To 5

                    Dim column As New DataGridViewTextBoxColumn
                    With column
                        .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                    End With
                    m_DataGrid.Columns.Add(column)

                Next c_index

                ' The row and column cursors are reset before rebuilding, since the old positions
                ' refer to the removed layout.
                m_row_index = -1
                m_col_index = 0
                Aggiungi_riga()
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet) 'scrive cella vuota ma provvede alla modifica delle proprieta' come il tipo di dato
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet) 'scrive cella vuota ma provvede alla modifica delle proprieta' come il tipo di dato
                ' The message goes in the third of the five columns, the centre one, on the second
                ' row.
                Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

            End With

        End If


    End Sub 'Aggiorna_Griglia_Scalare_Trimestre


    ''' <summary>
    ''' Asks the user for a target file and writes the grid as tab-separated text: one line of
    ''' column header texts, then one line per row of formatted cell values. Returns True when the
    ''' user cancels or the write succeeds, and False if any exception occurs after the dialog
    ''' opens.
    ''' </summary>
    Public Function Salva_Griglia(ByVal dialog As SaveFileDialog, ByVal l_DataGrid As DataGridView) As Boolean

        Dim objStreamWriterFile As System.IO.StreamWriter = Nothing

        'Definisce le intestazioni del file grazie al SaveFileDialog
        dialog.Filter = "File di testo (*.txt)|*.txt|Tutti i file (*.*)|*.*"
        ' Index 1 selects the first filter pair, the .txt filter, because FilterIndex is 1-based.
        dialog.FilterIndex = 1
        dialog.RestoreDirectory = True
        dialog.FileName = "" 'pulisce la clausola di nome del file precedentemente utilizzato

        Try
            'Predispone la scrittura in caso positivo del DialogResult (quindi riceve conferma in merito al nome del file scelto), altrimenti termina qui la procedura
            If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' False means overwrite: an existing file is replaced rather than appended to.
                objStreamWriterFile = My.Computer.FileSystem.OpenTextFileWriter(dialog.FileName, False)
            Else
                Return True
            End If

            'Scrive la riga di intestazione con i nomi delle colonne
            Dim riga As String = ""
            For Each col As DataGridViewColumn In l_DataGrid.Columns
                ' A header cell with no value contributes an empty field. Each field is followed
                ' by a tab, so the line ends with a trailing tab.
                riga += If(col.HeaderCell.Value, "").ToString & vbTab
            Next col
            ' Line breaks are replaced with spaces so that a multi-line header or cell does not
            ' split one grid row across several lines of the file.
            riga = riga.Replace(vbNewLine, " ")
            objStreamWriterFile.WriteLine(riga)

            'Scrive le righe dei valori della griglia
            For Each rw As DataGridViewRow In l_DataGrid.Rows

                riga = ""
                For Each cl As DataGridViewCell In rw.Cells
                    ' FormattedValue is used so each field matches what the grid displays.
                    riga += cl.FormattedValue.ToString & vbTab 'a causa del checkbox che e' perennemente scarniciato mediante "Commit", utlizzo "FormattedValue" al posto di "Value"
                Next cl
                riga = riga.Replace(vbNewLine, " ")
                ' A row whose cells are all empty trims down to an empty string and is skipped.
                If Not String.IsNullOrEmpty(riga.Trim(vbTab)) Then objStreamWriterFile.WriteLine(riga) 'per evitare di salvare righe vuote (necessaria nella vecchia versione perche' veniva creata una coda con 15 o piu' righe vuote. Tale condizione puo' essere soddisfatta anche nella nuova release se la griglia non ha nessun dato inserito

            Next rw

        Catch ex As Exception
            ' The writer is closed on failure when it was opened, so the file handle is not left
            ' open.
            If Not IsNothing(objStreamWriterFile) Then objStreamWriterFile.Close()
            Return False
        End Try

        ' Reached only after a successful write, so the writer is always non-null here.
        objStreamWriterFile.Close()
        Return True

    End Function 'Salva_Griglia

    ''' <summary>
    ''' Builds the tooltip text for the cell under the mouse in l_DataGrid. The tooltip shows the
    ''' formatted value, the underlying value, and, for cells tagged 4, 5, 6 or 7, an extra line
    ''' with the value reinterpreted for the currency l_tipo_valuta. It is Shared, so it uses no
    ''' instance state.
    ''' </summary>
    Shared Sub DataGrid_CellMouseEnter(ByVal l_DataGrid As DataGridView, ByVal l_tipo_valuta As Byte, ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        'utilizzata per gli hand-tools

        If IsNothing(e) = True Then Exit Sub
        ' Negative indices are rejected, such as the header cells of a DataGridView, and so is any
        ' row index past the last row.
        If e.ColumnIndex < 0 Or e.RowIndex < 0 Or e.RowIndex > l_DataGrid.Rows.Count - 1 Then Exit Sub

        With l_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex)

            Dim tooltip_col As String = "Valore formattato e mostrato: "
            If l_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue.ToString = "" Then tooltip_col &= "stringa vuota" Else tooltip_col &= .FormattedValue.ToString

            ' The Tag selects the extra line. A cell with no Tag converts to 0 and matches no
            ' case, so only the formatted and underlying values are shown.
            Select Case CInt(.Tag)
                Case 6 'competenza 
                    tooltip_col &= vbCr & "Valore reale considerato: "
                    If IsNothing(.Value) = True Then
                        tooltip_col &= "nothing"
                    Else
                        ' For lire the raw value is shown as is. Otherwise it is divided by
                        ' 1,000,000 before display. Example: a stored 2500000 shows as 2.5.
                        If l_tipo_valuta = VALUTA_LIRE Then
                            tooltip_col &= CDbl(.Value).ToString
                        Else
                            Dim valore As Double = CDbl(.Value)
                            valore /= 1000000.0
                            tooltip_col &= valore.ToString
                        End If
                    End If
                Case 4, 5
                    tooltip_col &= vbCr & "Valuta reale considerata: "
                    If IsNothing(.Value) = True Then
                        tooltip_col &= "nothing"
                    Else
                        If l_tipo_valuta = VALUTA_LIRE Then
                            ' Cases 4 and 5 convert with CLng for lire, while case 6 uses CDbl, so
                            ' in lire only case 6 can show decimals.
                            tooltip_col &= CLng(.Value).ToString
                        Else
                            Dim valore As Double = CDbl(.Value)
                            valore /= 1000000.0
                            tooltip_col &= valore.ToString
                        End If
                    End If

                Case 7
                    tooltip_col &= vbCr & "Valuta reale considerata: "
                    If IsNothing(.Value) = True Then
                        tooltip_col &= "nothing"
                    ElseIf CLng(.Value) = Long.MaxValue Then
                        tooltip_col &= "limite massimo consentito"
                    Else
                        If l_tipo_valuta = VALUTA_LIRE Then
                            tooltip_col &= CLng(.Value).ToString
                        Else
                            Dim valore As Double = CDbl(.Value)
                            valore /= 1000000.0
                            tooltip_col &= valore.ToString
                        End If
                    End If
            End Select

            tooltip_col &= vbCr & "Valore sottostante elaborato: "

            ' The Nothing test comes first because calling ToString on a missing value would
            ' throw.
            If IsNothing(.Value) = True Then
                tooltip_col &= "nothing"
            ElseIf .Value.ToString = "" Then
                tooltip_col &= "stringa vuota"
            Else
                tooltip_col &= .Value.ToString
            End If

            ' ToolTipText is replaced on every mouse enter, so each cell shows text built from its
            ' current value.
            .ToolTipText = tooltip_col

        End With

    End Sub 'DataGrid_CellMouseEnter

#End Region

End Class
