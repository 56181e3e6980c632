' Builds a two-sided quarterly report of capitalizations in a DataGridView. The left block lists
' the movements the account records for each quarter. The right block lists the capitalizations
' held in m_capitalizzazioni_creditori, _debitori, _CMS and _spese, plus matching entries from
' m_parametri.lista_storni. Aggiorna_Griglia_Dettaglio_Capitalizzazioni walks quarters in order
' and writes both blocks into the same run of rows through Aggiungi_riga and Scrivi_cella,
' positioned by the shared cursor fields m_row_index and m_col_index. The stored capitalization
' lists are converted in place to the requested currency, and their flags in
' m_capitalizzazioni_valuta are updated to match. After the quarters it trims empty trailing rows
' and appends grand totals, balances and per-competence totals, or shows one message when no
' quarter had data.
Partial Public Class ricalcolatore
    Implements IDisposable

    ''' <summary>
    ''' Fills l_DataGrid for the inclusive range from quarter QUARTO of ANNO to quarter QUARTO_END
    ''' of ANNO_END, with amounts shown in l_tipo_valuta (VALUTA_LIRE or VALUTA_EURO). The defaults,
    ''' quarter 1 of 1900 to quarter 4 of 2100, span every quarter the loop can reach. It returns
    ''' before touching the grid when the grid or m_conto is Nothing or m_calcolato is False, so in
    ''' those cases the grid keeps whatever it showed before.
    ''' </summary>
    Public Sub Aggiorna_Griglia_Dettaglio_Capitalizzazioni(ByVal l_DataGrid As DataGridView, ByVal l_tipo_valuta As Byte, Optional ByVal ANNO As Integer = 1900, Optional ByVal QUARTO As Byte = 1, Optional ByVal ANNO_END As Integer = 2100, Optional ByVal QUARTO_END As Byte = 4)

        If IsNothing(l_DataGrid) Then
            Exit Sub
        End If
        If m_calcolato = False Then
            Exit Sub
        End If

        If IsNothing(m_conto) Then
            Exit Sub
        End If


        ' From here on every row and cell goes through the instance field m_DataGrid rather than
        ' the parameter, so the two must stay the same grid for the rest of the method.
        m_DataGrid = l_DataGrid
        m_tipo_valuta = l_tipo_valuta

        Pulisci_Griglia(l_DataGrid)


        'Crea l'intestazione e le colonne
        With l_DataGrid


            ' The grid is display only: read-only, edited from code only, and users can neither
            ' add nor delete rows, because every cell is placed by this method at fixed column
            ' indexes.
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
            .ShowCellToolTips = variabili_globali.ABILITA_TOOLTIP_INSERIMENTO
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True

        End With

        ' Creates 15 columns, where count N becomes column index N-1. Index 0 holds the quarter
        ' label. Indexes 2 to 7 are the bank side (operation date, value date, dare, avere,
        ' description, note) and 9 to 14 repeat that order for the recalculated side. Indexes 1
        ' and 8 are narrow spacers.
        For New_col_count As Integer = 1 To 15
            Dim New_col As New DataGridViewTextBoxColumn
            With New_col

                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .SortMode = DataGridViewColumnSortMode.NotSortable
                If New_col_count = 1 Then
                    .Width = 70
                    .MinimumWidth = 70
                ElseIf New_col_count = 3 Or New_col_count = 4 Or New_col_count = 10 Or New_col_count = 11 Then
                    .Width = 80
                    .MinimumWidth = 80
                ElseIf New_col_count = 5 Or New_col_count = 6 Or New_col_count = 12 Or New_col_count = 13 Then
                    .Width = 80
                    .MinimumWidth = 80
                ElseIf New_col_count = 7 Or New_col_count = 14 Then
                    .Width = 170
                    .MinimumWidth = 170
                ElseIf New_col_count = 8 Or New_col_count = 15 Then
                    .Width = 180
                    .MinimumWidth = 180
                Else
                    ' Reached only for counts 2 and 9 (indexes 1 and 8): the spacers stay 20
                    ' pixels wide and leave Fill mode so they do not stretch with the grid.
                    .Width = 20
                    .MinimumWidth = 20
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                End If
            End With
            m_DataGrid.Columns.Add(New_col)
        Next




        'Crea la prima riga di intestazione
        Aggiungi_riga()
        ' Header rows get double height so that two-line titles such as the one below fit, with
        ' wrapping enabled through DefaultCellStyle.WrapMode.
        m_DataGrid.Rows(m_row_index).Height = m_DataGrid.Rows(m_row_index).Height * 2
        Scrivi_cella("", tipo_formato.testo) 'trimestre
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo) 'Data operazione
        Scrivi_cella("", tipo_formato.testo) 'data valuta
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo) 'avere
        ' The seventh cell, index 6, sits over the bank side's description column; the title at
        ' index 13 below is its twin over the recalculated side.
        Scrivi_cella("CAPITALIZZAZIONI" & vbCrLf & "(da Banca)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo) 'avere
        Scrivi_cella("CAPITALIZZAZIONI" & vbCrLf & "(da Ricalcolo)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)


        'Crea la seconda riga di intestazione
        Aggiungi_riga()
        m_DataGrid.Rows(m_row_index).Height = m_DataGrid.Rows(m_row_index).Height * 2
        Scrivi_cella("TRIMESTRE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter) 'trimestre
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("DATA OPERAZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter) 'Data operazione
        Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter) 'data valuta
        Scrivi_cella("DARE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter) 'dare
        Scrivi_cella("AVERE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter) 'avere
        Scrivi_cella("DESCRIZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("DATA OPERAZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter) 'Data operazione
        Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter) 'data valuta
        Scrivi_cella("DARE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter) 'DARE
        Scrivi_cella("AVERE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter) 'AVERE
        Scrivi_cella("DESCRIZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)


        ' The account's per-quarter list. Each element's position is compared with tipo_competenza
        ' values below, so the position alone decides which competence a row counts toward.
        Dim lista_competenze_cartacee As List(Of riga_movimenti) = Nothing
        Dim riga As riga_movimenti

        ' Working copies of one bank row's amounts. Converting these Int64 copies leaves the row's
        ' own values unchanged.
        Dim globale_avere As Int64
        Dim globale_dare As Int64
        Dim globale_esistenza_movimenti_trimestre As Boolean = False

        ' Despite the name, these two accumulate the bank side over every quarter shown and feed
        ' the final TOTALI and BILANCIO rows; the per-quarter sums are globale_dare_trimestre and
        ' globale_avere_trimestre.
        Dim totale_dare_trimestre As Int64 = 0
        Dim totale_avere_trimestre As Int64 = 0

        ' Grand totals of the recalculated side across all quarters, storni included.
        Dim totale_dare_globale As Int64 = 0
        Dim totale_avere_globale As Int64 = 0

        ' Net amounts per competence on the bank side. Creditori is kept as avere minus dare and
        ' the other three as dare minus avere, so a positive creditori net is a credit while a
        ' positive net of the others is a charge. The closing block picks the column from the
        ' sign.
        Dim totale_dare_capitalizzazioni_ric_creditori As Int64 = 0
        Dim totale_dare_capitalizzazioni_ric_debitori As Int64 = 0
        Dim totale_dare_capitalizzazioni_ric_CMS As Int64 = 0
        Dim totale_dare_capitalizzazioni_ric_spese As Int64 = 0

        ' The same four nets for the recalculated side, with the same sign rules; matching storni
        ' also add to debitori, CMS or spese.
        Dim totale_dare_capitalizzazioni_titolo_ric_creditori As Int64 = 0
        Dim totale_dare_capitalizzazioni_titolo_ric_debitori As Int64 = 0
        Dim totale_dare_capitalizzazioni_titolo_ric_CMS As Int64 = 0
        Dim totale_dare_capitalizzazioni_titolo_ric_spese As Int64 = 0

        Dim anno_ric As Integer = ANNO
        Dim quarto_ric As Byte = QUARTO
        Do
            ' And binds tighter than Or, so the loop stops once the year passes ANNO_END, or once
            ' the quarter passes QUARTO_END within ANNO_END. With ANNO_END 2005 and QUARTO_END 2,
            ' the last quarter shown is 2-2005. A start later than the end shows no quarter and
            ' leads to the empty-report message.
            If anno_ric > ANNO_END Or anno_ric = ANNO_END And quarto_ric > QUARTO_END Then
                Exit Do
            End If
            ' A hard bound that does not depend on ANNO_END, so the loop ends even when ANNO_END
            ' lies beyond 2100.
            If anno_ric > 2100 Then
                Exit Do
            End If

            ' Per-quarter sums for each side; they are printed in that quarter's Totale Trim. and
            ' Bilancio Trim. rows and then discarded.
            Dim globale_dare_ric_trimestre As Int64 = 0
            Dim globale_avere_ric_trimestre As Int64 = 0

            Dim globale_avere_trimestre As Int64 = 0
            Dim globale_dare_trimestre As Int64 = 0

            ' Each flag records whether its side wrote at least one row this quarter; when neither
            ' did, the quarter's label row is removed at the end of the pass.
            Dim esistenza_movimenti_trimestre As Boolean = False
            Dim esistenza_movimenti_ricalcolo_trimestre As Boolean = False

            ' A fresh italic style per quarter, shared by the Totale Trim. and Bilancio Trim.
            ' cells of both sides.
            Dim cella_style_italic As DataGridViewCellStyle = New DataGridViewCellStyle
            cella_style_italic.Font = New Font(m_DataGrid.Font, FontStyle.Italic)

            ' Opens the quarter's first row. Both sides begin writing here, so the label shares a
            ' row with the first movement of either side, and both row counters start from it.
            Aggiungi_riga()
            Dim row_index_inizio_trimestre As Integer = m_row_index

            Scrivi_cella(quarto_ric.ToString & "-" & anno_ric.ToString, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight) 'trimestre

            Scrivi_cella("", tipo_formato.testo)
            Dim row_index_trimestre As Integer = row_index_inizio_trimestre
            Dim row_index_ric_trimestre As Integer = row_index_inizio_trimestre

            ' Amounts taken from the bank's rettifica rows this quarter; they are later subtracted
            ' from a single recalculated spese row and shown as separate rows. The bank row's
            ' avere goes to the debitori and CMS-avere totals, and its dare to the creditori and
            ' CMS-dare totals.
            Dim totale_rettifiche_interessi_debitori As Int64 = 0
            Dim totale_rettifiche_CMS_avere As Int64 = 0
            Dim totale_rettifiche_CMS_dare As Int64 = 0
            Dim totale_rettifiche_interessi_creditori As Int64 = 0

            ' The bank side is filled only when the account has this quarter and reports it as
            ' consistent; otherwise the left block stays empty and the recalculated side alone can
            ' fill the quarter.
            If IsNothing(m_conto.get_trimestre(anno_ric, quarto_ric)) = False AndAlso m_conto.get_trimestre(anno_ric, quarto_ric).IsConsistente = True Then

                lista_competenze_cartacee = m_conto.get_trimestre(anno_ric, quarto_ric).lista_competenze_cartacee
                ' Iterates by position rather than For Each, because the index itself is matched
                ' against tipo_competenza below.
                For posizione_competenza = 0 To lista_competenze_cartacee.Count - 1

                    riga = lista_competenze_cartacee(posizione_competenza)

                    ' Rows with both amounts zero are skipped: they are not printed, not summed
                    ' and do not count as movements.
                    If riga.avere <> 0 Or riga.dare <> 0 Then
                        esistenza_movimenti_trimestre = True

                        globale_avere = riga.avere
                        globale_dare = riga.dare

                        ' Converts only when the quarter's currency differs from the requested
                        ' one; a quarter already in that currency passes its amounts through
                        ' unchanged.
                        If m_conto.get_trimestre(anno_ric, quarto_ric).tipo_valuta = VALUTA_LIRE And l_tipo_valuta = VALUTA_EURO Then
                            riga_movimenti.Converti_Lira2Euro(globale_avere)
                            riga_movimenti.Converti_Lira2Euro(globale_dare)
                        ElseIf m_conto.get_trimestre(anno_ric, quarto_ric).tipo_valuta = VALUTA_EURO And l_tipo_valuta = VALUTA_LIRE Then
                            riga_movimenti.Converti_Euro2Lira(globale_avere)
                            riga_movimenti.Converti_Euro2Lira(globale_dare)
                        End If

                        ' Classification is by position. For example, avere 120 and dare 20 at
                        ' position tipo_competenza.tasso_credito add 100 to the creditori net,
                        ' while the same amounts at tasso_debito subtract 100 from the debitori
                        ' net.
                        If posizione_competenza = tipo_competenza.tasso_debito Then
                            totale_dare_capitalizzazioni_ric_debitori += globale_dare - globale_avere
                        ElseIf posizione_competenza = tipo_competenza.CMS Then
                            totale_dare_capitalizzazioni_ric_CMS += globale_dare - globale_avere
                        ElseIf posizione_competenza = tipo_competenza.tasso_credito Then
                            totale_dare_capitalizzazioni_ric_creditori += globale_avere - globale_dare
                        Else
                            totale_dare_capitalizzazioni_ric_spese += globale_dare - globale_avere
                            ' Every other position counts as spese. Among those rows, bank
                            ' rettifica rows are also collected into the rettifica totals used
                            ' later when rebuilding the recalculated spese row.
                            If riga.descrizione = tipo_operazione.rettifica_interessi_banca Then
                                totale_rettifiche_interessi_debitori += globale_avere
                                totale_rettifiche_interessi_creditori += globale_dare
                            ElseIf riga.descrizione = tipo_operazione.rettifica_CMS_banca Then
                                totale_rettifiche_CMS_avere += globale_avere
                                totale_rettifiche_CMS_dare += globale_dare
                            End If

                        End If

                        ' On every row after the quarter's first, the two leading cells are
                        ' skipped so the dates fall in indexes 2 and 3, as they do on the label
                        ' row.
                        If row_index_inizio_trimestre < m_row_index Then
                            Scrivi_cella("", tipo_formato.testo)
                            Scrivi_cella("", tipo_formato.testo)
                        End If



                        Scrivi_cella(riga.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight) 'trimestre
                        Scrivi_cella(riga.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight) 'trimestre


                        Scrivi_cella(globale_dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) 'dare
                        Scrivi_cella(globale_avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) 'avere
                        Scrivi_cella(riga_movimenti.descrizione2stringa(riga.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight) 'descrizione
                        Scrivi_cella(riga.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight) 'nota

                        ' The same converted amounts feed both the running bank total for the
                        ' final TOTALI row and this quarter's Totale Trim. row.
                        totale_dare_trimestre += globale_dare
                        totale_avere_trimestre += globale_avere
                        globale_avere_trimestre += globale_avere
                        globale_dare_trimestre += globale_dare
                        ' Counts the rows the bank side uses, so the end of the pass can tell
                        ' which side ran longer.
                        row_index_trimestre += 1

                        Aggiungi_riga()
                    End If
                Next

                ' Two italic summary rows close the bank side. Totale Trim. sits in index 3 with
                ' dare and avere in 4 and 5, then Bilancio Trim. puts the net under whichever side
                ' is larger.
                If esistenza_movimenti_trimestre Then
                    If row_index_inizio_trimestre < m_row_index Then
                        Scrivi_cella("", tipo_formato.testo)
                        Scrivi_cella("", tipo_formato.testo)
                    End If
                    Scrivi_cella("", tipo_formato.testo)

                    ' The style is set on the cell at m_col_index before Scrivi_cella writes
                    ' there, so it lands on the cell written next.
                    m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = cella_style_italic
                    Scrivi_cella("Totale Trim.", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = cella_style_italic
                    Scrivi_cella(globale_dare_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = cella_style_italic
                    Scrivi_cella(globale_avere_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    row_index_trimestre += 1
                    Aggiungi_riga()

                    If row_index_inizio_trimestre < m_row_index Then
                        Scrivi_cella("", tipo_formato.testo)
                        Scrivi_cella("", tipo_formato.testo)
                    End If
                    Scrivi_cella("", tipo_formato.testo)

                    m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = cella_style_italic
                    Scrivi_cella("Bilancio Trim.", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    ' Ties go to the dare column, so an exactly balanced quarter shows 0 under
                    ' DARE. With dare 300 and avere 450, DARE stays blank and AVERE shows 150.
                    If globale_dare_trimestre >= globale_avere_trimestre Then
                        m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = cella_style_italic
                        Scrivi_cella(globale_dare_trimestre - globale_avere_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Else
                        Scrivi_cella("", tipo_formato.testo)
                        m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = cella_style_italic
                        Scrivi_cella(globale_avere_trimestre - globale_dare_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    End If
                    row_index_trimestre += 1
                    Aggiungi_riga()
                End If
            End If

            'stampa la riga delle capitalizzazioni trimestrali
            Dim lista_competenze_cartacee_ric As New List(Of riga_movimenti)

            'creditori
            'da competenze
            If IsNothing(m_capitalizzazioni_creditori(anno_ric - ANNO_OFFSET, quarto_ric - 1)) = False Then

                ' The arrays are indexed by year minus ANNO_OFFSET and by quarter minus 1, so
                ' quarters 1 to 4 map to 0 to 3. The stored list is converted in place. Its flag
                ' changes only after all four lists of the quarter are processed, so that one flag
                ' decides the conversion for creditori, debitori, CMS and spese alike.
                If m_capitalizzazioni_valuta(anno_ric - ANNO_OFFSET, quarto_ric - 1) = VALUTA_LIRE And l_tipo_valuta = VALUTA_EURO Then
                    riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_creditori(anno_ric - ANNO_OFFSET, quarto_ric - 1))
                ElseIf m_capitalizzazioni_valuta(anno_ric - ANNO_OFFSET, quarto_ric - 1) = VALUTA_EURO And l_tipo_valuta = VALUTA_LIRE Then
                    riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_creditori(anno_ric - ANNO_OFFSET, quarto_ric - 1))
                End If

                ' Each non-zero row is queued for display; the creditori net takes avere minus
                ' dare, the same sign kept on the bank side.
                For Each riga In m_capitalizzazioni_creditori(anno_ric - ANNO_OFFSET, quarto_ric - 1)
                    If riga.avere <> 0 Or riga.dare <> 0 Then
                        totale_dare_capitalizzazioni_titolo_ric_creditori += riga.avere - riga.dare
                        esistenza_movimenti_ricalcolo_trimestre = True
                        lista_competenze_cartacee_ric.Add(riga)

                        totale_dare_globale += riga.dare
                        totale_avere_globale += riga.avere

                        globale_avere_ric_trimestre += riga.avere
                        globale_dare_ric_trimestre += riga.dare
                    End If
                Next
            End If


            'debitori
            'da competenze
            If IsNothing(m_capitalizzazioni_debitori(anno_ric - ANNO_OFFSET, quarto_ric - 1)) = False Then

                If m_capitalizzazioni_valuta(anno_ric - ANNO_OFFSET, quarto_ric - 1) = VALUTA_LIRE And l_tipo_valuta = VALUTA_EURO Then
                    riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_debitori(anno_ric - ANNO_OFFSET, quarto_ric - 1))
                ElseIf m_capitalizzazioni_valuta(anno_ric - ANNO_OFFSET, quarto_ric - 1) = VALUTA_EURO And l_tipo_valuta = VALUTA_LIRE Then
                    riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_debitori(anno_ric - ANNO_OFFSET, quarto_ric - 1))
                End If

                For Each riga In m_capitalizzazioni_debitori(anno_ric - ANNO_OFFSET, quarto_ric - 1)
                    If riga.avere <> 0 Or riga.dare <> 0 Then
                        ' Debitori rows add dare minus avere to their net and are otherwise queued
                        ' and summed like creditori rows.
                        totale_dare_capitalizzazioni_titolo_ric_debitori += riga.dare - riga.avere
                        esistenza_movimenti_ricalcolo_trimestre = True
                        lista_competenze_cartacee_ric.Add(riga)

                        totale_dare_globale += riga.dare
                        totale_avere_globale += riga.avere
                        globale_avere_ric_trimestre += riga.avere
                        globale_dare_ric_trimestre += riga.dare
                    End If
                Next
            End If

            'CMS
            If IsNothing(m_capitalizzazioni_CMS(anno_ric - ANNO_OFFSET, quarto_ric - 1)) = False Then

                If m_capitalizzazioni_valuta(anno_ric - ANNO_OFFSET, quarto_ric - 1) = VALUTA_LIRE And l_tipo_valuta = VALUTA_EURO Then
                    riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_CMS(anno_ric - ANNO_OFFSET, quarto_ric - 1))
                ElseIf m_capitalizzazioni_valuta(anno_ric - ANNO_OFFSET, quarto_ric - 1) = VALUTA_EURO And l_tipo_valuta = VALUTA_LIRE Then
                    riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_CMS(anno_ric - ANNO_OFFSET, quarto_ric - 1))
                End If

                For Each riga In m_capitalizzazioni_CMS(anno_ric - ANNO_OFFSET, quarto_ric - 1)
                    If riga.avere <> 0 Or riga.dare <> 0 Then
                        ' CMS rows follow the same pattern as debitori, with their net kept as
                        ' dare minus avere.
                        totale_dare_capitalizzazioni_titolo_ric_CMS += riga.dare - riga.avere
                        esistenza_movimenti_ricalcolo_trimestre = True
                        lista_competenze_cartacee_ric.Add(riga)

                        totale_dare_globale += riga.dare
                        totale_avere_globale += riga.avere
                        globale_avere_ric_trimestre += riga.avere
                        globale_dare_ric_trimestre += riga.dare
                    End If
                Next
            End If

            If IsNothing(m_capitalizzazioni_spese(anno_ric - ANNO_OFFSET, quarto_ric - 1)) = False Then

                If m_capitalizzazioni_valuta(anno_ric - ANNO_OFFSET, quarto_ric - 1) = VALUTA_LIRE And l_tipo_valuta = VALUTA_EURO Then
                    riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_spese(anno_ric - ANNO_OFFSET, quarto_ric - 1))
                ElseIf m_capitalizzazioni_valuta(anno_ric - ANNO_OFFSET, quarto_ric - 1) = VALUTA_EURO And l_tipo_valuta = VALUTA_LIRE Then
                    riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_spese(anno_ric - ANNO_OFFSET, quarto_ric - 1))
                End If

                ' With exactly one spese row, that row is split into a net spese row plus up to
                ' two rettifica rows built from this quarter's bank rettifiche. With any other
                ' count, the rows are shown as stored.
                If m_capitalizzazioni_spese(anno_ric - ANNO_OFFSET, quarto_ric - 1).Count = 1 Then
                    ' Works on a clone so the stored spese row keeps its amounts; flag_ordine is
                    ' copied over because the sort below places the split rows by it.
                    riga = m_capitalizzazioni_spese(anno_ric - ANNO_OFFSET, quarto_ric - 1)(0).Clone
                    riga.flag_ordine = m_capitalizzazioni_spese(anno_ric - ANNO_OFFSET, quarto_ric - 1)(0).flag_ordine
                    ' Takes out the amounts that the rettifica rows below will carry. For example,
                    ' dare 50 with creditori rettifiche 20 and CMS dare 0 leaves dare 30, and the
                    ' 20 reappears on the interest rettifica row, so the rows still add up to 50.
                    riga.dare = riga.dare - (totale_rettifiche_interessi_creditori + totale_rettifiche_CMS_dare)
                    riga.avere = riga.avere - (totale_rettifiche_interessi_debitori + totale_rettifiche_CMS_avere)

                    ' A negative side is moved to the other side as a positive amount, and dare
                    ' minus avere stays the same. For example, dare 100 and avere -30 become dare
                    ' 130 and avere 0, while dare -10 and avere -40 become dare 40 and avere 10.
                    If riga.avere < 0 And riga.dare >= 0 Then
                        Dim swap_dare_local As Int64 = riga.avere
                        riga.avere = 0
                        riga.dare -= swap_dare_local
                    ElseIf riga.avere >= 0 And riga.dare < 0 Then
                        Dim swap_dare_local As Int64 = riga.dare
                        riga.dare = 0
                        riga.avere -= swap_dare_local
                    ElseIf riga.avere < 0 And riga.dare < 0 Then
                        Dim swap_dare_local As Int64 = riga.avere
                        riga.avere = -riga.dare
                        riga.dare = -swap_dare_local

                    End If

                    ' A row that nets to zero after subtraction is dropped. Otherwise its
                    ' descrizione becomes storno_avere when avere exceeds dare and
                    ' spese_trimestrali when it does not, and the wording in nota is swapped in
                    ' the matching direction.
                    If riga.avere <> 0 Or riga.dare <> 0 Then
                        totale_dare_capitalizzazioni_titolo_ric_spese += riga.dare - riga.avere
                        If riga.avere > riga.dare Then
                            riga.descrizione = tipo_operazione.storno_avere
                            riga.nota = Replace(riga.nota, "spese", "storni (avere)")
                        Else
                            riga.descrizione = tipo_operazione.spese_trimestrali
                            riga.nota = Replace(riga.nota, "storni (avere)", "spese")
                        End If
                        esistenza_movimenti_ricalcolo_trimestre = True
                        lista_competenze_cartacee_ric.Add(riga)

                        totale_dare_globale += riga.dare
                        totale_avere_globale += riga.avere

                        globale_avere_ric_trimestre += riga.avere
                        globale_dare_ric_trimestre += riga.dare

                    End If

                    ' The interest rettifica row sorts right after the spese row through
                    ' flag_ordine + 1. Its dare comes from the creditori rettifiche total and its
                    ' avere from the debitori total.
                    Dim riga_rettifica_int As riga_movimenti = m_capitalizzazioni_spese(anno_ric - ANNO_OFFSET, quarto_ric - 1)(0).Clone
                    riga_rettifica_int.flag_ordine = m_capitalizzazioni_spese(anno_ric - ANNO_OFFSET, quarto_ric - 1)(0).flag_ordine + 1
                    riga_rettifica_int.dare = totale_rettifiche_interessi_creditori
                    riga_rettifica_int.avere = totale_rettifiche_interessi_debitori

                    If riga_rettifica_int.avere <> 0 Or riga_rettifica_int.dare <> 0 Then
                        totale_dare_capitalizzazioni_titolo_ric_spese += riga_rettifica_int.dare - riga_rettifica_int.avere
                        ' Both branches give the same descrizione; only the nota wording follows
                        ' which side is larger.
                        If riga_rettifica_int.avere > riga_rettifica_int.dare Then
                            riga_rettifica_int.descrizione = tipo_operazione.rettifica_interessi_banca
                            riga_rettifica_int.nota = Replace(riga_rettifica_int.nota, "spese", "storni (avere)")
                        Else
                            riga_rettifica_int.descrizione = tipo_operazione.rettifica_interessi_banca
                            riga_rettifica_int.nota = Replace(riga_rettifica_int.nota, "storni (avere)", "spese")
                        End If
                        esistenza_movimenti_ricalcolo_trimestre = True
                        lista_competenze_cartacee_ric.Add(riga_rettifica_int)

                        totale_dare_globale += riga_rettifica_int.dare
                        totale_avere_globale += riga_rettifica_int.avere

                        globale_avere_ric_trimestre += riga_rettifica_int.avere
                        globale_dare_ric_trimestre += riga_rettifica_int.dare
                    End If

                    ' The CMS rettifica row sorts after the interest row through flag_ordine + 2,
                    ' and carries the CMS dare and avere rettifiche.
                    Dim riga_rettifica_cms As riga_movimenti = m_capitalizzazioni_spese(anno_ric - ANNO_OFFSET, quarto_ric - 1)(0).Clone
                    riga_rettifica_cms.flag_ordine = m_capitalizzazioni_spese(anno_ric - ANNO_OFFSET, quarto_ric - 1)(0).flag_ordine + 2
                    riga_rettifica_cms.dare = totale_rettifiche_CMS_dare
                    riga_rettifica_cms.avere = totale_rettifiche_CMS_avere

                    If riga_rettifica_cms.avere <> 0 Or riga_rettifica_cms.dare <> 0 Then
                        totale_dare_capitalizzazioni_titolo_ric_spese += riga_rettifica_cms.dare - riga_rettifica_cms.avere
                        If riga_rettifica_cms.avere > riga_rettifica_cms.dare Then
                            riga_rettifica_cms.descrizione = tipo_operazione.rettifica_CMS_banca
                            riga_rettifica_cms.nota = Replace(riga_rettifica_cms.nota, "spese", "storni (avere)")
                        Else
                            riga_rettifica_cms.descrizione = tipo_operazione.rettifica_CMS_banca
                            riga_rettifica_cms.nota = Replace(riga_rettifica_cms.nota, "storni (avere)", "spese")
                        End If
                        esistenza_movimenti_ricalcolo_trimestre = True
                        lista_competenze_cartacee_ric.Add(riga_rettifica_cms)

                        totale_dare_globale += riga_rettifica_cms.dare
                        totale_avere_globale += riga_rettifica_cms.avere

                        globale_avere_ric_trimestre += riga_rettifica_cms.avere
                        globale_dare_ric_trimestre += riga_rettifica_cms.dare
                    End If


                Else

                    ' With zero or several spese rows no split takes place: each non-zero row is
                    ' shown as stored.
                    For Each riga In m_capitalizzazioni_spese(anno_ric - ANNO_OFFSET, quarto_ric - 1)
                        If riga.avere <> 0 Or riga.dare <> 0 Then
                            totale_dare_capitalizzazioni_titolo_ric_spese += riga.dare - riga.avere
                            esistenza_movimenti_ricalcolo_trimestre = True
                            lista_competenze_cartacee_ric.Add(riga)

                            totale_dare_globale += riga.dare
                            totale_avere_globale += riga.avere
                            globale_avere_ric_trimestre += riga.avere
                            globale_dare_ric_trimestre += riga.dare
                        End If
                    Next
                End If
            End If
            ' A storno is taken only when its valuta date equals the quarter's data_fine_solare
            ' and it is flagged by IsRettificaUsuraCMS, IsRettificaUsuraSpese or
            ' IsRettificaUsuraInteressi; other storni are ignored here.
            If IsNothing(m_parametri.lista_storni) = False Then
                For Each storno As riga_movimenti In m_parametri.lista_storni
                    If dati_trimestre.data_fine_solare(anno_ric, quarto_ric) = storno.valuta Then
                        If storno.IsRettificaUsuraCMS OrElse storno.IsRettificaUsuraSpese OrElse storno.IsRettificaUsuraInteressi Then
                            ' The storno is cloned so the list in m_parametri keeps its amounts.
                            ' It is converted only toward lire and otherwise shown as stored, so
                            ' the code treats storni as euro amounts.
                            Dim riga_storno As riga_movimenti = storno.Clone
                            If l_tipo_valuta = VALUTA_LIRE Then
                                riga_movimenti.Converti_Euro2Lira(riga_storno)
                            End If
                            ' Interest storni go to the debitori net, CMS storni to the CMS net
                            ' and the rest to the spese net, each as dare minus avere.
                            If riga_storno.IsRettificaUsuraInteressi Then
                                totale_dare_capitalizzazioni_titolo_ric_debitori += riga_storno.dare - riga_storno.avere
                            ElseIf riga_storno.IsRettificaUsuraCMS Then
                                totale_dare_capitalizzazioni_titolo_ric_CMS += riga_storno.dare - riga_storno.avere
                            Else
                                totale_dare_capitalizzazioni_titolo_ric_spese += riga_storno.dare - riga_storno.avere
                            End If
                            esistenza_movimenti_ricalcolo_trimestre = True
                            lista_competenze_cartacee_ric.Add(riga_storno)

                            totale_dare_globale += riga_storno.dare
                            totale_avere_globale += riga_storno.avere
                            globale_avere_ric_trimestre += riga_storno.avere
                            globale_dare_ric_trimestre += riga_storno.dare
                        End If
                    End If
                Next
            End If


            ' Rewinds to the quarter's first row so the recalculated side is written beside the
            ' bank side, starting on the label row.
            m_row_index = row_index_inizio_trimestre


            If esistenza_movimenti_ricalcolo_trimestre Then
                ' Display order follows flag_ordine through comparatore rather than the order of
                ' collection; the split spese rows depend on their +1 and +2 offsets here.
                lista_competenze_cartacee_ric.Sort(AddressOf comparatore.ComparaMovimentiByFlagOrdine)
                For Each riga In lista_competenze_cartacee_ric
                    ' Every row restarts at index 9, past the bank block and the spacer, wherever
                    ' the previous write left the column cursor.
                    m_col_index = 9
                    Scrivi_cella(riga.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight) 'trimestre
                    Scrivi_cella(riga.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight) 'trimestre

                    Scrivi_cella(riga.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) 'dare
                    Scrivi_cella(riga.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) 'avere
                    Scrivi_cella(riga_movimenti.descrizione2stringa(riga.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight) 'descrizione
                    Scrivi_cella(riga.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight) 'nota

                    row_index_ric_trimestre += 1
                    Aggiungi_riga()
                Next
                lista_competenze_cartacee_ric.Clear()
                ' On this side the summary label sits at index 10, under DATA VALUTA, with the
                ' amounts under DARE and AVERE.
                m_col_index = 10
                m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = cella_style_italic
                Scrivi_cella("Totale Trim.", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = cella_style_italic
                Scrivi_cella(globale_dare_ric_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = cella_style_italic
                Scrivi_cella(globale_avere_ric_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                row_index_ric_trimestre += 1
                Aggiungi_riga()

                ' The whole Bilancio Trim. row is made italic through its default style, whereas
                ' the Totale Trim. row styles single cells.
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = cella_style_italic
                m_col_index = 10
                m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = cella_style_italic
                Scrivi_cella("Bilancio Trim.", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ' Same tie rule as on the bank side: equal sums show 0 under DARE.
                If globale_dare_ric_trimestre >= globale_avere_ric_trimestre Then
                    m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = cella_style_italic
                    Scrivi_cella(globale_dare_ric_trimestre - globale_avere_ric_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella("", tipo_formato.testo)
                    m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = cella_style_italic
                    Scrivi_cella(globale_avere_ric_trimestre - globale_dare_ric_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If
                row_index_ric_trimestre += 1
                Aggiungi_riga()
            End If
            lista_competenze_cartacee_ric = Nothing
            ' Records that this quarter's stored lists are now in l_tipo_valuta. A later call in
            ' the same currency skips conversion, while a call in the other currency converts them
            ' back.
            If m_capitalizzazioni_valuta(anno_ric - ANNO_OFFSET, quarto_ric - 1) = VALUTA_LIRE And l_tipo_valuta = VALUTA_EURO Then
                m_capitalizzazioni_valuta(anno_ric - ANNO_OFFSET, quarto_ric - 1) = VALUTA_EURO
            ElseIf m_capitalizzazioni_valuta(anno_ric - ANNO_OFFSET, quarto_ric - 1) = VALUTA_EURO And l_tipo_valuta = VALUTA_LIRE Then
                m_capitalizzazioni_valuta(anno_ric - ANNO_OFFSET, quarto_ric - 1) = VALUTA_LIRE
            End If


            ' When either side wrote rows, the cursor moves to the larger of the two row counters
            ' so the next quarter starts below the longer side. For example, four bank movements
            ' plus two summary rows reach six rows below the label, against three for one
            ' recalculated row, so six wins.
            If esistenza_movimenti_trimestre = True Or esistenza_movimenti_ricalcolo_trimestre = True Then
                globale_esistenza_movimenti_trimestre = True
                If row_index_ric_trimestre > row_index_trimestre Then
                    m_row_index = row_index_ric_trimestre
                Else
                    m_row_index = row_index_trimestre
                End If

            Else

                ' A quarter with nothing on either side loses its label row. The cursor still
                ' points at that row here, because it was rewound and nothing was written after
                ' it.
                m_DataGrid.Rows.RemoveAt(m_row_index)
                m_row_index -= 1

            End If

            ' Moves on one quarter; after quarter 4 it rolls over to quarter 1 of the next year.
            quarto_ric = CByte(quarto_ric + 1)
            If quarto_ric > 4 Then
                anno_ric += 1
                quarto_ric = 1
            End If
        Loop


        'Pulizia
        For rindex = m_DataGrid.Rows.Count - 1 To 0 Step -1
            ' Working upward from the last row, a row is removed when it has no dates on either
            ' side and no label in indexes 3 or 10. The loop stops at the first row that has any
            ' of these. Summary rows survive because their labels sit in indexes 3 and 10.
            If String.IsNullOrEmpty(m_DataGrid.Rows(rindex).Cells(2).FormattedValue.ToString) AndAlso _
                String.IsNullOrEmpty(m_DataGrid.Rows(rindex).Cells(3).FormattedValue.ToString) AndAlso _
                String.IsNullOrEmpty(m_DataGrid.Rows(rindex).Cells(9).FormattedValue.ToString) AndAlso _
                String.IsNullOrEmpty(m_DataGrid.Rows(rindex).Cells(10).FormattedValue.ToString) Then
                m_DataGrid.Rows.RemoveAt(rindex)
            Else
                Exit For
            End If
        Next


        lista_competenze_cartacee = Nothing
        riga = Nothing

        ' When no quarter produced a row, the two-sided layout is replaced by five plain columns
        ' and one message, written to the middle column (index 2) of the second row.
        If globale_esistenza_movimenti_trimestre = False Then
            ' Columns are removed from the last index down, so the indexes still to be visited
            ' stay valid.
            For c_index = m_DataGrid.Columns.Count - 1 To 0 Step -1
                m_DataGrid.Columns(c_index).Dispose()
                m_DataGrid.Columns.RemoveAt(c_index)
            Next
            For New_col_count = 1 To 5
                Dim New_col As New DataGridViewTextBoxColumn
                With New_col

                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                End With
                m_DataGrid.Columns.Add(New_col)
            Next
            m_row_index = -1
            m_col_index = 0
            Aggiungi_riga()
            Aggiungi_riga()
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Exit Sub
        End If
        ' The cursor goes to the last row left after trimming, and the totals block is added below
        ' it; two rows are opened before writing, and the first is left empty.
        m_row_index = m_DataGrid.Rows.Count - 1



        Aggiungi_riga()
        Aggiungi_riga()

        ' A bold style shared by every row of the totals block.
        Dim cella_style As DataGridViewCellStyle = New DataGridViewCellStyle
        cella_style.Font = New Font(m_DataGrid.Font, FontStyle.Bold)

        m_DataGrid.Rows(m_row_index).DefaultCellStyle = cella_style
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        ' TOTALI shows the bank total over all quarters shown on the left and totale_dare_globale
        ' and totale_avere_globale on the right, each under its side's DARE and AVERE.
        Scrivi_cella("TOTALI", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        Scrivi_cella(totale_dare_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) 'dare
        Scrivi_cella(totale_avere_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) 'avere
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("TOTALI", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        Scrivi_cella(totale_dare_globale, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) 'dare
        Scrivi_cella(totale_avere_globale, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) 'avere


        Aggiungi_riga()

        m_DataGrid.Rows(m_row_index).DefaultCellStyle = cella_style

        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("BILANCIO", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        ' The strict > sends a tie to AVERE as 0, unlike the per-quarter balances, which send ties
        ' to DARE.
        If totale_dare_trimestre > totale_avere_trimestre Then
            Scrivi_cella(totale_dare_trimestre - totale_avere_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) 'dare
            Scrivi_cella("", tipo_formato.testo)
        Else
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella(totale_avere_trimestre - totale_dare_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) 'avere
        End If

        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("BILANCIO", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        If totale_dare_globale > totale_avere_globale Then
            Scrivi_cella(totale_dare_globale - totale_avere_globale, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) 'dare
            Scrivi_cella("", tipo_formato.testo)
        Else
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella(totale_avere_globale - totale_dare_globale, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) 'avere
        End If


        Aggiungi_riga()
        Aggiungi_riga()

        m_DataGrid.Rows(m_row_index).DefaultCellStyle = cella_style
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)

        ' Each per-competence net is printed as one non-negative amount, in the column chosen by
        ' its sign. Creditori are kept as avere minus dare, so a net of 100 prints 0 under DARE
        ' and 100 under AVERE, while a net of -40 prints 40 and 0.
        Scrivi_cella("TOTALI PER COMPETENZA", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        Scrivi_cella("Int. creditori", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

        If totale_dare_capitalizzazioni_ric_creditori > 0 Then
            Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(totale_dare_capitalizzazioni_ric_creditori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella(-totale_dare_capitalizzazioni_ric_creditori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        End If
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("TOTALI PER COMPETENZA", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        Scrivi_cella("Int. creditori", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

        ' The recalculated creditori net follows the same rule: positive goes under AVERE, zero or
        ' negative goes, negated, under DARE.
        If totale_dare_capitalizzazioni_titolo_ric_creditori > 0 Then
            Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(totale_dare_capitalizzazioni_titolo_ric_creditori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella(-totale_dare_capitalizzazioni_titolo_ric_creditori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        End If
        Aggiungi_riga()

        m_DataGrid.Rows(m_row_index).DefaultCellStyle = cella_style
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("Int. debitori", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        ' Debitori, CMS and spese nets are kept as dare minus avere, so a positive net goes under
        ' DARE; a zero net prints 0 in both columns.
        If totale_dare_capitalizzazioni_ric_debitori > 0 Then
            Scrivi_cella(totale_dare_capitalizzazioni_ric_debitori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella((0), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella((0), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(-totale_dare_capitalizzazioni_ric_debitori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        End If
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("Int. debitori", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        If totale_dare_capitalizzazioni_titolo_ric_debitori > 0 Then
            Scrivi_cella(totale_dare_capitalizzazioni_titolo_ric_debitori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella((0), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella((0), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(-totale_dare_capitalizzazioni_titolo_ric_debitori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        End If
        Aggiungi_riga()

        m_DataGrid.Rows(m_row_index).DefaultCellStyle = cella_style
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("CMS", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        ' The CMS net on the bank side comes only from the row at position tipo_competenza.CMS in
        ' each quarter's list.
        If totale_dare_capitalizzazioni_ric_CMS > 0 Then
            Scrivi_cella(totale_dare_capitalizzazioni_ric_CMS, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella((0), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella((0), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(-totale_dare_capitalizzazioni_ric_CMS, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        End If

        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("CMS", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        ' The recalculated CMS net includes the stored CMS rows and the CMS storni; CMS rettifica
        ' rows split off spese count under spese instead.
        If totale_dare_capitalizzazioni_titolo_ric_CMS > 0 Then
            Scrivi_cella(totale_dare_capitalizzazioni_titolo_ric_CMS, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella((0), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella((0), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(-totale_dare_capitalizzazioni_titolo_ric_CMS, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        End If

        Aggiungi_riga()

        m_DataGrid.Rows(m_row_index).DefaultCellStyle = cella_style
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("Spese", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        ' The bank spese net covers every position other than debitori, CMS and creditori, bank
        ' rettifica rows included.
        If totale_dare_capitalizzazioni_ric_spese > 0 Then
            Scrivi_cella(totale_dare_capitalizzazioni_ric_spese, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella((0), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella((0), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(-totale_dare_capitalizzazioni_ric_spese, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        End If

        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)
        Scrivi_cella("", tipo_formato.testo)

        Scrivi_cella("Spese", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        ' The recalculated spese net includes the split spese row, both rettifica rows and any
        ' spese storni, so it can differ from the bank figure even when the stored spese match.
        If totale_dare_capitalizzazioni_titolo_ric_spese > 0 Then
            Scrivi_cella(totale_dare_capitalizzazioni_titolo_ric_spese, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella((0), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella((0), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(-totale_dare_capitalizzazioni_titolo_ric_spese, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        End If

    End Sub


End Class
