' Builds a read-only comparison grid that sets the bank's scalar account (m_conto.lista_scalare)
' beside the recalculated one (m_scalare_complessivo), one value date per row, for a chosen span
' of quarters. It first lays out sixteen columns and two header rows. It then merges the two
' date-ordered lists with two cursors: a date found in both lists goes on one row, and when only
' one list has a row, the other side shows its last balance. Once both sides have shown a row,
' each row also gets the balance gap and its ratio to the bank balance. A closing row reports the
' postergati totals, and when nothing falls in the span the grid is rebuilt to show a single
' message. All writing goes through the shared row and column cursors used by Aggiungi_riga and
' Scrivi_cella, so the order of calls decides where each value lands.
Partial Public Class ricalcolatore
    Implements IDisposable

#Region "Stampa"

    ''' <summary>
    ''' ANNO/QUARTO and ANNO_END/QUARTO_END bound the printed span, and the defaults, 1900 Q1 to
    ''' 2100 Q4, take in every row of both lists. l_tipo_valuta picks euro or lire display: list
    ''' values and the carried balances stay as stored, and lire conversion is applied only to the
    ''' values written out.
    ''' </summary>
    Public Sub Aggiorna_Griglia_Scalare_Complessivo(ByVal l_DataGrid As DataGridView, ByVal l_tipo_valuta As Byte, Optional ByVal ANNO As Integer = 1900, Optional ByVal QUARTO As Byte = 1, Optional ByVal ANNO_END As Integer = 2100, Optional ByVal QUARTO_END As Byte = 4)
        Dim NUM_COLONNE As Integer
        Dim indice_banca As Integer
        Dim indice_credito As Integer
        Dim ultimo_indice_banca As Integer
        Dim ultimo_indice_credito As Integer
        Dim ultimo_saldo_banca As Long
        Dim ultimo_saldo_credito As Long
        Dim debitori As Long
        Dim creditori As Long
        Dim saldo_banca As Long
        Dim saldo_credito As Long
        Dim postergato As Long
        Dim rateo As riga_scalare
        Dim primo_banca As Boolean
        Dim primo_credito As Boolean
        Dim incluso_scalare_banca As Boolean
        Dim incluso_scalare_credito As Boolean
        Dim validi As Boolean
        Dim primo_differenziale As Double
        Dim differenziale As Double
        Dim colonna As DataGridViewTextBoxColumn
        Dim indice_colonna As Integer

        ' If the grid is missing, the calculation has not run, or a source list is Nothing, the
        ' method returns before touching the grid, so a previous display stays as it was.
        If IsNothing(l_DataGrid) = True Then Exit Sub
        If m_calcolato = False Then Exit Sub
        If IsNothing(m_scalare_complessivo) = True Then Exit Sub
        If IsNothing(m_conto) = True Then Exit Sub
        If IsNothing(m_conto.lista_scalare) = True Then Exit Sub


        ' Both values go into fields because the writing helpers and the later checks work on
        ' m_DataGrid and m_tipo_valuta rather than on the parameters.
        m_DataGrid = l_DataGrid
        m_tipo_valuta = l_tipo_valuta
        Pulisci_Griglia(l_DataGrid)

        'oggetto datagrid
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
            ' Wrapping lets the headings that contain vbCrLf show on two lines inside the
            ' double-height header rows.
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        End With

        '**************************************
        'Gestione Colonne
        '**************************************
        NUM_COLONNE = 16

        'Crea le colonne
        For indice_colonna = 0 To NUM_COLONNE - 1
            colonna = New DataGridViewTextBoxColumn
            With colonna
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .SortMode = DataGridViewColumnSortMode.NotSortable
                ' Columns 0-5 hold the bank block, 7-12 the recalculated block, and 14-15 the
                ' deviations. Columns 6 and 13 fall to the Else branch as fixed 20-pixel spacers
                ' that do not stretch under Fill.
                If indice_colonna = 0 Or indice_colonna = 7 Then
                    .Width = 80
                    .MinimumWidth = 80
                ElseIf indice_colonna = 1 Or indice_colonna = 8 Then
                    .Width = 80
                    .MinimumWidth = 80
                ElseIf indice_colonna = 2 Or indice_colonna = 9 Then
                    .Width = 45
                    .MinimumWidth = 45
                ElseIf indice_colonna = 3 Or indice_colonna = 4 Or indice_colonna = 10 Or indice_colonna = 11 Then
                    .Width = 90
                    .MinimumWidth = 90
                ElseIf indice_colonna = 5 Or indice_colonna = 12 Then
                    .Width = 180
                    .MinimumWidth = 180
                ElseIf indice_colonna = 14 Then
                    .Width = 80
                    .MinimumWidth = 80
                ElseIf indice_colonna = 15 Then
                    .Width = 60
                    .MinimumWidth = 60
                Else
                    .Width = 20
                    .MinimumWidth = 20
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                End If
            End With
            m_DataGrid.Columns.Add(colonna)
            colonna = Nothing
        Next indice_colonna

        '-----------------------------
        'INTESTAZIONE
        '-------------------------------
        'AGGIUNGE UNA RIGA
        Aggiungi_riga()
        'Imposta l'altezza della riga doppia
        m_DataGrid.Rows(m_row_index).Height *= 2

        ' Each Scrivi_cella call fills the next column of the current row. These blanks therefore
        ' place the bank title in column 3, and after the blanks for columns 4 to 10 the
        ' recalculated title lands in column 11.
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

        'AGGIUNGE UNA RIGA
        Aggiungi_riga()
        'Imposta l'altezza della riga doppia
        m_DataGrid.Rows(m_row_index).Height *= 2

        ' The column order in each block is date, balance, days, debit numbers, credit numbers and
        ' note. In lire the number headings state that values are shown divided by 1000.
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

        ' Blank for spacer column 6; the blank after the second block fills spacer column 13, so
        ' the deviation headings land in 14 and 15.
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

        'trova la prima riga che ha la data uguale o successiva a data_inizio
        'a quest'indice scandisco per data crescente
        comparatore.data_confronto = dati_trimestre.data_inizio_contabile(ANNO, QUARTO)
        ' FindLastIndex returns -1 when no row comes before the start date, so adding 1 starts at
        ' index 0; otherwise the cursor points just past the last earlier row. This marks the
        ' start of the span only if each list is ordered by ascending value date.
        indice_banca = m_conto.lista_scalare.FindLastIndex(AddressOf comparatore.ValutaScalarePrecedente) + 1
        indice_credito = m_scalare_complessivo.FindLastIndex(AddressOf comparatore.ValutaScalarePrecedente) + 1
        comparatore.data_confronto = dati_trimestre.data_fine_solare(ANNO_END, QUARTO_END)
        'trova l'ultima riga che ha la data uguale o antecedente a data_fine
        'da quest'indice scando per data decrescente
        ultimo_indice_banca = m_conto.lista_scalare.FindLastIndex(AddressOf comparatore.ValutaScalareNonSuccessiva)
        ultimo_indice_credito = m_scalare_complessivo.FindLastIndex(AddressOf comparatore.ValutaScalareNonSuccessiva)

        validi = False

        ' The primo_* flags stay True until their side has printed a row. Until then that side's
        ' cells are left empty on rows with no entry for it, and no deviation is written.
        primo_banca = True
        primo_credito = True
        ultimo_saldo_banca = 0
        ultimo_saldo_credito = 0
        '*******************************************************
        'AGGIUNGE LE RIGHE VALORIZZATE
        '******************************************************
        Do
            incluso_scalare_banca = False
            incluso_scalare_credito = False
            ' Two-cursor merge. When both lists still have rows in the span, the earlier date
            ' wins, and equal dates set both flags so the two rows share one grid row. Example:
            ' bank 10 Mar and recalculated 10 Mar give one row and both cursors advance; bank 12
            ' Mar against recalculated 15 Mar prints the bank row alone, and the recalculated side
            ' shows its last balance.
            If indice_banca <= ultimo_indice_banca And indice_credito <= ultimo_indice_credito Then
                If m_conto.lista_scalare(indice_banca).valuta <= m_scalare_complessivo(indice_credito).valuta Then
                    incluso_scalare_banca = True
                    ultimo_saldo_banca = m_conto.lista_scalare(indice_banca).saldi
                End If
                If m_conto.lista_scalare(indice_banca).valuta >= m_scalare_complessivo(indice_credito).valuta Then
                    incluso_scalare_credito = True
                    ultimo_saldo_credito = m_scalare_complessivo(indice_credito).saldi
                End If
            ElseIf indice_banca <= ultimo_indice_banca Then
                incluso_scalare_banca = True
                ultimo_saldo_banca = m_conto.lista_scalare(indice_banca).saldi
            ElseIf indice_credito <= ultimo_indice_credito Then
                incluso_scalare_credito = True
                ultimo_saldo_credito = m_scalare_complessivo(indice_credito).saldi
            End If
            ' Every pass that adds a row advances at least one cursor, so the loop ends once both
            ' cursors are past their last index.
            If incluso_scalare_banca Or incluso_scalare_credito Then
                validi = True

                'aggiungo una riga
                Aggiungi_riga()
                If incluso_scalare_banca = True Then
                    primo_banca = False
                    If l_tipo_valuta = VALUTA_EURO Then
                        ' In euro the list row is shown as stored.
                        rateo = m_conto.lista_scalare(indice_banca)
                        debitori = rateo.debitori
                        creditori = rateo.creditori
                    Else
                        ' For lire the conversion is applied to the clone, not to the entry in
                        ' lista_scalare. Debitori and creditori are read before the clone is
                        ' converted and are converted on their own.
                        rateo = m_conto.lista_scalare(indice_banca).Clone()
                        debitori = rateo.debitori
                        creditori = rateo.creditori
                        riga_scalare.Converti_Euro2Lira(rateo)
                        riga_scalare.Converti_Euro2Lira(debitori)
                        riga_scalare.Converti_Euro2Lira(creditori)
                    End If
                    Scrivi_cella(rateo.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(rateo.saldi, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(rateo.giorni, tipo_formato.giorni, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(debitori, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(creditori, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(rateo.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    ' Blank for spacer column 6, so the bank side writes exactly seven cells.
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    'passo al successivo
                    indice_banca = indice_banca + 1
                Else
                    ' This side has no row on this date. If it has printed before, its last
                    ' balance goes into the SALDI column with the date cell blank; before its
                    ' first row, nothing is written.
                    If primo_banca = False Then
                        saldo_banca = ultimo_saldo_banca
                        If l_tipo_valuta = VALUTA_LIRE Then
                            riga_valori_competenza.Converti_Euro2Lira(saldo_banca)
                        End If
                        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                        Scrivi_cella(saldo_banca, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    End If
                End If
                rateo = Nothing
                'si salta i primi 7 campi
                m_col_index = 7
                ' The cursor is forced to 7 before this point because the bank side may have
                ' written seven, two or no cells.
                If incluso_scalare_credito = True Then
                    primo_credito = False
                    If l_tipo_valuta = VALUTA_EURO Then
                        rateo = m_scalare_complessivo(indice_credito)
                        debitori = rateo.debitori
                        creditori = rateo.creditori
                    Else
                        rateo = m_scalare_complessivo(indice_credito).Clone()
                        debitori = rateo.debitori
                        creditori = rateo.creditori
                        riga_scalare.Converti_Euro2Lira(rateo)
                        riga_scalare.Converti_Euro2Lira(debitori)
                        riga_scalare.Converti_Euro2Lira(creditori)
                    End If
                    Scrivi_cella(rateo.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(rateo.saldi, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(rateo.giorni, tipo_formato.giorni, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(debitori, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(creditori, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(rateo.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    'passo al successivo
                    indice_credito = indice_credito + 1
                Else
                    If primo_credito = False Then
                        saldo_credito = ultimo_saldo_credito
                        If l_tipo_valuta = VALUTA_LIRE Then
                            riga_valori_competenza.Converti_Euro2Lira(saldo_credito)
                        End If
                        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                        Scrivi_cella(saldo_credito, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    End If
                End If
                rateo = Nothing
                'SCOSTAMENTI
                'SI POSSONO FARE SOLO SE HO RIEMPITO TUTTA LA RIGA
                If (primo_banca Or primo_credito) = False Then
                    m_col_index = 14
                    ' The deviation compares the balances in force on this date, carried forward
                    ' when a side has no row. Example: bank 1000 and recalculated 1050 give 50 in
                    ' column 14 and 50 / 1000 = 0.05 in column 15. In lire, both the difference
                    ' and the divisor are converted before the ratio is taken.
                    differenziale = ultimo_saldo_credito - ultimo_saldo_banca
                    primo_differenziale = ultimo_saldo_banca
                    If l_tipo_valuta = VALUTA_LIRE Then
                        riga_valori_competenza.Converti_Euro2Lira(differenziale)
                        riga_valori_competenza.Converti_Euro2Lira(primo_differenziale)
                    End If
                    Scrivi_cella(differenziale, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    ' EPSILON_DIVISION_ZERO keeps the divisor above zero when the bank balance is
                    ' 0. An exact zero ratio prints the text "0", ratios up to 1 use the rate
                    ' format, and anything larger prints ">100".
                    differenziale = System.Math.Abs(differenziale) / (System.Math.Abs(primo_differenziale) + EPSILON_DIVISION_ZERO)
                    If differenziale = 0 Then
                        Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    ElseIf differenziale <= 1 Then
                        Scrivi_cella(differenziale, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
                    Else
                        Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    End If

                End If

            Else
                ' Neither cursor has rows left in the span.
                Exit Do
            End If
        Loop
        'condizione banca
        'la riga viene aggiunta se ci sono postergati
        incluso_scalare_banca = (ultimo_indice_banca = m_conto.lista_scalare.Count - 1) And (m_conto.postergati_scalare <> 0)
        'condizione credito
        'la riga viene aggiunta se ci sono postergati
        incluso_scalare_credito = (ultimo_indice_credito = m_scalare_complessivo.Count - 1) And (m_postergati_complessivi <> 0)
        'aggiunta riga che riporta il postergato
        differenziale = 0
        ' A postergati row is added only when the printed span reaches the last entry of that list
        ' and the amount is non-zero, so a span ending earlier leaves it out. The two inclusion
        ' flags are reused here with this meaning. The first added row stays empty as a separator,
        ' and the second is doubled in height.
        If incluso_scalare_banca = True Or incluso_scalare_credito = True Then
            validi = True
            'aggiungo una riga
            Aggiungi_riga()
            'aggiungi una riga
            Aggiungi_riga()
            m_DataGrid.Rows(m_row_index).Height *= 2

            If incluso_scalare_banca Then
                Scrivi_cella("VALUTA POSTERGATA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                ' differenziale starts as the negated bank amount and primo_differenziale keeps
                ' the bank amount as divisor. Adding the recalculated amount then gives
                ' recalculated minus bank, the same direction as in the loop.
                postergato = m_conto.postergati_scalare
                If l_tipo_valuta = VALUTA_LIRE Then riga_valori_competenza.Converti_Euro2Lira(postergato)
                Scrivi_cella(postergato, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                differenziale = -postergato
                primo_differenziale = postergato
            End If

            'gestione della seconda parte nello stesso punto del primo per coerenza con la prima
            If incluso_scalare_credito = True Then
                ' Column 7 is set explicitly because the bank part may have written two cells or
                ' none.
                m_col_index = 7
                Scrivi_cella("VALUTA POSTERGATA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                postergato = m_postergati_complessivi
                If l_tipo_valuta = VALUTA_LIRE Then riga_valori_competenza.Converti_Euro2Lira(postergato)
                Scrivi_cella(postergato, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                differenziale += postergato
            End If

            ' The deviation is shown only when both sides have postergati. Example: bank 200 and
            ' recalculated 260 give 60 and 60 / 200 = 0.3.
            If incluso_scalare_banca = True And incluso_scalare_credito = True Then
                'se anche la banca ha postergato la stampa delle tendenze
                m_col_index = 14
                Scrivi_cella(differenziale, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                differenziale = System.Math.Abs(differenziale) / (System.Math.Abs(primo_differenziale) + EPSILON_DIVISION_ZERO)
                If differenziale = 0 Then
                    Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ElseIf differenziale <= 1 Then
                    Scrivi_cella(differenziale, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                End If
            End If
        End If


        '***********************************************************
        'NESSUNA RIGA AGGIUNTA---------------------------
        '***********************************************************
        If validi = False Then
            'toglie le colonne aggiunte
            'toglie le intestazioni inutilizzate
            For indice_colonna = m_DataGrid.Columns.Count - 1 To 0 Step -1
                ' Columns are removed from the last index down, so RemoveAt never shifts an index
                ' still to be visited. Each column is disposed before removal.
                m_DataGrid.Columns(indice_colonna).Dispose()
                m_DataGrid.Columns.RemoveAt(indice_colonna)
            Next

            ' Five plain Fill columns replace the sixteen-column layout, so the message can sit in
            ' the middle one.
            For indice_colonna = 1 To 5
                colonna = New DataGridViewTextBoxColumn
                With colonna
                    .AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
                    .SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
                End With
                m_DataGrid.Columns.Add(colonna)
                colonna = Nothing
            Next indice_colonna
            ' Both cursors restart, so the rows added next are counted from the top of the rebuilt
            ' grid.
            m_row_index = -1
            m_col_index = 0
            'AGGIUNGE UNA RIGA
            Aggiungi_riga()
            Aggiungi_riga()
            ' The message goes on the second row, after an empty first row, and two blank cells
            ' put it in the middle of the five columns.
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        End If


    End Sub

#End Region

End Class
