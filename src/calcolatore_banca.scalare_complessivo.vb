' Fills a DataGridView with a side-by-side comparison of two value-date ledgers: the bank's lines
' in m_conto.lista_scalare on the left and the computed lines in m_scalare_complessivo on the
' right, with the balance gap and its relative size in the last two columns. The single method
' builds 16 columns and two header rows, then picks the slice of each list that falls between a
' start quarter and an end quarter. It walks both slices together in date order, writing cells
' through Aggiungi_riga and Scrivi_cella and setting m_col_index to move into the right block.
' Postponed-value totals are appended after the merge, and when no data row at all was written the
' columns are rebuilt around a single message row. The results must already be computed, with
' m_calcolato set, before the call, or nothing happens.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization.Formatters.Binary

Imports System.Drawing.Printing
Imports System.Windows.Forms

Partial Public Class calcolatore_banca
    Implements IDisposable

#Region "Membri della classe calcolatore_banca"

#End Region

#Region "Attributi della classe calcolatore_banca"


#Region "Scalare complessivo"

    ''' <summary>
    ''' ANNO/QUARTO select the first quarter shown and ANNO_END/QUARTO_END the last. The defaults,
    ''' 1900 Q1 to 2100 Q4, are meant to cover every line. With VALUTA_EURO the stored amounts are
    ''' written as they are, and any other l_tipo_valuta sends them through Converti_Euro2Lira. Only
    ''' VALUTA_LIRE adds the "/ 1000" to the debit and credit captions.
    ''' </summary>
    Public Sub Aggiorna_Griglia_Scalare_Complessivo(ByVal l_DataGrid As DataGridView, ByVal l_tipo_valuta As Byte, Optional ByVal ANNO As Integer = 1900, Optional ByVal QUARTO As Byte = 1, Optional ByVal ANNO_END As Integer = 2100, Optional ByVal QUARTO_END As Byte = 4)

        ' Each guard returns silently before Pulisci_Griglia runs, so a call made before the
        ' calculation, or with a missing list, leaves the grid showing whatever it had.
        If IsNothing(l_DataGrid) Then Exit Sub ' se non ho un datagrid valido, esco subiti
        If Not m_calcolato Then Exit Sub
        If IsNothing(m_scalare_complessivo) Then Exit Sub
        If IsNothing(m_conto) Then Exit Sub
        If IsNothing(m_conto.lista_scalare) Then Exit Sub ' se non ho un conto valido, esco subito
        ' The rest of the method addresses m_DataGrid rather than the parameter, so the field must
        ' be set before columns and rows are added.
        m_DataGrid = l_DataGrid
        m_tipo_valuta = l_tipo_valuta

        Me.Pulisci_Griglia(l_DataGrid)

        Dim miniscalare As riga_scalare
        Dim ultima_riga_conto_scalare As Integer
        Dim ultima_riga_scalare_complessivo As Integer
        ' Long working values let the lire conversion run on them without touching a list entry.
        ' l_accantonamenti also carries the balance repeated on rows where one side has no line of
        ' its own.
        Dim l_debitori As Long
        Dim l_creditori As Long
        Dim l_accantonamenti As Long
        Dim denominatore As Double

        ' The grid is display-only: users cannot edit, add, delete or reorder anything, and
        ' clipboard copies leave out the header text.
        With l_DataGrid
            .ReadOnly = True
            .AllowDrop = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .AutoSizeColumnsMode = Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowHeadersVisible = False
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            .AutoGenerateColumns = False
            .ShowCellErrors = True
            .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        End With

        ' creo le colonne
        Dim item As DataGridViewTextBoxColumn
        Dim i As Integer
        Dim min_col As Integer
        ' Column layout: 0-6 is the bank block (date, balance, days, debits, credits, note,
        ' spacer), 7-13 is the same block for the computed ledger, 14 holds the balance gap and 15
        ' its relative size.
        min_col = 16

        For i = 0 To min_col - 1
            item = New DataGridViewTextBoxColumn
            item.AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
            item.SortMode = DataGridViewColumnSortMode.NotSortable
            If (i = 0) Or (i = 7) Then   'data
                item.Width = 80
                item.MinimumWidth = 80
            ElseIf (i = 1) Or (i = 8) Then  'valuta
                item.Width = 80
                item.MinimumWidth = 80
            ElseIf (i = 2) Or (i = 9) Then  'giorni
                item.Width = 45
                item.MinimumWidth = 45
            ElseIf (i = 3) Or (i = 4) Or (i = 10) Or (i = 11) Then ' debitori creditori
                item.Width = 90
                item.MinimumWidth = 90
            ElseIf (i = 5) Or (i = 12) Then 'note
                item.Width = 180
                item.MinimumWidth = 180
            ElseIf (i = 14) Then  ' scostamento
                item.Width = 80
                item.MinimumWidth = 80
            ElseIf (i = 15) Then  ' scostamento (%)
                item.Width = 60
                item.MinimumWidth = 60
            Else ' spacer
                item.Width = 20
                item.MinimumWidth = 20
                item.AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.None
            End If
            m_DataGrid.Columns.Add(item)
            item = Nothing
        Next i

        ' First header row, doubled in height for the two-line titles. The twelve sequential cells
        ' put "da Banca" in column 3 and "da Calcolo" in column 11, roughly centred over each
        ' block.
        Aggiungi_riga()
        With m_DataGrid.Rows(m_row_index)
            .Height = .Height * 2
        End With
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
        Scrivi_cella("CONTO SCALARE" & vbCrLf & "(da Calcolo)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

        ' Second header row: the captions for both blocks in the same order as the data cells,
        ' then the two gap captions in columns 14 and 15.
        Aggiungi_riga()
        With m_DataGrid.Rows(m_row_index)
            .Height = .Height * 2
        End With
        Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)   ' data valuta
        Scrivi_cella("SALDI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)    ' saldi
        Scrivi_cella("GIORNI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)      ' giorni
        If l_tipo_valuta = VALUTA_LIRE Then
            Scrivi_cella("NUMERI DEBITORI / 1000", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)    ' debitori
            Scrivi_cella("NUMERI CREDITORI / 1000", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)   ' creditori
        Else
            Scrivi_cella("NUMERI DEBITORI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)    ' debitori
            Scrivi_cella("NUMERI CREDITORI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)   ' creditori
        End If
        Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)      ' note
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)   ' spacer

        Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)   ' data valuta
        Scrivi_cella("SALDI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)    ' saldi
        Scrivi_cella("GIORNI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)      ' giorni
        If l_tipo_valuta = VALUTA_LIRE Then
            Scrivi_cella("NUMERI DEBITORI / 1000", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)    ' debitori
            Scrivi_cella("NUMERI CREDITORI / 1000", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)   ' creditori
        Else
            Scrivi_cella("NUMERI DEBITORI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)    ' debitori
            Scrivi_cella("NUMERI CREDITORI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)   ' creditori
        End If
        Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)      ' note
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)   ' spacer
        Scrivi_cella("SCOSTAM.", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("SCOSTAM. (%)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

        ' trovo il punto dove iniziare 
        comparatore.data_confronto = dati_trimestre.data_inizio_contabile(ANNO, QUARTO)

        ' FindLastIndex returns -1 when no line matches the predicate against the start date, so
        ' adding 1 gives index 0. Otherwise the result is the index just after the last matching
        ' line, which is the first line to show.
        ultima_riga_conto_scalare = m_conto.lista_scalare.FindLastIndex(AddressOf comparatore.ValutaScalarePrecedente) + 1
        ultima_riga_scalare_complessivo = m_scalare_complessivo.FindLastIndex(AddressOf comparatore.ValutaScalarePrecedente) + 1
        ' data_confronto is shared state read by the comparatore predicates. It must switch to the
        ' end date only after both start searches have run, or the starts would be found against
        ' the wrong date.
        comparatore.data_confronto = dati_trimestre.data_fine_solare(ANNO_END, QUARTO_END)

        ' trovo il punto dove smettere
        Dim ultima_riga_conto_scalare_end As Integer
        Dim ultima_riga_scalare_complessivo_end As Integer
        ' These are inclusive last indices, or -1 when no line passes. A side counts as exhausted
        ' once its cursor goes past this index, so a start of 0 with an end of -1 shows nothing
        ' from that list.
        ultima_riga_conto_scalare_end = m_conto.lista_scalare.FindLastIndex(AddressOf comparatore.ValutaScalareNonSuccessiva)
        ultima_riga_scalare_complessivo_end = m_scalare_complessivo.FindLastIndex(AddressOf comparatore.ValutaScalareNonSuccessiva)

        ' gestione dei punti di separazione
        Dim scalare_completato As Boolean
        ' scalare_completato records whether any ledger or postponed row was written; if it stays
        ' False the grid is replaced by the empty-state message. vuota_* stay True until each side
        ' shows its first line, and they hold back the carried balance and the gap columns until
        ' then.
        scalare_completato = False
        Dim vuota_banca As Boolean
        Dim vuota_calcolato As Boolean
        vuota_banca = True : vuota_calcolato = True
        Dim riga_banca_presente As Boolean
        Dim riga_calcolato_presente As Boolean
        Dim ultimo_saldo_banca As Long
        Dim ultimo_saldo_calcolato As Long

        ultimo_saldo_banca = 0
        ultimo_saldo_calcolato = 0
        Do
            riga_banca_presente = False
            riga_calcolato_presente = False
            ' This merges the two ledgers by value date. The earlier date goes first, and equal
            ' dates share one grid row with both flags set. ultimo_saldo_* keep the last balance
            ' shown on each side.
            If (ultima_riga_conto_scalare <= ultima_riga_conto_scalare_end) AndAlso (ultima_riga_scalare_complessivo <= ultima_riga_scalare_complessivo_end) Then
                ' Example: a bank line on day 10 against a computed line on day 15 passes only
                ' this first test. The row shows the bank line, the computed side shows its
                ' carried balance, and the computed line waits for a later pass.
                If (m_conto.lista_scalare(ultima_riga_conto_scalare).valuta <= m_scalare_complessivo(ultima_riga_scalare_complessivo).valuta) Then
                    riga_banca_presente = True
                    ultimo_saldo_banca = m_conto.lista_scalare(ultima_riga_conto_scalare).saldi
                End If
                If (m_conto.lista_scalare(ultima_riga_conto_scalare).valuta >= m_scalare_complessivo(ultima_riga_scalare_complessivo).valuta) Then
                    riga_calcolato_presente = True
                    ultimo_saldo_calcolato = m_scalare_complessivo(ultima_riga_scalare_complessivo).saldi
                End If
            ElseIf ultima_riga_conto_scalare <= ultima_riga_conto_scalare_end Then
                riga_banca_presente = True
                ultimo_saldo_banca = m_conto.lista_scalare(ultima_riga_conto_scalare).saldi
            ElseIf ultima_riga_scalare_complessivo <= ultima_riga_scalare_complessivo_end Then
                riga_calcolato_presente = True
                ultimo_saldo_calcolato = m_scalare_complessivo(ultima_riga_scalare_complessivo).saldi
            End If

            ' Every pass that adds a row advances at least one cursor, so the loop ends when both
            ' cursors have passed their end indices.
            If (Not riga_banca_presente) And (Not riga_calcolato_presente) Then
                Exit Do
            Else
                ' mentre ho meno righe del conto banca di quelle del calcolato, continuo ad inserire
                scalare_completato = True
                ' aggiungo la riga contatore di colonne e la scrivo in tabella
                Aggiungi_riga()
            End If

            If riga_banca_presente Then
                vuota_banca = False ' il conto banca è stato trovato...
                ' carico il rigo corrente nella griglia
                If l_tipo_valuta = VALUTA_EURO Then
                    miniscalare = m_conto.lista_scalare(ultima_riga_conto_scalare)
                    l_debitori = miniscalare.debitori
                    l_creditori = miniscalare.creditori
                Else
                    ' The conversion is applied to the object returned by Clone rather than to the
                    ' lista_scalare entry. Debits and credits are read into the Long values before
                    ' the clone is converted, then converted on their own.
                    miniscalare = m_conto.lista_scalare(ultima_riga_conto_scalare).Clone
                    l_debitori = miniscalare.debitori
                    l_creditori = miniscalare.creditori
                    riga_scalare.Converti_Euro2Lira(miniscalare)
                    riga_scalare.Converti_Euro2Lira(l_debitori)
                    riga_scalare.Converti_Euro2Lira(l_creditori)
                End If

                ' Seven sequential cells fill columns 0-6, ending with the spacer.
                Scrivi_cella(miniscalare.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)     ' data valuta
                Scrivi_cella(miniscalare.saldi, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)        ' saldo
                Scrivi_cella(miniscalare.giorni, tipo_formato.giorni, DataGridViewContentAlignment.MiddleRight)       ' giorni
                Scrivi_cella(l_debitori, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)        ' debitori
                Scrivi_cella(l_creditori, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)        ' creditori
                Scrivi_cella(miniscalare.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)      ' note
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)   ' spacer

                ' The cursor advances only when its line was written, so a line still pending on
                ' this side is compared again on the next pass.
                ultima_riga_conto_scalare += 1
            ElseIf Not vuota_banca Then
                ' accantonamneto mancante...
                l_accantonamenti = ultimo_saldo_banca
                ' On rows without a bank line, after the bank side has appeared, its last balance
                ' is repeated in column 1 under an empty date so both balances can be read on
                ' every row. Before the first bank line, columns 0-6 are left empty.
                If l_tipo_valuta = VALUTA_LIRE Then
                    riga_valori_competenza.Converti_Euro2Lira(l_accantonamenti)
                End If
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)   ' data valuta
                Scrivi_cella(l_accantonamenti, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)        ' saldo
            End If
            miniscalare = Nothing

            ' Moves to the computed block whatever the bank side wrote on this row: seven, two or
            ' no cells.
            m_col_index = 7

            If riga_calcolato_presente Then
                vuota_calcolato = False ' il conto calcolato è stato trovato...
                ' carico il rigo corrente nella griglia
                If l_tipo_valuta = VALUTA_EURO Then
                    miniscalare = m_scalare_complessivo(ultima_riga_scalare_complessivo)
                    l_debitori = miniscalare.debitori
                    l_creditori = miniscalare.creditori
                Else
                    ' Same clone-then-convert handling as the bank side, applied to
                    ' m_scalare_complessivo so its entries keep their stored amounts.
                    miniscalare = m_scalare_complessivo(ultima_riga_scalare_complessivo).Clone
                    l_debitori = miniscalare.debitori
                    l_creditori = miniscalare.creditori
                    riga_scalare.Converti_Euro2Lira(miniscalare)
                    riga_scalare.Converti_Euro2Lira(l_debitori)
                    riga_scalare.Converti_Euro2Lira(l_creditori)
                End If

                ' Only six cells are written here, so spacer column 13 stays empty.
                Scrivi_cella(miniscalare.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)     ' data valuta
                Scrivi_cella(miniscalare.saldi, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)        ' saldo
                Scrivi_cella(miniscalare.giorni, tipo_formato.giorni, DataGridViewContentAlignment.MiddleRight)       ' giorni
                Scrivi_cella(l_debitori, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)        ' debitori
                Scrivi_cella(l_creditori, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)        ' creditori
                Scrivi_cella(miniscalare.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)      ' note

                ultima_riga_scalare_complessivo += 1

            ElseIf Not vuota_calcolato Then
                ' accantonamneto mancante...
                l_accantonamenti = ultimo_saldo_calcolato
                ' Carried computed balance in column 8, under an empty date in column 7, mirroring
                ' the bank side.
                If l_tipo_valuta = VALUTA_LIRE Then
                    riga_valori_competenza.Converti_Euro2Lira(l_accantonamenti)
                End If
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)   ' data valuta
                Scrivi_cella(l_accantonamenti, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)        ' saldo
            End If
            miniscalare = Nothing

            ' se entrambe le colonne erano vuote, non aggiungo le colonne relative  alle differenze
            If Not (vuota_banca Or vuota_calcolato) Then

                ' Columns 14-15 stay empty until both sides have shown a line; before that, one of
                ' the last balances would still be its starting 0.
                m_col_index = 14
                Dim differenza_interessi As Double

                ' The gap is the computed balance minus the bank balance, using each side's last
                ' balance whether this row showed a new line or a carried one. Example: bank 1,000
                ' and computed 1,050 give a gap of 50.
                differenza_interessi = ultimo_saldo_calcolato - ultimo_saldo_banca
                denominatore = ultimo_saldo_banca
                If l_tipo_valuta = VALUTA_LIRE Then
                    riga_valori_competenza.Converti_Euro2Lira(differenza_interessi)
                    riga_valori_competenza.Converti_Euro2Lira(denominatore)
                End If
                Scrivi_cella(differenza_interessi, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight) ' differenza

                ' calcolo dello scostamento percentuale
                differenza_interessi = (Math.Abs(differenza_interessi) / (Math.Abs(denominatore) + EPSILON_DIVISION_ZERO))

                ' The ratio is the absolute gap divided by the absolute bank balance plus
                ' EPSILON_DIVISION_ZERO, and that added term keeps a zero bank balance from
                ' dividing by zero. Example: bank 1,000, computed 1,050 gives about 0.05, written
                ' as a rate. Bank 200, computed 500 gives 1.5, which is above 1, so ">100" text is
                ' shown. Two zero balances give 0 and the literal "0".
                If differenza_interessi = 0 Then
                    Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight) ' tasso
                ElseIf differenza_interessi <= 1 Then
                    Scrivi_cella(differenza_interessi, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight) ' tasso
                Else
                    Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight) ' tasso
                End If

            End If

        Loop ' inserimento del conto scalare complessivo

        ' inserisco le scritture dei postergati
        '-------------------------------------------------------------------------
        riga_banca_presente = ((ultima_riga_conto_scalare_end = m_conto.lista_scalare.Count - 1) And (m_conto.postergati_scalare <> 0))
        ' Together with the line above, these flags are reused for the postponed totals. A side's
        ' total is shown only when the range end reaches that list's last line and the total is
        ' nonzero, so a range that stops earlier leaves it out.
        riga_calcolato_presente = ((ultima_riga_scalare_complessivo_end = m_scalare_complessivo.Count - 1) And (m_postergati_complessivi <> 0))

        Dim postergati_differenza As Double
        ' Built as computed minus bank, matching the sign of the per-row gap. denominatore is then
        ' set to the bank total for the ratio.
        postergati_differenza = 0
        If riga_banca_presente Or riga_calcolato_presente Then
            scalare_completato = True ' il conto banca è stato trovato...

            ' A blank row separates the ledger rows; the postponed row after it is doubled in
            ' height for its label.
            Aggiungi_riga() ' lascio uno spazio dal resto...
            Aggiungi_riga()
            With m_DataGrid.Rows(m_row_index)
                .Height = .Height * 2
            End With
            ' inserimento di T1 (se pertinnte)
            If riga_banca_presente Then
                ' The label goes in column 0 and the bank total in column 1, the same column as
                ' the bank balances above.
                Scrivi_cella("VALUTA POSTERGATA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                l_accantonamenti = m_conto.postergati_scalare
                If l_tipo_valuta = VALUTA_LIRE Then
                    riga_valori_competenza.Converti_Euro2Lira(l_accantonamenti)
                End If
                Scrivi_cella(l_accantonamenti, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)        ' saldo

                postergati_differenza = -l_accantonamenti
                denominatore = l_accantonamenti
            End If

            ' Column 7 is set explicitly because the bank cells may or may not have been written
            ' on this row. The label and total then go in columns 7 and 8.
            If riga_calcolato_presente Then
                ' colonne di destra (1)
                m_col_index = 7
                Scrivi_cella("VALUTA POSTERGATA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                l_accantonamenti = m_postergati_complessivi
                If l_tipo_valuta = VALUTA_LIRE Then
                    riga_valori_competenza.Converti_Euro2Lira(l_accantonamenti)
                End If
                Scrivi_cella(l_accantonamenti, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)        ' saldo

                postergati_differenza += l_accantonamenti
            End If
            ' The gap columns appear only when both totals are shown. denominatore then holds the
            ' bank total set above, and the same 0 / rate / ">100" rule used on ledger rows
            ' applies.
            If riga_banca_presente And riga_calcolato_presente Then
                m_col_index = 14
                ' scrittura del tasso
                Scrivi_cella(postergati_differenza, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight) ' differenza

                ' calcolo dello scostamento percentuale
                postergati_differenza = (Math.Abs(postergati_differenza) / (Math.Abs(denominatore) + EPSILON_DIVISION_ZERO))
                If postergati_differenza = 0 Then
                    Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight) ' tasso
                ElseIf postergati_differenza <= 1 Then
                    Scrivi_cella(postergati_differenza, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight) ' tasso
                Else
                    Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight) ' tasso
                End If
            End If
        End If

        ' No ledger row and no postponed row was written. Columns are removed from the last index
        ' down, so each RemoveAt leaves the lower indices it still has to visit unchanged, and
        ' each one is disposed before it is removed.
        If Not scalare_completato Then
            Dim i2 As Integer
            For i2 = m_DataGrid.Columns.Count - 1 To 0 Step -1
                m_DataGrid.Columns(i2).Dispose()
                m_DataGrid.Columns.RemoveAt(i2)
            Next i2
            ' Five equal Fill columns replace the sixteen, so the message in the middle one,
            ' column 2, sits centred across the grid.
            For i2 = 1 To 5
                item = New DataGridViewTextBoxColumn
                item.AutoSizeMode = Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
                item.SortMode = DataGridViewColumnSortMode.NotSortable
                m_DataGrid.Columns.Add(item)
                item = Nothing
            Next

            ' The row counter goes back to -1 and the column counter to 0, so the rows added next
            ' are counted from the top again. The message lands in the third cell of the second
            ' row, after two empty cells.
            m_row_index = -1 ' dal reset del conto
            m_col_index = 0

            Aggiungi_riga()
            Aggiungi_riga()
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet) ' Niente righe
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        End If

    End Sub

#End Region

#End Region


End Class
'Public Class calcolatore_banca
'Namespace AlvaVik
