Imports System.Configuration.ConfigurationManager
Imports AlvaVik.CGService

Partial Public Class gestore_usura_datagrid

#Region " private variables "

    ' True while a grid forwards a change of its own to its sisters.
    Private Shared m_inoltro_sorelle As Boolean = False

#End Region

#Region " eventi "

    Private Sub m_usura_DataGrid_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_usura_DataGrid.CellValueChanged
        If Not IsNothing(e) Then
            If IsColumnReadOnly(e.ColumnIndex) Then Exit Sub

            If Not (IsRowEuro(e.RowIndex) Or IsRowLire(e.RowIndex)) Then Exit Sub

            If e.RowIndex > (m_usura_DataGrid.Rows.Count - 1) Then Exit Sub

            ' Set before the m_OnModifying exit, so values written by code also count as
            ' modifications.
            m_modified_controls = True

            'devo togliere il segnale di rettifiche coerenti
            If Not IsNothing(m_controllo_rettifiche_coerenti) Then m_controllo_rettifiche_coerenti.Checked = False

            'devo togliere il segnale di soglie modificate
            If Not IsNothing(m_controllo_soglie_modificate) Then
                ' Only accordato, soglia CMS, soglia usura and TEG medio clear the
                ' thresholds-modified mark. Other columns leave it as it is.
                If e.ColumnIndex = m_Iaccordato Or e.ColumnIndex = m_IsogliaCMS Or e.ColumnIndex = m_Isogliausura Or e.ColumnIndex = m_Itegmedio Then
                    m_controllo_soglie_modificate.Checked = False
                End If
            End If

            ' Everything below recalculates and propagates. Skipping it while m_OnModifying is set
            ' stops values written by code from starting a new round of updates.
            If m_OnModifying Then Exit Sub

            Aggiorna_Riga(e.RowIndex, False, (e.ColumnIndex = m_Iaccordato Or e.ColumnIndex = m_Imaxscoperto Or e.ColumnIndex = m_Itipoconto), True, False)

            If e.ColumnIndex = m_Itipoconto Then
                ' Commits the combo box edit so the scan below reads the new value of this row.
                m_usura_DataGrid.EndEdit()

                'abilito la modifica manuale del tipo di conto qualora vi sia disaccordo con il tipo di conto delle righe precedenti
                If Not IsNothing(m_controllo_tipo_conto) Then

                    Dim l_previous_value As Integer = 0
                    Dim l_mis_match As Boolean = False
                    ' The scan starts at the first data row and stops at the first row that is
                    ' neither euro nor lire. Any different value in between counts as a mismatch.
                    If m_usura_DataGrid.Rows.Count > 0 Then
                        'esamina la serie di record per determinare il tipo di rata
                        l_previous_value = CType(m_usura_DataGrid.Rows(m_ROW_OFFSET).Cells(m_Itipoconto).Value, Integer)
                        For i = m_ROW_OFFSET + 1 To m_usura_DataGrid.Rows.Count - 1
                            If Not (IsRowEuro(i) Or IsRowLire(i)) Then Exit For
                            If CType(m_usura_DataGrid.Rows(i).Cells(m_Itipoconto).Value, Integer) <> l_previous_value Then
                                l_mis_match = True
                                Exit For
                            End If
                        Next
                    End If

                    ' Count - 1 <= anticipi means only the three base items are present. The
                    ' manual item is added once and selected. When the rows agree again it is
                    ' removed and the shared value is selected by index, which relies on item
                    ' index = enum value.
                    If l_mis_match AndAlso (m_controllo_tipo_conto.Items.Count - 1) <= tipo_conto_usura.anticipi Then
                        gestore_usura_datagrid.tipo_conto_aggiungi_item_manuali(m_controllo_tipo_conto, tipo_conto_usura.manuale)
                        m_controllo_tipo_conto.SelectedIndex = (m_controllo_tipo_conto.Items.Count - 1)
                    ElseIf Not l_mis_match AndAlso (m_controllo_tipo_conto.Items.Count - 1) > tipo_conto_usura.anticipi Then
                        gestore_usura_datagrid.tipo_conto_rimuovi_item_manuali(m_controllo_tipo_conto)
                        m_controllo_tipo_conto.SelectedIndex = l_previous_value
                    End If
                End If
            End If

            If e.ColumnIndex = m_Itiporettifiche Then
                m_usura_DataGrid.EndEdit()

                'abilito la modifica manuale del tipo di rettifica qualora vi sia disaccordo con il tipo di rettifica delle righe precedenti
                If Not IsNothing(m_controllo_tipo_riduzione_rettifiche) Then

                    Dim l_previous_value As Integer = 0
                    Dim l_mis_match As Boolean = False
                    If m_usura_DataGrid.Rows.Count > 0 Then
                        'esamina la serie di record per determinare il tipo di rata
                        l_previous_value = CType(m_usura_DataGrid.Rows(m_ROW_OFFSET).Cells(m_Itiporettifiche).Value, Integer)
                        For i = m_ROW_OFFSET + 1 To m_usura_DataGrid.Rows.Count - 1
                            If Not (IsRowEuro(i) Or IsRowLire(i)) Then Exit For
                            If CType(m_usura_DataGrid.Rows(i).Cells(m_Itiporettifiche).Value, Integer) <> l_previous_value Then
                                l_mis_match = True
                                Exit For
                            End If
                        Next
                    End If

                    ' This combo box has two base items (indexes 0 and 1). The manual item goes at
                    ' index 2 when rows disagree and is removed when they agree.
                    If l_mis_match AndAlso (m_controllo_tipo_riduzione_rettifiche.Items.Count - 1) <= 1 Then
                        gestore_usura_datagrid.tipo_rettifica_competenze_usura_aggiungi_item_manuali(m_controllo_tipo_riduzione_rettifiche, 2)
                        m_controllo_tipo_riduzione_rettifiche.SelectedIndex = (m_controllo_tipo_riduzione_rettifiche.Items.Count - 1)
                    ElseIf Not l_mis_match AndAlso (m_controllo_tipo_riduzione_rettifiche.Items.Count - 1) > 1 Then
                        gestore_usura_datagrid.tipo_rettifica_competenze_usura_rimuovi_item_manuali(m_controllo_tipo_riduzione_rettifiche)
                        m_controllo_tipo_riduzione_rettifiche.SelectedIndex = l_previous_value
                    End If
                End If

            End If

            If e.ColumnIndex = m_Inumeri OrElse _
                 e.ColumnIndex = m_Imaxscoperto Then
                ' Count - 1 <= 2 means no "modified" item is present yet. SelectedIndex + 3 picks
                ' the modified counterpart, e.g. banca (0) -> banca_modificato (3) and ricalcolo
                ' (2) -> ricalcolo_modificato (5). That single item is added and selected. With no
                ' selection (-1) the index is 2, which matches no manual item, so nothing is added
                ' and item 2 is selected.
                If Not IsNothing(m_controllo_tipo_caricamento_numeri) AndAlso (m_controllo_tipo_caricamento_numeri.Items.Count - 1) <= 2 Then
                    'vedi anche controllo_dettagLlo_posizione_CurrentRowChanged
                    tipo_caricamento_numeri_aggiungi_item_manuali(m_controllo_tipo_caricamento_numeri, m_controllo_tipo_caricamento_numeri.SelectedIndex + 2 + 1)
                    m_controllo_tipo_caricamento_numeri.SelectedIndex = (m_controllo_tipo_caricamento_numeri.Items.Count - 1)
                End If
            End If

            If e.ColumnIndex = m_Iinteressi OrElse _
                 e.ColumnIndex = m_ICMS OrElse _
                 e.ColumnIndex = m_Ispese OrElse _
                 e.ColumnIndex = m_Ialtrespese OrElse _
                 e.ColumnIndex = m_Irettificausura_interessi OrElse _
                 e.ColumnIndex = m_Irettificausura_CMS OrElse _
                 e.ColumnIndex = m_Irettificausura_spese OrElse _
                 e.ColumnIndex = m_INONannualizzati OrElse _
                 e.ColumnIndex = m_Irettificausura_NONannualizzati Then

                ' Totals of this grid are recomputed here. Sister grids recompute their own totals
                ' in the forwarding loop below.
                Aggiorna_Totali()

                ' Same +3 mapping to the modified counterpart as for the numeri selector.
                If Not IsNothing(m_controllo_tipo_caricamento_competenze) AndAlso (m_controllo_tipo_caricamento_competenze.Items.Count - 1) <= 2 Then
                    'vedi anche controllo_dettagLlo_posizione_CurrentRowChanged
                    tipo_caricamento_competenze_aggiungi_item_manuali(m_controllo_tipo_caricamento_competenze, m_controllo_tipo_caricamento_competenze.SelectedIndex + 2 + 1)
                    m_controllo_tipo_caricamento_competenze.SelectedIndex = (m_controllo_tipo_caricamento_competenze.Items.Count - 1)
                End If
            End If

            ' Mono raises CellValueChanged also when a sister writes back an equal value, so the
            ' change went back and forth without end: a sister grid does not forward what it gets.
            If m_inoltro_sorelle Then Exit Sub
            m_inoltro_sorelle = True

            ' Read once and passed unchanged to every sister grid.
            Dim l_aggiorna_value As Object = m_usura_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value

            'sincronizza tutti gli aggiornamenti su questa linea
            Select Case (e.ColumnIndex)
                Case m_Itipoconto
                    For Each l_sorella In m_sisters
                        l_sorella.Aggiorna_TipoConto(e.RowIndex - m_ROW_OFFSET, l_aggiorna_value)
                    Next

                Case m_Itiporettifiche
                    For Each l_sorella In m_sisters
                        l_sorella.Aggiorna_TipoRettifiche(e.RowIndex - m_ROW_OFFSET, l_aggiorna_value)
                    Next

                Case m_Inumeri
                    For Each l_sorella In m_sisters
                        l_sorella.Aggiorna_Numeri(e.RowIndex - m_ROW_OFFSET, l_aggiorna_value)
                    Next

                Case m_Iaccordato
                    For Each l_sorella In m_sisters
                        l_sorella.Aggiorna_Accordato(e.RowIndex - m_ROW_OFFSET, l_aggiorna_value)
                    Next

                Case m_Imaxscoperto
                    For Each l_sorella In m_sisters
                        l_sorella.Aggiorna_MaxScoperto(e.RowIndex - m_ROW_OFFSET, l_aggiorna_value)
                    Next

                Case m_Iinteressi
                    For Each l_sorella In m_sisters
                        l_sorella.Aggiorna_Interessi(e.RowIndex - m_ROW_OFFSET, l_aggiorna_value)
                        l_sorella.Aggiorna_Totali()
                    Next

                Case m_ICMS
                    For Each l_sorella In m_sisters
                        l_sorella.Aggiorna_CMS(e.RowIndex - m_ROW_OFFSET, l_aggiorna_value)
                        l_sorella.Aggiorna_Totali()
                    Next

                Case m_Ispese
                    For Each l_sorella In m_sisters
                        l_sorella.Aggiorna_Spese(e.RowIndex - m_ROW_OFFSET, l_aggiorna_value)
                        l_sorella.Aggiorna_Totali()
                    Next

                Case m_Ialtrespese
                    For Each l_sorella In m_sisters
                        l_sorella.Aggiorna_AltreSpese(e.RowIndex - m_ROW_OFFSET, l_aggiorna_value)
                        l_sorella.Aggiorna_Totali()
                    Next

                Case m_Irettificausura_interessi

                Case m_Irettificausura_CMS

                Case m_Irettificausura_spese

                Case m_Itegmedio
                    For Each l_sorella In m_sisters
                        l_sorella.Aggiorna_TegMedio(e.RowIndex - m_ROW_OFFSET, l_aggiorna_value)
                    Next

                Case m_Isogliausura
                    For Each l_sorella In m_sisters
                        l_sorella.Aggiorna_SogliaUsura(e.RowIndex - m_ROW_OFFSET, l_aggiorna_value)
                    Next

                Case m_IsogliaCMS
                    For Each l_sorella In m_sisters
                        l_sorella.Aggiorna_SogliaCMS(e.RowIndex - m_ROW_OFFSET, l_aggiorna_value)
                    Next

                Case m_INONannualizzati
                    For Each l_sorella In m_sisters
                        l_sorella.Aggiorna_oneriNONannualizzati(e.RowIndex - m_ROW_OFFSET, l_aggiorna_value)
                    Next

                Case m_Irettificausura_NONannualizzati
            End Select
            m_inoltro_sorelle = False

            Select Case e.ColumnIndex
                Case m_Inumeri
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Moving the current cell one column right and back commits a combo box choice at once, so
    ''' CellValueChanged fires without leaving the cell. This needs a column to the right. On Error
    ''' Resume Next lets any failure pass silently.
    ''' </summary>
    Private Sub m_usura_DataGrid_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_usura_DataGrid.CurrentCellDirtyStateChanged
        Dim l_cell As DataGridViewCell = m_usura_DataGrid.CurrentCell
        On Error Resume Next
        If l_cell.ColumnIndex = m_Itipoconto OrElse _
            l_cell.ColumnIndex = m_Itiporettifiche Then
            If String.IsNullOrEmpty(l_cell.ErrorText) Then       'makes sure that a valid selection is made
                m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows(l_cell.RowIndex).Cells(l_cell.ColumnIndex + 1)
                m_usura_DataGrid.CurrentCell = l_cell
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only columns with Programmatic sort mode are sorted here. The direction toggles on the
    ''' grid-wide SortOrder, so the first click on a new column after an ascending sort sorts it
    ''' descending.
    ''' </summary>
    Private Sub m_usura_DataGrid_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles m_usura_DataGrid.ColumnHeaderMouseClick
        If Not IsNothing(e) Then
            If e.ColumnIndex < 0 Then Exit Sub

            If m_usura_DataGrid.Columns(e.ColumnIndex).SortMode <> DataGridViewColumnSortMode.Programmatic Then Exit Sub

            'devo risortare il components collection
            Try
                Dim l_sort_order As System.ComponentModel.ListSortDirection
                If m_usura_DataGrid.SortOrder = Windows.Forms.SortOrder.Ascending Then
                    l_sort_order = System.ComponentModel.ListSortDirection.Descending
                Else
                    l_sort_order = System.ComponentModel.ListSortDirection.Ascending
                End If

                m_usura_DataGrid.Sort(m_usura_DataGrid.Columns(e.ColumnIndex), l_sort_order)

                If l_sort_order = System.ComponentModel.ListSortDirection.Ascending Then
                    m_usura_DataGrid.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = SortOrder.Ascending
                Else
                    m_usura_DataGrid.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = SortOrder.Descending
                End If

            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' The grid reuses the editing control across cells and raises this event on every edit. Each
    ''' handler is removed before it is added, so it is attached only once and does not run several
    ''' times per key.
    ''' </summary>
    Private Sub m_usura_DataGrid_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles m_usura_DataGrid.EditingControlShowing

        ' Needs a current cell. Read-only columns get no key handling.
        If IsColumnReadOnly(m_usura_DataGrid.CurrentCell.ColumnIndex) Then Exit Sub

        Try
            ' Only text box editors are hooked. Combo box columns keep their default keys.
            If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
                Dim dataEditor As DataGridViewTextBoxEditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)

                'intercept che evitano che il tasto INVIO comporti una modifica della cella corrente nella tabella modificata per il problema vedi sotto
                RemoveHandler dataEditor.PreviewKeyDown, New PreviewKeyDownEventHandler(AddressOf m_usura_DataGrid_PreviewKeyDown)
                AddHandler dataEditor.PreviewKeyDown, New PreviewKeyDownEventHandler(AddressOf m_usura_DataGrid_PreviewKeyDown)

                'richiede l'aggancio a questo livello a causa degli eventi innestati che bloccano (se agganciato prima) la cattura del keydown in caso di tasto ENTER premuto
                RemoveHandler dataEditor.KeyPress, New KeyPressEventHandler(AddressOf m_usura_DataGrid_KeyPress)
                AddHandler dataEditor.KeyPress, New KeyPressEventHandler(AddressOf m_usura_DataGrid_KeyPress)
                RemoveHandler dataEditor.KeyDown, New KeyEventHandler(AddressOf m_usura_DataGrid_KeyDown)
                AddHandler dataEditor.KeyDown, New KeyEventHandler(AddressOf m_usura_DataGrid_KeyDown)
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Attached to both the grid and the editing control. Setting IsInputKey makes the key reach
    ''' KeyDown and KeyPress instead of being used first as a navigation or dialog key.
    ''' </summary>
    Private Sub m_usura_DataGrid_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles m_usura_DataGrid.PreviewKeyDown
        'Il keydown del datagrid ha problemi in quanto l'editing control ha un suo comportamento 
        'Il keydown del singolo formcontrol viene chiamato da quello del datagrid e il keydown del datagrid (non viene eseguito).
        'L'unica soluzione rimane quella di intercettare l'evento preview in quanto da questo è possibile determinare l'evento keydown originario.
        'N.B. strano ma vero. Il keydown  dell'editing control non agisce direttamente su altri controlli e celle
        m_KeyDown_forced_comma = False
        m_KeyDown_forced_return = False
        m_KeyDown_forced_esc = False
        m_KeyDown_forced_del = False
        ' Keys.Decimal is the keypad decimal key only. The main keyboard period is not affected.
        If e.KeyCode = Keys.Decimal Then
            m_KeyDown_forced_comma = True
            e.IsInputKey = True
        ElseIf e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            m_KeyDown_forced_return = True
            e.IsInputKey = True
        ElseIf e.KeyCode = Keys.Escape Then
            m_KeyDown_forced_esc = True
            e.IsInputKey = True
        ElseIf e.KeyCode = Keys.Delete Then
            m_KeyDown_forced_del = True
            e.IsInputKey = True
        End If
    End Sub

    Private Sub m_usura_DataGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles m_usura_DataGrid.KeyPress
        ' l_all_decimals is True, so the replacement below happens on every row, not just euro
        ' rows.
        Dim l_all_decimals As Boolean = True
        If m_KeyDown_forced_comma And (IsRowEuro(m_usura_DataGrid.CurrentCell.RowIndex) Or l_all_decimals) Then   'SE IL SEPARATORE DECIMALE DELL'UTENTE è . (un punto). Dalla tastiera numerica viene immesso CHR(46) tuttavia è necessario convertirlo
            ' Replaces the keypad character with the configured separator, e.g. the keypad key
            ' types "," when DECIMAL_SEPARATOR is a comma.
            e.KeyChar = Chr(variabili_globali.DECIMAL_SEPARATOR)
        End If

        ' Stops the editing control from also acting on Enter, Escape or Delete as typed
        ' characters.
        If m_KeyDown_forced_return OrElse m_KeyDown_forced_esc OrElse m_KeyDown_forced_del Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter outside edit mode moves one cell right. From the last column it goes to the first cell
    ''' of the next row, and from the last row it wraps to the first cell of the grid. In edit mode
    ''' the current cell stays put, but the key is still marked handled.
    ''' </summary>
    Private Sub m_usura_DataGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_usura_DataGrid.KeyDown
        Try
            If m_KeyDown_forced_return Then
                'gestisce il passaggio alla cella successiva e alla linea successiva nel caso si raggiunga l'ultima colonna
                Dim l_currentCell As DataGridViewCell = m_usura_DataGrid.CurrentCell
                If Not IsNothing(l_currentCell) Then
                    If Not l_currentCell.IsInEditMode Then
                        If l_currentCell.ColumnIndex < (m_usura_DataGrid.Columns.Count - 1) Then
                            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows(l_currentCell.RowIndex).Cells(l_currentCell.ColumnIndex + 1)
                        ElseIf l_currentCell.RowIndex < (m_usura_DataGrid.Rows.Count() - 1) Then
                            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows(l_currentCell.RowIndex + 1).Cells(0)
                        Else
                            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows(0).Cells(0)
                        End If
                    End If
                End If

                e.Handled = True
                m_KeyDown_forced_return = False

            ElseIf m_KeyDown_forced_del Then
                'azzera alcune celle se premuto il tasto canc
                e.Handled = True
                Dim l_currentCell As DataGridViewCell = m_usura_DataGrid.CurrentCell
                If l_currentCell.IsInEditMode Then
                    e.Handled = False 'lascia il delete passare
                ElseIf l_currentCell.ColumnIndex = m_Inumeri OrElse _
                  l_currentCell.ColumnIndex = m_Iaccordato OrElse l_currentCell.ColumnIndex = m_Imaxscoperto OrElse _
                  l_currentCell.ColumnIndex = m_Iinteressi OrElse l_currentCell.ColumnIndex = m_ICMS OrElse l_currentCell.ColumnIndex = m_Ispese OrElse l_currentCell.ColumnIndex = m_Ialtrespese OrElse _
                  l_currentCell.ColumnIndex = m_Irettificausura_interessi OrElse l_currentCell.ColumnIndex = m_Irettificausura_CMS OrElse l_currentCell.ColumnIndex = m_Irettificausura_spese OrElse _
                  l_currentCell.ColumnIndex = m_IsogliaCMS OrElse l_currentCell.ColumnIndex = m_Itegmedio OrElse l_currentCell.ColumnIndex = m_Isogliausura OrElse _
                  l_currentCell.ColumnIndex = m_INONannualizzati OrElse l_currentCell.ColumnIndex = m_Irettificausura_NONannualizzati Then
                    ' Writing 0L raises CellValueChanged, so the row is recalculated and sister
                    ' grids are updated just as for a typed value.
                    m_usura_DataGrid.Rows(l_currentCell.RowIndex).Cells(l_currentCell.ColumnIndex).Value = 0L
                Else
                    e.Handled = False 'lascia il delete passare
                End If
                m_KeyDown_forced_del = False
            ElseIf m_KeyDown_forced_esc Then
                ' Escape is only marked handled and its flag cleared. Nothing else is done here.
                e.Handled = True
                m_KeyDown_forced_esc = False
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " tipo conto "
    ''' <summary>
    ''' Values must stay contiguous from 0, because combo box indexes are used as enum values. Items
    ''' 0-2 are always present, and manuale (3) appears only while data rows disagree.
    ''' </summary>

    ''' <summary>
    ''' Returns display strings in enum order, including "Scelta manuale".
    ''' </summary>
    Public Overloads Shared Function elenco_tipo_conto() As Array
        Dim elenco As Array = System.Enum.GetValues(GetType(tipo_conto_usura))
        ' Enum values run from 0 to 3 with no gaps, so the array position of each string equals
        ' its enum value.
        Dim stringhe As Array = Array.CreateInstance(GetType(String), elenco.GetUpperBound(0) + 1)

        For i = elenco.GetLowerBound(0) To elenco.GetUpperBound(0)
            stringhe.SetValue(tipo_conto2stringa(elenco.GetValue(i)), i)
        Next

        Return stringhe

    End Function
    ''' <summary>
    ''' Values outside the enum, e.g. an integer cast such as 7, raise NotSupportedException.
    ''' </summary>
    Private Overloads Shared Function tipo_conto2stringa(ByVal descrizione_conto As tipo_conto_usura) As String
        Select Case descrizione_conto
            Case tipo_conto_usura.ordinario
                Return "Conto ordinario"
            Case tipo_conto_usura.ord_non_affidato
                Return "Conto ord. non affidato"
            Case tipo_conto_usura.anticipi
                Return "Conto anticipi"
            Case tipo_conto_usura.manuale
                Return "Scelta manuale"
        End Select

        Throw New System.NotSupportedException("gestore_usura_datagrid.tipo_conto2stringa(): Unknown tipo_conto type.")
    End Function
    ''' <summary>
    ''' A numeric string is accepted when it lies within the array bounds (0-3), which works only
    ''' because values are contiguous from 0. Otherwise the enum name or the display string is
    ''' matched, ignoring case, e.g. "conto anticipi" -&gt; anticipi. On failure descrizione is left
    ''' unchanged.
    ''' </summary>
    Private Overloads Shared Function tipo_conto_TryParse(ByVal instr As String, ByRef descrizione As tipo_conto_usura) As Boolean

        'prova il cast diretto dal valore dell'enumerato al tipo di conto. Va bene anche se passiamo un numero (come stringa)
        Dim elenco As Array = System.Enum.GetValues(GetType(tipo_conto_usura))
        Dim valore As Integer
        If Integer.TryParse(instr, valore) Then
            'riesce a interpretare una stringa numerica
            If valore < elenco.GetLowerBound(0) OrElse valore > elenco.GetUpperBound(0) Then
                'tipo non previsto
                Return False
            Else
                descrizione = valore
                Return True
            End If
        End If

        ' Counter of the position in the enum array. It stands for the value because values are
        ' contiguous from 0.
        valore = 0
        For Each valore_tipo As Object In elenco
            If String.Compare(valore_tipo.ToString(), instr, True) = 0 OrElse _
                String.Compare(tipo_conto2stringa(valore_tipo), instr, True) = 0 Then
                descrizione = valore
                Return True
            End If
            valore += 1
        Next

        Return False
    End Function
    ''' <summary>
    ''' Like tipo_conto_TryParse, but manuale is rejected both as a number (only 0-2) and by name:
    ''' the loop returns False once it reaches position 3.
    ''' </summary>
    Private Overloads Shared Function tipo_conto_TryParse_RESTRICTED(ByVal instr As String, ByRef descrizione As tipo_conto_usura) As Boolean

        'prova il cast diretto dal valore dell'enumerato al tipo di conto. Va bene anche se passiamo un numero (come stringa)
        Dim elenco As Array = System.Enum.GetValues(GetType(tipo_conto_usura))
        Dim valore As Integer
        If Integer.TryParse(instr, valore) Then
            'riesce a interpretare una stringa numerica
            If valore < 0 OrElse valore > 2 Then
                'tipo non previsto
                Return False
            Else
                descrizione = valore
                Return True
            End If
        End If

        valore = 0
        For Each valore_tipo As Object In elenco

            If valore > 2 Then Return False

            If String.Compare(valore_tipo.ToString(), instr, True) = 0 OrElse _
                String.Compare(tipo_conto2stringa(valore_tipo), instr, True) = 0 Then
                descrizione = valore
                Return True
            End If
            valore += 1
        Next

        Return False
    End Function

    ''' <summary>
    ''' Existing manual items are removed first, so they never appear twice. With index -1 every
    ''' item from manuale onward is added. Otherwise only the item whose value equals index is
    ''' added, e.g. 3 adds "Scelta manuale" and 0-2 add nothing.
    ''' </summary>
    Public Shared Sub tipo_conto_aggiungi_item_manuali(ByRef l_controllo_tipo_conto As ComboBox, Optional ByVal index As Integer = -1)
        'rimuove eventuali elementi item manuali preesistenti
        tipo_conto_rimuovi_item_manuali(l_controllo_tipo_conto)

        'carica elementi item manuali
        Dim elenco As Array = System.Enum.GetValues(GetType(tipo_conto_usura))

        For valore_tipo = tipo_conto_usura.manuale To elenco.GetUpperBound(0)

            'se index non è specificato carica tutti gli item
            If index < 0 OrElse index = valore_tipo Then
                l_controllo_tipo_conto.Items.Add(tipo_conto2stringa(valore_tipo))
            End If
        Next

    End Sub
    ''' <summary>
    ''' Trims from the end until only items 0-2 remain. A combo box with three or fewer items is
    ''' left as it is.
    ''' </summary>
    Public Shared Sub tipo_conto_rimuovi_item_manuali(ByRef l_controllo_tipo_conto As ComboBox)

        'indipendentemente dall'impostazione di index rimuove tutti gli item manuali. Vengono conservati gli items tipo 0 1 2
        While (l_controllo_tipo_conto.Items.Count - 1) > tipo_conto_usura.anticipi
            l_controllo_tipo_conto.Items.Remove(l_controllo_tipo_conto.Items(l_controllo_tipo_conto.Items.Count - 1))
        End While

    End Sub
    ''' <summary>
    ''' Matches the item text against the display strings, ignoring case. Text that matches none
    ''' returns ordinario.
    ''' </summary>
    Public Shared Function tipo_conto_associa_indice(ByRef l_controllo_item As Object) As tipo_conto_usura
        Dim elenco As Array
        Dim indice As Integer = 0

        elenco = System.Enum.GetValues(GetType(tipo_conto_usura))
        For Each valore_tipo In elenco
            If String.Compare(tipo_conto2stringa(valore_tipo), l_controllo_item, True) = 0 Then
                Return CType(indice, tipo_conto_usura)
            End If
            indice += 1
        Next

        Return tipo_conto_usura.ordinario
    End Function

#End Region

#Region " tipo caricamenti competenze "
    ''' <summary>
    ''' Each modified state is its base state + 3 (3 &lt;- 0, 4 &lt;- 1, 5 &lt;- 2).
    ''' CellValueChanged relies on this offset when it picks the item to add.
    ''' </summary>

    ''' <summary>
    ''' Strings in enum order, so the array position equals the enum value.
    ''' </summary>
    Public Overloads Shared Function elenco_tipo_caricamento_numeri_usura() As Array
        Dim elenco As Array = System.Enum.GetValues(GetType(tipo_caricamento_numeri_usura))
        Dim stringhe As Array = Array.CreateInstance(GetType(String), elenco.GetUpperBound(0) + 1)

        For i = elenco.GetLowerBound(0) To elenco.GetUpperBound(0)
            stringhe.SetValue(tipo_caricamento_numeri_usura2stringa(elenco.GetValue(i)), i)
        Next

        Return stringhe
    End Function
    Private Overloads Shared Function tipo_caricamento_numeri_usura2stringa(ByVal descrizione_caricamento As tipo_caricamento_numeri_usura) As String
        'rate caricamento di dettaglio, esprimono le condizioni alle quali sono stati caricati i numeri. si puo intervenire manualmente qualsiasi sia lo stato
        Select Case descrizione_caricamento

            Case tipo_caricamento_numeri_usura.ricalcolo_modificato
                Return "da ricalcolo (mod.)"
            Case tipo_caricamento_numeri_usura.ricalcolo
                Return "da ricalcolo"

            Case tipo_caricamento_numeri_usura.banca_modificato
                Return "da banca (mod.)"
            Case tipo_caricamento_numeri_usura.banca
                Return "da banca"

            Case tipo_caricamento_numeri_usura.banca_enucleato_modificato
                Return "da banca senza competenze (mod.)" 'questo caso è un caso di workaround che consente all'utente di inserire manualmente i numeri a partire dai parametri tecnici
            Case tipo_caricamento_numeri_usura.banca_enucleato
                Return "da banca senza competenze"

        End Select

        Throw New System.NotSupportedException("gestore_usura_datagrid.tipo_caricamento_numeri_usura2stringa(): Unknown tipo_caricamento type.")
    End Function
    ''' <summary>
    ''' Same rules as tipo_conto_TryParse: a number in range 0-5, or the enum name or display string
    ''' ignoring case. descrizione is left unchanged on failure.
    ''' </summary>
    Private Overloads Shared Function tipo_caricamento_numeri_usura_TryParse(ByVal instr As String, ByRef descrizione As tipo_caricamento_numeri_usura) As Boolean
        'in entrata una stringa e in uscita un valore di enumerazione che rappresenta il tipo di caricamento dei numeri: che vengono pre impostati da banca e/o ricalcolati
        'di fatto si smista mettendo in relazione l'idice del combobox con un valore dell'enumerazione

        'prova il cast diretto dal valore dell'enumerato al tipo di conto. Va bene anche se passiamo un numero (come stringa)
        Dim elenco As Array = System.Enum.GetValues(GetType(tipo_caricamento_numeri_usura))
        Dim valore As Integer
        If Integer.TryParse(instr, valore) Then
            'riesce a interpretare una stringa numerica
            If valore < elenco.GetLowerBound(0) OrElse valore > elenco.GetUpperBound(0) Then
                'tipo non previsto
                Return False
            Else
                descrizione = valore
                Return True
            End If
        End If

        valore = 0
        For Each valore_tipo As Object In elenco
            If String.Compare(valore_tipo.ToString(), instr, True) = 0 OrElse _
                String.Compare(tipo_caricamento_numeri_usura2stringa(valore_tipo), instr, True) = 0 Then
                descrizione = valore
                Return True
            End If
            valore += 1
        Next

        Return False
    End Function
    ''' <summary>
    ''' With index -1 all three modified items (3-5) are added. Otherwise only the matching one is
    ''' added, e.g. 4 adds "da banca senza competenze (mod.)" and 0-2 add nothing.
    ''' </summary>
    Public Shared Sub tipo_caricamento_numeri_aggiungi_item_manuali(ByRef l_controllo_tipo_caricamento_numeri As ComboBox, Optional ByVal index As Integer = -1)
        'rimuove eventuali elementi item manuali preesistenti
        tipo_caricamento_numeri_rimuovi_item_manuali(l_controllo_tipo_caricamento_numeri)

        'carica elementi item manuali
        Dim elenco As Array = System.Enum.GetValues(GetType(tipo_caricamento_numeri_usura))

        For valore_tipo = tipo_caricamento_numeri_usura.banca_modificato To elenco.GetUpperBound(0)

            'se index non è specificato carica tutti gli item
            If index < 0 OrElse index = valore_tipo Then
                l_controllo_tipo_caricamento_numeri.Items.Add(tipo_caricamento_numeri_usura2stringa(valore_tipo))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Keeps items 0-2 (banca, banca_enucleato, ricalcolo) and removes everything after them.
    ''' </summary>
    Public Shared Sub tipo_caricamento_numeri_rimuovi_item_manuali(ByRef l_controllo_tipo_caricamento_numeri As ComboBox)
        'indipendentemente dall'impostazione di index rimuove tutti gli item manuali. Vengono conservati gli items tipo 0 1 2
        While (l_controllo_tipo_caricamento_numeri.Items.Count - 1) > tipo_caricamento_numeri_usura.ricalcolo
            l_controllo_tipo_caricamento_numeri.Items.Remove(l_controllo_tipo_caricamento_numeri.Items(l_controllo_tipo_caricamento_numeri.Items.Count - 1))
        End While
    End Sub
#End Region

End Class
