Imports System.Math
Partial Public Class calcolatore_banca
    Implements IDisposable


    ''' <summary>
    ''' Fills the grid with one block per quarter, from (ANNO, QUARTO) through (ANNO_END,
    ''' QUARTO_END) inclusive. Bank amounts go on the left and calculated amounts on the right,
    ''' followed by the deviation and its percentage, with overall totals at the end. Amounts are
    ''' shown in l_tipo_valuta. The grid is left untouched when it is Nothing, when the account is
    ''' not calculated, or when there is no account.
    ''' </summary>
    Public Sub Aggiorna_Griglia_Sintesi_Capitalizzazioni(ByVal l_DataGrid As DataGridView, ByVal l_tipo_valuta As Byte, _
      Optional ByVal ANNO As Integer = 1900, Optional ByVal QUARTO As Byte = 1, _
      Optional ByVal ANNO_END As Integer = 2100, Optional ByVal QUARTO_END As Byte = 4)

        'se non è valorizzata da visualizzare esce

        If IsNothing(l_DataGrid) Then Exit Sub
        'se conto non calcolato esce
        If m_calcolato = False Then Exit Sub

        'se non esite nessun conto esce
        If IsNothing(m_conto) Then Exit Sub

        Dim i As Integer

        Dim x As Integer
        ' y is the quarter from 1 to 4 within year x, and it also picks the stored calculated
        ' groups through y - 1, so quarter 1 maps to slot 0.
        Dim y As Byte
        ' t_max is the number of columns the loop below adds.
        Dim t_max As Integer


        ' The grid and currency are stored before any row is added, because the rest of the method
        ' works on the grid through m_DataGrid.
        m_DataGrid = l_DataGrid
        ' m_tipo_valuta keeps the display currency on the class, but the conversions in this
        ' method compare against the parameter l_tipo_valuta directly.
        m_tipo_valuta = l_tipo_valuta

        Call Pulisci_Griglia(l_DataGrid)

        ' These settings make the grid display-only: users cannot edit, add, delete or reorder
        ' anything, and EditProgrammatically still lets code set cell values. Copying to the
        ' clipboard leaves out the header text.
        With l_DataGrid
            .ReadOnly = True
            .AllowDrop = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            ' Fill mode stretches the columns across the grid width, and the MinimumWidth set for
            ' each column below keeps it from shrinking under its starting width.
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowHeadersVisible = False
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            ' With AutoGenerateColumns off, the eleven columns from the loop below are the only
            ' ones, so the valid cell positions are zero-based indexes 0 to 10.
            .AutoGenerateColumns = False
            .ShowCellErrors = True
            ' Whether tooltips show depends on the ABILITA_TOOLTIP_INSERIMENTO setting and is not
            ' fixed here.
            .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        End With
        ' Eleven columns, matching the eleven header cells written below.
        t_max = 11

        ' The loop counter is one-based. So i = 3 is zero-based column 2, the row-label column,
        ' and i = 10 and 11 are the deviation and percentage columns 9 and 10.
        For i = 1 To t_max
            Dim DataColumn As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            DataColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            DataColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            ' Widths by position are 70 for the quarter label, 170 for the row label, 80 for the
            ' four amount columns and the deviation, and 60 for the percentage.
            If i = 1 Then
                DataColumn.Width = 70
                DataColumn.MinimumWidth = 70
            ElseIf i = 4 Or _
                    i = 5 Or _
                    i = 7 Or _
                    i = 8 Then
                DataColumn.Width = 80
                DataColumn.MinimumWidth = 80
            ElseIf i = 3 Then
                DataColumn.Width = 170
                DataColumn.MinimumWidth = 170
            ElseIf i = 8 Or _
                    i = 15 Then
                DataColumn.Width = 180
                DataColumn.MinimumWidth = 180
            ElseIf i = 10 Then
                DataColumn.Width = 80
                DataColumn.MinimumWidth = 80
            ElseIf i = 11 Then
                DataColumn.Width = 60
                DataColumn.MinimumWidth = 60
            Else
                ' Columns 2, 6 and 9 are narrow fixed spacers that separate the bank, calculated
                ' and deviation groups.
                DataColumn.Width = 20
                DataColumn.MinimumWidth = 20
                DataColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            End If
            ' m_DataGrid was set to l_DataGrid above, so the columns go into the grid the caller
            ' passed in.
            m_DataGrid.Columns.Add(DataColumn)
            ' Clearing the local variable only drops this reference, and the column stays in the
            ' grid's Columns collection.
            DataColumn = Nothing
        Next

        Call Aggiungi_riga()

        ' The two header rows are doubled in height, because the captions use two lines and
        ' WrapMode is on.
        With m_DataGrid.Rows(m_row_index)
            .Height = .Height * 2
        End With

        Call Scrivi_cella("", tipo_formato.testo)
        Call Scrivi_cella("", tipo_formato.testo)
        Call Scrivi_cella("", tipo_formato.testo)
        ' The three empty cells before this caption put it in zero-based column 3, the bank DARE
        ' column. The second caption, after three more empty cells, lands in column 7, the
        ' calculated AVERE column.
        Call Scrivi_cella("CAPITALIZZAZIONI" & ControlChars.CrLf & "(da Banca)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Call Scrivi_cella("", tipo_formato.testo)
        Call Scrivi_cella("", tipo_formato.testo)
        Call Scrivi_cella("", tipo_formato.testo)
        Call Scrivi_cella("CAPITALIZZAZIONI" & ControlChars.CrLf & "(da Calcolo)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

        Call Aggiungi_riga()

        With m_DataGrid.Rows(m_row_index)
            .Height = .Height * 2
        End With

        ' This row's eleven captions match the eleven columns one to one: 0 is the quarter, 1 a
        ' spacer, 2 the row label, 3 and 4 bank DARE and AVERE, 5 a spacer, 6 and 7 calculated
        ' DARE and AVERE, 8 a spacer, 9 the deviation and 10 the percentage.
        Call Scrivi_cella("TRIMESTRE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Call Scrivi_cella("", tipo_formato.testo)
        Call Scrivi_cella("COMPETENZA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Call Scrivi_cella("DARE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Call Scrivi_cella("AVERE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Call Scrivi_cella("", tipo_formato.testo)
        Call Scrivi_cella("DARE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Call Scrivi_cella("AVERE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Call Scrivi_cella("", tipo_formato.testo)
        Call Scrivi_cella("SCOSTAM.", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Call Scrivi_cella("SCOSTAM. (%)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

        ' lista holds the current quarter's lista_competenze_cartacee, and l_dare and l_avere hold
        ' one entry's amounts after any currency conversion.
        Dim lista As List(Of riga_movimenti) = Nothing
        Dim l_riga_mov As riga_movimenti
        Dim l_dare As Long
        Dim l_avere As Long

        Dim l_rec_index As Integer
        Dim l_last_row As Integer

        ' The quarterly bank amounts come in four dare/avere pairs. originario is credit interest,
        ' cumulatore is debit interest and infragruppo_banca is CMS. spese covers every entry from
        ' list position 3 onward, in line with the row labels written later.
        Dim infragruppo_banca_dare As Long
        Dim infragruppo_banca_avere As Long

        Dim originario_dare As Long
        Dim originario_avere As Long

        Dim cumulatore_dare As Long
        Dim cumulatore_avere As Long

        Dim spese_dare As Long
        Dim spese_avere As Long

        Dim saldo As Long

        ' row_val marks that the current quarter produced data from either section. row_val_totale
        ' marks that at least one quarter did, and it controls whether the totals block is
        ' written.
        Dim row_val As Boolean
        Dim row_val_totale As Boolean

        ' tot_cum_* sum the bank amounts and tot_calc_* sum the calculated amounts, across all
        ' shown quarters and all four groups together.
        Dim tot_cum_dare As Long
        Dim tot_cum_avere As Long
        Dim tot_calc_dare As Long
        Dim tot_calc_avere As Long

        ' In these running nets, names with "avere" hold bank figures and names with "dare" hold
        ' calculated figures, whatever the group. For example, cms_avere_creditore_netto is built
        ' from the bank CMS and cms_dare_creditore_netto from the calculated CMS.
        Dim cumulatore_avere_creditore_netto As Long
        Dim cumulatore_dare_creditore_netto As Long
        Dim cumulatore_avere_debitore_netto As Long
        Dim cumulatore_dare_debitore_netto As Long
        Dim cms_avere_creditore_netto As Long
        Dim cms_dare_creditore_netto As Long
        Dim spese_avere_creditore_netto As Long
        Dim spese_dare_creditore_netto As Long

        ' The rettifica_* sums collect only bank entries from position 3 onward whose descrizione
        ' marks an interest or CMS adjustment, and they are reset every quarter.
        Dim rettifica_banca_avere_creditore_netto As Long
        Dim rettifica_banca_dare_creditore_netto As Long
        Dim rettifica_cms_avere_creditore_netto As Long
        Dim rettifica_cms_dare_creditore_netto As Long

        Dim tmp_a As Long
        Dim tmp_d As Long

        Dim l_iniz_rec_index As Integer


        Dim temp As Double

        ' The *_chiusura variables are the calculated counterparts of the four bank pairs, summed
        ' from the stored creditori, debitori, CMS and spese groups for the same quarter.
        Dim saldo_chiusura_dare As Long
        Dim infragruppo_cms_chiusura_avere As Long
        Dim originario_chiusura_avere As Long
        Dim cumulatore_chiusura_avere As Long
        Dim spese_chiusura_avere As Long

        Dim infragruppo_cms_chiusura_dare As Long
        Dim originario_chiusura_dare As Long
        Dim cumulatore_chiusura_dare As Long
        Dim spese_chiusura_dare As Long


        ' These are the loop variables for the four stored groups, and each is read only inside
        ' its own For Each.
        Dim rec_cms_creditore As riga_movimenti
        Dim rec_creditore As riga_movimenti
        Dim rec_debitore As riga_movimenti
        Dim rec_riga_spese_chiusura As riga_movimenti


        ' The overall totals and nets are reset once per call, while the quarterly amounts are
        ' reset at the start of every pass of the loop, so only the overall values carry across
        ' quarters.
        row_val_totale = False
        tot_cum_dare = 0
        tot_cum_avere = 0
        tot_calc_dare = 0
        tot_calc_avere = 0
        cumulatore_avere_debitore_netto = 0
        cumulatore_avere_creditore_netto = 0
        cms_avere_creditore_netto = 0
        spese_avere_creditore_netto = 0
        cumulatore_dare_debitore_netto = 0
        cumulatore_dare_creditore_netto = 0
        cms_dare_creditore_netto = 0
        spese_dare_creditore_netto = 0

        Dim stile As DataGridViewCellStyle

        ' Example: ANNO 1999, QUARTO 3, ANNO_END 2000, QUARTO_END 2 visits 3-1999, 4-1999, 1-2000
        ' and 2-2000. A start after the end never runs the loop body, so no totals appear and only
        ' the header rows remain.
        x = ANNO
        y = QUARTO


        'legge tutti i record
        Do While (x < ANNO_END) Or ((x = ANNO_END) And (y <= QUARTO_END))
            ' Caps the loop at year 2100 whatever ANNO_END is. The stored closing groups are
            ' indexed by x - 1900, so a start year below 1900 would produce a negative index.
            If x > 2100 Then Exit Do
            ' A new italic style is built for each quarter and applied only to the balance cells
            ' of the bank and calculated sections.
            stile = New DataGridViewCellStyle
            stile.Font = New Font(m_DataGrid.Font, FontStyle.Italic)
            ' row_val starts false for each quarter. It becomes true once the bank quarter is
            ' consistent or any stored calculated group exists for it.
            row_val = False
            Call Aggiungi_riga()
            ' l_rec_index remembers the quarter's first row so the calculated section can return
            ' to it. l_last_row and l_iniz_rec_index start there and count how far the bank and
            ' calculated sections reach.
            l_rec_index = m_row_index
            l_last_row = l_rec_index
            l_iniz_rec_index = l_rec_index
            ' The quarter label is written as quarter-year, for example "3-1999".
            Call Scrivi_cella(y.ToString & "-" & x.ToString, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ' Column 1 is a spacer, so the bank label that follows falls in column 2.
            Call Scrivi_cella("", tipo_formato.testo)
            ' The bank amounts and adjustment sums are reset here, so a quarter without bank data
            ' adds zero to the totals and deviations instead of carrying the previous quarter's
            ' values.
            saldo = 0
            originario_dare = 0
            originario_avere = 0
            cumulatore_dare = 0
            cumulatore_avere = 0
            infragruppo_banca_dare = 0
            infragruppo_banca_avere = 0
            spese_avere = 0
            spese_dare = 0
            rettifica_banca_avere_creditore_netto = 0
            rettifica_banca_dare_creditore_netto = 0
            rettifica_cms_avere_creditore_netto = 0
            rettifica_cms_dare_creditore_netto = 0

            ' The bank section is filled only for quarters that exist and are consistent.
            ' Otherwise the bank amounts stay zero and the quarter is still shown when calculated
            ' data exist.
            If IsNothing(m_conto.get_trimestre(x, y)) = False Then
                If m_conto.get_trimestre(x, y).IsConsistente = True Then
                    ' A consistent quarter is shown even when its list is empty. The loop below
                    ' then does nothing, and the five bank rows show zeros with a balance of 0
                    ' under DARE.
                    row_val = True
                    ' WORKAROUND PER LA VALUTA
                    lista = m_conto.get_trimestre(x, y).lista_competenze_cartacee
                    ' Each entry's currency check calls get_trimestre again. The quarter's
                    ' tipo_valuta is compared with l_tipo_valuta, and only a lira/euro mismatch
                    ' causes a conversion.
                    For i = 0 To lista.Count - 1
                        l_riga_mov = lista.Item(i)
                        l_avere = l_riga_mov.avere
                        l_dare = l_riga_mov.dare
                        'workaround
                        If (m_conto.get_trimestre(x, y).tipo_valuta = tipo_valuta.lira) And (l_tipo_valuta = tipo_valuta.euro) Then
                            Call riga_movimenti.Converti_Lira2Euro(l_avere)
                            Call riga_movimenti.Converti_Lira2Euro(l_dare)
                        ElseIf (m_conto.get_trimestre(x, y).tipo_valuta = tipo_valuta.euro) And (l_tipo_valuta = tipo_valuta.lira) Then
                            Call riga_movimenti.Converti_Euro2Lira(l_avere)
                            Call riga_movimenti.Converti_Euro2Lira(l_dare)
                        End If
                        ' The list is read by position: entry 0 is credit interest, entry 1 is
                        ' debit interest, entry 2 is CMS, and every later entry counts as fees,
                        ' reversals or adjustments. A list with fewer than three entries leaves
                        ' the missing groups at zero.
                        If i = 0 Then
                            originario_avere = l_avere
                            originario_dare = l_dare
                        ElseIf i = 1 Then
                            cumulatore_avere = l_avere
                            cumulatore_dare = l_dare
                        ElseIf i = 2 Then
                            infragruppo_banca_avere = l_avere
                            infragruppo_banca_dare = l_dare
                        Else
                            spese_avere = spese_avere + l_avere
                            spese_dare = spese_dare + l_dare

                            ' Bank interest and CMS adjustments are also summed separately from
                            ' the fee totals above. The closing section uses these sums to keep
                            ' them apart from the calculated fees.
                            If l_riga_mov.descrizione = tipo_operazione.rettifica_interessi_banca Then
                                rettifica_banca_avere_creditore_netto = rettifica_banca_avere_creditore_netto + l_avere
                                rettifica_banca_dare_creditore_netto = rettifica_banca_dare_creditore_netto + l_dare
                            ElseIf l_riga_mov.descrizione = tipo_operazione.rettifica_CMS_banca Then
                                rettifica_cms_avere_creditore_netto = rettifica_cms_avere_creditore_netto + l_avere
                                rettifica_cms_dare_creditore_netto = rettifica_cms_dare_creditore_netto + l_dare
                            End If

                        End If
                        ' saldo is the quarter's net avere minus dare over all bank entries, and a
                        ' value of 0 or below is shown in the dare column.
                        saldo = saldo + (l_avere - l_dare)
                    Next
                    ' The bank side writes five label rows in this order: Int. Creditori, Int.
                    ' Debitori, CMS, Spese/storni/rettifiche and Bilancio Trim. The calculated
                    ' section writes its five rows in the same order, so each group lines up
                    ' across the grid.
                    Call Scrivi_cella("Int. Creditori", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                    ' DARE is written before AVERE, filling zero-based columns 3 and 4.
                    Call Scrivi_cella(originario_dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Call Scrivi_cella(originario_avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                    ' Each label row raises l_last_row by one, so after the balance row it stands
                    ' at l_rec_index + 5.
                    l_last_row = l_last_row + 1

                    Call Aggiungi_riga()
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("Int. Debitori", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)


                    Call Scrivi_cella(cumulatore_dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Call Scrivi_cella(cumulatore_avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    l_last_row = l_last_row + 1
                    Call Aggiungi_riga()
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("CMS", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                    Call Scrivi_cella(infragruppo_banca_dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Call Scrivi_cella(infragruppo_banca_avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    l_last_row = l_last_row + 1
                    Call Aggiungi_riga()
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("Spese/storni/rettifiche", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                    Call Scrivi_cella(spese_dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Call Scrivi_cella(spese_avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                    l_last_row = l_last_row + 1

                    Call Aggiungi_riga()
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("", tipo_formato.testo)
                    ' The italic style is put on the current cell before it is written, so the
                    ' balance label and amounts stand out.
                    m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = stile
                    Call Scrivi_cella("Bilancio Trim.", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    ' Example: entries netting to avere 100 and dare 250 give saldo -150, which is
                    ' shown as 150 under DARE. A saldo of 40 leaves DARE empty and shows 40 under
                    ' AVERE.
                    If saldo <= 0 Then 'saldo dare
                        m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = stile
                        Call Scrivi_cella(-saldo, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Else
                        Call Scrivi_cella("", tipo_formato.testo)
                        m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = stile
                        Call Scrivi_cella(saldo, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    End If

                    l_last_row = l_last_row + 1

                    Call Aggiungi_riga()

                End If
            End If

            ' These totals grow even when the quarter had no bank records, but in that case every
            ' bank amount was reset to zero above.
            tot_cum_dare = tot_cum_dare + (originario_dare + cumulatore_dare + infragruppo_banca_dare + spese_dare)
            tot_cum_avere = tot_cum_avere + (originario_avere + cumulatore_avere + infragruppo_banca_avere + spese_avere)

            ' Debit, CMS and fee nets are kept as dare minus avere, while the credit net is kept
            ' as avere minus dare. The totals rows at the end depend on these signs.
            cumulatore_avere_debitore_netto = cumulatore_avere_debitore_netto + (cumulatore_dare - cumulatore_avere)
            ' Example: bank credit interest with avere 120 and dare 20 adds 100 here, and bank
            ' debit interest with dare 300 added 300 to cumulatore_avere_debitore_netto just
            ' above.
            cumulatore_avere_creditore_netto = cumulatore_avere_creditore_netto + (originario_avere - originario_dare)
            cms_avere_creditore_netto = cms_avere_creditore_netto + (infragruppo_banca_dare - infragruppo_banca_avere)

            ' Fees follow the dare-minus-avere rule, so net bank charges increase this value.
            spese_avere_creditore_netto = spese_avere_creditore_netto + (spese_dare - spese_avere)

            ' The calculated amounts and balance are reset for each quarter, so a group with no
            ' stored record leaves its pair at zero.
            saldo_chiusura_dare = 0
            originario_chiusura_dare = 0
            originario_chiusura_avere = 0
            cumulatore_chiusura_dare = 0
            cumulatore_chiusura_avere = 0
            infragruppo_cms_chiusura_dare = 0
            infragruppo_cms_chiusura_avere = 0
            spese_chiusura_avere = 0
            spese_chiusura_dare = 0

            'chiusura
            'CREDITORI
            If IsNothing(m_capitalizzazioni_creditori(x - ANNO_OFFSET, y - 1)) = False Then
                ' A stored group counts as data even when it holds no records, so an empty group
                ' still makes the quarter visible, with zero calculated amounts.
                row_val = True
                'workaround
                If (m_capitalizzazioni_valuta(x - ANNO_OFFSET, y - 1) = tipo_valuta.lira) And (l_tipo_valuta = tipo_valuta.euro) Then
                    ' All four stored groups of this quarter are checked against the same currency
                    ' flag, and the flag is updated only after all four groups. Updating it any
                    ' earlier would change the comparison for the groups that follow and leave
                    ' them unconverted.
                    Call riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_creditori(x - ANNO_OFFSET, y - 1))
                ElseIf (m_capitalizzazioni_valuta(x - ANNO_OFFSET, y - 1) = tipo_valuta.euro) And (l_tipo_valuta = tipo_valuta.lira) Then
                    Call riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_creditori(x - ANNO_OFFSET, y - 1))
                End If

                ' Each record adds to the dare and avere sums and to saldo_chiusura_dare as avere
                ' minus dare. The debit, CMS and fee groups below repeat the same pattern.
                For Each rec_creditore In m_capitalizzazioni_creditori(x - ANNO_OFFSET, y - 1)
                    originario_chiusura_dare = originario_chiusura_dare + rec_creditore.dare
                    originario_chiusura_avere = originario_chiusura_avere + rec_creditore.avere
                    saldo_chiusura_dare = saldo_chiusura_dare + (rec_creditore.avere - rec_creditore.dare)
                Next
            End If

            'DEBITORI
            If IsNothing(m_capitalizzazioni_debitori(x - ANNO_OFFSET, y - 1)) = False Then
                row_val = True
                'workaround
                If (m_capitalizzazioni_valuta(x - ANNO_OFFSET, y - 1) = tipo_valuta.lira) And (l_tipo_valuta = tipo_valuta.euro) Then
                    Call riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_debitori(x - ANNO_OFFSET, y - 1))
                ElseIf (m_capitalizzazioni_valuta(x - ANNO_OFFSET, y - 1) = tipo_valuta.euro) And (l_tipo_valuta = tipo_valuta.lira) Then
                    Call riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_debitori(x - ANNO_OFFSET, y - 1))
                End If
                For Each rec_debitore In m_capitalizzazioni_debitori(x - ANNO_OFFSET, y - 1)
                    cumulatore_chiusura_dare = cumulatore_chiusura_dare + rec_debitore.dare
                    cumulatore_chiusura_avere = cumulatore_chiusura_avere + rec_debitore.avere
                    saldo_chiusura_dare = saldo_chiusura_dare + (rec_debitore.avere - rec_debitore.dare)
                Next
            End If

            'infragruppo
            If IsNothing(m_capitalizzazioni_CMS(x - ANNO_OFFSET, y - 1)) = False Then
                row_val = True
                'workaround
                If (m_capitalizzazioni_valuta(x - ANNO_OFFSET, y - 1) = tipo_valuta.lira) And (l_tipo_valuta = tipo_valuta.euro) Then
                    Call riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_CMS(x - ANNO_OFFSET, y - 1))
                ElseIf (m_capitalizzazioni_valuta(x - ANNO_OFFSET, y - 1) = tipo_valuta.euro) And (l_tipo_valuta = tipo_valuta.lira) Then
                    Call riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_CMS(x - ANNO_OFFSET, y - 1))
                End If
                For Each rec_cms_creditore In m_capitalizzazioni_CMS(x - ANNO_OFFSET, y - 1)
                    infragruppo_cms_chiusura_dare = infragruppo_cms_chiusura_dare + rec_cms_creditore.dare
                    infragruppo_cms_chiusura_avere = infragruppo_cms_chiusura_avere + rec_cms_creditore.avere
                    saldo_chiusura_dare = saldo_chiusura_dare + (rec_cms_creditore.avere - rec_cms_creditore.dare)
                Next
            End If

            'spese etc
            If IsNothing(m_capitalizzazioni_spese(x - ANNO_OFFSET, y - 1)) = False Then
                row_val = True
                'workaround
                If (m_capitalizzazioni_valuta(x - ANNO_OFFSET, y - 1) = tipo_valuta.lira) And (l_tipo_valuta = tipo_valuta.euro) Then
                    Call riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_spese(x - ANNO_OFFSET, y - 1))
                ElseIf (m_capitalizzazioni_valuta(x - ANNO_OFFSET, y - 1) = tipo_valuta.euro) And (l_tipo_valuta = tipo_valuta.lira) Then
                    Call riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_spese(x - ANNO_OFFSET, y - 1))
                End If
                For Each rec_riga_spese_chiusura In m_capitalizzazioni_spese(x - ANNO_OFFSET, y - 1)
                    spese_chiusura_dare = spese_chiusura_dare + rec_riga_spese_chiusura.dare
                    spese_chiusura_avere = spese_chiusura_avere + rec_riga_spese_chiusura.avere
                    saldo_chiusura_dare = saldo_chiusura_dare + (rec_riga_spese_chiusura.avere - rec_riga_spese_chiusura.dare)
                Next

            End If

            'alleggerimento rettifiche
            spese_chiusura_dare = spese_chiusura_dare - (rettifica_cms_dare_creditore_netto + rettifica_banca_dare_creditore_netto)
            ' The adjustments are taken out here, the remainder is normalized below and the
            ' adjustments are added back afterwards. Each step keeps dare minus avere, so the fee
            ' deviation does not change and only the split between DARE and AVERE moves. Example:
            ' calculated fees dare 10, avere 0 and a bank interest adjustment of avere 40 give
            ' avere -40, which normalizes to dare 50, avere 0 and ends as dare 50, avere 40, still
            ' a net of 10.
            spese_chiusura_avere = spese_chiusura_avere - (rettifica_cms_avere_creditore_netto + rettifica_banca_avere_creditore_netto)

            ' Every branch keeps dare minus avere unchanged and leaves both sides non-negative.
            ' For example, dare 30 and avere -30 become dare 60 and avere 0, and the difference
            ' stays 60. When both sides are negative they are swapped and negated, so dare -10 and
            ' avere -25 become dare 25 and avere 10.
            If (spese_chiusura_avere < 0) And (spese_chiusura_dare >= 0) Then
                'ho prevalenza dare
                tmp_a = spese_chiusura_avere
                spese_chiusura_avere = 0
                spese_chiusura_dare = spese_chiusura_dare - tmp_a

            ElseIf (spese_chiusura_avere >= 0) And (spese_chiusura_dare < 0) Then
                ' ho prevalenza avere
                tmp_d = spese_chiusura_dare
                spese_chiusura_dare = 0
                spese_chiusura_avere = spese_chiusura_avere - tmp_d

            ElseIf (spese_chiusura_avere < 0) And (spese_chiusura_dare < 0) Then
                ' entrambi negativi: scambia e inverte
                tmp_a = spese_chiusura_avere
                spese_chiusura_avere = -spese_chiusura_dare
                spese_chiusura_dare = -tmp_a

            End If

            ' Adding the same sums back restores the stored net, so the adjustments affect only
            ' how the calculated fees split between DARE and AVERE.
            spese_chiusura_dare = spese_chiusura_dare + (rettifica_cms_dare_creditore_netto + rettifica_banca_dare_creditore_netto)
            spese_chiusura_avere = spese_chiusura_avere + (rettifica_cms_avere_creditore_netto + rettifica_banca_avere_creditore_netto)


            ' The calculated totals use the fee pair after the adjustment step, so tot_calc_dare
            ' and tot_calc_avere can each differ from the stored sums while their difference does
            ' not.
            tot_calc_dare = tot_calc_dare + (originario_chiusura_dare + cumulatore_chiusura_dare + infragruppo_cms_chiusura_dare + spese_chiusura_dare)
            tot_calc_avere = tot_calc_avere + (originario_chiusura_avere + cumulatore_chiusura_avere + infragruppo_cms_chiusura_avere + spese_chiusura_avere)

            ' The calculated nets use the same signs as their bank counterparts: debit, CMS and
            ' fees as dare minus avere, and credit as avere minus dare. Each totals row therefore
            ' compares like with like.
            cumulatore_dare_debitore_netto = cumulatore_dare_debitore_netto + (cumulatore_chiusura_dare - cumulatore_chiusura_avere)
            cumulatore_dare_creditore_netto = cumulatore_dare_creditore_netto + (originario_chiusura_avere - originario_chiusura_dare)
            cms_dare_creditore_netto = cms_dare_creditore_netto + (infragruppo_cms_chiusura_dare - infragruppo_cms_chiusura_avere)

            spese_dare_creditore_netto = spese_dare_creditore_netto + (spese_chiusura_dare - spese_chiusura_avere)


            ' The stored currency flag for this quarter is set to the display currency. The next
            ' call compares against this new value when it decides whether to convert the stored
            ' groups again.
            If m_capitalizzazioni_valuta(x - ANNO_OFFSET, y - 1) = tipo_valuta.lira And l_tipo_valuta = tipo_valuta.euro Then
                m_capitalizzazioni_valuta(x - ANNO_OFFSET, y - 1) = tipo_valuta.euro
            ElseIf m_capitalizzazioni_valuta(x - ANNO_OFFSET, y - 1) = tipo_valuta.euro And l_tipo_valuta = tipo_valuta.lira Then
                m_capitalizzazioni_valuta(x - ANNO_OFFSET, y - 1) = tipo_valuta.lira
            End If

            ' stampa dettaglio saldi chiusura
            If row_val = True Then
                ' The row index is moved back to the first row of the quarter, so the calculated
                ' figures fill the right-hand columns of the rows the bank section has already
                ' written. When the quarter has no bank data, the rows are added here instead.
                m_row_index = l_rec_index
                ' With zero-based indexes, column 6 is the calculated DARE column, so each
                ' calculated row writes DARE, AVERE, a spacer, the deviation and the percentage in
                ' columns 6 to 10.
                m_col_index = 6


                Call Scrivi_cella(originario_chiusura_dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(originario_chiusura_avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)


                ' Column 8 is the spacer before the deviation.
                Call Scrivi_cella("", tipo_formato.testo)

                ' The deviation is always the calculated net credit (avere minus dare) minus the
                ' bank's net credit. For example, bank avere 120 and dare 20 give a net of 100, a
                ' calculated avere of 130 gives 130, and the deviation is +30.
                temp = (originario_chiusura_avere - originario_chiusura_dare) - (originario_avere - originario_dare)

                Call Scrivi_cella(temp, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                ' The 1e-12 term avoids dividing by zero when the bank net is 0. Then any non-zero
                ' deviation gives a huge ratio and shows ">100". In the example above, 30 / 100 =
                ' 0.30 is shown as a rate, and a ratio above 1 (over 100%) is shown as text.
                temp = Abs(temp) / (Abs(originario_avere - originario_dare) + 10 ^ -12)
                ' An exact zero is written as the text "0" rather than as a rate.
                If temp = 0 Then
                    Call Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ElseIf temp <= 1 Then
                    ' A ratio of exactly 1, meaning 100%, is still written as a rate because the
                    ' test is <= 1. Only ratios strictly above 1 become ">100".
                    Call Scrivi_cella(temp, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
                Else
                    Call Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                End If

                ' l_iniz_rec_index counts the calculated rows and is compared with l_last_row at
                ' the end of the quarter.
                l_iniz_rec_index = l_iniz_rec_index + 1
                ' l_iniz_rec_index rises once per calculated row. After five rows it reaches
                ' l_rec_index + 5, which equals l_last_row when the bank section ran.
                Call Aggiungi_riga()

                m_col_index = 6

                ' m_col_index is set back to 6 before each calculated row, so writing starts in
                ' the calculated DARE column wherever the previous row's writes ended.
                Call Scrivi_cella(cumulatore_chiusura_dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(cumulatore_chiusura_avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella("", tipo_formato.testo)

                ' Example: bank debit interest dare 250 and calculated dare 300 give (-300) -
                ' (-250) = -50, and 50 / 250 = 0.2 is shown as a rate.
                temp = (cumulatore_chiusura_avere - cumulatore_chiusura_dare) - (cumulatore_avere - cumulatore_dare)

                Call Scrivi_cella(temp, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                temp = Abs(temp) / (Abs(cumulatore_avere - cumulatore_dare) + 10 ^ -12)
                If temp = 0 Then
                    Call Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ElseIf temp <= 1 Then
                    Call Scrivi_cella(temp, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
                Else
                    Call Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                End If

                l_iniz_rec_index = l_iniz_rec_index + 1
                Call Aggiungi_riga()
                m_col_index = 6


                Call Scrivi_cella(infragruppo_cms_chiusura_dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(infragruppo_cms_chiusura_avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella("", tipo_formato.testo)

                ' Example: no bank CMS and a calculated CMS dare of 40 give a deviation of -40.
                ' The ratio 40 / 1e-12 is far above 1, so ">100" is shown.
                temp = (infragruppo_cms_chiusura_avere - infragruppo_cms_chiusura_dare) - (infragruppo_banca_avere - infragruppo_banca_dare)

                Call Scrivi_cella(temp, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                temp = Abs(temp) / (Abs(infragruppo_banca_avere - infragruppo_banca_dare) + 10 ^ -12)
                If temp = 0 Then
                    Call Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ElseIf temp <= 1 Then
                    Call Scrivi_cella(temp, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
                Else
                    Call Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                End If

                l_iniz_rec_index = l_iniz_rec_index + 1
                Call Aggiungi_riga()
                m_col_index = 6

                Call Scrivi_cella(spese_chiusura_dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(spese_chiusura_avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella("", tipo_formato.testo)

                ' The calculated fees here are the pair after the adjustment step, whose net still
                ' equals the stored fee records' net. The bank side includes every list entry from
                ' position 3 onward.
                temp = (spese_chiusura_avere - spese_chiusura_dare) - (spese_avere - spese_dare)

                Call Scrivi_cella(temp, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                temp = Abs(temp) / (Abs(spese_avere - spese_dare) + 10 ^ -12)
                If temp = 0 Then
                    Call Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ElseIf temp <= 1 Then
                    Call Scrivi_cella(temp, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
                Else
                    Call Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                End If

                l_iniz_rec_index = l_iniz_rec_index + 1
                Call Aggiungi_riga()
                ' The calculated section writes no label for its balance, so the only "Bilancio
                ' Trim." label comes from the bank section.
                m_col_index = 6
                'inserisce la riga del bilancio di chiusura

                If saldo_chiusura_dare <= 0 Then 'saldo dare
                    ' As in the bank section, a non-positive balance goes under DARE as its
                    ' absolute value and a positive one goes under AVERE. Both branches write
                    ' exactly two cells, so the spacer and deviation still land in columns 8 and
                    ' 9.
                    m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = stile
                    Call Scrivi_cella(-saldo_chiusura_dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Call Scrivi_cella("", tipo_formato.testo)
                Else
                    Call Scrivi_cella("", tipo_formato.testo)
                    m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = stile
                    Call Scrivi_cella(saldo_chiusura_dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If
                Call Scrivi_cella("", tipo_formato.testo)

                ' saldo_chiusura_dare holds the sum of avere minus dare over all four calculated
                ' groups, so a positive value is a credit balance. saldo uses the same sign, so
                ' the difference follows the same rule as the other rows.
                temp = saldo_chiusura_dare - saldo

                m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = stile
                Call Scrivi_cella(temp, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                ' Example: a bank saldo of 150 and a calculated balance of 120 give a deviation of
                ' -30, and 30 / 150 = 0.2.
                temp = Abs(temp) / (Abs(saldo) + 10 ^ -12)
                m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = stile
                If temp = 0 Then
                    Call Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ElseIf temp <= 1 Then
                    Call Scrivi_cella(temp, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
                Else
                    Call Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                End If
                l_iniz_rec_index = l_iniz_rec_index + 1
                Call Aggiungi_riga()
            End If


            ' The next quarter starts below whichever section, bank or calculated, wrote more
            ' rows.
            If row_val = True Then
                row_val_totale = True
                ' aggiorna indice riga a fine record
                If l_iniz_rec_index > l_last_row Then
                    ' Example: with bank data, both indexes end at l_rec_index + 5. With only
                    ' calculated data, l_last_row stays at l_rec_index and l_iniz_rec_index is
                    ' taken.
                    m_row_index = l_iniz_rec_index
                Else
                    m_row_index = l_last_row
                End If
            Else
                'skippa il trimestre vuoto
                m_DataGrid.Rows.RemoveAt(m_row_index)
                ' The quarter's first row was removed because neither section had data for it, and
                ' the index steps back one to match.
                m_row_index = m_row_index - 1
            End If


            'prossimo rec
            y = y + 1
            ' After quarter 4 the loop moves to quarter 1 of the next year.
            If y > 4 Then
                x = x + 1
                y = 1
            End If
        Loop

        ' elimina tutte le ultime righe vuote in fondo
        For i = m_DataGrid.Rows.Count - 1 To 0 Step -1
            ' A row is kept once zero-based column 2 (the row labels) or column 9 (the deviations)
            ' shows text. The loop works up from the bottom and stops at the first such row, so it
            ' removes only empty rows at the end and leaves gaps in the middle alone. The second
            ' header row holds COMPETENZA and SCOSTAM., so the loop stops there at the latest.
            If Not String.IsNullOrEmpty(m_DataGrid.Rows(i).Cells(2).FormattedValue.ToString) OrElse Not String.IsNullOrEmpty(m_DataGrid.Rows(i).Cells(9).FormattedValue.ToString) Then Exit For
            m_DataGrid.Rows.RemoveAt(i)
        Next

        ' The totals are written only when at least one quarter was shown.
        If row_val_totale = True Then
            ' aggiunge la linea dei totali
            m_row_index = m_DataGrid.Rows.Count - 1
            Call Aggiungi_riga()
            Call Aggiungi_riga()
            ' One bold style is shared by the TOTALI row and the four breakdown rows, and it is
            ' set as each row's default style.
            Dim stl_totali As New DataGridViewCellStyle
            stl_totali.Font = New Font(m_DataGrid.Font, FontStyle.Bold)
            m_DataGrid.Rows.Item(m_row_index).DefaultCellStyle = stl_totali
            Call Scrivi_cella("", tipo_formato.testo)
            Call Scrivi_cella("", tipo_formato.testo)
            Call Scrivi_cella("TOTALI", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            Call Scrivi_cella(tot_cum_dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Call Scrivi_cella(tot_cum_avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Call Scrivi_cella("", tipo_formato.testo)
            Call Scrivi_cella(tot_calc_dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Call Scrivi_cella(tot_calc_avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Call Scrivi_cella("", tipo_formato.testo)

            ' Example: bank totals dare 300, avere 1000 and calculated totals dare 250, avere 1100
            ' give 850 - 700 = +150, and 150 / 700 is about 0.21.
            temp = (tot_calc_avere - tot_calc_dare) - (tot_cum_avere - tot_cum_dare)

            Call Scrivi_cella(temp, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

            temp = Abs(temp) / (Abs(tot_cum_avere - tot_cum_dare) + 10 ^ -12)
            If temp = 0 Then
                Call Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ElseIf temp <= 1 Then
                Call Scrivi_cella(temp, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
            Else
                Call Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            End If

            ' This pair of calls mirrors the pair before the TOTALI row and keeps the breakdown
            ' rows apart from it.
            Call Aggiungi_riga()

            Call Aggiungi_riga()

            m_DataGrid.Rows.Item(m_row_index).DefaultCellStyle = stl_totali

            Call Scrivi_cella("", tipo_formato.testo)
            Call Scrivi_cella("", tipo_formato.testo)
            Call Scrivi_cella("Int. creditori", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

            ' A positive net credit is shown in the avere column and a non-positive one in the
            ' dare column, always as a non-negative amount.
            If cumulatore_avere_creditore_netto > 0 Then
                ' Zero is written as a number rather than left empty, so both amount cells of each
                ' breakdown row hold a value.
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(cumulatore_avere_creditore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Call Scrivi_cella(-cumulatore_avere_creditore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If
            Call Scrivi_cella("", tipo_formato.testo)

            ' The calculated credit net, which holds avere minus dare, follows the same rule in
            ' columns 6 and 7.
            If cumulatore_dare_creditore_netto > 0 Then
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(cumulatore_dare_creditore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Call Scrivi_cella(-cumulatore_dare_creditore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If
            Call Scrivi_cella("", tipo_formato.testo)
            ' The sign matches the quarterly rows: calculated net credit minus bank net credit.
            temp = cumulatore_dare_creditore_netto - cumulatore_avere_creditore_netto

            Call Scrivi_cella(temp, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            ' Example: a bank net credit of 1000 and a calculated one of 1050 give +50, and 50 /
            ' 1000 = 0.05 is shown as a rate.
            temp = Abs(temp) / (Abs(cumulatore_avere_creditore_netto) + 10 ^ -12)
            If temp = 0 Then
                Call Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ElseIf temp <= 1 Then
                Call Scrivi_cella(temp, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
            Else
                Call Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            End If
            Call Aggiungi_riga()

            m_DataGrid.Rows.Item(m_row_index).DefaultCellStyle = stl_totali

            Call Scrivi_cella("", tipo_formato.testo)
            Call Scrivi_cella("", tipo_formato.testo)
            Call Scrivi_cella("Int. debitori", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ' Debit nets are kept as dare minus avere, so a positive value goes in the dare
            ' column.
            If cumulatore_avere_debitore_netto > 0 Then
                Call Scrivi_cella(cumulatore_avere_debitore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(-cumulatore_avere_debitore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If

            Call Scrivi_cella("", tipo_formato.testo)

            ' The calculated debit net follows the same rule in columns 6 and 7.
            If cumulatore_dare_debitore_netto > 0 Then
                Call Scrivi_cella(cumulatore_dare_debitore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(-cumulatore_dare_debitore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If
            Call Scrivi_cella("", tipo_formato.testo)
            ' Bank net debit minus calculated net debit equals calculated net avere minus bank net
            ' avere, which matches the sign used in the quarterly rows. For example, a bank charge
            ' of 500 against a calculated 420 gives +80.
            temp = -cumulatore_dare_debitore_netto + cumulatore_avere_debitore_netto
            Call Scrivi_cella(temp, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            ' The percentage is relative to the bank net debit, so the example gives 80 / 500 =
            ' 0.16.
            temp = Abs(temp) / (Abs(cumulatore_avere_debitore_netto) + 10 ^ -12)
            If temp = 0 Then
                Call Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ElseIf temp <= 1 Then
                Call Scrivi_cella(temp, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
            Else
                Call Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            End If
            Call Aggiungi_riga()

            m_DataGrid.Rows.Item(m_row_index).DefaultCellStyle = stl_totali

            Call Scrivi_cella("", tipo_formato.testo)
            Call Scrivi_cella("", tipo_formato.testo)
            Call Scrivi_cella("CMS", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ' CMS nets are also kept as dare minus avere, so a positive bank CMS net goes under
            ' DARE.
            If cms_avere_creditore_netto > 0 Then
                Call Scrivi_cella(cms_avere_creditore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(-cms_avere_creditore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If
            Call Scrivi_cella("", tipo_formato.testo)

            If cms_dare_creditore_netto > 0 Then
                Call Scrivi_cella(cms_dare_creditore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(-cms_dare_creditore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If
            Call Scrivi_cella("", tipo_formato.testo)
            ' Example: a bank CMS net of 200 and a calculated one of 150 give 200 - 150 = +50.
            ' That is the same sign as calculated avere net minus bank avere net, and 50 / 200 =
            ' 0.25.
            temp = -cms_dare_creditore_netto + cms_avere_creditore_netto
            Call Scrivi_cella(temp, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            temp = Abs(temp) / (Abs(cms_avere_creditore_netto) + 10 ^ -12)
            If temp = 0 Then
                Call Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ElseIf temp <= 1 Then
                Call Scrivi_cella(temp, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
            Else
                Call Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            End If
            Call Aggiungi_riga()

            m_DataGrid.Rows.Item(m_row_index).DefaultCellStyle = stl_totali

            Call Scrivi_cella("", tipo_formato.testo)
            Call Scrivi_cella("", tipo_formato.testo)
            Call Scrivi_cella("Spese", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ' Fee nets follow the dare-minus-avere rule too. The bank side includes the adjustment
            ' entries, and the calculated side's net for each quarter equals the stored fee
            ' records' net.
            If spese_avere_creditore_netto > 0 Then
                Call Scrivi_cella(spese_avere_creditore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(-spese_avere_creditore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If
            Call Scrivi_cella("", tipo_formato.testo)

            If spese_dare_creditore_netto > 0 Then
                Call Scrivi_cella(spese_dare_creditore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

            Else
                Call Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Scrivi_cella(-spese_dare_creditore_netto, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If
            Call Scrivi_cella("", tipo_formato.testo)
            ' The sign is the same as above, bank fee net minus calculated fee net. For example,
            ' 90 against 60 gives +30, and 30 / 90 is about 0.33.
            temp = -spese_dare_creditore_netto + spese_avere_creditore_netto
            Call Scrivi_cella(temp, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            temp = Abs(temp) / (Abs(spese_avere_creditore_netto) + 10 ^ -12)
            If temp = 0 Then
                Call Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ElseIf temp <= 1 Then
                Call Scrivi_cella(temp, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
            Else
                Call Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            End If
        End If

        ' The locals are cleared at the end, and nothing after this point reads them.
        lista = Nothing
        l_riga_mov = Nothing
    End Sub

End Class
