''' <summary>
''' Drives a DataGridView of Dare/Avere rows in which the first rows, one per tipo_competenza value,
''' are summary rows tied by position to a competence, and the later rows are free charge rows. Use
''' binds the grid to the list taken from m_trimestre or m_conto. datagrid_setup builds five bound
''' columns and stores their indexes in the m_I* fields that every handler compares with
''' e.ColumnIndex. The event handlers stop summary rows from being deleted or relabelled, rewrite a
''' description that contradicts its amounts, warn about suspicious values and refresh the two total
''' boxes through Aggiorna_totali. Save writes the rows as a tab-separated section between two tag
''' lines. Load reads such a section back into the list, logging rejected lines and filling in
''' summary rows that are missing or invalid.
''' </summary>
Public Class gestore_competenze_cartacee_datagrid
    Inherits gestore_movimenti_datagrid

    '******************************************************************
    '*                           PROPRIETA                            *
    '******************************************************************
    Private m_tot_cartacee_TextBox As gestore_valuta_TextBox
    ''' <summary>
    ''' Targets of Aggiorna_totali. Either may be Nothing; that total is then still computed but not
    ''' shown anywhere.
    ''' </summary>
    Private m_tot_spese_TextBox As gestore_valuta_TextBox


    '******************************************************************
    '*                           COSTRUTTORI                          *
    '******************************************************************
    Public Sub New(ByVal l_movimenti_DataGrid As DataGridView, Optional ByVal l_tot_cartacee_TextBox As gestore_valuta_TextBox = Nothing, Optional ByVal l_tot_spese_TextBox As gestore_valuta_TextBox = Nothing)

        MyBase.New(l_movimenti_DataGrid)

        ' Both boxes are optional constructor arguments, so a grid built without them runs every
        ' handler normally and only skips displaying totals.
        Me.m_tot_cartacee_TextBox = l_tot_cartacee_TextBox
        Me.m_tot_spese_TextBox = l_tot_spese_TextBox

    End Sub


    '******************************************************************
    '*                           METODI PUBBLICI                      *
    '******************************************************************
    Public Overrides Sub Use()
        '
        '
        Dim displayed_competenze_cartacee As MyBindingList(Of riga_movimenti)

        ' The quarter takes precedence when both m_trimestre and m_conto are set, and its
        ' tipo_valuta becomes m_tipo_valuta, which Load later uses to decide how amounts are
        ' parsed. An account list is always treated as euro. With neither set the method throws,
        ' so one of them must be assigned before the first call.
        If Not IsNothing(m_trimestre) Then
            displayed_competenze_cartacee = m_trimestre.GetCompetenzeCartaceeBindingList()
            m_tipo_valuta = m_trimestre.tipo_valuta
        ElseIf Not IsNothing(m_conto) Then
            displayed_competenze_cartacee = m_conto.GetCompetenzeCartaceeBindingList()
            m_tipo_valuta = VALUTA_EURO
        Else
            Throw New MissingMemberException("gestore_cartacee_datagrid.Use(): Bind method must be called before at least once.")
        End If

        With displayed_competenze_cartacee
            ' Adding and editing follow the read-only flag, while removal stays enabled on the
            ' list itself. User deletions are still limited by AllowUserToDeleteRows in
            ' datagrid_setup and by UserDeletingRow.
            .AllowNew = Not m_read_only
            .AllowEdit = Not m_read_only
            .AllowRemove = True
        End With

        '***
        m_movimenti_DataGrid.DataSource = Nothing
        '***
        m_movimenti_DataGrid.DataSource = displayed_competenze_cartacee

        ' DataSource was set to Nothing before the list was assigned, so the grid rebinds even
        ' when the same list instance is assigned again. The local reference is dropped here
        ' because the grid now holds the list.
        displayed_competenze_cartacee = Nothing

        ' Disabilito il seligimento delle celle mentre sei in modalità modifica
        m_modified_controls = False
        ' Cleared after binding so the freshly shown list starts as unmodified. With m_fast_combo
        ' False, CellValueChanged ignores the new-row placeholder.
        m_modified_cell = False
        m_fast_combo = False

        m_movimenti_DataGrid.Show()

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch: existing rows and columns are disposed and cleared, grid
    ''' options are set from m_read_only, then columns are added in the order valuta, dare, avere,
    ''' descrizione, nota. After each Add the index is read as Columns.Count - 1, so this order
    ''' gives valuta 0, dare 1, avere 2, descrizione 3 and nota 4; the Enter navigation in KeyDown
    ''' relies on that order. Fields for columns this grid does not show get -100, which no
    ''' DataGridView column index takes, so tests against them never match.
    ''' </summary>
    Protected Overrides Sub datagrid_setup()
        '

        If m_movimenti_DataGrid.Rows.Count > 0 Then
            For Each Row As DataGridViewRow In m_movimenti_DataGrid.Rows
                Row.Dispose()
            Next
            m_movimenti_DataGrid.Rows.Clear()
        End If
        If m_movimenti_DataGrid.Columns.Count > 0 Then
            For Each colonna As DataGridViewColumn In m_movimenti_DataGrid.Columns
                colonna.Dispose()
            Next
            m_movimenti_DataGrid.Columns.Clear()
        End If

        '
        ' m_movimenti_DataGrid
        '
        With m_movimenti_DataGrid
            '
            .ReadOnly = m_read_only
            .AllowDrop = True
            ' The new-row placeholder exists only in editable mode. Several handlers exclude it as
            ' the last grid row with Rows.Count - 1 tests.
            .AllowUserToAddRows = Not m_read_only
            ' Aggiunta
            .AllowUserToDeleteRows = Not m_read_only
            '
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowHeadersVisible = True
            .EditMode = DataGridViewEditMode.EditOnKeystroke
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            '
            .AutoGenerateColumns = False
            .ShowCellErrors = True
            .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO
            '
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
            '
        End With

        '
        ' DataGridView
        '
        Dim gridTextBoxColumn As MyTextBoxColumn
        Dim gridComboBoxColumn As MyComboBoxColumn
        '
        ' valuta
        '
        m_Iposizione = -100
        m_Idata = -100
        '
        gridTextBoxColumn = New MyTextBoxColumn()
        With gridTextBoxColumn
            .DataPropertyName() = "valuta"
            .Name = "Data valuta"
            .Width = 80
            .MinimumWidth = 80
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not m_read_only Then .ToolTipText = "E' necessario inserire giorno, mese e anno"
        End With
        m_movimenti_DataGrid.Columns.Add(gridTextBoxColumn)
        m_Ivaluta = m_movimenti_DataGrid.Columns.Count - 1
        '
        ' disponibilita
        '
        m_Idisponibilità = -100
        '
        ' dare
        '
        gridTextBoxColumn = New MyTextBoxColumn()
        With gridTextBoxColumn
            .DataPropertyName() = "dare"
            .Name = "Dare"
            .Width = 80
            .MinimumWidth = 80
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not m_read_only Then .ToolTipText = "Solo valori positivi"
        End With
        m_movimenti_DataGrid.Columns.Add(gridTextBoxColumn)
        m_Idare = m_movimenti_DataGrid.Columns.Count - 1
        '
        ' avere
        '
        gridTextBoxColumn = New MyTextBoxColumn()
        With gridTextBoxColumn
            .DataPropertyName() = "avere"
            .Name = "Avere"
            .Width = 80
            .MinimumWidth = 80
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not m_read_only Then .ToolTipText = "Solo valori positivi"
        End With
        m_movimenti_DataGrid.Columns.Add(gridTextBoxColumn)
        m_Iavere = m_movimenti_DataGrid.Columns.Count - 1
        '
        ' descrizione
        '
        If Not m_read_only And Not EDITING_DESCRIZIONE_TEXT Then
            ' A combo column is built only when editing is allowed and EDITING_DESCRIZIONE_TEXT is
            ' False. Otherwise the same data property gets a plain text column, and m_Idescrizione
            ' points at whichever column was built.
            gridComboBoxColumn = New MyComboBoxColumn()
            With gridComboBoxColumn
                .DataPropertyName() = "descrizione"
                .Name = "Descrizione"
                .Width = 190
                .MinimumWidth = 190
                ' Replaces the 190 set just above when the drop-down is wider, with MinimumWidth
                ' as the floor.
                .Width = Math.Max(.DropDownWidth, .MinimumWidth)
                .FlatStyle = FlatStyle.Flat
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .AutoComplete = True
                ' The items come from riga_movimenti.elenco_descrizioni. The handlers read the
                ' bound descrizione value as a tipo_operazione.
                For Each descrizione As Object In riga_movimenti.elenco_descrizioni()
                    .Items.Add(descrizione)
                Next
                ' Shows every item without scrolling. Items.Count must stay within the 1 to 100
                ' range that a DataGridView combo accepts for this property.
                .MaxDropDownItems = .Items.Count
                .ToolTipText = "Il tipo di operazione influenza la data disponibilità"
            End With
            m_movimenti_DataGrid.Columns.Add(gridComboBoxColumn)
            m_Idescrizione = m_movimenti_DataGrid.Columns.Count - 1
        Else
            gridTextBoxColumn = New MyTextBoxColumn()
            With gridTextBoxColumn
                .DataPropertyName() = "descrizione"
                .Name = "Descrizione"
                .Width = 170
                .MinimumWidth = 170
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            m_movimenti_DataGrid.Columns.Add(gridTextBoxColumn)
            m_Idescrizione = m_movimenti_DataGrid.Columns.Count - 1
        End If
        '
        m_IrettBanca = -100
        m_IrettRicalc = -100
        m_Irimessa = -100
        '
        ' nota
        '
        gridTextBoxColumn = New MyTextBoxColumn()
        With gridTextBoxColumn
            .DataPropertyName() = "nota"
            .Name = "Nota"
            .MinimumWidth = 180
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            If Not m_read_only Then .ToolTipText = "Nota testuale aggiuntiva"
        End With
        m_movimenti_DataGrid.Columns.Add(gridTextBoxColumn)
        m_Inota = m_movimenti_DataGrid.Columns.Count - 1
        '
        ' Dispose Columns
        '
        gridTextBoxColumn = Nothing
        gridComboBoxColumn = Nothing
        '
        If m_read_only Then
            ' Sorting is enabled only for read-only grids. In an editable grid the handlers
            ' recognise summary rows purely by position (index up to the enum's upper bound), and
            ' a sort that moved rows would point those checks at the wrong rows.
            For Each column As DataGridViewColumn In m_movimenti_DataGrid.Columns
                column.SortMode = DataGridViewColumnSortMode.Automatic
            Next
        Else
            For Each column As DataGridViewColumn In m_movimenti_DataGrid.Columns
                column.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        End If
        '
    End Sub

    ''' <summary>
    ''' Sums Dare minus Avere over every grid row into the first total, and over the rows after the
    ''' summary rows (index above the enum's upper bound) into the second. CType turns an empty cell
    ''' into 0. Example: a charge row with Dare 2000000 and Avere 0 adds 2000000 to both totals,
    ''' while a summary row with Avere 1500000 and Dare 0 lowers only the first total by 1500000.
    ''' </summary>
    Public Sub Aggiorna_totali()
        '
        Dim tot_cartacee, tot_spese As Int64
        Dim cc_array As Array
        Dim delta_movimento As Int64
        '
        tot_cartacee = 0
        tot_spese = 0
        cc_array = [Enum].GetValues(GetType(tipo_competenza))
        For i As Integer = 0 To m_movimenti_DataGrid.Rows.Count - 1
            delta_movimento = CType(m_movimenti_DataGrid.Rows(i).Cells(m_Idare).Value, Int64) - CType(m_movimenti_DataGrid.Rows(i).Cells(m_Iavere).Value, Int64)
            tot_cartacee += delta_movimento
            ' The same position test used by every handler here: row i is a summary row while i is
            ' at most the upper bound of the tipo_competenza values.
            If i > cc_array.GetUpperBound(0) Then tot_spese += delta_movimento
        Next
        '
        If Not IsNothing(m_tot_cartacee_TextBox) Then m_tot_cartacee_TextBox.value = tot_cartacee
        If Not IsNothing(m_tot_spese_TextBox) Then m_tot_spese_TextBox.value = tot_spese
        '
    End Sub

    ''' <summary>
    ''' Keeps the description and note of summary rows fixed. An edit that starts in either column
    ''' on a summary row is cancelled after a warning, and the cell's current value is first copied
    ''' into m_validated_value.
    ''' </summary>
    Private Sub m_movimenti_DataGrid_CellBeginEdit(ByVal sender As System.Object, ByVal e As DataGridViewCellCancelEventArgs) Handles m_movimenti_DataGrid.CellBeginEdit

        ' Editing non consentito
        If e.ColumnIndex = m_Idescrizione Or e.ColumnIndex = m_Inota Then
            Dim cc_array As Array
            '
            cc_array = [Enum].GetValues(GetType(tipo_competenza))
            If e.RowIndex <= cc_array.GetUpperBound(0) Then
                MsgBox("I dati riassuntivi delle competenze non sono editabili né nella descrizione dell'operazione né nella nota.", MsgBoxStyle.Exclamation, MSG0x0000)
                m_validated_value = m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
                e.Cancel = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' UserDeletingRow fires only for deletions made by the user. Rows removed from the bound list
    ''' in code, as in RowValidated and Load, do not pass through this guard.
    ''' </summary>
    Private Sub m_movimenti_DataGrid_UserDeletingRow(ByVal sender As Object, ByVal e As DataGridViewRowCancelEventArgs) Handles m_movimenti_DataGrid.UserDeletingRow
        '
        Dim cc_array As Array
        '
        cc_array = [Enum].GetValues(GetType(tipo_competenza))
        If e.Row.Index <= cc_array.GetUpperBound(0) Then
            MsgBox("I dati riassuntivi delle competenze non sono eliminabili.", MsgBoxStyle.Exclamation, MSG0x0000)
            e.Cancel = True
            Exit Sub
        End If
        '
    End Sub

    ''' <summary>
    ''' Runs the inherited handling first. Totals are then recomputed only when the grid still has
    ''' more rows than the index that was removed.
    ''' </summary>
    Protected Overrides Sub m_movimenti_DataGrid_RowsRemoved(ByVal sender As System.Object, ByVal e As DataGridViewRowsRemovedEventArgs) Handles m_movimenti_DataGrid.RowsRemoved
        '

        MyBase.m_movimenti_DataGrid_RowsRemoved(sender, e)

        ' Ricalcolo dei totali (not for Mono's placeholder row, see the base class)
        If m_movimenti_DataGrid.Rows.Count > e.RowIndex Then
            Aggiorna_totali()
        End If

    End Sub

    ''' <summary>
    ''' Summary rows bypass the inherited check: the method returns False with an empty message and
    ''' leaves validated_value unassigned. Charge rows get the base check unchanged.
    ''' </summary>
    Protected Overrides Function verifica_combo_descrizione(ByVal value As String, ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByRef validated_value As Object, ByRef err_msg As String) As Boolean
        '
        Dim cc_array As Array = [Enum].GetValues(GetType(tipo_competenza))
        '
        If RowIndex > cc_array.GetUpperBound(0) Then
            Return MyBase.verifica_combo_descrizione(value, RowIndex, ColumnIndex, validated_value, err_msg)
        Else
            err_msg = ""
            verifica_combo_descrizione = False
        End If
        '
    End Function

    ''' <summary>
    ''' Same split as verifica_combo_descrizione, applied to the rimessa check.
    ''' </summary>
    Protected Overrides Function verifica_combo_rimessa(ByVal value As String, ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByRef validated_value As Object, ByRef err_msg As String) As Boolean
        '
        Dim cc_array As Array = [Enum].GetValues(GetType(tipo_competenza))
        '
        If RowIndex > cc_array.GetUpperBound(0) Then
            Return MyBase.verifica_combo_rimessa(value, RowIndex, ColumnIndex, validated_value, err_msg)
        Else
            err_msg = ""
            verifica_combo_rimessa = False
        End If
        '
    End Function

    ''' <summary>
    ''' A double-click on the row header of a charge row inserts a blank charge row at that
    ''' position. Double-clicks on cells, on summary rows, on the new-row placeholder or in
    ''' read-only mode change nothing.
    ''' </summary>
    Protected Overrides Sub m_movimenti_DataGrid_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_movimenti_DataGrid.CellDoubleClick
        ' The static flag flips on every call. A call that finds it set clears it and returns, so
        ' the body runs only on calls that find it clear.
        Static m_CellDoubleClick_active As Boolean = False

        If m_CellDoubleClick_active Then
            m_CellDoubleClick_active = False
            Exit Sub
        Else
            m_CellDoubleClick_active = True
        End If

        If IsNothing(e) Then Exit Sub
        If e.ColumnIndex = -1 And m_read_only Then Exit Sub

        If e.ColumnIndex = -1 And e.RowIndex >= 0 Then
            Dim cc_array As Array
            '
            cc_array = [Enum].GetValues(GetType(tipo_competenza))
            If e.RowIndex <= cc_array.GetUpperBound(0) Then
                Exit Sub
            End If

            ' Leaves out the last grid row, which is the new-row placeholder when adding is
            ' allowed.
            If e.RowIndex < m_movimenti_DataGrid.Rows.Count - 1 Then
                Dim CBL_movimenti As MyBindingList(Of riga_movimenti)

                ' Marking the cell as modified makes RowValidated run its checks when the row is
                ' left.
                m_modified_cell = True

                ' The insertion works on the bound list from Use, and the grid follows the list.
                CBL_movimenti = m_movimenti_DataGrid.DataSource
                ' Inserisce una nuova riga nella posizione corrente
                If CBL_movimenti.Count > 0 Then CBL_movimenti.Add(CBL_movimenti.Item(CBL_movimenti.Count - 1))
                ' Shifts items one slot towards the end. Example: items A,B,C,D in five grid rows;
                ' after D is appended again the grid has six rows, so i runs 4, 3, 2 and gives
                ' A,B,B,C,D. A click on row 1 then stores the new item at index 1, giving
                ' A,N,B,C,D.
                For i As Integer = m_movimenti_DataGrid.Rows.Count - 2 To e.RowIndex + 1 Step -1
                    CBL_movimenti.Item(i) = CBL_movimenti.Item(i - 1)
                Next
                CBL_movimenti.Item(e.RowIndex) = New riga_movimenti
                ' Date m_data_fine_solare, zero amounts and spese_trimestrali: the same defaults
                ' DefaultValuesNeeded gives a row typed into the placeholder.
                CBL_movimenti.Item(e.RowIndex).SetEditableData(m_data_fine_solare, m_data_fine_solare, 0, 0, tipo_operazione.spese_trimestrali, tipo_rimessa.mai, "")

                m_movimenti_DataGrid.Rows(e.RowIndex).Selected = True

            End If
        End If

    End Sub

    ''' <summary>
    ''' After Dare or Avere changes, this makes Descrizione agree with the side the amounts fall on,
    ''' then refreshes the totals. The description is rewritten when a Dare-type operation ends up
    ''' with Avere above Dare, or an Avere-type one with Dare above Avere. Charge rows get
    ''' storno_avere or spese_trimestrali. Rows 0, 1 and 2 get the operation of tasso_credito,
    ''' tasso_debito or CMS, or a storno kind.
    ''' </summary>
    Protected Overrides Sub m_movimenti_DataGrid_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_movimenti_DataGrid.CellValueChanged
        ' Writing the Descrizione cell below raises CellValueChanged again. That nested call finds
        ' the flag set, clears it and returns without reprocessing.
        Static sub_already_executing As Boolean = False

        If sub_already_executing Then
            sub_already_executing = False
            Exit Sub
        Else
            sub_already_executing = True
        End If

        If IsNothing(e) Or m_read_only Then Exit Sub

        ' The placeholder row is ignored unless m_fast_combo is set.
        If Not m_fast_combo And e.RowIndex >= m_movimenti_DataGrid.Rows.Count - 1 Then Exit Sub

        ' Any accepted change marks the grid as modified, including a change to Descrizione, whose
        ' Case does nothing else.
        m_modified_controls = True
        m_modified_cell = True
        Select Case e.ColumnIndex
            Case m_Idescrizione
                ' Correzioni nella descrizione e nella data disponibilità
                '
            Case m_Idare, m_Iavere
                Dim descrizione As tipo_operazione
                Dim cc_array As Array
                '
                descrizione = m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value
                cc_array = [Enum].GetValues(GetType(tipo_competenza))
                ' Example: a charge row has a Dare-type description, and the user enters Avere
                ' 3000000 with Dare 0. The description becomes storno_avere and a notice reports
                ' the new text.
                If riga_movimenti.IsOperazioneDare(descrizione) AndAlso CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idare).Value, Double) < CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Iavere).Value, Double) Then
                    If e.RowIndex > cc_array.GetUpperBound(0) Then
                        ' descrizione è un'operazione di Dare ma solo Avere > 0
                        ' Modifica della descrizione in STORNO AVERE SPESE TRIMESTRALI
                        m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value = tipo_operazione.storno_avere
                        GestisciNotifiche(m_movimenti_DataGrid, e.RowIndex, "Non risultando una voce in Dare, per i valori attuali di Dare/Avere, la descrizione operazione è stata modificata in '" & riga_movimenti.descrizione2stringa(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value) & "'", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                    ElseIf e.RowIndex = 0 Then
                        m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_credito)
                        GestisciNotifiche(m_movimenti_DataGrid, e.RowIndex, "Non risultando una voce in Dare, per i valori attuali di Dare/Avere, la descrizione operazione è stata modificata in '" & riga_movimenti.descrizione2stringa(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value) & "'", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                    ElseIf e.RowIndex = 1 Then
                        m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value = tipo_operazione.storno_avere
                        GestisciNotifiche(m_movimenti_DataGrid, e.RowIndex, "Non risultando una voce in Dare, per i valori attuali di Dare/Avere, la descrizione operazione è stata modificata in '" & riga_movimenti.descrizione2stringa(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value) & "'", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                    ElseIf e.RowIndex = 2 Then
                        m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value = tipo_operazione.storno_avere
                        GestisciNotifiche(m_movimenti_DataGrid, e.RowIndex, "Non risultando una voce in Dare, per i valori attuali di Dare/Avere, la descrizione operazione è stata modificata in '" & riga_movimenti.descrizione2stringa(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value) & "'", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                    End If
                ElseIf riga_movimenti.IsOperazioneDare(descrizione) AndAlso CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idare).Value, Double) = CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Iavere).Value, Double) Then
                    ' Equal amounts on a Dare-type operation matter only for row 0, whose
                    ' description is reset to the tasso_credito operation without a notice.
                    If e.RowIndex = 0 Then
                        m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_credito)
                    End If
                ElseIf riga_movimenti.IsOperazioneAvere(descrizione) AndAlso CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idare).Value, Double) > CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Iavere).Value, Double) Then
                    ' Dare-type amounts on an Avere-type operation: charge rows fall back to
                    ' spese_trimestrali, row 0 becomes storno_dare, and rows 1 and 2 return to
                    ' their own competence operation.
                    If e.RowIndex > cc_array.GetUpperBound(0) Then
                        ' descrizione è un'operazione di Avere ma solo Dare > 0
                        m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value = tipo_operazione.spese_trimestrali
                        GestisciNotifiche(m_movimenti_DataGrid, e.RowIndex, "Non risultando una voce in Avere, per i valori attuali di Dare/Avere, la descrizione operazione è stata modificata in '" & riga_movimenti.descrizione2stringa(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value) & "'", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                    ElseIf e.RowIndex = 0 Then
                        m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value = tipo_operazione.storno_dare
                        GestisciNotifiche(m_movimenti_DataGrid, e.RowIndex, "Non risultando una voce in Dare, per i valori attuali di Dare/Avere, la descrizione operazione è stata modificata in '" & riga_movimenti.descrizione2stringa(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value) & "'", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                    ElseIf e.RowIndex = 1 Then
                        m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_debito)
                        GestisciNotifiche(m_movimenti_DataGrid, e.RowIndex, "Non risultando una voce in Dare, per i valori attuali di Dare/Avere, la descrizione operazione è stata modificata in '" & riga_movimenti.descrizione2stringa(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value) & "'", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                    ElseIf e.RowIndex = 2 Then
                        m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.CMS)
                        GestisciNotifiche(m_movimenti_DataGrid, e.RowIndex, "Non risultando una voce in Dare, per i valori attuali di Dare/Avere, la descrizione operazione è stata modificata in '" & riga_movimenti.descrizione2stringa(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value) & "'", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                    End If
                ElseIf riga_movimenti.IsOperazioneAvere(descrizione) AndAlso CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idare).Value, Double) = CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Iavere).Value, Double) Then
                    ' Equal amounts on an Avere-type operation relabel charge rows and rows 1 and
                    ' 2 silently. Row 0 keeps its description.
                    If e.RowIndex > cc_array.GetUpperBound(0) Then
                        m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value = tipo_operazione.spese_trimestrali
                    ElseIf e.RowIndex = 1 Then
                        m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_debito)
                    ElseIf e.RowIndex = 2 Then
                        m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idescrizione).Value = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.CMS)
                    End If
                End If
                ' Aggiornamento tot_cartacee e tot_spese
                Aggiorna_totali()
            Case m_Ivaluta
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Fills the row the user starts in the placeholder with the quarter-end date, zero amounts,
    ''' spese_trimestrali and an empty note. m_modified_controls is saved before the cells are
    ''' written and restored afterwards, so filling in defaults leaves the modified flag as it was.
    ''' </summary>
    Protected Overrides Sub m_movimenti_DataGrid_DefaultValuesNeeded(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs) Handles m_movimenti_DataGrid.DefaultValuesNeeded
        Static sub_already_executing As Boolean = False

        If sub_already_executing Then
            sub_already_executing = False
            Exit Sub
        Else
            sub_already_executing = True
        End If

        Dim state_controls As Boolean

        ' Preserva lo stato dei controlli
        state_controls = m_modified_controls

        ' Equivalente footer
        If e.Row.Index < m_movimenti_DataGrid.Rows.Count - 1 Or m_read_only Then
            ' Only the last grid row, the placeholder, receives defaults, and never in read-only
            ' mode.
            Exit Sub
        End If

        ' Valori di default della nuova riga
        With m_movimenti_DataGrid.Rows(e.Row.Index)
            .Cells(m_Ivaluta).Value = m_data_fine_solare
            '
            .Cells(m_Idare).Value = 0L
            .Cells(m_Iavere).Value = 0L
            .Cells(m_Idescrizione).Value = tipo_operazione.spese_trimestrali
            '
            .Cells(m_Inota).Value = ""
        End With

        ' Ripristina lo stato dei controlli
        m_modified_controls = state_controls

    End Sub

    ''' <summary>
    ''' Runs when the user leaves a row whose cells were changed (m_modified_cell). It first purges
    ''' rows that have no value date. Otherwise, when the row differs from the one checked last, it
    ''' shows warnings without changing data: Dare/Avere side checks on rows 0, 1 and 2, an all-zero
    ''' check on charge rows, and a value date more than 30 days away from m_data_fine_solare.
    ''' </summary>
    Protected Overrides Sub m_movimenti_DataGrid_RowValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles m_movimenti_DataGrid.RowValidated
        Static sub_already_executing As Boolean = False

        If sub_already_executing Then
            sub_already_executing = False
            Exit Sub
        Else
            sub_already_executing = True
        End If

        ' Passed to GestisciNotifiche with the "keep showing this message?" question. As Static
        ' locals of an instance method, they keep their values across calls on the same instance.
        Static dialog_no_valuta_dare_avere_zero_already_shown As Boolean = False
        Static dialog_no_differenze_giornate_already_shown As Boolean = False
        ' Index of the row checked last. -100 means none, and unmodified rows reset it, so the
        ' next check always runs.
        Static old_RowIndex As Integer = -100

        If m_read_only Or Not m_modified_cell Then
            old_RowIndex = -100
            Exit Sub
        End If

        m_modified_cell = False
        '
        If e.RowIndex >= 0 And e.RowIndex <= m_movimenti_DataGrid.Rows.Count - 2 AndAlso CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Ivaluta).FormattedValue, String) = "" Then
            ' Richiede l'inserimento di data valuta
            Dim CBL_movimenti As MyBindingList(Of riga_movimenti)
            '
            CBL_movimenti = m_movimenti_DataGrid.DataSource
            ' Walks from the last data row back to the validated row, so RemoveAt never shifts an
            ' index that is still to be visited. The i <= Count - 1 test skips grid rows with no
            ' list item behind them.
            For i As Integer = m_movimenti_DataGrid.Rows.Count - 2 To e.RowIndex Step -1
                If CType(m_movimenti_DataGrid.Rows(i).Cells(m_Ivaluta).FormattedValue, String) = "" AndAlso i <= CBL_movimenti.Count - 1 Then
                    CBL_movimenti.RemoveAt(i)
                    If i > 0 Then
                        m_movimenti_DataGrid.Rows(i - 1).Selected = True
                    End If
                End If
            Next
            MsgBox("Uno o più righe non avevano data operazione e/o data valuta e quindi sono state eliminate.", MsgBoxStyle.Exclamation, MSG0x0000)
            Exit Sub
        End If

        ' Validating the same row again straight away does not repeat the warnings.
        If old_RowIndex <> e.RowIndex Then
            Dim cc_array As Array
            '
            cc_array = [Enum].GetValues(GetType(tipo_competenza))
            If e.RowIndex <= cc_array.GetUpperBound(0) Then
                If e.RowIndex = 0 And CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idare).Value, Double) > CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Iavere).Value, Double) Then
                    ' Se la competenza è un interesse creditore allora il valore in Avere deve essre maggiore di quello Dare
                    GestisciNotifiche(m_movimenti_DataGrid, e.RowIndex, "La competenza è un interesse creditori ma il valore in Dare è maggiore di quello in Avere. Verificare con attenzione.", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                End If
                If e.RowIndex = 1 And CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idare).Value, Double) < CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Iavere).Value, Double) Then
                    ' Se la competenza è un interesse debitore allora il valore in Dare deve essre maggiore di quello Avere
                    GestisciNotifiche(m_movimenti_DataGrid, e.RowIndex, "La competenza è un interesse debitori ma il valore in Avere è maggiore di quello in Dare. Verificare con attenzione.", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                End If
                If e.RowIndex = 2 And CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idare).Value, Double) < CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Iavere).Value, Double) Then
                    ' Se la competenza è una commissione massimo scoperto allora il valore in Dare deve essre maggiore di quello Avere
                    GestisciNotifiche(m_movimenti_DataGrid, e.RowIndex, "La competenza è una commissione massimo scoperto ma il valore in Avere è maggiore di quello in Dare. Verificare con attenzione.", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                End If
            Else
                If e.RowIndex < m_movimenti_DataGrid.Rows.Count - 1 Then
                    If CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Idare).Value, Double) = 0 And CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Iavere).Value, Double) = 0 Then
                        'Nessun valore assegnato sia in dare sia in avere
                        GestisciNotifiche(m_movimenti_DataGrid, e.RowIndex, "L'ultimo movimento inserito presenta valori nulli sia in Dare sia in Avere. Verificare con attenzione.", MsgBoxStyle.Exclamation, MSG0x0000, "Vuoi continuare a ricevere questo messaggio anche per gli eventuali casi successivi?", dialog_no_valuta_dare_avere_zero_already_shown)
                    End If
                End If
            End If
            ' Verifica scostamento data valuta rispetto a fine trimestre
            Dim Differenza As TimeSpan = m_data_fine_solare - CType(m_movimenti_DataGrid.Rows(e.RowIndex).Cells(m_Ivaluta).Value, Date)
            ' Example: a value date 44 days before m_data_fine_solare gives Days = 44, above 30,
            ' so the notice appears. A date 30 days before or after passes silently.
            If Math.Abs(Differenza.Days) > 30 Then
                GestisciNotifiche(m_movimenti_DataGrid, e.RowIndex, "I giorni di differenza tra fine trimestre e data_valuta dell'ultima competenza editata sono più di 30. Ciò è consentito ma è preferibile verificare con attenzione.", MsgBoxStyle.Exclamation, MSG0x0000, "Vuoi continuare a ricevere questo messaggio anche per gli eventuali casi successivi?", dialog_no_differenze_giornate_already_shown)
            End If
            '
        End If

        '
        old_RowIndex = e.RowIndex
        '

    End Sub

    ''' <summary>
    ''' Acts on the m_KeyDown_forced_* flags. Return moves the current cell, Del resets a cell to
    ''' its default value, Down opens a drop-down on charge rows, and Esc is swallowed. Each flag is
    ''' cleared by the branch that consumes its key.
    ''' </summary>
    Protected Overrides Sub m_movimenti_DataGrid_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_movimenti_DataGrid.KeyDown
        '
        Static sub_already_executing As Boolean = False
        Dim current_cell_old As DataGridViewCell

        ' Captured before any move, so every later test refers to the cell where the key was
        ' pressed.
        current_cell_old = m_movimenti_DataGrid.CurrentCell

        If sub_already_executing Then
            sub_already_executing = False
            Exit Sub
        Else
            sub_already_executing = True
        End If


        If m_KeyDown_forced_return Then
            ' Any runtime error in the Return branch jumps to L1, which marks the key handled,
            ' clears the flag and moves to the first cell.
            On Error GoTo L1
            If IsNothing(current_cell_old) OrElse current_cell_old.IsInEditMode Then
                ' Avanza di default
            Else
                Dim cc_array As Array
                '
                cc_array = [Enum].GetValues(GetType(tipo_competenza))
                ' Enter moves right while the column is below Columns.Count - 3 on summary rows,
                ' and below the last column on charge rows; otherwise it moves to column 0 of the
                ' next row, or of row 0 from the last row. Example with five columns: on a summary
                ' row it goes 0 to 1, 1 to 2, then to the next row, skipping the locked
                ' description and note. On a charge row it goes right up to column 4.
                If (current_cell_old.ColumnIndex < m_movimenti_DataGrid.Columns.Count - 3 AndAlso m_movimenti_DataGrid.CurrentCell.RowIndex >= cc_array.GetLowerBound(0) AndAlso m_movimenti_DataGrid.CurrentCell.RowIndex <= cc_array.GetUpperBound(0)) OrElse (current_cell_old.ColumnIndex < m_movimenti_DataGrid.Columns.Count - 1 AndAlso m_movimenti_DataGrid.CurrentCell.RowIndex > cc_array.GetUpperBound(0)) Then
                    m_movimenti_DataGrid.CurrentCell = m_movimenti_DataGrid.Rows(current_cell_old.RowIndex).Cells(current_cell_old.ColumnIndex + 1)
                Else
                    If current_cell_old.RowIndex < m_movimenti_DataGrid.Rows.Count - 1 Then
                        m_movimenti_DataGrid.CurrentCell = m_movimenti_DataGrid.Rows(current_cell_old.RowIndex + 1).Cells(0)
                    Else
                        m_movimenti_DataGrid.CurrentCell = m_movimenti_DataGrid.Rows(0).Cells(0)
                    End If
                End If
            End If
            e.Handled = True
            m_KeyDown_forced_return = False
            Exit Sub
        ElseIf m_KeyDown_forced_del Then
            e.Handled = True
            ' Outside edit mode, Del resets the cell: amounts to 0L, description to
            ' spese_trimestrali, note to empty. For other columns, or while editing, e.Handled
            ' goes back to False and the grid processes the key.
            If current_cell_old.IsInEditMode Then
                ' Cancella in modalità editing
                e.Handled = False
            ElseIf current_cell_old.ColumnIndex = m_Idare OrElse current_cell_old.ColumnIndex = m_Iavere Then
                m_movimenti_DataGrid.Rows(current_cell_old.RowIndex).Cells(current_cell_old.ColumnIndex).Value = 0L
            ElseIf current_cell_old.ColumnIndex = m_Idescrizione Then
                m_movimenti_DataGrid.Rows(current_cell_old.RowIndex).Cells(current_cell_old.ColumnIndex).Value = tipo_operazione.spese_trimestrali
            ElseIf current_cell_old.ColumnIndex = m_Inota Then
                m_movimenti_DataGrid.Rows(current_cell_old.RowIndex).Cells(current_cell_old.ColumnIndex).Value = ""
            Else
                ' Cancella fuori dalla modalità editing
                e.Handled = False
            End If
            m_KeyDown_forced_del = False
            Exit Sub
        ElseIf m_KeyDown_forced_down Then
            ' Down outside edit mode on a charge row keeps the current cell and sends F4, which a
            ' DataGridView uses to open the editor's drop-down. On summary rows or while editing,
            ' nothing is done here and the flag stays set.
            If Not current_cell_old.IsInEditMode Then
                Dim cc_array As Array
                '
                cc_array = [Enum].GetValues(GetType(tipo_competenza))
                If m_movimenti_DataGrid.CurrentCell.RowIndex > cc_array.GetUpperBound(0) Then
                    m_movimenti_DataGrid.CurrentCell = m_movimenti_DataGrid.Rows(current_cell_old.RowIndex).Cells(current_cell_old.ColumnIndex)
                    e.Handled = True
                    m_KeyDown_forced_down = False
                    System.Windows.Forms.SendKeys.Send("{F4}")
                    Exit Sub
                End If
            End If
        ElseIf m_KeyDown_forced_esc Then
            ' Esc is consumed so the grid does not cancel the edit itself.
            e.Handled = True
            m_KeyDown_forced_esc = False
            Exit Sub
        End If

        Exit Sub
L1:
        e.Handled = True
        m_KeyDown_forced_return = False
        m_movimenti_DataGrid.CurrentCell = m_movimenti_DataGrid.Rows(0).Cells(0)

    End Sub

    ''' <summary>
    ''' Writes a section in the layout Load reads: tag_row, one line of column header texts, one
    ''' tab-separated line per grid row, then tag_row_stop. Returns False when tag_row is not
    ''' INIZIO_COMPETENZE_CARTACEE or when writing throws. True covers a completed write and also
    ''' the cases where nothing is written: no file name and no dialog, or a cancelled dialog, which
    ''' also empties FileName.
    ''' </summary>
    Public Function Save(ByVal dialog As SaveFileDialog, ByRef FileName As String, ByVal tag_row As String, ByVal tag_row_stop As String, ByVal append As Boolean) As Boolean
        '
        Dim FileIsCmp As Boolean
        Dim line As String
        Dim dot_ind As Integer
        Dim logFile As IO.StreamWriter = Nothing
        '
        If String.Compare(tag_row.Trim(), "INIZIO_COMPETENZE_CARTACEE", True) <> 0 Then
            Return False
        End If

        Try
            ' With a FileName supplied, no dialog is shown. append chooses between extending and
            ' overwriting the file, so several sections can follow one another in one file.
            If IsNothing(FileName) OrElse String.IsNullOrEmpty(FileName) Then
                If IsNothing(dialog) Then
                    Return True
                End If
                dialog.Filter = "Dati competenze (*.cmp)|*.cmp|File di testo (*.txt)|*.txt|Tutti i file (*.*)|*.*"
                dialog.FilterIndex = 1
                dialog.RestoreDirectory = True
                dialog.FileName = ""
                '
                If dialog.ShowDialog() = DialogResult.OK Then ' salva file
                    logFile = My.Computer.FileSystem.OpenTextFileWriter(dialog.FileName, append)
                    FileName = dialog.FileName
                Else
                    FileName = ""
                    Return True
                End If
            Else
                logFile = My.Computer.FileSystem.OpenTextFileWriter(FileName, append)
            End If
            ' Example: for a name ending in ".CMP", dot_ind is the position of the dot, and the
            ' three characters after it compare equal to cmp with case ignored. A name without a
            ' dot leaves FileIsCmp False.
            dot_ind = InStrRev(FileName, ".")
            If dot_ind > 0 AndAlso String.Compare(Right(FileName, Len(FileName) - dot_ind), "cmp", True) = 0 Then
                FileIsCmp = True
            Else
                FileIsCmp = False
            End If
            '
            logFile.WriteLine(tag_row)
            line = ""
            For Each column As DataGridViewColumn In m_movimenti_DataGrid.Columns
                line &= column.HeaderCell.Value.ToString & vbTab
            Next
            logFile.WriteLine(line)
            '
            For Each Row As DataGridViewRow In m_movimenti_DataGrid.Rows
                line = ""
                For Each cell As DataGridViewCell In Row.Cells
                    ' For descrizione, Value is written instead of FormattedValue, so the stored
                    ' tipo_operazione is written: as its integer in .cmp files and as its ToString
                    ' text otherwise.
                    If Row.Cells.IndexOf(cell) = m_Idescrizione Then
                        If Not IsNothing(cell.Value) Then
                            If FileIsCmp Then
                                line &= (CType(cell.Value, Integer).ToString & vbTab)
                            Else
                                line &= (cell.Value.ToString & vbTab)
                            End If
                        Else
                            line &= vbTab
                        End If
                    Else
                        line &= cell.FormattedValue.ToString & vbTab
                    End If
                Next
                ' The row header tooltip becomes a sixth field, the one Load reads into vnota
                ' after the note.
                line &= CType(Row.HeaderCell.ToolTipText, String) & vbTab
                ' A line made only of tabs, such as a row whose cells are all empty, is not
                ' written.
                If Not String.IsNullOrEmpty(line.Trim(vbTab)) Then
                    logFile.WriteLine(line)
                End If
            Next
            logFile.WriteLine(tag_row_stop)
        Catch ex As Exception
            '
            If Not IsNothing(logFile) Then logFile.Close()
            Return False
            '
        End Try
        '
        logFile.Close()
        '
        Return True
        '
    End Function

    ''' <summary>
    ''' Replaces the bound list with the rows of one section. It requires an editable grid with
    ''' m_trimestre set and the INIZIO_COMPETENZE_CARTACEE tag. Line k after the header is meant for
    ''' summary row k while k is within the enum bounds: a bad field there keeps what was parsed,
    ''' then the row is normalized. A bad charge line is logged and dropped. Returns True even when
    ''' lines were rejected, reporting them through err_propagation and, when check_exceptions is
    ''' set, a prompt.
    ''' </summary>
    Public Function Load(ByVal dialog As OpenFileDialog, ByRef FileName As String, ByRef logfilename As String, ByVal tag_row As String, ByVal tag_row_stop As String, ByVal anno_riferimento As Integer, ByVal quarto_riferimento As Byte, Optional ByRef err_propagation As Boolean = False, Optional ByVal check_exceptions As Boolean = True) As Boolean

        Dim data As DateTime
        Dim dare, avere As Int64
        Dim index As Integer
        Dim ind_riga As Integer
        Dim err_msg, startup_dir, log_dir, line, nota, vnota As String
        Dim descrizione As tipo_operazione
        Dim rimessa As tipo_rimessa
        Dim logFile As IO.StreamReader = Nothing
        Dim logfile_writer As IO.StreamWriter = Nothing
        Dim CBL_movimenti As MyBindingList(Of riga_movimenti)
        Dim cc_array As Array = riga_movimenti.elenco_descrizioni()
        Dim riga As riga_movimenti
        Dim righe_lette As Int64 = 0
        Dim exceptions As Boolean = False                        ' flag di segnalazione delle eccezioni sollevata durante la procedura
        Dim FileIsCmp As Boolean
        Dim importo As Double

        '
        Dim data_fine_trimestre As Date = dati_trimestre.data_fine_solare(anno_riferimento, quarto_riferimento)
        If m_read_only Or IsNothing(m_trimestre) Then
            Return False
        End If
        '
        If String.Compare(tag_row.Trim(), "INIZIO_COMPETENZE_CARTACEE", True) <> 0 Then
            Return False
        End If
        '
        Try

            ' File selection works as in Save, except that a named file that does not exist
            ' returns False.
            If IsNothing(FileName) OrElse String.IsNullOrEmpty(FileName) Then
                If IsNothing(dialog) Then
                    Return True
                End If
                dialog.Filter = "Dati competenze (*.cmp)|*.cmp|File di testo (*.txt)|*.txt|Tutti i file (*.*)|*.*"
                dialog.FilterIndex = 1
                dialog.RestoreDirectory = True
                dialog.FileName = ""
                '
                If dialog.ShowDialog = DialogResult.OK Then ' carica file
                    logFile = My.Computer.FileSystem.OpenTextFileReader(dialog.FileName)
                    FileName = dialog.FileName
                Else
                    FileName = ""
                    Return True
                End If
            Else
                If My.Computer.FileSystem.FileExists(FileName) Then
                    logFile = My.Computer.FileSystem.OpenTextFileReader(FileName)
                Else
                    Return False
                End If
            End If
            index = InStrRev(FileName, ".")
            If index > 0 AndAlso String.Compare(Right(FileName, Len(FileName) - index), "cmp", True) = 0 Then
                FileIsCmp = True
            Else
                FileIsCmp = False
            End If
            ' Without a log name, a new log is generated next to the input file from its folder
            ' and name, and starts with a header line. A name passed in is appended to, and
            ' logfilename is ByRef, so several loads can share one log.
            If IsNothing(logfilename) OrElse String.IsNullOrEmpty(logfilename) Then
                startup_dir = My.Computer.FileSystem.GetParentPath(FileName).TrimEnd("\")
                log_dir = My.Computer.FileSystem.GetName(FileName)
                logfilename = Genera_nome_file(startup_dir, log_dir, "CMP_CARICAMENTO", "txt")
                '
                logfile_writer = My.Computer.FileSystem.OpenTextFileWriter(logfilename, False)
                If Not IsNothing(logfile_writer) Then
                    logfile_writer.WriteLine(Date.Now.ToString() & ": log errori/eccezioni generate dal caricamento del file '" & FileName & "'")
                End If
            Else
                logfile_writer = My.Computer.FileSystem.OpenTextFileWriter(logfilename, True)
            End If
            CBL_movimenti = m_movimenti_DataGrid.DataSource
            ' Existing rows are dropped before parsing starts.
            If CBL_movimenti.Count > 0 Then
                CBL_movimenti.Clear()
                m_modified_controls = True
            End If
            '
            ' fast forward fino al tag iniziale della sezione competenze cartacee
            Do
                ' Lines are skipped until one matches tag_row after trimming, with case ignored.
                ' If no line matches, the loop stops at end of file.
                line = logFile.ReadLine()
                righe_lette += 1
            Loop Until line Is Nothing OrElse String.Compare(line.Trim(), tag_row, True) = 0
            '
            ' caricamento
            line = logFile.ReadLine()
            righe_lette += 1
            ' An empty string compares equal to Nothing with = in VB, so both a missing header
            ' line and an empty one stop the load here. Exit Try goes straight to closing the
            ' files with exceptions set.
            If line = Nothing Then
                err_msg = "Riga " & righe_lette.ToString & ": riga intestazione non trovata"
                exceptions = True
                Exit Try
            End If
            '
            ind_riga = -1
            ' From here the upper bound of cc_array is the last summary-row index, as in the grid
            ' handlers.
            cc_array = [Enum].GetValues(GetType(tipo_competenza))
            '
            Do While True
                '
                err_msg = ""
                line = logFile.ReadLine()
                righe_lette += 1
                ' ind_riga counts every line after the header, tab-only lines included, so line k
                ' maps to summary row k only when no such line comes before it.
                ind_riga += 1

                ' An empty line also ends the section, because it compares equal to Nothing just
                ' as end of file does.
                If line = Nothing OrElse String.Compare(line.Trim(), tag_row_stop, True) = 0 Then
                    Exit Do
                End If

                If String.IsNullOrEmpty(line.Trim(vbTab)) Then
                    Continue Do
                End If

                ' Per-line defaults, kept for any field the line does not reach.
                dare = 0
                avere = 0
                descrizione = tipo_operazione.spese_trimestrali
                nota = ""
                vnota = ""
                ' A tab at position 1, or no tab at all, means there is no date field. A summary
                ' line then falls back to the quarter end date, and a charge line is rejected.
                index = InStr(1, line, vbTab, CompareMethod.Text)
                If index <= 1 Then
                    ' data valuta mancante
                    err_msg = "Riga " & righe_lette.ToString & ": data valuta non trovata"
                    If ind_riga > cc_array.GetUpperBound(0) Then
                        GoTo CaricamentoNonRiuscito
                    Else
                        data = data_fine_trimestre
                    End If
                ElseIf Not CalcolaData(Left(line, index - 1), data, -1) Then
                    err_msg = "Riga " & righe_lette.ToString & ": data valuta non valida"
                    If ind_riga > cc_array.GetUpperBound(0) Then
                        GoTo CaricamentoNonRiuscito
                    Else
                        data = data_fine_trimestre
                    End If
                Else
                    ' A valid date outside the reference quarter rejects the line whatever its
                    ' position, summary lines included.
                    If data < dati_trimestre.data_inizio_solare(anno_riferimento, quarto_riferimento) OrElse data > dati_trimestre.data_fine_solare(anno_riferimento, quarto_riferimento) Then
                        err_msg = "Riga " & righe_lette.ToString & ": data valuta al di fuori del trimestre"
                        GoTo CaricamentoNonRiuscito
                    End If
                    ' strip data valuta
                    line = Trim(Right(line, Len(line) - index))
                    ' index is the position of the next tab: 1 when the field is empty, and Len +
                    ' 1 when the field runs to the end of the line, in which case later fields
                    ' keep their defaults. Trim removes only spaces, so an empty field leaves its
                    ' tab at the front.
                    index = InStr(1, line, vbTab, CompareMethod.Text)
                    If index < 1 Then
                        index = Len(line) + 1
                    End If
                    If index = 1 Then
                        dare = 0
                    Else
                        ' Lire are whole numbers up to MAX_VALUE_LIRA. Any other currency is
                        ' parsed as a decimal up to MAX_VALUE_EURO and stored in millionths.
                        If m_tipo_valuta = VALUTA_LIRE Then
                            If Int64.TryParse(Left(line, index - 1), System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite Or System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowThousands, STILE_CULTURA, dare) Then
                                If dare > riga_movimenti.MAX_VALUE_LIRA Then
                                    err_msg = "Riga " & righe_lette.ToString & ": valore Dare non valido"
                                    ' On a summary line, an invalid amount jumps to
                                    ' VerificaCompetenza with the values parsed so far. On a
                                    ' charge line it rejects the line.
                                    If ind_riga > cc_array.GetUpperBound(0) Then GoTo CaricamentoNonRiuscito
                                    GoTo VerificaCompetenza
                                End If
                            Else
                                err_msg = "Riga " & righe_lette.ToString & ": valore Dare non valido"
                                If ind_riga > cc_array.GetUpperBound(0) Then GoTo CaricamentoNonRiuscito
                                GoTo VerificaCompetenza
                            End If
                        Else
                            '
                            If Double.TryParse(Left(line, index - 1), System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite Or System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowDecimalPoint Or System.Globalization.NumberStyles.AllowThousands, STILE_CULTURA, importo) AndAlso importo <= riga_movimenti.MAX_VALUE_EURO Then
                                ' Example: an amount parsed as 12.5 is stored as 12500000. Any
                                ' fraction beyond six decimals is rounded by CType to a whole
                                ' number.
                                dare = CType(1000000.0 * importo, Int64)
                            Else
                                err_msg = "Riga " & righe_lette.ToString & ": valore Dare non valido"
                                If ind_riga > cc_array.GetUpperBound(0) Then GoTo CaricamentoNonRiuscito
                                GoTo VerificaCompetenza
                            End If
                            '
                        End If
                        ' AllowLeadingSign lets negative values through TryParse, so this test is
                        ' what rejects them.
                        If dare < 0 Then
                            err_msg = "Riga " & righe_lette.ToString & ": valore Dare negativo non ammesso"
                            If ind_riga > cc_array.GetUpperBound(0) Then GoTo CaricamentoNonRiuscito
                            GoTo VerificaCompetenza
                        End If
                    End If
                    ' Avere is read only when Dare was not the last field on the line.
                    If index <> Len(line) + 1 Then
                        line = Trim(Right(line, Len(line) - index))
                        index = InStr(1, line, vbTab, CompareMethod.Text)
                        If index < 1 Then
                            index = Len(line) + 1
                        End If
                        If index = 1 Then
                            avere = 0
                        Else
                            If m_tipo_valuta = VALUTA_LIRE Then
                                If Int64.TryParse(Left(line, index - 1), System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite Or System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowThousands, STILE_CULTURA, avere) Then
                                    If avere > riga_movimenti.MAX_VALUE_LIRA Then
                                        err_msg = "Riga " & righe_lette.ToString & ": valore Avere non valido"
                                        If ind_riga > cc_array.GetUpperBound(0) Then GoTo CaricamentoNonRiuscito
                                        GoTo VerificaCompetenza
                                    End If
                                Else
                                    err_msg = "Riga " & righe_lette.ToString & ": valore Avere non valido"
                                    If ind_riga > cc_array.GetUpperBound(0) Then GoTo CaricamentoNonRiuscito
                                    GoTo VerificaCompetenza
                                End If
                            Else
                                '
                                If Not Double.TryParse(Left(line, index - 1), System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite Or System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowDecimalPoint Or System.Globalization.NumberStyles.AllowThousands, STILE_CULTURA, importo) OrElse importo > riga_movimenti.MAX_VALUE_EURO Then
                                    err_msg = "Riga " & righe_lette.ToString & ": valore Avere non valido"
                                    If ind_riga > cc_array.GetUpperBound(0) Then GoTo CaricamentoNonRiuscito
                                    GoTo VerificaCompetenza
                                End If
                                avere = CType(1000000.0 * importo, Int64)
                                '
                            End If
                            If avere < 0 Then
                                err_msg = "Riga " & righe_lette.ToString & ": valore Avere negativo non ammesso"
                                If ind_riga > cc_array.GetUpperBound(0) Then GoTo CaricamentoNonRiuscito
                                GoTo VerificaCompetenza
                            End If
                        End If
                        If index <> Len(line) + 1 Then
                            line = Trim(Right(line, Len(line) - index))
                            index = InStr(1, line, vbTab, CompareMethod.Text)
                            If index < 1 Then
                                index = Len(line) + 1
                            End If
                            If index = 1 Then
                                descrizione = tipo_operazione.spese_trimestrali
                            Else
                                ' The text is converted by
                                ' riga_movimenti.tipo_operazione_TryParse. An empty field keeps
                                ' spese_trimestrali.
                                If Not riga_movimenti.tipo_operazione_TryParse(Left(line, index - 1), descrizione) Then
                                    err_msg = "Riga " & righe_lette.ToString & ": descrizione operazione non valida"
                                    If ind_riga > cc_array.GetUpperBound(0) Then GoTo CaricamentoNonRiuscito
                                    GoTo VerificaCompetenza
                                End If
                            End If
                            If index <> Len(line) + 1 Then
                                line = Trim(Right(line, Len(line) - index))
                                index = InStr(1, line, vbTab, CompareMethod.Text)
                                ' The remainder is the note. After one more tab comes vnota, which
                                ' ends at the next tab; anything after that is ignored.
                                If index = 0 Then
                                    nota = line
                                    vnota = ""
                                Else
                                    nota = Left(line, index - 1)
                                    line = Trim(Right(line, Len(line) - index))
                                    index = InStr(1, line, vbTab, CompareMethod.Text)
                                    If index < 1 Then
                                        index = Len(line) + 1
                                    End If
                                    vnota = Left(line, index - 1)
                                End If
                            End If
                        End If
                    End If
                End If
VerificaCompetenza:
                ' For line k in the summary range, the description must be the operation of
                ' competence k, or storno_avere with Avere at least Dare, or storno_dare with
                ' Avere at most Dare. Otherwise the line becomes a zero row with competence k's
                ' operation, its name as note and an error note.
                If ind_riga >= cc_array.GetLowerBound(0) And ind_riga <= cc_array.GetUpperBound(0) Then
                    If Not (descrizione = riga_condizioni_competenza.competenza2tipo_operazione(CType(ind_riga, tipo_competenza)) Or (riga_movimenti.Is_storno_avere(descrizione) And avere >= dare) Or (riga_movimenti.Is_storno_dare(descrizione) And avere <= dare)) Then
                        dare = 0
                        avere = 0
                        descrizione = riga_condizioni_competenza.competenza2tipo_operazione(CType(ind_riga, tipo_competenza))
                        nota = riga_condizioni_competenza.competenza2stringa(CType(ind_riga, tipo_competenza))
                        vnota = "Errori nel caricamento dei dati"
                    End If
                End If
                ' Example: a charge line with Avere 5000000, Dare 0 and a description other than
                ' the tasso_credito, tasso_debito, CMS or spese_trimestrali ones gets
                ' DEFAULT_RIMESSA_MOVIMENTI. With Dare larger it gets mai. The tasso_credito
                ' operation gets saldo_neg_extra whenever Avere is at least Dare.
                If descrizione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_credito) And avere >= dare Then
                    rimessa = tipo_rimessa.saldo_neg_extra
                ElseIf descrizione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_debito) And avere > dare Then
                    rimessa = tipo_rimessa.mai
                ElseIf descrizione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.CMS) And avere > dare Then
                    rimessa = tipo_rimessa.mai
                ElseIf riga_movimenti.Is_spese_trimestrali(descrizione) And avere > dare Then
                    rimessa = tipo_rimessa.mai
                ElseIf avere > dare Then
                    rimessa = DEFAULT_RIMESSA_MOVIMENTI
                Else
                    rimessa = tipo_rimessa.mai
                End If
                '
                ' Inserimento
                riga = New riga_movimenti
                ' Both date arguments receive the same parsed value date.
                riga.SetAllData(data, data, dare, avere, descrizione, rimessa, 0, 0, Nothing, nota, vnota)
                '
                CBL_movimenti.Add(riga)
                m_modified_controls = True
                '
                riga = Nothing
                '
                Continue Do
