' Builds a read-only comparison grid, quarter by quarter, between the capitalizations the bank
' charged and those produced by the recalculation, for the account held by this class. The bank
' side of each quarter comes from m_conto's quarter data. The recalculated side comes from the
' m_capitalizzazioni_* arrays plus the usury rectifications in m_parametri.lista_storni. Every
' cell is written through Aggiungi_riga and Scrivi_cella, driven by the shared cursor
' m_row_index/m_col_index, so each positional write depends on where that cursor was last left.
' After the quarters it appends grand totals, or replaces the grid with a short message when no
' quarter had data.
Imports AlvaVik.variabili_globali
Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Public Class ricalcolatore : Implements IDisposable

    ''' <summary>
    ''' ANNO/QUARTO and ANNO_END/QUARTO_END bound the quarters shown, both inclusive; the defaults
    ''' span 1 1900 to 4 2100, which is 804 quarters. l_tipo_valuta chooses lire or euro for every
    ''' amount written. The grid is cleared and rebuilt on each call, so calling it again with a
    ''' different range or currency replaces the previous content rather than adding to it.
    ''' </summary>
    Public Sub Aggiorna_Griglia_Sintesi_Capitalizzazioni(ByVal l_DataGrid _
                                                        As DataGridView, _
                                         ByVal l_tipo_valuta As tipo_valuta, _
                                                Optional ByVal ANNO As Integer = 1900, _
                                              Optional ByVal QUARTO As Byte = 1, _
                                             Optional ByVal ANNO_END As Integer = 2100, _
                                           Optional ByVal QUARTO_END As Byte = 4)

        Dim i_colonne As Integer

        Dim l_TipiCompetenza As Array
        l_TipiCompetenza = System.Enum.GetValues(GetType(tipo_competenza))

        Dim l_trovato As Boolean
        ' Running bank-side net of the current quarter, avere minus dare over every entry of its
        ' competence list. It is reset at the start of each quarter, shown in the "Bilancio Trim."
        ' row and used as the base of that quarter's overall deviation.
        Dim l_totale_num As Long


        ' Nothing at all happens, and the grid is not even cleared, when the grid is Nothing,
        ' m_calcolato is False or m_conto is Nothing; a caller that sees an unchanged grid should
        ' check these three conditions first.
        If (Not IsNothing(l_DataGrid)) Then

            If (m_calcolato) Then

                If (Not IsNothing(m_conto)) Then

                    'inizializziamo
                    m_DataGrid = l_DataGrid

                    ' settiamo la valuta
                    m_tipo_valuta = l_tipo_valuta

                    ' lo pulisce in ogni caso
                    Call Pulisci_Griglia(l_DataGrid)

                    ' The grid is made display-only: cells change only from code (ReadOnly plus
                    ' EditProgrammatically), users cannot add, delete, reorder or resize rows, and
                    ' clipboard copies leave out header text. Per-column widths are set in the
                    ' loop below.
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
                        ' Tooltips follow the global switch ABILITA_TOOLTIP_INSERIMENTO instead of
                        ' a fixed value.
                        .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO

                        ' Wrapping lets the two-line captions built with vbCrLf show both lines
                        ' inside the header rows, whose heights are doubled below.
                        .DefaultCellStyle.WrapMode = DataGridViewTriState.[True]

                    End With

                    '---------------------------------------------------------
                    ' prepara l'intestazione delle colonne
                    'NOTA: Il datagrid è vuoto

                    i_colonne = 11

                    ' Eleven text columns are created to match the layout written later: 0
                    ' quarter, 2 competence label, 3-4 bank DARE/AVERE, 6-7 recalculated
                    ' DARE/AVERE, 9 deviation and 10 deviation percentage. Columns 1, 5 and 8 stay
                    ' empty as separators.
                    For cnt As Integer = 1 To i_colonne

                        Dim l_cella As New DataGridViewTextBoxColumn()

                        With l_cella

                            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                            .SortMode = DataGridViewColumnSortMode.NotSortable

                            ' cnt is 1-based, so the column index is cnt - 1. Data columns get a
                            ' minimum width and Fill sizing. The separator columns (cnt 2, 6 and
                            ' 9) fall to the Else branch, which fixes them at 20 pixels with
                            ' auto-sizing off so that Fill does not widen them.
                            If (cnt = 1) Then
                                .Width = 70
                                .MinimumWidth = 70
                            ElseIf (cnt = 4 Or cnt = 5 Or cnt = 7 Or cnt = 8) Then
                                .Width = 80
                                .MinimumWidth = 80
                            ElseIf (cnt = 3) Then
                                .Width = 170
                                .MinimumWidth = 170
                            ElseIf (cnt = 8 Or cnt = 15) Then
                                .Width = 180
                                .MinimumWidth = 180
                            ElseIf (cnt = 10) Then
                                .Width = 80
                                .MinimumWidth = 80
                            ElseIf (cnt = 11) Then
                                .Width = 60
                                .MinimumWidth = 60
                            Else
                                .Width = 20
                                .MinimumWidth = 20
                                .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                            End If

                        End With

                        'aggiunge la colonna
                        m_DataGrid.Columns.Add(l_cella)

                        'rimuovo il collegamento
                        l_cella = Nothing

                    Next


                    'riga 0  eventuali messaggi di errore
                    ' riga 1 intestazioni
                    Call Aggiungi_riga()
                    ' The first header row is doubled in height to hold the two-line captions.
                    ' Counting the cells written before each caption, the bank caption lands in
                    ' column 3 and the recalculated caption in column 7, over the two DARE
                    ' columns.
                    m_DataGrid.Rows(m_row_index).Height *= 2
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("CAPITALIZZAZIONI" & vbCrLf & "(da Banca)", _
                                      tipo_formato.testo, _
                                      DataGridViewContentAlignment.MiddleCenter)
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("", tipo_formato.testo)

                    Call Scrivi_cella("CAPITALIZZAZIONI" & vbCrLf & "(da Ricalcolo)", _
                                      tipo_formato.testo, _
                                      DataGridViewContentAlignment.MiddleCenter)


                    ' The second header row names every column. Its sequence of writes must stay
                    ' aligned with the per-quarter writes below, because both reach their column
                    ' indexes only by the order of Scrivi_cella calls.
                    Call Aggiungi_riga()
                    m_DataGrid.Rows(m_row_index).Height *= 2
                    Call Scrivi_cella("TRIMESTRE", _
                                      tipo_formato.testo, _
                                      DataGridViewContentAlignment.MiddleCenter)
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("COMPETENZA", _
                                      tipo_formato.testo, _
                                      DataGridViewContentAlignment.MiddleCenter)
                    Call Scrivi_cella("DARE", _
                                      tipo_formato.testo, _
                                      DataGridViewContentAlignment.MiddleCenter)
                    Call Scrivi_cella("AVERE", _
                                      tipo_formato.testo, _
                                      DataGridViewContentAlignment.MiddleCenter)

                    Call Scrivi_cella("", tipo_formato.testo)

                    Call Scrivi_cella("DARE", _
                                      tipo_formato.testo, _
                                      DataGridViewContentAlignment.MiddleCenter)
                    Call Scrivi_cella("AVERE", _
                                      tipo_formato.testo, _
                                      DataGridViewContentAlignment.MiddleCenter)

                    Call Scrivi_cella("", tipo_formato.testo)

                    Call Scrivi_cella("SCOSTAM.", _
                                      tipo_formato.testo, _
                                      DataGridViewContentAlignment.MiddleCenter)
                    Call Scrivi_cella("SCOSTAM. (%)", _
                                      tipo_formato.testo, _
                                      DataGridViewContentAlignment.MiddleCenter)


                    ' The per-quarter variables fall into three groups. Bank amounts come from the
                    ' quarter's competence list (l_interessi_*, l_competenze_* and the rettifica
                    ' pairs). Recalculated amounts come from the capitalization arrays and storni
                    ' (l_creditori_*, l_debitori_*, l_cms_*, l_spese_*); l_creditori_dare/avere
                    ' also serve as scratch values inside the bank loop. Grand totals across
                    ' quarters are the *_totale and l_totale_* variables. All amounts are Long;
                    ' only the deviation ratio is Double.
                    Dim l_Lista_Comp As List(Of riga_movimenti)
                    Dim l_riga_mov As riga_movimenti
                    l_Lista_Comp = Nothing

                    Dim l_da_scrivere As Boolean
                    Dim l_creditori_dare_totale, l_creditori_avere_totale, l_debitori_dare_totale, l_debitori_avere_totale As Long
                    Dim l_cms_dare_totale, l_spese_dare_totale As Long

                    Dim l_creditori_dare As Long
                    Dim l_creditori_avere As Long
                    Dim l_debitori_dare As Long
                    Dim l_debitori_avere As Long
                    Dim l_cms_dare As Long
                    Dim l_cms_avere As Long
                    Dim l_spese_dare As Long
                    Dim l_spese_avere As Long
                    Dim l_riga As Integer
                    Dim l_colonna As Integer

                    Dim l_interessi_creditori_dare As Long
                    Dim l_interessi_creditori_avere As Long
                    Dim l_interessi_debitori_dare As Long
                    Dim l_interessi_debitori_avere As Long
                    Dim l_competenze_cms_dare As Long
                    Dim l_competenze_cms_avere As Long
                    Dim l_competenze_spese_dare As Long
                    Dim l_competenze_spese_avere As Long

                    Dim l_debitori_rettifica_interessi_dare As Long
                    Dim l_debitori_rettifica_interessi_avere As Long
                    Dim l_creditori_rettifica_CMS_dare As Long
                    Dim l_creditori_rettifica_CMS_avere As Long

                    Dim l_totale_capitalizzazioni_dare As Long
                    Dim l_totale_capitalizzazioni_avere As Long
                    Dim l_totale_interessi_dare As Long
                    Dim l_totale_interessi_avere As Long
                    Dim l_totale_tot_dare As Long
                    Dim l_totale_tot_avere As Long

                    Dim l_totale_cap As Long
                    Dim l_temp_long As Long

                    ' Row where the current quarter starts. The bank block (columns 2-4) and the
                    ' recalculated block (columns 6-10) both begin on this row, side by side.
                    Dim l_riga_riferimento As Integer

                    Dim l_scostamento As Double

                    Dim l_stile_dec As DataGridViewCellStyle

                    Dim l_anno As Integer
                    Dim l_quarto As Byte

                    ' Turns True as soon as any quarter has something to show. If it stays False,
                    ' the whole grid is replaced by a message after the loop.
                    l_trovato = False

                    l_creditori_dare_totale = 0
                    l_creditori_avere_totale = 0
                    l_totale_capitalizzazioni_dare = 0
                    l_totale_capitalizzazioni_avere = 0
                    l_debitori_dare_totale = 0
                    l_debitori_avere_totale = 0
                    l_cms_dare_totale = 0
                    l_spese_dare_totale = 0
                    l_totale_interessi_dare = 0
                    l_totale_interessi_avere = 0
                    l_totale_tot_dare = 0
                    l_totale_tot_avere = 0

                    l_anno = ANNO
                    l_quarto = QUARTO

                    ' Walks the quarters in order, advancing the quarter and then the year at the
                    ' bottom of the loop. Each pass adds at least the reference row, and a pass
                    ' with nothing to show removes that row again before moving on.
                    Do

                        ' And binds tighter than Or, so the loop exits when the year passes
                        ' ANNO_END, or when the year equals ANNO_END and the quarter passes
                        ' QUARTO_END. With ANNO_END = 2005 and QUARTO_END = 2, the last quarter
                        ' shown is 2-2005. A start later than the end exits on the first pass.
                        If (l_anno > ANNO_END Or l_anno = ANNO_END And l_quarto > QUARTO_END) Then
                            Exit Do
                        End If

                        ' Separate hard stop after year 2100, which still applies when ANNO_END is
                        ' larger.
                        If (l_anno > 2100) Then
                            Exit Do
                        End If

                        ' A new italic style is built for each quarter and used for the balance
                        ' cells. It is assigned to the cell at the cursor just before Scrivi_cella
                        ' writes into that cell.
                        l_stile_dec = New DataGridViewCellStyle
                        l_stile_dec.Font = New Font(m_DataGrid.Font, FontStyle.Italic)

                        l_da_scrivere = False

                        ' l_riga and l_colonna both start at the reference row. They count the
                        ' rows used by the bank block and by the recalculated block, and the
                        ' larger of the two decides where the next quarter begins.
                        Call Aggiungi_riga()
                        l_riga_riferimento = m_row_index
                        l_riga = l_riga_riferimento
                        l_colonna = l_riga_riferimento

                        ' The label reads quarter-year; for example, the third quarter of 1999 is
                        ' shown as "3-1999".
                        Call Scrivi_cella(l_quarto.ToString & "-" & l_anno.ToString, _
                                          tipo_formato.testo, _
                                          DataGridViewContentAlignment.MiddleRight)

                        Call Scrivi_cella("", tipo_formato.testo)

                        l_totale_num = 0

                        ' Bank amounts are zeroed for every quarter. A quarter without consistent
                        ' bank data therefore adds zero to the bank grand totals computed after
                        ' this block.
                        l_interessi_creditori_dare = 0
                        l_interessi_creditori_avere = 0
                        l_interessi_debitori_dare = 0
                        l_interessi_debitori_avere = 0
                        l_competenze_cms_dare = 0
                        l_competenze_cms_avere = 0
                        l_competenze_spese_avere = 0
                        l_competenze_spese_dare = 0

                        l_debitori_rettifica_interessi_avere = 0
                        l_debitori_rettifica_interessi_dare = 0
                        l_creditori_rettifica_CMS_avere = 0
                        l_creditori_rettifica_CMS_dare = 0


                        ' The bank block is written only when the quarter exists and IsConsistente
                        ' is True. Otherwise the row may still carry the recalculated block, with
                        ' the bank columns left empty.
                        If (Not IsNothing(m_conto.get_trimestre(l_anno, l_quarto))) Then

                            If (m_conto.get_trimestre(l_anno, l_quarto).IsConsistente) Then

                                l_da_scrivere = True

                                l_Lista_Comp = m_conto.get_trimestre(l_anno, l_quarto).lista_competenze_cartacee

                                ' scorre le competenze trimestrali
                                For cnt2 As Integer = 0 To l_Lista_Comp.Count - 1

                                    ' Entries are read by position: index 0 is creditor interest,
                                    ' 1 is debtor interest, 2 is CMS, and every later entry is
                                    ' summed into the expenses line. The order of
                                    ' lista_competenze_cartacee is therefore part of what this
                                    ' code relies on.
                                    l_riga_mov = l_Lista_Comp.Item(cnt2)

                                    l_creditori_avere = l_riga_mov.avere
                                    l_creditori_dare = l_riga_mov.dare

                                    ' converte in lire o euro
                                    If (m_conto.get_trimestre(l_anno, l_quarto).tipo_valuta = tipo_valuta.lira And l_tipo_valuta = tipo_valuta.euro) Then
                                        ' The amounts go through a conversion helper only when the
                                        ' quarter's currency differs from the requested one;
                                        ' quarters already in the requested currency pass through
                                        ' as read.
                                        Call riga_movimenti.Converti_Lira2Euro(l_creditori_avere)
                                        Call riga_movimenti.Converti_Lira2Euro(l_creditori_dare)
                                    ElseIf (m_conto.get_trimestre(l_anno, l_quarto).tipo_valuta = tipo_valuta.euro And l_tipo_valuta = tipo_valuta.lira) Then
                                        Call riga_movimenti.Converti_Euro2Lira(l_creditori_avere)
                                        Call riga_movimenti.Converti_Euro2Lira(l_creditori_dare)
                                    End If

                                    ' The first three positions overwrite their own pair of
                                    ' variables, while positions from 3 on add up; a list shorter
                                    ' than three entries leaves the missing categories at zero.
                                    If (cnt2 = 0) Then
                                        l_interessi_creditori_avere = l_creditori_avere
                                        l_interessi_creditori_dare = l_creditori_dare
                                    ElseIf (cnt2 = 1) Then
                                        l_interessi_debitori_avere = l_creditori_avere
                                        l_interessi_debitori_dare = l_creditori_dare
                                    ElseIf (cnt2 = 2) Then
                                        l_competenze_cms_avere = l_creditori_avere
                                        l_competenze_cms_dare = l_creditori_dare
                                    Else

                                        ' Expense entries accumulate, and the two bank
                                        ' rectification kinds are also tallied on their own. This
                                        ' lets them be kept out of the netting of the recalculated
                                        ' expenses further down.
                                        l_competenze_spese_avere += l_creditori_avere
                                        l_competenze_spese_dare += l_creditori_dare

                                        'e solo ora, le doverose eccezioni. 
                                        If (l_riga_mov.descrizione = tipo_operazione.rettifica_interessi_banca) Then
                                            ' A rectification entry still counts in the expense
                                            ' sums above; these extra totals record only its
                                            ' share, to be subtracted and added back around the
                                            ' expense netting.
                                            l_debitori_rettifica_interessi_avere += l_creditori_avere
                                            l_debitori_rettifica_interessi_dare += l_creditori_dare
                                        ElseIf (l_riga_mov.descrizione = tipo_operazione.rettifica_CMS_banca) Then
                                            l_creditori_rettifica_CMS_avere += l_creditori_avere
                                            l_creditori_rettifica_CMS_dare += l_creditori_dare
                                        End If

                                    End If

                                    ' Every entry contributes avere minus dare, whatever its
                                    ' position. For example, entries with avere 500, dare 200,
                                    ' dare 80 and dare 30 give 500 - 200 - 80 - 30 = 190.
                                    l_totale_num += l_creditori_avere - l_creditori_dare

                                Next

                                ' RIGA 39
                                Call Scrivi_cella("Int. Creditori", _
                                                  tipo_formato.testo, _
                                                  DataGridViewContentAlignment.MiddleRight)
                                ' With the label in column 2, dare and avere land in columns 3 and
                                ' 4, under the bank DARE and AVERE headers.
                                Call Scrivi_cella(l_interessi_creditori_dare, _
                                                  tipo_formato.valuta, _
                                                  DataGridViewContentAlignment.MiddleRight)
                                Call Scrivi_cella(l_interessi_creditori_avere, _
                                                  tipo_formato.valuta, _
                                                  DataGridViewContentAlignment.MiddleRight)
                                ' l_riga is advanced once per bank line, five times in all
                                ' including the balance line.
                                l_riga += 1

                                ' RIGA 40
                                Call Aggiungi_riga()
                                ' Each later bank line starts a new row with two empty cells, so
                                ' that its label again falls in the COMPETENZA column.
                                Call Scrivi_cella("", tipo_formato.testo)
                                Call Scrivi_cella("", tipo_formato.testo)
                                Call Scrivi_cella("Int. Debitori", _
                                tipo_formato.testo, _
                                DataGridViewContentAlignment.MiddleRight)
                                Call Scrivi_cella(l_interessi_debitori_dare, _
                                                  tipo_formato.valuta, _
                                                  DataGridViewContentAlignment.MiddleRight)
                                Call Scrivi_cella(l_interessi_debitori_avere, _
                                                  tipo_formato.valuta, _
                                                  DataGridViewContentAlignment.MiddleRight)
                                l_riga += 1

                                ' RIGA 41
                                Call Aggiungi_riga()
                                Call Scrivi_cella("", tipo_formato.testo)
                                Call Scrivi_cella("", tipo_formato.testo)
                                Call Scrivi_cella("CMS", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                                Call Scrivi_cella(l_competenze_cms_dare, _
                                                  tipo_formato.valuta, _
                                    DataGridViewContentAlignment.MiddleRight)
                                Call Scrivi_cella(l_competenze_cms_avere, _
                                                  tipo_formato.valuta, _
                                    DataGridViewContentAlignment.MiddleRight)
                                l_riga += 1

                                ' RIGA 42
                                Call Aggiungi_riga()
                                Call Scrivi_cella("", tipo_formato.testo)
                                Call Scrivi_cella("", tipo_formato.testo)

                                Call Scrivi_cella("Spese/storni/rettifiche", _
                                                  tipo_formato.testo, _
                                                  DataGridViewContentAlignment.MiddleRight)
                                Call Scrivi_cella(l_competenze_spese_dare, _
                                                  tipo_formato.valuta, _
                                                  DataGridViewContentAlignment.MiddleRight)

                                Call Scrivi_cella(l_competenze_spese_avere, _
                                                  tipo_formato.valuta, _
                                                  DataGridViewContentAlignment.MiddleRight)
                                l_riga += 1

                                ' RIGA 43

                                Call Aggiungi_riga()

                                Call Scrivi_cella("", tipo_formato.testo)
                                Call Scrivi_cella("", tipo_formato.testo)

                                ' The italic style is attached to the cell at the current cursor
                                ' before writing, so the balance label is set apart from the
                                ' category lines above it.
                                m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = l_stile_dec
                                Call Scrivi_cella("Bilancio Trim.", _
                                                  tipo_formato.testo, _
                                                  DataGridViewContentAlignment.MiddleRight)

                                ' The net is shown on one side only. A net of zero or below is
                                ' negated into DARE, while a positive net goes to AVERE after an
                                ' empty DARE cell. For example, -120 shows 120 under DARE, and 190
                                ' shows 190 under AVERE.
                                If (l_totale_num <= 0) Then
                                    m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = l_stile_dec
                                    Call Scrivi_cella(-l_totale_num, _
                                                      tipo_formato.valuta, _
                                                      DataGridViewContentAlignment.MiddleRight)
                                Else

                                    Call Scrivi_cella("", tipo_formato.testo)

                                    m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = l_stile_dec
                                    Call Scrivi_cella(l_totale_num, _
                                                      tipo_formato.valuta, _
                                                      DataGridViewContentAlignment.MiddleRight)

                                End If

                                l_riga += 1

                                Call Aggiungi_riga()

                            End If

                        End If


                        ' Bank grand totals. The first pair sums gross dare and avere over all
                        ' four categories. The next four hold per-category nets: creditor interest
                        ' as avere minus dare (in l_debitori_avere_totale), and debtor interest,
                        ' CMS and expenses as dare minus avere. They are updated for every
                        ' quarter, adding zeros when there is no bank data.
                        l_creditori_dare_totale += l_interessi_creditori_dare + l_interessi_debitori_dare + l_competenze_cms_dare + l_competenze_spese_dare
                        l_creditori_avere_totale += l_interessi_creditori_avere + l_interessi_debitori_avere + l_competenze_cms_avere + l_competenze_spese_avere

                        l_debitori_dare_totale += l_interessi_debitori_dare - l_interessi_debitori_avere
                        l_debitori_avere_totale += l_interessi_creditori_avere - l_interessi_creditori_dare

                        l_cms_dare_totale += l_competenze_cms_dare - l_competenze_cms_avere
                        l_spese_dare_totale += l_competenze_spese_dare - l_competenze_spese_avere

                        ' The recalculated per-quarter sums start from zero. l_totale_cap is the
                        ' recalculated counterpart of l_totale_num: avere minus dare over
                        ' everything summed below.
                        l_totale_cap = 0
                        l_creditori_dare = 0
                        l_creditori_avere = 0
                        l_debitori_dare = 0
                        l_debitori_avere = 0
                        l_cms_dare = 0
                        l_cms_avere = 0
                        l_spese_avere = 0
                        l_spese_dare = 0

                        ' The arrays are indexed by year minus ANNO_OFFSET and by quarter minus 1
                        ' (0 to 3). A Nothing slot means that category has no capitalization for
                        ' the quarter. Any slot that is present, even an empty list, makes the
                        ' quarter printable.
                        If (Not IsNothing(m_capitalizzazioni_creditori(l_anno - ANNO_OFFSET, l_quarto - 1))) Then

                            l_da_scrivere = True

                            ' The stored lists go to the conversion helper when their recorded
                            ' currency in m_capitalizzazioni_valuta differs from the requested
                            ' one. That recorded currency is updated only after all four
                            ' categories, so the same check applies to each of them in this pass.
                            If (m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = tipo_valuta.lira And l_tipo_valuta = tipo_valuta.euro) Then
                                Call riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_creditori(l_anno - ANNO_OFFSET, l_quarto - 1))
                            ElseIf (m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = tipo_valuta.euro And l_tipo_valuta = tipo_valuta.lira) Then
                                Call riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_creditori(l_anno - ANNO_OFFSET, l_quarto - 1))
                            End If

                            ' Dare and avere are kept apart for display, while l_totale_cap
                            ' collects their difference.
                            For Each l_riga_mov In m_capitalizzazioni_creditori(l_anno - ANNO_OFFSET, l_quarto - 1)

                                l_creditori_dare += l_riga_mov.dare
                                l_creditori_avere += l_riga_mov.avere

                                l_totale_cap += l_riga_mov.avere - l_riga_mov.dare

                            Next

                        End If

                        ' Debtor interest follows the same pattern: presence check, currency
                        ' alignment, then summing dare, avere and their difference.
                        If (Not IsNothing(m_capitalizzazioni_debitori(l_anno - ANNO_OFFSET, l_quarto - 1))) Then

                            l_da_scrivere = True

                            If (m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = tipo_valuta.lira And l_tipo_valuta = tipo_valuta.euro) Then
                                Call riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_debitori(l_anno - ANNO_OFFSET, l_quarto - 1))
                            ElseIf (m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = tipo_valuta.euro And l_tipo_valuta = tipo_valuta.lira) Then
                                Call riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_debitori(l_anno - ANNO_OFFSET, l_quarto - 1))
                            End If

                            For Each l_riga_mov In m_capitalizzazioni_debitori(l_anno - ANNO_OFFSET, l_quarto - 1)

                                l_debitori_dare += l_riga_mov.dare
                                l_debitori_avere += l_riga_mov.avere

                                l_totale_cap += l_riga_mov.avere - l_riga_mov.dare

                            Next

                        End If

                        ' CMS follows the same pattern as the two interest categories.
                        If (Not IsNothing(m_capitalizzazioni_CMS(l_anno - ANNO_OFFSET, l_quarto - 1))) Then

                            l_da_scrivere = True

                            If (m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = tipo_valuta.lira And l_tipo_valuta = tipo_valuta.euro) Then
                                Call riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_CMS(l_anno - ANNO_OFFSET, l_quarto - 1))
                            ElseIf (m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = tipo_valuta.euro And l_tipo_valuta = tipo_valuta.lira) Then
                                Call riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_CMS(l_anno - ANNO_OFFSET, l_quarto - 1))
                            End If


                            For Each l_riga_mov In m_capitalizzazioni_CMS(l_anno - ANNO_OFFSET, l_quarto - 1)

                                l_cms_dare += l_riga_mov.dare
                                l_cms_avere += l_riga_mov.avere

                                l_totale_cap += l_riga_mov.avere - l_riga_mov.dare

                            Next

                        End If

                        ' Expenses follow the same pattern; bank rectifications are not separated
                        ' here, only on the bank side.
                        If (Not IsNothing(m_capitalizzazioni_spese(l_anno - ANNO_OFFSET, l_quarto - 1))) Then

                            l_da_scrivere = True

                            If (m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = tipo_valuta.lira And l_tipo_valuta = tipo_valuta.euro) Then
                                Call riga_movimenti.Converti_Lira2Euro(m_capitalizzazioni_spese(l_anno - ANNO_OFFSET, l_quarto - 1))
                            ElseIf (m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = tipo_valuta.euro And l_tipo_valuta = tipo_valuta.lira) Then
                                Call riga_movimenti.Converti_Euro2Lira(m_capitalizzazioni_spese(l_anno - ANNO_OFFSET, l_quarto - 1))
                            End If

                            For Each l_riga_mov In m_capitalizzazioni_spese(l_anno - ANNO_OFFSET, l_quarto - 1)

                                l_spese_dare += l_riga_mov.dare
                                l_spese_avere += l_riga_mov.avere

                                l_totale_cap += l_riga_mov.avere - l_riga_mov.dare

                            Next

                        End If

                        ' Usury rectifications from the parameters are added to the recalculated
                        ' side of the quarter whose solar end date equals the storno's valuta
                        ' date. Storni without any of the three usury flags are ignored here.
                        If (Not IsNothing(m_parametri.lista_storni)) Then

                            For Each l_storno As riga_movimenti In m_parametri.lista_storni

                                If (dati_trimestre.data_fine_solare(l_anno, l_quarto) = l_storno.valuta) Then

                                    If (l_storno.IsRettificaUsuraCMS = True OrElse l_storno.IsRettificaUsuraSpese = True OrElse l_storno.IsRettificaUsuraInteressi = True) Then

                                        Dim l_storno2 As riga_movimenti

                                        ' The conversion is applied to the object returned by
                                        ' Clone, not to the entry in m_parametri.lista_storni.
                                        ' Only conversion to lire is done, so these entries are
                                        ' handled as euro amounts.
                                        l_storno2 = l_storno.Clone


                                        If (l_tipo_valuta = tipo_valuta.lira) Then
                                            Call riga_movimenti.Converti_Euro2Lira(l_storno2)
                                        End If

                                        ' Interest is checked before CMS, so an entry flagged for
                                        ' both counts as debtor interest. An entry flagged only
                                        ' for expenses reaches the Else branch. Each case also
                                        ' adds avere minus dare to l_totale_cap.
                                        If (l_storno2.IsRettificaUsuraInteressi) Then
                                            l_debitori_dare += l_storno2.dare
                                            l_debitori_avere += l_storno2.avere
                                            l_totale_cap += l_storno2.avere -
                                                            l_storno2.dare
                                        ElseIf (l_storno2.IsRettificaUsuraCMS) Then
                                            l_cms_dare += l_storno2.dare
                                            l_cms_avere += l_storno2.avere
                                            l_totale_cap += l_storno2.avere -
                                                            l_storno2.dare
                                        Else
                                            l_spese_dare += l_storno2.dare
                                            l_spese_avere += l_storno2.avere
                                            l_totale_cap += l_storno2.avere -
                                                            l_storno2.dare
                                        End If

                                    End If

                                End If

                            Next

                        End If

                        ' Negative sides are first moved to the opposite side with their sign
                        ' flipped. For example, avere -30 with dare 100 becomes dare 130 and avere
                        ' 0. When both are negative they swap and flip: avere -30 with dare -50
                        ' becomes avere 50 and dare 30.
                        If (l_debitori_avere < 0 And l_debitori_dare >= 0) Then
                            l_temp_long = l_debitori_avere
                            l_debitori_avere = 0
                            l_debitori_dare = l_debitori_dare - l_temp_long
                        ElseIf (l_debitori_avere >= 0 And l_debitori_dare < 0) Then
                            l_temp_long = l_debitori_dare
                            l_debitori_dare = 0
                            l_debitori_avere = l_debitori_avere - l_temp_long
                        ElseIf (l_debitori_avere < 0 And l_debitori_dare < 0) Then
                            l_temp_long = l_debitori_avere
                            l_debitori_avere = -l_debitori_dare
                            l_debitori_dare = -l_temp_long
                        End If

                        ' The smaller side is then subtracted from the larger and zeroed, so one
                        ' of the pair is always 0. For example, dare 100 with avere 40 gives dare
                        ' 60 and avere 0. Neither step changes avere minus dare, so l_totale_cap
                        ' still agrees with the netted figures.
                        If (l_debitori_dare >= l_debitori_avere) Then
                            l_temp_long = l_debitori_avere
                            l_debitori_avere = 0
                            l_debitori_dare = l_debitori_dare - l_temp_long
                        Else
                            l_temp_long = l_debitori_dare
                            l_debitori_dare = 0
                            l_debitori_avere = l_debitori_avere - l_temp_long
                        End If

                        ' CMS gets the same two-step netting as debtor interest. Recalculated
                        ' creditor interest is never netted and keeps both sides.
                        If (l_cms_avere < 0 And l_cms_dare >= 0) Then
                            l_temp_long = l_cms_avere
                            l_cms_avere = 0
                            l_cms_dare = l_cms_dare - l_temp_long
                        ElseIf (l_cms_avere >= 0 And l_cms_dare < 0) Then
                            l_temp_long = l_cms_dare
                            l_cms_dare = 0
                            l_cms_avere = l_cms_avere - l_temp_long
                        ElseIf (l_cms_avere < 0 And l_cms_dare < 0) Then
                            l_temp_long = l_cms_avere
                            l_cms_avere = -l_cms_dare
                            l_cms_dare = -l_temp_long
                        End If

                        If (l_cms_dare >= l_cms_avere) Then
                            l_temp_long = l_cms_avere
                            l_cms_avere = 0
                            l_cms_dare = l_cms_dare - l_temp_long
                        Else
                            l_temp_long = l_cms_dare
                            l_cms_dare = 0
                            l_cms_avere = l_cms_avere - l_temp_long
                        End If

                        ' The bank-side rectification totals are taken out before netting and put
                        ' back afterwards, so that part stays gross on both sides. For example,
                        ' dare 100 and avere 50 with rectifications 20/10 become 80/40, net to
                        ' 40/0, and end as 60/10; the difference of 50 is kept.
                        l_spese_dare = l_spese_dare - _
                                       (l_debitori_rettifica_interessi_dare + l_creditori_rettifica_CMS_dare)
                        l_spese_avere = l_spese_avere - _
                                        (l_debitori_rettifica_interessi_avere + l_creditori_rettifica_CMS_avere)

                        If (l_spese_avere < 0 And l_spese_dare >= 0) Then
                            l_temp_long = l_spese_avere
                            l_spese_avere = 0
                            l_spese_dare = l_spese_dare - l_temp_long
                        ElseIf (l_spese_avere >= 0 And l_spese_dare < 0) Then
                            l_temp_long = l_spese_dare
                            l_spese_dare = 0
                            l_spese_avere = l_spese_avere - l_temp_long
                        ElseIf (l_spese_avere < 0 And l_spese_dare < 0) Then
                            l_temp_long = l_spese_avere
                            l_spese_avere = -l_spese_dare
                            l_spese_dare = -l_temp_long
                        End If

                        If (l_spese_dare >= l_spese_avere) Then
                            l_temp_long = l_spese_avere
                            l_spese_avere = 0
                            l_spese_dare = l_spese_dare - l_temp_long
                        Else
                            l_temp_long = l_spese_dare
                            l_spese_dare = 0
                            l_spese_avere = l_spese_avere - l_temp_long
                        End If

                        l_spese_dare = l_spese_dare + _
                                       (l_debitori_rettifica_interessi_dare + l_creditori_rettifica_CMS_dare)
                        l_spese_avere = l_spese_avere + _
                                        (l_debitori_rettifica_interessi_avere + l_creditori_rettifica_CMS_avere)


                        ' Recalculated grand totals: the gross dare and avere of all four
                        ' categories after netting.
                        l_totale_capitalizzazioni_dare += l_creditori_dare + l_debitori_dare + l_cms_dare + l_spese_dare
                        l_totale_capitalizzazioni_avere += l_creditori_avere + l_debitori_avere + l_cms_avere + l_spese_avere

                        ' The per-category recalculated nets mirror the bank ones:
                        ' l_totale_interessi_dare pairs with l_debitori_dare_totale,
                        ' l_totale_interessi_avere with l_debitori_avere_totale, l_totale_tot_dare
                        ' with l_cms_dare_totale, and l_totale_tot_avere with l_spese_dare_totale.
                        l_totale_interessi_dare += l_debitori_dare - l_debitori_avere
                        l_totale_interessi_avere += l_creditori_avere - l_creditori_dare
                        l_totale_tot_dare += l_cms_dare - l_cms_avere
                        l_totale_tot_avere += l_spese_dare - l_spese_avere

                        ' The quarter's recorded currency is set to the requested one, so the
                        ' comparisons above see the new currency on the next call.
                        If (m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = tipo_valuta.lira And l_tipo_valuta = tipo_valuta.euro) Then
                            m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = tipo_valuta.euro
                        ElseIf (m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = tipo_valuta.euro And l_tipo_valuta = tipo_valuta.lira) Then
                            m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = tipo_valuta.lira
                        End If

                        ' RIGA 44
                        If (l_da_scrivere = True) Then

                            ' The recalculated block is written beside the bank block by moving
                            ' the cursor back to the reference row and to column 6, the
                            ' recalculated DARE column.
                            m_row_index = l_riga_riferimento
                            m_col_index = 6

                            Call Scrivi_cella(l_creditori_dare, _
                            tipo_formato.valuta, _
                            DataGridViewContentAlignment.MiddleRight)
                            Call Scrivi_cella(l_creditori_avere, _
                            tipo_formato.valuta, _
                            DataGridViewContentAlignment.MiddleRight)
                            Call Scrivi_cella("", tipo_formato.testo)

                            ' The deviation is the recalculated net minus the bank net for
                            ' creditor interest. For example, recalculated avere 150 against bank
                            ' avere 200 gives -50.
                            l_scostamento = l_creditori_avere - l_creditori_dare - (l_interessi_creditori_avere - l_interessi_creditori_dare)

                            Call Scrivi_cella(l_scostamento, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                            ' The ratio is taken against the absolute bank net, with
                            ' EPSILON_DIVISION_ZERO added to the divisor. Continuing the example,
                            ' 50 / 200 gives 0.25. When both nets are zero the ratio is 0.
                            l_scostamento = Abs(l_scostamento) / (Abs(l_interessi_creditori_avere - l_interessi_creditori_dare) + EPSILON_DIVISION_ZERO)

                            ' A ratio of exactly zero is written as the text "0", a ratio up to 1
                            ' is formatted as a rate, and anything larger is shown as ">100". This
                            ' also happens when the bank net is zero but the recalculated net is
                            ' not.
                            If (l_scostamento = 0) Then
                                Call Scrivi_cella("0", _
                                                  tipo_formato.testo, _
                                                  DataGridViewContentAlignment.MiddleRight)
                            ElseIf (l_scostamento <= 1) Then
                                Call Scrivi_cella(l_scostamento, _
                                                  tipo_formato.tasso, _
                                                  DataGridViewContentAlignment.MiddleRight)
                            Else
                                Call Scrivi_cella(">100", _
                                                  tipo_formato.testo, _
                                                  DataGridViewContentAlignment.MiddleRight)
                            End If

                            ' l_colonna counts the recalculated rows the same way l_riga counts
                            ' the bank rows.
                            l_colonna += 1

                            ' RIGA 45
                            Call Aggiungi_riga()

                            ' After moving to the next row, the column is reset to 6, so each
                            ' recalculated line sits on the same row as its bank counterpart.
                            m_col_index = 6
                            Call Scrivi_cella(l_debitori_dare, _
                                              tipo_formato.valuta, _
                                              DataGridViewContentAlignment.MiddleRight)
                            Call Scrivi_cella(l_debitori_avere, _
                                              tipo_formato.valuta, _
                                              DataGridViewContentAlignment.MiddleRight)
                            Call Scrivi_cella("", tipo_formato.testo)

                            ' Debtor interest is compared with the bank's entry at index 1, using
                            ' the same sign convention and ratio rule.
                            l_scostamento = l_debitori_avere - l_debitori_dare - (l_interessi_debitori_avere - l_interessi_debitori_dare)

                            Call Scrivi_cella(l_scostamento, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                            l_scostamento = Abs(l_scostamento) / (Abs(l_interessi_debitori_avere - l_interessi_debitori_dare) + EPSILON_DIVISION_ZERO)

                            If (l_scostamento = 0) Then
                                Call Scrivi_cella("0", _
                                                  tipo_formato.testo, _
                                                  DataGridViewContentAlignment.MiddleRight)
                            ElseIf (l_scostamento <= 1) Then
                                Call Scrivi_cella(l_scostamento, _
                                                  tipo_formato.tasso, _
                                                  DataGridViewContentAlignment.MiddleRight)
                            Else
                                Call Scrivi_cella(">100", _
                                                  tipo_formato.testo, _
                                                  DataGridViewContentAlignment.MiddleRight)
                            End If

                            l_colonna += 1

                            ' RIGA 46
                            Call Aggiungi_riga()

                            m_col_index = 6
                            Call Scrivi_cella(l_cms_dare, _
                                              tipo_formato.valuta, _
                                              DataGridViewContentAlignment.MiddleRight)
                            Call Scrivi_cella(l_cms_avere, _
                                              tipo_formato.valuta, _
                                              DataGridViewContentAlignment.MiddleRight)
                            Call Scrivi_cella("", tipo_formato.testo)

                            ' CMS is compared with the bank's entry at index 2.
                            l_scostamento = l_cms_avere - l_cms_dare - (l_competenze_cms_avere - l_competenze_cms_dare)

                            Call Scrivi_cella(l_scostamento, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                            l_scostamento = Abs(l_scostamento) / (Abs(l_competenze_cms_avere - l_competenze_cms_dare) + EPSILON_DIVISION_ZERO)

                            If (l_scostamento = 0) Then
                                Call Scrivi_cella("0", _
                                                  tipo_formato.testo, _
                                                  DataGridViewContentAlignment.MiddleRight)
                            ElseIf (l_scostamento <= 1) Then
                                Call Scrivi_cella(l_scostamento, _
                                                  tipo_formato.tasso, _
                                                  DataGridViewContentAlignment.MiddleRight)
                            Else
                                Call Scrivi_cella(">100", _
                                                  tipo_formato.testo, _
                                                  DataGridViewContentAlignment.MiddleRight)
                            End If


                            l_colonna += 1

                            ' RIGA 47
                            Call Aggiungi_riga()

                            m_col_index = 6
                            Call Scrivi_cella(l_spese_dare, _
                                              tipo_formato.valuta, _
                                              DataGridViewContentAlignment.MiddleRight)
                            Call Scrivi_cella(l_spese_avere, _
                                              tipo_formato.valuta, _
                                              DataGridViewContentAlignment.MiddleRight)
                            Call Scrivi_cella("", tipo_formato.testo)

                            ' Expenses are compared with the bank's summed entries from index 3
                            ' on; on both sides the rectifications are included.
                            l_scostamento = l_spese_avere - l_spese_dare - (l_competenze_spese_avere - l_competenze_spese_dare)

                            Call Scrivi_cella(l_scostamento, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                            l_scostamento = Abs(l_scostamento) / (Abs(l_competenze_spese_avere - l_competenze_spese_dare) + EPSILON_DIVISION_ZERO)

                            If (l_scostamento = 0) Then
                                Call Scrivi_cella("0", _
                                                  tipo_formato.testo, _
                                                  DataGridViewContentAlignment.MiddleRight)
                            ElseIf (l_scostamento <= 1) Then
                                Call Scrivi_cella(l_scostamento, _
                                                  tipo_formato.tasso, _
                                                  DataGridViewContentAlignment.MiddleRight)
                            Else
                                Call Scrivi_cella(">100", _
                                                  tipo_formato.testo, _
                                                  DataGridViewContentAlignment.MiddleRight)
                            End If


                            l_colonna += 1

                            Call Aggiungi_riga()

                            m_col_index = 6

                            ' The recalculated net is placed like the bank balance: zero or below
                            ' is negated into DARE, a positive value goes to AVERE. Here the empty
                            ' cell comes after the value in the first case and before it in the
                            ' second.
                            If (l_totale_cap <= 0) Then

                                m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = l_stile_dec
                                Call Scrivi_cella(-l_totale_cap, _
                                                  tipo_formato.valuta, _
                                                  DataGridViewContentAlignment.MiddleRight)
                                Call Scrivi_cella("", tipo_formato.testo)

                            Else

                                Call Scrivi_cella("", tipo_formato.testo)

                                m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = l_stile_dec
                                Call Scrivi_cella(l_totale_cap, _
                                                  tipo_formato.valuta, _
                                                  DataGridViewContentAlignment.MiddleRight)

                            End If


                            Call Scrivi_cella("", tipo_formato.testo)

                            ' The whole-quarter deviation is recalculated net minus bank net. For
                            ' example, l_totale_cap 150 against l_totale_num 190 gives -40, with a
                            ' ratio of 40 / 190, about 0.21.
                            l_scostamento = l_totale_cap - l_totale_num
                            m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = l_stile_dec
                            Call Scrivi_cella(l_scostamento, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                            l_scostamento = Abs(l_scostamento) / (Abs(l_totale_num) + EPSILON_DIVISION_ZERO)

                            m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style = l_stile_dec
                            If (l_scostamento = 0) Then
                                Call Scrivi_cella("0", _
                                                  tipo_formato.testo, _
                                                  DataGridViewContentAlignment.MiddleRight)
                            ElseIf (l_scostamento <= 1) Then
                                Call Scrivi_cella(l_scostamento, _
                                                  tipo_formato.tasso, _
                                                  DataGridViewContentAlignment.MiddleRight)
                            Else
                                Call Scrivi_cella(">100", _
                                                  tipo_formato.testo, _
                                                  DataGridViewContentAlignment.MiddleRight)
                            End If


                            l_colonna += 1

                            Call Aggiungi_riga()

                        End If

                        ' When the quarter was shown, the cursor moves to the lower end of the two
                        ' blocks, so the next quarter starts below whichever block used more rows.
                        If (l_da_scrivere = True) Then

                            l_trovato = True
                            If (l_colonna > l_riga) Then
                                m_row_index = l_colonna
                            Else
                                m_row_index = l_riga
                            End If

                        Else
                            ' elimina l'ultima riga
                            m_DataGrid.Rows.RemoveAt(m_row_index)
                            ' With nothing to show, only the reference row was added in this pass.
                            ' Removing it and stepping m_row_index back leaves the grid as it was
                            ' before the quarter.
                            m_row_index = m_row_index - 1

                        End If

                        ' The quarter rolls over to the next year, so 4-1999 is followed by
                        ' 1-2000.
                        l_quarto += 1
                        If (l_quarto > 4) Then
                            l_anno += 1
                            l_quarto = 1
                        End If

                    Loop

                    ' Trailing rows whose COMPETENZA cell (index 2) and deviation cell (index 9)
                    ' are both empty are removed from the bottom up, stopping at the first row
                    ' holding either. The header row holding "COMPETENZA" stops the loop at the latest.
                    For cnt2 As Integer = m_DataGrid.Rows.Count - 1 To 0 Step -1

                        If (Not String.IsNullOrEmpty(m_DataGrid.Rows(cnt2).Cells(2).FormattedValue.ToString) OrElse _
                            Not String.IsNullOrEmpty(m_DataGrid.Rows(cnt2).Cells(9).FormattedValue.ToString)) Then
                            Exit For
                        End If

                        m_DataGrid.Rows.RemoveAt(cnt2)

                    Next

                    l_Lista_Comp = Nothing
                    l_riga_mov = Nothing

                    ' Reached when no quarter in the range had bank data or capitalizations, even
                    ' if rows were added and removed along the way.
                    If (l_trovato = False) Then

                        ' Nessun dato di pertinenza.
                        'poichè diamo il messaggio anche rimuoviamo le colonne e le righe.
                        'le lascio solo per una riga
                        For cnt As Integer = m_DataGrid.Columns.Count - 1 To 0 Step -1

                            ' Columns are disposed and removed from the last index down, so each
                            ' removal leaves the indexes still to be visited unchanged.
                            m_DataGrid.Columns(cnt).Dispose()
                            m_DataGrid.Columns.RemoveAt(cnt)

                        Next

                        Dim l_cella As DataGridViewTextBoxColumn
                        ' Five plain Fill columns replace the eleven; the message goes in the
                        ' third, the middle one.
                        For cnt As Integer = 1 To 5

                            l_cella = New DataGridViewTextBoxColumn()

                            With l_cella

                                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                                .SortMode = DataGridViewColumnSortMode.NotSortable

                            End With

                            'aggiunge la colonna
                            m_DataGrid.Columns.Add(l_cella)

                            'rimuovo il collegamento
                            l_cella = Nothing

                        Next

                        ' The cursor is reset before adding rows; the message is written on the
                        ' second of the two rows added, under one blank row.
                        m_row_index = -1
                        m_col_index = 0

                        ' stacca 2 righe
                        Call Aggiungi_riga()
                        Call Aggiungi_riga()

                        Call Scrivi_cella("", tipo_formato.testo)
                        Call Scrivi_cella("", tipo_formato.testo)
                        Call Scrivi_cella("Nessun dato di pertinenza", _
                                          tipo_formato.testo, _
                                          DataGridViewContentAlignment.MiddleCenter)

                        ' Exiting here skips the totals section, which would only add up zeros.
                        Exit Sub

                    End If

                    ' The cursor is placed on the last row left after the trailing cleanup, so the
                    ' totals start below the last quarter.
                    m_row_index = m_DataGrid.Rows.Count - 1


                    Call Aggiungi_riga()
                    Call Aggiungi_riga()

                    Dim l_stile As New DataGridViewCellStyle

                    l_stile.Font = New Font(m_DataGrid.Font, FontStyle.Bold)

                    ' ha già aggiunto 2 righe
                    m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_stile

                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("", tipo_formato.testo)
                    ' TOTALI compares gross sums: bank dare/avere over every category and quarter
                    ' against the recalculated ones, with the deviation taken on their nets.
                    Call Scrivi_cella("TOTALI", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Call Scrivi_cella(l_creditori_dare_totale, _
                                      tipo_formato.valuta, _
                                      DataGridViewContentAlignment.MiddleRight)
                    Call Scrivi_cella(l_creditori_avere_totale, _
                                      tipo_formato.valuta, _
                                      DataGridViewContentAlignment.MiddleRight)

                    Call Scrivi_cella("", tipo_formato.testo)


                    Call Scrivi_cella(l_totale_capitalizzazioni_dare, _
                                      tipo_formato.valuta, _
                                      DataGridViewContentAlignment.MiddleRight)

                    Call Scrivi_cella(l_totale_capitalizzazioni_avere, _
                                      tipo_formato.valuta, _
                                      DataGridViewContentAlignment.MiddleRight)

                    Call Scrivi_cella("", tipo_formato.testo)


                    ' For example, recalculated totals of 1000 dare and 1200 avere against bank
                    ' totals of 900 and 1150 give (1200 - 1000) - (1150 - 900) = -50.
                    l_scostamento = l_totale_capitalizzazioni_avere - _
                                    l_totale_capitalizzazioni_dare - _
                                    (l_creditori_avere_totale - l_creditori_dare_totale)

                    Call Scrivi_cella(l_scostamento, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                    l_scostamento = Abs(l_scostamento) / (Abs(l_creditori_avere_totale - l_creditori_dare_totale) + EPSILON_DIVISION_ZERO)

                    If (l_scostamento = 0) Then
                        Call Scrivi_cella("0", _
                                          tipo_formato.testo, _
                                          DataGridViewContentAlignment.MiddleRight)
                    ElseIf (l_scostamento <= 1) Then
                        Call Scrivi_cella(l_scostamento, _
                                          tipo_formato.tasso, _
                                          DataGridViewContentAlignment.MiddleRight)
                    Else
                        Call Scrivi_cella(">100", _
                                       tipo_formato.testo, _
                                       DataGridViewContentAlignment.MiddleRight)
                    End If

                    ' stacca 2 righe
                    Call Aggiungi_riga()
                    Call Aggiungi_riga()

                    ' Each per-category row below uses the bold style and compares bank and
                    ' recalculated nets.
                    m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_stile

                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("Int. creditori", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                    ' Int. creditori shows l_debitori_avere_totale, the bank's creditor interest
                    ' as avere minus dare. A positive value goes to AVERE with 0 under DARE;
                    ' otherwise its negation goes to DARE. For example, -15 shows 15 under DARE.
                    If (l_debitori_avere_totale > 0) Then

                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(l_debitori_avere_totale, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    Else

                        Call Scrivi_cella(-l_debitori_avere_totale, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    End If

                    Call Scrivi_cella("", tipo_formato.testo)

                    ' The recalculated creditor interest net follows the same one-sided placement.
                    If (l_totale_interessi_avere > 0) Then

                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(l_totale_interessi_avere, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    Else

                        Call Scrivi_cella(-l_totale_interessi_avere, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    End If

                    Call Scrivi_cella("", tipo_formato.testo)

                    ' The deviation is recalculated minus bank creditor interest, the same
                    ' orientation as the per-quarter rows, taken relative to the bank net.
                    l_scostamento = l_totale_interessi_avere - l_debitori_avere_totale
                    Call Scrivi_cella(l_scostamento, _
                                      tipo_formato.interessi, _
                                      DataGridViewContentAlignment.MiddleRight)

                    l_scostamento = Abs(l_scostamento) / (Abs(l_debitori_avere_totale) + EPSILON_DIVISION_ZERO)

                    If (l_scostamento = 0) Then
                        Call Scrivi_cella("0", _
                                          tipo_formato.testo, _
                                          DataGridViewContentAlignment.MiddleRight)
                    ElseIf (l_scostamento <= 1) Then
                        Call Scrivi_cella(l_scostamento, _
                                          tipo_formato.tasso, _
                                          DataGridViewContentAlignment.MiddleRight)
                    Else
                        Call Scrivi_cella(">100", _
                                       tipo_formato.testo, _
                                       DataGridViewContentAlignment.MiddleRight)
                    End If

                    Call Aggiungi_riga()

                    m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_stile

                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("Int. debitori", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                    ' Debtor interest is held as dare minus avere, so a positive value goes to
                    ' DARE with 0 under AVERE, and a negative one is negated into AVERE.
                    If (l_debitori_dare_totale > 0) Then

                        Call Scrivi_cella(l_debitori_dare_totale, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    Else

                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(-l_debitori_dare_totale, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    End If

                    Call Scrivi_cella("", tipo_formato.testo)

                    ' The recalculated debtor net uses the same placement.
                    If (l_totale_interessi_dare > 0) Then

                        Call Scrivi_cella(l_totale_interessi_dare, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    Else

                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(-l_totale_interessi_dare, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    End If

                    Call Scrivi_cella("", tipo_formato.testo)

                    ' The deviation is bank net dare minus recalculated net dare, the same
                    ' orientation as the per-quarter debtor rows. For example, bank 900 and
                    ' recalculated 700 give 200, with a ratio of about 0.22.
                    l_scostamento = -l_totale_interessi_dare + _
                                     l_debitori_dare_totale

                    Call Scrivi_cella(l_scostamento, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                    l_scostamento = Abs(l_scostamento) / (Abs(l_debitori_dare_totale) + EPSILON_DIVISION_ZERO)

                    If (l_scostamento = 0) Then
                        Call Scrivi_cella("0", _
                                          tipo_formato.testo, _
                                          DataGridViewContentAlignment.MiddleRight)
                    ElseIf (l_scostamento <= 1) Then
                        Call Scrivi_cella(l_scostamento, _
                                          tipo_formato.tasso, _
                                          DataGridViewContentAlignment.MiddleRight)
                    Else
                        Call Scrivi_cella(">100", _
                                       tipo_formato.testo, _
                                       DataGridViewContentAlignment.MiddleRight)
                    End If

                    Call Aggiungi_riga()

                    m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_stile

                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("CMS", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                    ' The bank CMS net (dare minus avere) is placed like debtor interest.
                    If (l_cms_dare_totale > 0) Then

                        Call Scrivi_cella(l_cms_dare_totale, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    Else

                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(-l_cms_dare_totale, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    End If


                    Call Scrivi_cella("", tipo_formato.testo)

                    ' l_totale_tot_dare holds the recalculated CMS net as dare minus avere.
                    If (l_totale_tot_dare > 0) Then

                        Call Scrivi_cella(l_totale_tot_dare, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    Else

                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(-l_totale_tot_dare, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    End If

                    Call Scrivi_cella("", tipo_formato.testo)

                    ' The CMS deviation is bank net minus recalculated net, relative to the bank
                    ' net.
                    l_scostamento = -l_totale_tot_dare + _
                                     l_cms_dare_totale

                    Call Scrivi_cella(l_scostamento, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                    l_scostamento = Abs(l_scostamento) / (Abs(l_cms_dare_totale) + EPSILON_DIVISION_ZERO)

                    If (l_scostamento = 0) Then
                        Call Scrivi_cella("0", _
                                          tipo_formato.testo, _
                                          DataGridViewContentAlignment.MiddleRight)
                    ElseIf (l_scostamento <= 1) Then
                        Call Scrivi_cella(l_scostamento, _
                                          tipo_formato.tasso, _
                                          DataGridViewContentAlignment.MiddleRight)
                    Else
                        Call Scrivi_cella(">100", _
                                       tipo_formato.testo, _
                                       DataGridViewContentAlignment.MiddleRight)
                    End If

                    Call Aggiungi_riga()


                    m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_stile

                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("", tipo_formato.testo)
                    Call Scrivi_cella("Spese", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                    ' The bank expense net (dare minus avere over entries from index 3 on) is
                    ' placed like CMS.
                    If (l_spese_dare_totale > 0) Then

                        Call Scrivi_cella(l_spese_dare_totale, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    Else

                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(-l_spese_dare_totale, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    End If


                    Call Scrivi_cella("", tipo_formato.testo)

                    ' l_totale_tot_avere holds the recalculated expense net as dare minus avere,
                    ' even though its name says avere.
                    If (l_totale_tot_avere > 0) Then

                        Call Scrivi_cella(l_totale_tot_avere, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    Else

                        Call Scrivi_cella(0, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)
                        Call Scrivi_cella(-l_totale_tot_avere, _
                                          tipo_formato.valuta, _
                                          DataGridViewContentAlignment.MiddleRight)

                    End If


                    Call Scrivi_cella("", tipo_formato.testo)

                    ' The expense deviation is bank net minus recalculated net, relative to the
                    ' bank net.
                    l_scostamento = -l_totale_tot_avere + _
                                    l_spese_dare_totale

                    Call Scrivi_cella(l_scostamento, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                    l_scostamento = Abs(l_scostamento) / (Abs(l_spese_dare_totale) + EPSILON_DIVISION_ZERO)

                    ' The same three-way display as everywhere else: "0" for an exact match, a
                    ' rate up to 1, and ">100" beyond that.
                    If (l_scostamento = 0) Then
                        Call Scrivi_cella("0", _
                                          tipo_formato.testo, _
                                          DataGridViewContentAlignment.MiddleRight)
                    ElseIf (l_scostamento <= 1) Then
                        Call Scrivi_cella(l_scostamento, _
                                          tipo_formato.tasso, _
                                          DataGridViewContentAlignment.MiddleRight)
                    Else
                        Call Scrivi_cella(">100", _
                                       tipo_formato.testo, _
                                       DataGridViewContentAlignment.MiddleRight)
                    End If

                End If

            End If

        End If

    End Sub

End Class
