' Fills a DataGridView with a side-by-side comparison of two date-ordered lists of scalar rows:
' the available balances from the bank and the recalculated ones, limited to a range of quarters.
' After checking that a calculation has run, the method rebuilds the grid's columns and two header
' rows. It then walks both lists together, one index each, like a merge, so rows with the same
' value date share a grid row. Cells are placed through Aggiungi_riga, Scrivi_cella and the shared
' m_row_index and m_col_index counters, with amounts in euro or converted to lire per
' l_tipo_valuta. When no row falls in the range, the grid is rebuilt to show a single message
' instead.
Partial Public Class ricalcolatore
    Implements IDisposable


    ''' <summary>
    ''' ANNO and QUARTO pick the first quarter shown, and ANNO_END and QUARTO_END pick the last; the
    ''' defaults span 1900 quarter 1 to 2100 quarter 4.
    ''' </summary>
    Public Sub Aggiorna_Griglia_Disponibile_Complessivo(ByVal l_DataGrid As DataGridView, _
                                                        ByVal l_tipo_valuta As Byte, _
                                                        Optional ByVal ANNO As Integer = 1900, _
                                                        Optional ByVal QUARTO As Byte = 1, _
                                                        Optional ByVal ANNO_END As Integer = 2100, _
                                                        Optional ByVal QUARTO_END As Byte = 4)

        If IsNothing(l_DataGrid) Then Exit Sub
        ' Nothing is drawn until a calculation has filled both lists, and in that case the grid is
        ' left untouched, not even cleared.
        If Not m_calcolato Then Exit Sub
        If IsNothing(m_disponibile_banca_complessivo) Then Exit Sub
        If IsNothing(m_disponibile_rettificato_complessivo) Then Exit Sub

        ' Kept in fields because the rest of the method reaches the grid through m_DataGrid rather
        ' than the parameter.
        m_DataGrid = l_DataGrid
        m_tipo_valuta = l_tipo_valuta

        Pulisci_Griglia(l_DataGrid)

        With l_DataGrid
            .ReadOnly = True
            .AllowDrop = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False

            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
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

        ' Columns 0-3 hold the bank side (date, balance, operation, narrow spacer), 4-7 hold the
        ' recalculated side in the same order, 8 holds the difference and 9 the percentage,
        ' matching the second header row below.
        Dim numero_colonne As Integer = 10

        Dim i As Integer
        For i = 0 To numero_colonne - 1
            Dim LCol As New DataGridViewTextBoxColumn()

            LCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            LCol.SortMode = DataGridViewColumnSortMode.NotSortable

            If i = 0 Or i = 4 Then
                LCol.Width = 80
                LCol.MinimumWidth = 80
            ElseIf i = 1 Or i = 5 Then
                LCol.Width = 80
                LCol.MinimumWidth = 80
            ElseIf i = 2 Or i = 6 Then
                LCol.Width = 280
                LCol.MinimumWidth = 280
            ElseIf i = 8 Then
                LCol.Width = 80
                LCol.MinimumWidth = 80
            ElseIf i = 9 Then
                LCol.Width = 60
                LCol.MinimumWidth = 60
            Else
                ' Only columns 3 and 7 reach this branch; they are fixed 20-pixel spacers that
                ' take no part in Fill sizing.
                LCol.Width = 20
                LCol.MinimumWidth = 20
                LCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            End If

            m_DataGrid.Columns.Add(LCol)

            LCol = Nothing
        Next


        ' The first header row is doubled in height so the two-line titles fit; the six cells that
        ' follow put those titles over columns 1 and 5.
        Aggiungi_riga()
        With m_DataGrid.Rows.Item(m_row_index)
            .Height = .Height * 2
        End With

        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("CONTO DISPONIBILE" & vbCrLf & "(da Banca)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

        Scrivi_cella("CONTO DISPONIBILE" & vbCrLf & "(da Ricalcolo)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

        Aggiungi_riga()
        With m_DataGrid.Rows.Item(m_row_index)
            .Height = .Height * 2
        End With

        Scrivi_cella("DATA DISPONIBILITA'", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("SALDI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("OPERAZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("DATA DISPONIBILITA'", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("SALDI", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("OPERAZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("SCOSTAM.", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("SCOSTAM. (%)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

        'parte dalla prima scalare successiva a quelle precedenti l'inizio del periodo
        comparatore.data_confronto = dati_trimestre.data_inizio_contabile(ANNO, QUARTO)
        ' FindLastIndex returns -1 when no row matches, so each walk then starts at index 0, the
        ' start of its list.
        Dim start_banca As Integer = m_disponibile_banca_complessivo.FindLastIndex(AddressOf comparatore.ValutaScalarePrecedente) + 1
        Dim start_ricalcolato As Integer = m_disponibile_rettificato_complessivo.FindLastIndex(AddressOf comparatore.ValutaScalarePrecedente) + 1
        Dim end_banca As Integer

        'considera tutto quello che non è più recente delle scalari di fine periodo di interesse
        comparatore.data_confronto = dati_trimestre.data_fine_solare(ANNO_END, QUARTO_END)
        ' If no row matches here the end index is -1, and the loop below treats that side as
        ' empty.
        end_banca = m_disponibile_banca_complessivo.FindLastIndex(AddressOf comparatore.ValutaScalareNonSuccessiva)
        Dim end_ricalcolato As Integer = m_disponibile_rettificato_complessivo.FindLastIndex(AddressOf comparatore.ValutaScalareNonSuccessiva)

        Dim disponibile_interessi As Double
        Dim disponibile_tasso As Double

        Dim stampato_qualcosa As Boolean = False

        Dim letto_banca As Boolean = True
        Dim letto_rettificato As Boolean = True

        Dim disponibile_saldo_banca As Int64 = 0
        Dim disponibile_saldo_rettificato As Int64 = 0

        Do
            Dim ha_ancora_banca_non_finalizzata As Boolean = False
            Dim ha_ancora_rettificato_non_finalizzata As Boolean = False

            ' When both sides still have rows, only the one with the earlier value date is written
            ' on this pass, and the other index waits. Equal dates set both flags and land on the
            ' same grid row.
            If start_banca <= end_banca _
                  AndAlso start_ricalcolato <= end_ricalcolato Then

                If m_disponibile_banca_complessivo(start_banca).valuta <= m_disponibile_rettificato_complessivo(start_ricalcolato).valuta Then
                    ha_ancora_banca_non_finalizzata = True
                    ' Only the side being written updates its running balance; the other keeps the
                    ' last balance it printed, which is carried forward below.
                    disponibile_saldo_banca = m_disponibile_banca_complessivo(start_banca).saldi
                End If

                If m_disponibile_banca_complessivo(start_banca).valuta >= m_disponibile_rettificato_complessivo(start_ricalcolato).valuta Then
                    ha_ancora_rettificato_non_finalizzata = True
                    disponibile_saldo_rettificato = m_disponibile_rettificato_complessivo(start_ricalcolato).saldi
                End If

            ElseIf start_banca <= end_banca Then
                ha_ancora_banca_non_finalizzata = True
                disponibile_saldo_banca = m_disponibile_banca_complessivo(start_banca).saldi
            ElseIf start_ricalcolato <= end_ricalcolato Then
                ha_ancora_rettificato_non_finalizzata = True
                disponibile_saldo_rettificato = m_disponibile_rettificato_complessivo(start_ricalcolato).saldi
            End If

            ' Every pass that writes advances at least one index, so the loop ends once both
            ' ranges are used up.
            If Not (ha_ancora_banca_non_finalizzata Or ha_ancora_rettificato_non_finalizzata) Then Exit Do
            stampato_qualcosa = True

            Aggiungi_riga()

            If ha_ancora_banca_non_finalizzata Then
                ' letto_banca stays True until the first bank row is written; after that, a pass
                ' with no bank row repeats the last bank balance instead of leaving the side
                ' blank.
                letto_banca = False
                Dim r1 As riga_scalare
                Dim ind_fine_scalare As String

                If l_tipo_valuta = tipo_valuta.euro Then
                    r1 = m_disponibile_banca_complessivo(start_banca)
                    ' The euro correction is rounded by Scala_arrotonda_EURO and shown with two
                    ' decimals, a leading zero, a minus sign rather than parentheses, and digit
                    ' grouping.
                    ind_fine_scalare = " € " & FormatNumber(Scala_arrotonda_EURO(r1.rettifica_banca), 2, TriState.True, TriState.False, TriState.True)
                Else
                    ' For lire a clone is converted rather than the row held in the list, and the
                    ' correction is shown with no decimals.
                    r1 = m_disponibile_banca_complessivo(start_banca).Clone
                    riga_scalare.Converti_Euro2Lira(r1)
                    ind_fine_scalare = " £ " & FormatNumber(r1.rettifica_banca, 0, TriState.True, TriState.False, TriState.True)
                End If

                Scrivi_cella(r1.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(r1.saldi, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                ' The operation note is followed by this side's correction amount and its currency
                ' sign.
                Scrivi_cella(r1.nota & ind_fine_scalare, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

                start_banca += 1
            ElseIf Not letto_banca Then
                ' Carried-over bank balance: the date cell stays blank and the balance is the last
                ' bank value read, converted to lire when needed.
                Dim v As Int64 = disponibile_saldo_banca
                If l_tipo_valuta = tipo_valuta.lira Then
                    riga_valori_competenza.Converti_Euro2Lira(v)
                End If
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella(v, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If

            Dim r2 As riga_scalare = Nothing
            Dim ind_fine_scalare_2 As String

            ' This forces the recalculated side to begin at column 4, whatever the bank side
            ' wrote: four cells, two, or none before any bank row was read.
            m_col_index = 4

            If ha_ancora_rettificato_non_finalizzata Then
                letto_rettificato = False
                If l_tipo_valuta = tipo_valuta.euro Then
                    r2 = m_disponibile_rettificato_complessivo(start_ricalcolato)
                    ind_fine_scalare_2 = " € " & FormatNumber(Scala_arrotonda_EURO(r2.rettifica_ricalcolo), 2, TriState.True, TriState.False, TriState.True)
                Else
                    r2 = m_disponibile_rettificato_complessivo(start_ricalcolato).Clone
                    riga_scalare.Converti_Euro2Lira(r2)
                    ind_fine_scalare_2 = " £ " & FormatNumber(r2.rettifica_ricalcolo, 0, TriState.True, TriState.False, TriState.True)
                End If
                Scrivi_cella(r2.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(r2.saldi, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(r2.nota & ind_fine_scalare_2, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                start_ricalcolato += 1
            ElseIf Not letto_rettificato Then
                ' This mirrors the bank carry-over, repeating the last recalculated balance once
                ' one has been printed.
                Dim v As Int64 = disponibile_saldo_rettificato
                If l_tipo_valuta = tipo_valuta.lira Then
                    riga_valori_competenza.Converti_Euro2Lira(v)
                End If

                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella(v, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If
            r2 = Nothing

            ' The difference columns appear only after both sides have written at least one row,
            ' so neither balance is still its initial zero.
            If Not (letto_banca Or letto_rettificato) Then
                m_col_index = 8

                ' The difference is positive when the recalculated balance exceeds the bank's: a
                ' bank balance of 1000 and a recalculated balance of 1050 give 50.
                disponibile_interessi = disponibile_saldo_rettificato - disponibile_saldo_banca
                Dim saldo_banca As Double = disponibile_saldo_banca

                ' The difference is taken in euro and then converted, together with the bank
                ' balance used as the divisor below.
                If l_tipo_valuta = tipo_valuta.lira Then
                    riga_valori_competenza.Converti_Euro2Lira(disponibile_interessi)
                    riga_valori_competenza.Converti_Euro2Lira(saldo_banca)
                End If

                Scrivi_cella(disponibile_interessi, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                ' This is the absolute difference relative to the absolute bank balance, so 50
                ' against 1000 gives about 0.05. EPSILON_DIVISION_ZERO is added to the divisor,
                ' which would otherwise be zero when the bank balance is zero.
                disponibile_tasso = Math.Abs(disponibile_interessi) / (Math.Abs(saldo_banca) + EPSILON_DIVISION_ZERO)

                ' A ratio of exactly zero is written as plain text 0, and a ratio above 1, meaning
                ' a gap larger than the bank balance itself, is written as the text >100 instead
                ' of a rate.
                If disponibile_tasso = 0 Then
                    Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ElseIf disponibile_tasso <= 1 Then
                    Scrivi_cella(disponibile_tasso, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                End If
            End If
        Loop

        If Not stampato_qualcosa Then
            'rimuove tutte le colonne e ripristina il messaggio di non disponibilita dei dati
            Dim i1 As Integer
            ' Columns are removed from last to first so the indices still to be visited do not
            ' shift; each column is disposed before removal.
            For i1 = m_DataGrid.Columns.Count - 1 To 0 Step -1
                m_DataGrid.Columns.Item(i1).Dispose()
                m_DataGrid.Columns.RemoveAt(i1)
            Next

            Dim i2 As Integer
            For i2 = 1 To 5
                Dim LCol As New DataGridViewTextBoxColumn()

                LCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                LCol.SortMode = DataGridViewColumnSortMode.NotSortable

                m_DataGrid.Columns.Add(LCol)

                LCol = Nothing
            Next

            ' The counters are reset to match the rebuilt grid; the message written below goes on
            ' the second new row, in the middle one of the five columns.
            m_row_index = -1
            m_col_index = 0

            Aggiungi_riga()
            Aggiungi_riga()

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        End If
    End Sub

End Class