' Reached only by GoTo. The message, when there is one, goes to the log, the load is flagged as
' having exceptions, and no row is added.
CaricamentoNonRiuscito:
                If Not IsNothing(logfile_writer) AndAlso err_msg <> "" Then logfile_writer.WriteLine(err_msg)
                exceptions = True
            Loop
            '
            ' Caricamento righe di default non lette, se il numero delle letture è inferiore al numero di righe predefinite
            If ind_riga - 1 < cc_array.GetUpperBound(0) Then
                ' Runs only when fewer lines were read than there are summary rows. After the
                ' loop, ind_riga equals the number of lines before the terminator, so two lines
                ' give 1 < upper bound when that bound exceeds 1. Each summary position whose item
                ' is missing or fails the VerificaCompetenza rule gets a zero row inserted there,
                ' which pushes later items down. Each summary row's note becomes its competence
                ' name.
                For ind As Integer = cc_array.GetLowerBound(0) To cc_array.GetUpperBound(0)
                    If CBL_movimenti.Count - 1 < ind OrElse Not (CBL_movimenti(ind).descrizione = riga_condizioni_competenza.competenza2tipo_operazione(CType(ind, tipo_competenza)) Or (riga_movimenti.Is_storno_avere(CBL_movimenti(ind).descrizione) And CBL_movimenti(ind).avere >= CBL_movimenti(ind).dare) Or (riga_movimenti.Is_storno_dare(CBL_movimenti(ind).descrizione) And CBL_movimenti(ind).avere <= CBL_movimenti(ind).dare)) Then
                        descrizione = riga_condizioni_competenza.competenza2tipo_operazione(CType(ind, tipo_competenza))
                        vnota = "Riga mancante nel caricamento dei dati"
                        err_msg = "Riga " & righe_lette.ToString & ": " & vnota
                        If Not IsNothing(logfile_writer) Then logfile_writer.WriteLine(err_msg)
                        exceptions = True
                        '
                        If descrizione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_credito) Then
                            rimessa = tipo_rimessa.saldo_neg_extra
                        Else
                            rimessa = tipo_rimessa.mai
                        End If
                        '
                        riga = New riga_movimenti
                        riga.SetAllData(data_fine_trimestre, data_fine_trimestre, 0, 0, descrizione, rimessa, 0, 0, Nothing, "", vnota)
                        '
                        CBL_movimenti.Insert(ind, riga)
                        riga = Nothing
                        m_modified_controls = True
                        '
                    End If
                    CBL_movimenti(ind).nota = riga_condizioni_competenza.competenza2stringa(CType(ind, tipo_competenza))
                Next
            End If
            '
        Catch ex As Exception
            '
            If Not IsNothing(logFile) Then logFile.Close()
            If Not IsNothing(logfile_writer) Then logfile_writer.Close()
            Return False
            '
        End Try

        ' Segnalazioni errori
        If Not IsNothing(logFile) Then logFile.Close()
        If Not IsNothing(logfile_writer) Then logfile_writer.Close()

        ' Being ByRef, err_propagation accumulates: once True it stays True, so several Load calls
        ' can report their errors together.
        err_propagation = err_propagation Or exceptions

        ' With check_exceptions False, the log is neither shown nor deleted and the caller decides
        ' what to do with it.
        If check_exceptions = True Then
            If err_propagation Then
                ' Propaga l'eccezzione al chiamante
                If MsgBox("Il caricamento di questo conto competenze è terminato con alcune eccezioni" & vbCrLf & vbCrLf & "Vuoi controllare ora il file " & logfilename, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, MSG0x0000) = MsgBoxResult.Yes Then
                    Visualizza_file(logfilename, True)
                End If
            Else
                ' A load without exceptions deletes the log, including a log passed in by the
                ' caller and appended to here.
                If My.Computer.FileSystem.FileExists(logfilename) Then
                    My.Computer.FileSystem.DeleteFile(logfilename)
                End If
            End If
        End If

        '
        Return True
        '
    End Function

End Class
