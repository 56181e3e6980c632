' Fills a read-only DataGridView with a quarter-by-quarter comparison of capitalized charges. The
' left side shows the bank's own capitalization rows for each quarter, taken from m_conto. The
' right side shows the capitalizations produced by this calculator, held in arrays indexed by year
' and quarter. The routine runs only after a completed calculation (m_calcolato) and writes
' through the shared cursor fields m_DataGrid, m_row_index and m_col_index, which Aggiungi_riga
' and Scrivi_cella move row by row and cell by cell. Amounts are shown in the requested currency,
' converting between lire and euro per quarter. Each quarter with data gets its movement rows plus
' a quarterly total and balance on both sides, and the grid closes with grand totals, an overall
' balance and a breakdown by category: credit interest, debit interest, CMS and expenses.
Option Explicit On
Option Strict ON

Imports System.Drawing
Imports System.Windows.Forms

Imports CGService.funzioni_varie

Partial Public Class calcolatore_banca
    Implements IDisposable



#Region "GRIGLIE"

#Region "Estratto_Conto"

#Region "Movimenti"


    ''' <summary>
    ''' Aggiorna la griglia di dettaglio delle capitalizzazioni (da banca e da calcolo)
    ''' </summary>
    Public Sub Aggiorna_Griglia_Dettaglio_Capitalizzazioni(ByVal l_DataGrid As DataGridView, ByVal l_tipo_valuta As tipo_valuta, _
                                                Optional ByVal ANNO As Integer = 1900, _
                                                Optional ByVal QUARTO As Byte = 1, _
                                                Optional ByVal ANNO_END As Integer = 2100, _
                                                Optional ByVal QUARTO_END As Byte = 4)



        ' All three guards return before the grid or any field is touched, so a grid passed in
        ' before the calculation has run keeps its previous content.
        If (IsNothing(l_DataGrid)) Then Exit Sub

        If Not m_calcolato Then Exit Sub 'controllo se ho fatto il calcolo precedentemente

        If IsNothing(m_conto) Then Exit Sub

        ' Azzeramento
        m_DataGrid = l_DataGrid
        ' The rest of the method reads rows and cells through m_DataGrid rather than the
        ' parameter, so this field must point at the grid being filled before the first
        ' Aggiungi_riga.
        m_tipo_valuta = l_tipo_valuta

        ' Impostazioni generali
        Pulisci_Griglia(l_DataGrid)

        ' Display-only setup: the user cannot edit cells (ReadOnly with EditProgrammatically), and
        ' cannot add, delete or resize rows. Wrapping is on so the section titles built with
        ' vbCrLf break onto a second line.
        With l_DataGrid
            .ReadOnly = True
            .AllowDrop = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True


            .AllowUserToResizeRows = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ' The headings here are ordinary data rows written below, not column headers, so
            ' copied selections leave header text out.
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

        ' Creazione delle colonne 
        Dim NUM_COLONNE As Integer = 15
        ' Builds 15 text columns whose positions the writing code depends on. Column 0 is the
        ' quarter label and column 1 a narrow gap. Columns 2-7 are the bank side (operation date,
        ' value date, debit, credit, description, note), column 8 is a second narrow gap, and
        ' columns 9-14 repeat the six fields for the calculated side.
        Dim i As Integer
        For i = 1 To NUM_COLONNE
            ' crea le  colonne
            Dim newColumn As New DataGridViewTextBoxColumn
            With newColumn
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .SortMode = DataGridViewColumnSortMode.NotSortable
                ' modifica qui la larghezza delle colonne
                If i = 1 Then
                    ' i counts from 1, so each test here sets column i-1; MinimumWidth stops Fill
                    ' mode from shrinking a column below its set width.
                    .Width = 70
                    .MinimumWidth = 70
                ElseIf (i = 3 Or i = 4 Or i = 10 Or i = 11) Then
                    .Width = 80
                    .MinimumWidth = 80
                ElseIf (i = 5 Or i = 6 Or i = 12 Or i = 13) Then
                    .Width = 80
                    .MinimumWidth = 80
                ElseIf (i = 7 Or i = 14) Then
                    .Width = 170
                    .MinimumWidth = 170
                ElseIf (i = 8 Or i = 15) Then
                    .Width = 180
                    .MinimumWidth = 180
                Else
                    ' Only i=2 and i=9 (columns 1 and 8) reach this branch; taking them out of
                    ' Fill keeps them at 20 pixels as separators while the other columns share the
                    ' remaining width.
                    .Width = 20
                    .MinimumWidth = 20
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                End If
            End With
            m_DataGrid.Columns.Add(newColumn)
        Next


        ' First heading row, made twice as tall for the two-line titles: six blanks put the bank
        ' title in column 6, six more put the calculated title in column 13, both over the
        ' description columns.
        Aggiungi_riga()
        With m_DataGrid.Rows.Item(m_row_index)
            .Height = .Height * 2
        End With
        ' Scrivi_cella writes at m_col_index and then moves one cell right, so the number of
        ' blanks written decides where each title lands.
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("CAPITALIZZAZIONI" & vbCrLf & "(da Banca)", _
                     tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("CAPITALIZZAZIONI" & vbCrLf & "(da Calcolo)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

        ' Second heading row with the column labels, leaving columns 1 and 8 blank as gaps.
        Aggiungi_riga()
        With m_DataGrid.Rows.Item(m_row_index)
            .Height = .Height * 2
        End With
        Scrivi_cella("TRIMESTRE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("DATA OPERAZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DARE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("AVERE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DESCRIZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("DATA OPERAZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DARE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("AVERE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DESCRIZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)


        ' Costruzione sezione per competenze cartacee
        Dim lista_movimenti_competenze_cartacee As List(Of riga_movimenti) = Nothing
        ' Set once any quarter on either side has a movement; if it stays False, the closing
        ' totals section is not drawn at all.
        Dim disegna_totale_movimenti_orig As Boolean = False
        ' Grand totals for the calculated side. t_origine_totali_debitori sums every calculated
        ' dare and t_origine_totali_creditori every calculated avere, whatever the category. The
        ' decurtati_*, cms and spese values are per-category nets.
        Dim t_origine_totali_decurtati_creditori As Long = 0
        Dim t_origine_totali_creditori As Long = 0
        Dim t_origine_totali_decurtati_debitori As Long = 0
        Dim t_origine_totali_debitori As Long = 0
        Dim t_origine_totali_cms As Long = 0
        Dim t_origine_totali_spese As Long = 0

        ' Bank-side grand totals across every quarter in the range, in the displayed currency.
        Dim t_origine_dare_trimestre As Long = 0
        Dim t_origine_avere_trimestre As Long = 0

        ' Per-category nets for the bank side, filled by list position in the quarter loop.
        Dim t_origine_dare_int_creditori As Long = 0
        Dim t_origine_dare_int_debitori As Long = 0
        Dim t_origine_dare_cms As Long = 0
        Dim t_origine_dare_spese As Long = 0
        ' The quarter's first row and the last row each side has reached, so the next quarter
        ' starts below whichever side ran longer.
        Dim t_primo_movimento_trimestre_orig As Integer
        Dim t_ultimo_movimento_trimestre_orig As Integer
        Dim t_ultimo_movimento_trimestre_calc As Integer
        Dim x As Byte
        Dim y As Integer
        Dim r As riga_movimenti


        'CICLO STAMPA - MOVIMENTI CARTACEI 
        y = ANNO
        x = QUARTO
        ' Visits quarters from (ANNO, QUARTO) to (ANNO_END, QUARTO_END) inclusive. For example,
        ' 2000/3 to 2001/1 visits 3-2000, 4-2000 and 1-2001, then stops when x becomes 2 in 2001.
        Do Until y > ANNO_END Or (y = ANNO_END And x > QUARTO_END)
            ' Hard stop after year 2100 regardless of ANNO_END.
            If y > 2100 Then Exit Do

            ' Per-quarter sums for each side, used by the quarterly total and balance rows and
            ' reset on every pass.
            Dim t_trimestre_dare_orig As Long = 0 'CARTACEE
            Dim t_trimestre_avere_orig As Long = 0 'CARTACEE
            Dim t_trimestre_dare_calc As Long = 0 'NON CARTACEE
            Dim t_trimestre_avere_calc As Long = 0 'NON CARTACEE

            Dim movimento_trovato_orig As Boolean = False
            Dim movimento_trovato_calc As Boolean = False

            ' A new italic style each quarter, set on the label and amount cells of the quarterly
            ' total and balance rows.
            Dim cellStyle_totale_mov As New DataGridViewCellStyle()
            cellStyle_totale_mov.Font = New Font(m_DataGrid.Font, FontStyle.Italic)

            ' Row that carries the quarter label; it is removed again at the end of the pass if
            ' neither side finds a movement.
            Aggiungi_riga()


            ' Both side counters start on the label row; each Aggiungi_riga on a side then moves
            ' its counter down one.
            t_primo_movimento_trimestre_orig = m_row_index
            t_ultimo_movimento_trimestre_orig = t_primo_movimento_trimestre_orig
            t_ultimo_movimento_trimestre_calc = t_primo_movimento_trimestre_orig

            ' The label reads quarter-year, e.g. "3-2000". With the blank in column 1 the cursor
            ' now sits on column 2, so the first bank movement shares the label row.
            Scrivi_cella(CStr(x) & "-" & CStr(y), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)


            ' Bank rows appear only when the quarter exists in the account and is flagged
            ' consistent; otherwise the bank side of this quarter stays empty.
            If Not IsNothing(m_conto.get_trimestre(y, x)) Then
                If m_conto.get_trimestre(y, x).IsConsistente Then
                    lista_movimenti_competenze_cartacee = m_conto.get_trimestre(y, x).lista_competenze_cartacee
                    ' The position in lista_competenze_cartacee sets the category: 0 is credit
                    ' interest, 1 debit interest, 2 CMS, and 3 or more expenses. Rows whose
                    ' amounts are both zero are skipped but still use up their index, so the
                    ' mapping holds.
                    For cc = 0 To lista_movimenti_competenze_cartacee.Count - 1
                        r = lista_movimenti_competenze_cartacee(cc)

                        If r.avere <> 0 Or r.dare <> 0 Then

                            movimento_trovato_orig = True ' se ho almeno una riga la flag chi disegna il tot per trimestre cartaceo

                            ' Conversion is applied to these local amounts only when the quarter's
                            ' currency and the requested one differ between lira and euro; equal
                            ' currencies leave them as read.
                            Dim tempAvere As Long = r.avere
                            Dim tempDare As Long = r.dare


                            'converte in euro o lire se richiesto
                            If m_conto.get_trimestre(y, x).tipo_valuta = tipo_valuta.lira And l_tipo_valuta = tipo_valuta.euro Then
                                riga_movimenti.Converti_Lira2Euro(tempAvere)
                                riga_movimenti.Converti_Lira2Euro(tempDare)
                            ElseIf m_conto.get_trimestre(y, x).tipo_valuta = tipo_valuta.euro And l_tipo_valuta = tipo_valuta.lira Then
                                riga_movimenti.Converti_Euro2Lira(tempAvere)
                                riga_movimenti.Converti_Euro2Lira(tempDare)
                            End If

                            ' SOMMO PER AVERE PARZIALE
                            If cc = 1 Then 'interessi debitori
                                ' Debit interest, CMS and expenses are netted as dare minus avere,
                                ' so a positive net means debits exceeded credits.
                                t_origine_dare_int_debitori += (tempDare - tempAvere)
                            ElseIf cc = 2 Then 'cms
                                t_origine_dare_cms += (tempDare - tempAvere)
                            ElseIf cc = 0 Then 'interessi creditori
                                ' Credit interest is netted the other way, avere minus dare; e.g.
                                ' avere 300 and dare 50 adds 250.
                                t_origine_dare_int_creditori += (tempAvere - tempDare)
                            Else 'spese
                                t_origine_dare_spese += (tempDare - tempAvere)
                            End If

                            ' On the label row the cursor is already at column 2; on any later row
                            ' the two blanks first move it past columns 0 and 1.
                            If t_primo_movimento_trimestre_orig < m_row_index Then
                                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                            End If
                            Scrivi_cella(r.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                            Scrivi_cella(r.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                            Scrivi_cella(tempDare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                            Scrivi_cella(tempAvere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                            Scrivi_cella(riga_movimenti.descrizione2stringa(r.descrizione), tipo_formato.testo, 
                                DataGridViewContentAlignment.MiddleRight)
                            Scrivi_cella(r.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                            ' Adds to the bank grand totals as well as the quarter totals below.
                            t_origine_dare_trimestre += tempDare
                            t_origine_avere_trimestre += tempAvere

                            t_trimestre_avere_orig += tempAvere
                            t_trimestre_dare_orig += tempDare

                            ' Counts the row just filled, then opens the next row for the
                            ' following movement.
                            t_ultimo_movimento_trimestre_orig += 1
                            Aggiungi_riga()

                        End If
                    Next cc
                End If
            End If

            ' TOTALE MOVIMENTI ORIGINALI
            If movimento_trovato_orig Then
                ' Bank quarterly total: label in column 3, debit and credit sums in columns 4 and
                ' 5. Each style is set on the cursor's current cell just before Scrivi_cella
                ' writes there, so it lands on the value that follows.
                If t_primo_movimento_trimestre_orig < m_row_index Then
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                End If
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                m_DataGrid.Rows.Item(m_row_index).Cells(m_col_index).Style = cellStyle_totale_mov
                Scrivi_cella("Totale Trim.", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                m_DataGrid.Rows.Item(m_row_index).Cells(m_col_index).Style = cellStyle_totale_mov
                Scrivi_cella(t_trimestre_dare_orig, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                m_DataGrid.Rows.Item(m_row_index).Cells(m_col_index).Style = cellStyle_totale_mov
                Scrivi_cella(t_trimestre_avere_orig, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                ' The total row counts toward the bank side's last row.
                t_ultimo_movimento_trimestre_orig += 1

                Aggiungi_riga()

                If t_primo_movimento_trimestre_orig < m_row_index Then
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                End If
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                m_DataGrid.Rows.Item(m_row_index).Cells(m_col_index).Style = cellStyle_totale_mov
                Scrivi_cella("Bilancio Trim.", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                ' The balance goes under DARE when debits are at least the credits, otherwise
                ' under AVERE after a blank. E.g. dare 400 and avere 150 shows 250 under DARE, and
                ' equal sums show 0 under DARE.
                If t_trimestre_dare_orig >= t_trimestre_avere_orig Then
                    m_DataGrid.Rows.Item(m_row_index).Cells(m_col_index).Style = cellStyle_totale_mov
                    Scrivi_cella(t_trimestre_dare_orig - t_trimestre_avere_orig, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    m_DataGrid.Rows.Item(m_row_index).Cells(m_col_index).Style = cellStyle_totale_mov
                    Scrivi_cella(t_trimestre_avere_orig - t_trimestre_dare_orig, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If

                t_ultimo_movimento_trimestre_orig += 1
                Aggiungi_riga()

            End If

            ' PREPARAZIONE RICALCOLO

            Dim lista_movimenti_dettaglio As New List(Of riga_movimenti)


            ' Capitalizzazioni creditori    
            If Not IsNothing(m_capitalizzazioni_creditori(y - ANNO_OFFSET, x - 1)) Then
                'converte in euro o lire se richiesto
                If m_capitalizzazioni_valuta(y - ANNO_OFFSET, x - 1) = tipo_valuta.lira And l_tipo_valuta = tipo_valuta.euro Then
                    ' The year maps to the arrays' first index through ANNO_OFFSET and the quarter
                    ' to 0-3, so every year in the requested range must fall inside the arrays'
                    ' bounds. Conversion here is called on the stored per-quarter list itself and
                    ' is chosen by the quarter's stored currency flag, which is updated after the
                    ' quarter is drawn.
                    riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_creditori(y - ANNO_OFFSET, x - 1))
                ElseIf m_capitalizzazioni_valuta(y - ANNO_OFFSET, x - 1) = tipo_valuta.euro And l_tipo_valuta = tipo_valuta.lira Then
                    riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_creditori(y - ANNO_OFFSET, x - 1))
                End If

                ' CICLO
                For Each r In m_capitalizzazioni_creditori(y - ANNO_OFFSET, x - 1)
                    ' Each non-zero row is collected for the merged listing and added to the
                    ' quarter sums; credit interest is netted avere minus dare.
                    If r.avere <> 0 Or r.dare <> 0 Then
                        t_origine_totali_decurtati_creditori += r.avere - r.dare  ' trimestre aggiornamento totale creditori
                        movimento_trovato_calc = True ' se ho almeno una riga la flag chi disegna il tot per trimestre cartaceo
                        lista_movimenti_dettaglio.Add(r)
                        ' Calculated grand totals take every dare and avere, whatever the
                        ' category.
                        t_origine_totali_debitori += r.dare
                        t_origine_totali_creditori += r.avere

                        t_trimestre_avere_calc += r.avere
                        t_trimestre_dare_calc += r.dare
                    End If

                Next r
            End If

            ' Capitalizzazioni debitori 
            If Not IsNothing(m_capitalizzazioni_debitori(y - ANNO_OFFSET, x - 1)) Then
                'converte in euro o lire se richiesto
                If m_capitalizzazioni_valuta(y - ANNO_OFFSET, x - 1) = tipo_valuta.lira And l_tipo_valuta = tipo_valuta.euro Then
                    riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_debitori(y - ANNO_OFFSET, x - 1))
                ElseIf m_capitalizzazioni_valuta(y - ANNO_OFFSET, x - 1) = tipo_valuta.euro And l_tipo_valuta = tipo_valuta.lira Then
                    riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_debitori(y - ANNO_OFFSET, x - 1))
                End If

                ' CICLO
                For Each r In m_capitalizzazioni_debitori(y - ANNO_OFFSET, x - 1)
                    If r.avere <> 0 Or r.dare <> 0 Then
                        ' Debit-interest rows, netted dare minus avere, otherwise handled like the
                        ' credit rows.
                        t_origine_totali_decurtati_debitori += r.dare - r.avere  ' trimestre aggiornamento totale debitori
                        movimento_trovato_calc = True  ' se ho almeno una riga la flag chi disegna il tot per trimestre cartaceo
                        lista_movimenti_dettaglio.Add(r)

                        t_origine_totali_debitori += r.dare
                        t_origine_totali_creditori += r.avere

                        t_trimestre_avere_calc += r.avere
                        t_trimestre_dare_calc += r.dare
                    End If

                Next r
            End If

            ' Competenze marturate
            If Not IsNothing(m_capitalizzazioni_CMS(y - ANNO_OFFSET, x - 1)) Then
                'converte in euro o lire se richiesto
                If m_capitalizzazioni_valuta(y - ANNO_OFFSET, x - 1) = tipo_valuta.lira And l_tipo_valuta = tipo_valuta.euro Then
                    ' CMS is converted using the same per-quarter currency flag as the other three
                    ' lists.
                    riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_CMS(y - ANNO_OFFSET, x - 1))
                ElseIf m_capitalizzazioni_valuta(y - ANNO_OFFSET, x - 1) = tipo_valuta.euro And l_tipo_valuta = tipo_valuta.lira Then
                    riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_CMS(y - ANNO_OFFSET, x - 1))
                End If

                ' CICLO
                For Each r In m_capitalizzazioni_CMS(y - ANNO_OFFSET, x - 1)

                    If r.avere <> 0 Or r.dare <> 0 Then

                        ' Netted dare minus avere, like debit interest.
                        t_origine_totali_cms += r.dare - r.avere    ' trimestre aggiornamento totale cms

                        movimento_trovato_calc = True 'forzato a vero

                        lista_movimenti_dettaglio.Add(r)
                        t_origine_totali_debitori += r.dare
                        t_origine_totali_creditori += r.avere

                        t_trimestre_avere_calc += r.avere
                        t_trimestre_dare_calc += r.dare
                    End If

                Next r
            End If

            'Spese
            If Not IsNothing(m_capitalizzazioni_spese(y - ANNO_OFFSET, x - 1)) Then
                'converte in euro o lire se richiesto
                If m_capitalizzazioni_valuta(y - ANNO_OFFSET, x - 1) = tipo_valuta.lira And l_tipo_valuta = tipo_valuta.euro Then
                    riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_spese(y - ANNO_OFFSET, x - 1))
                ElseIf m_capitalizzazioni_valuta(y - ANNO_OFFSET, x - 1) = tipo_valuta.euro And l_tipo_valuta = tipo_valuta.lira Then
                    ' Expenses are converted and collected the same way as the other calculated
                    ' lists.
                    riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_spese(y - ANNO_OFFSET, x - 1))
                End If

                ' CICLO
                For Each r In m_capitalizzazioni_spese(y - ANNO_OFFSET, x - 1)
                    If r.avere <> 0 Or r.dare <> 0 Then

                        ' Netted dare minus avere.
                        t_origine_totali_spese += r.dare - r.avere    ' trimestre aggiornamento totale spese
                        movimento_trovato_calc = True  ' se ho almeno una riga la flag chi disegna il tot per trimestre cartaceo
                        lista_movimenti_dettaglio.Add(r)
                        t_origine_totali_debitori += r.dare
                        t_origine_totali_creditori += r.avere

                        t_trimestre_avere_calc += r.avere
                        t_trimestre_dare_calc += r.dare
                    End If

                Next r

            End If


            ' TOTALE MOVIMENTI RICALCOLATI
            m_row_index = t_primo_movimento_trimestre_orig

            ' The row cursor has been moved back to the quarter's first row, so the calculated
            ' movements start on the label row and run down beside the bank ones. Each row sets
            ' column 9 directly, leaving the bank cells alone.
            If movimento_trovato_calc Then
                ' The four categories are merged into one list and ordered by
                ' ComparaMovimentiByFlagOrdine, so the listing follows that order rather than the
                ' order in which the categories were collected.
                lista_movimenti_dettaglio.Sort(AddressOf comparatore.ComparaMovimentiByFlagOrdine)
                For Each r In lista_movimenti_dettaglio

                    m_col_index = 9
                    Scrivi_cella(r.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(r.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)

                    ' No conversion is applied at this point; the amounts are those held by the
                    ' collected rows.
                    Scrivi_cella(r.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                    Scrivi_cella(r.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                    Scrivi_cella(riga_movimenti.descrizione2stringa(r.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                    Scrivi_cella(r.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                    t_ultimo_movimento_trimestre_calc += 1
                    Aggiungi_riga()
                Next r
                lista_movimenti_dettaglio.Clear()

                ' The calculated total and balance rows mirror the bank ones, shifted to columns
                ' 10-12. The cursor is placed directly on column 10 because this side writes no
                ' leading blanks.
                m_col_index = 10
                m_DataGrid.Rows.Item(m_row_index).Cells(m_col_index).Style = cellStyle_totale_mov
                Scrivi_cella("Totale Trim.", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                m_DataGrid.Rows.Item(m_row_index).Cells(m_col_index).Style = cellStyle_totale_mov
                Scrivi_cella(t_trimestre_dare_calc, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                m_DataGrid.Rows.Item(m_row_index).Cells(m_col_index).Style = cellStyle_totale_mov
                Scrivi_cella(t_trimestre_avere_calc, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                t_ultimo_movimento_trimestre_calc += 1

                Aggiungi_riga()

                m_col_index = 10
                m_DataGrid.Rows.Item(m_row_index).Cells(m_col_index).Style = cellStyle_totale_mov
                Scrivi_cella("Bilancio Trim.", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                ' Same rule as the bank balance: ties go to the DARE column.
                If t_trimestre_dare_calc >= t_trimestre_avere_calc Then
                    m_DataGrid.Rows.Item(m_row_index).Cells(m_col_index).Style = cellStyle_totale_mov
                    Scrivi_cella(t_trimestre_dare_calc - t_trimestre_avere_calc, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    m_DataGrid.Rows.Item(m_row_index).Cells(m_col_index).Style = cellStyle_totale_mov
                    Scrivi_cella(t_trimestre_avere_calc - t_trimestre_dare_calc, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If

                t_ultimo_movimento_trimestre_calc += 1
                Aggiungi_riga()

            End If
            lista_movimenti_dettaglio = Nothing

            ' RIFISSAGGIO VALUTA
            If m_capitalizzazioni_valuta(y - ANNO_OFFSET, x - 1) = tipo_valuta.lira And l_tipo_valuta = tipo_valuta.euro Then
                ' Records that this quarter's calculated lists are now in l_tipo_valuta, so a
                ' later call asking for the same currency finds the flags equal and makes no
                ' conversion call. The flag changes even when all four lists are Nothing.
                m_capitalizzazioni_valuta(y - ANNO_OFFSET, x - 1) = tipo_valuta.euro
            ElseIf m_capitalizzazioni_valuta(y - ANNO_OFFSET, x - 1) = tipo_valuta.euro And l_tipo_valuta = tipo_valuta.lira Then
                m_capitalizzazioni_valuta(y - ANNO_OFFSET, x - 1) = tipo_valuta.lira
            End If

            ' OPERAZIONI FINALI         
            If movimento_trovato_orig Or movimento_trovato_calc Then
                ' The cursor moves to the larger of the two sides' last rows. E.g. if the bank
                ' side ended at first+4 and the calculated side at first+7, the next quarter
                ' starts from first+7 and the sides never overlap.
                disegna_totale_movimenti_orig = True
                If t_ultimo_movimento_trimestre_calc > t_ultimo_movimento_trimestre_orig Then
                    m_row_index = t_ultimo_movimento_trimestre_calc
                Else
                    m_row_index = t_ultimo_movimento_trimestre_orig
                End If

            Else ' cancellazione riga con intestazioni trimestre
                ' With nothing on either side, the label row is deleted and the cursor stepped
                ' back, so the next quarter follows the previous content directly.
                m_DataGrid.Rows.RemoveAt(m_row_index)
                m_row_index -= 1
            End If

            ' Next quarter; after quarter 4 the count rolls over to quarter 1 of the following
            ' year.
            x = CByte(x + 1)
            If x > 4 Then
                y += 1
                x = 1
            End If
        Loop

        ' rimozione righe vuote
        'estratto ultimo movimento inserito nella griglia regione movimenti
        For k As Integer = m_DataGrid.Rows.Count - 1 To 0 Step -1
            ' Walks up from the last row, deleting rows whose date columns on both sides (2, 3, 9,
            ' 10) are all empty, and stops at the first row with any of them filled. Total and
            ' balance rows survive because their labels sit in column 3 or 10. If no quarter had
            ' data, the second heading row stops the walk.
            If Not (String.IsNullOrEmpty(m_DataGrid.Rows(k).Cells(2).FormattedValue.ToString) _
                    AndAlso String.IsNullOrEmpty(m_DataGrid.Rows(k).Cells(3).FormattedValue.ToString) _
                    AndAlso String.IsNullOrEmpty(m_DataGrid.Rows(k).Cells(9).FormattedValue.ToString) _
                    AndAlso String.IsNullOrEmpty(m_DataGrid.Rows(k).Cells(10).FormattedValue.ToString)) Then
                Exit For
            Else
                m_DataGrid.Rows.RemoveAt(k)
            End If
        Next k

        ' CONTROLLO TOTALI (op finali)
        If disegna_totale_movimenti_orig = True Then

            'estratto ultimo movimento inserito nella griglia regione movimenti
            m_row_index = m_DataGrid.Rows.Count - 1

            'righe extra
            Aggiungi_riga()
            ' Two rows are added after the last remaining row; the totals go in the second,
            ' leaving the first blank as a gap.
            Aggiungi_riga()

            Dim cellstyleTotale As New DataGridViewCellStyle()
            cellstyleTotale.Font = New Font(m_DataGrid.Font, FontStyle.Bold)

            ' One bold style object is shared as the default style of every closing row.
            m_DataGrid.Rows.Item(m_row_index).DefaultCellStyle = cellstyleTotale

            ' Columns 0-2 blank, TOTALI in column 3 with the bank debit and credit grand totals
            ' under DARE and AVERE, then four blanks to reach column 10 for the calculated side.
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("TOTALI", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(t_origine_dare_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(t_origine_avere_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("TOTALI", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ' Calculated grand totals: all dare and all avere of every calculated category across
            ' the range.
            Scrivi_cella(t_origine_totali_debitori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(t_origine_totali_creditori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

            ' inserimento doppio totale per trasparenza2

            Aggiungi_riga()

            m_DataGrid.Rows.Item(m_row_index).DefaultCellStyle = cellstyleTotale

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("BILANCIO", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ' Overall balance for each side. Unlike the quarterly rows the test is strict, so
            ' equal totals put 0 under AVERE; e.g. 500 and 500 shows 0 in the AVERE column.
            If t_origine_dare_trimestre > t_origine_avere_trimestre Then
                Scrivi_cella(t_origine_dare_trimestre - t_origine_avere_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Else
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella(t_origine_avere_trimestre - t_origine_dare_trimestre, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If
            ' Four blanks carry the cursor from column 6 to column 10 for the calculated BILANCIO.
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("BILANCIO", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            If t_origine_totali_debitori > t_origine_totali_creditori Then
                Scrivi_cella(t_origine_totali_debitori - t_origine_totali_creditori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Else
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella(t_origine_totali_creditori - t_origine_totali_debitori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If

            '' fine inserimento doppio totale per trasparenza

            ' RIGHE EMPTY PER STACCARE IL CONFRONTO
            Aggiungi_riga()
            ' Two more rows leave a gap before the category breakdown, which starts on the second
            ' of them.
            Aggiungi_riga()
            m_DataGrid.Rows.Item(m_row_index).DefaultCellStyle = cellstyleTotale


            'CONFRONTO DARE / AVERE PER MOVIMENTI 

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            ' The breakdown title takes column 2 on this first row only, so the category label
            ' still lands in column 3 with its amounts in columns 4 and 5.
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)


            Scrivi_cella("TOTALI PER COMPETENZA", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("Int. creditori", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

            'inverto dare/avere solo nell'estratto per uniformità di riga
            If t_origine_dare_int_creditori > 0 Then
                ' The credit-interest net (avere minus dare) goes under AVERE when positive,
                ' otherwise negated under DARE. E.g. a net of 250 shows 0 and 250, and a net of
                ' -40 shows 40 and 0.
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(t_origine_dare_int_creditori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(-t_origine_dare_int_creditori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If


            ' Blanks for columns 6, 7 and 8, so the calculated breakdown title lands in column 9
            ' and its label in column 10.
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("TOTALI PER COMPETENZA", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("Int. creditori", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

            ' Same placement rule for the calculated credit-interest net.
            If t_origine_totali_decurtati_creditori > 0 Then
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(t_origine_totali_decurtati_creditori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(-t_origine_totali_decurtati_creditori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If


            Aggiungi_riga()
            m_DataGrid.Rows.Item(m_row_index).DefaultCellStyle = cellstyleTotale
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("Int. debitori", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

            ' Debit interest, CMS and expenses are nets of dare minus avere, so a positive net
            ' goes under DARE and a negative one is negated under AVERE. E.g. CMS with dare 120
            ' and avere 20 shows 100 under DARE and 0 under AVERE.
            If t_origine_dare_int_debitori > 0 Then
                Scrivi_cella(t_origine_dare_int_debitori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(-t_origine_dare_int_debitori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If


            ' Four blanks from column 6 to 9 put the calculated label in column 10, on the same
            ' row as the bank figure it compares with.
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("Int. debitori", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

            If t_origine_totali_decurtati_debitori > 0 Then
                Scrivi_cella(t_origine_totali_decurtati_debitori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(-t_origine_totali_decurtati_debitori, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

            End If
            Aggiungi_riga()
            m_DataGrid.Rows.Item(m_row_index).DefaultCellStyle = cellstyleTotale

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("CMS", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

            ' Same placement rule as debit interest.
            If t_origine_dare_cms > 0 Then
                Scrivi_cella(t_origine_dare_cms, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(-t_origine_dare_cms, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("CMS", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            If t_origine_totali_cms > 0 Then
                Scrivi_cella(t_origine_totali_cms, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(-t_origine_totali_cms, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If

            Aggiungi_riga()
            m_DataGrid.Rows.Item(m_row_index).DefaultCellStyle = cellstyleTotale

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("Spese", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ' On the bank side this covers every list position from 3 upward; on the calculated
            ' side it comes from the expenses lists.
            If t_origine_dare_spese > 0 Then
                Scrivi_cella(t_origine_dare_spese, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(-t_origine_dare_spese, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("Spese", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            If t_origine_totali_spese > 0 Then
                Scrivi_cella(t_origine_totali_spese, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(-t_origine_totali_spese, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If
        End If

        'ripulisce la memoria
        lista_movimenti_competenze_cartacee = Nothing
        ' Drops the method's remaining references once the grid is built.
        r = Nothing
    End Sub


#End Region

#End Region


#End Region


End Class
