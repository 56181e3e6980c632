' Drives a DataGridView that shows a list of riga_scalare rows, taken either from a dati_trimestre
' (editable or read-only) or from a dati_conto (always read-only). A caller constructs it with the
' grid, calls a Bind overload to build the columns, then calls Use to attach the list and show it.
' Amounts are kept as Long: lira as typed, euro multiplied by 1,000,000. CellValidating checks the
' typed text and leaves the converted value in m_validated_value for CellParsing, while
' CellFormatting turns stored values back into text. Other handlers raise row warnings, shape key
' behaviour and track changes for modified_controls; Save and Load exchange rows as tab-separated
' text.
Imports System.Globalization

Public Class gestore_scalare_datagrid

    ''' <summary>
    ''' Declared WithEvents so every Handles m_scalare_DataGrid clause below attaches to the grid
    ''' the constructor stores; nothing else in the class assigns it.
    ''' </summary>
    Private WithEvents m_scalare_DataGrid As DataGridView
    ''' <summary>
    ''' Column positions filled in by datagrid_setup as each column is added. Without the extra
    ''' columns they are valuta 0, saldi 1, rettifica banca 2, rettifica ricalcolo 3 and nota 4.
    ''' When giorni, debitori and creditori take 2 to 4, the last three shift to 5, 6 and 7. A
    ''' column that is left out gets -100, which no event's ColumnIndex can equal, so its Select
    ''' Case branches and comparisons never match.
    ''' </summary>
    Private m_Idebitori, _
            m_Icreditori, _
            m_IrettBanca, _
            m_IrettRicalc, _
            m_Ivaluta, _
            m_Isaldi, _
            m_Igiorni, _
            m_Inota As Integer
    ''' <summary>
    ''' Holds the value CellValidating accepted for the cell being edited: a Long or Double amount,
    ''' a Date, a String, or 0 for an empty amount. CellParsing reads it instead of the typed text,
    ''' so it relies on validation having run for the same cell first.
    ''' </summary>
    Private m_validated_value As Object
    Private m_read_only As Boolean     ' una volta assegnato, non va più modificato!   
    ''' <summary>
    ''' Set only by Use, to the trimestre's currency or to euro for a conto. Formatting, parsing,
    ''' validation, Load and the key handlers all branch on it, so they act on whatever Use last
    ''' set.
    ''' </summary>
    Private m_tipo_valuta As Byte
    ''' <summary>
    ''' At most one of m_trimestre and m_conto is set: each Bind overload sets one and clears the
    ''' other, and Use reads whichever is non-null. The date checks in CellValidating,
    ''' CellValueChanged, DefaultValuesNeeded and Load dereference m_trimestre; they only run when
    ''' the grid is editable, which only the trimestre overload of Bind allows.
    ''' </summary>
    Private m_trimestre As dati_trimestre
    Private m_conto As dati_conto
    ''' <summary>
    ''' Set by CellValueChanged, RowsRemoved, the header click that clears a message, and Load;
    ''' cleared by Hide, Use and both Bind overloads. DefaultValuesNeeded restores its earlier
    ''' value, so filling in a new row's defaults does not count as a change.
    ''' </summary>
    Private m_modified_controls As Boolean
    ''' <summary>
    ''' Set together with m_modified_controls by CellValueChanged and cleared by RowValidated, which
    ''' only checks a row for a zero saldo while this is True; Use also clears it.
    ''' </summary>
    Private m_modified_cell As Boolean      ' serve per tener traccia delle modifiche all'interno del trimestre
    Public ReadOnly Property modified_controls() As Boolean
        Get
            Return (m_modified_controls)
        End Get
    End Property
    ''' <summary>
    ''' True when the giorni, debitori and creditori columns are built. Bind sets it, and the
    ''' trimestre overload only allows it in read-only mode, so an editable grid never has these
    ''' columns.
    ''' </summary>
    Private m_show_NON_editable As Boolean
    ''' <summary>
    ''' These four flags carry what PreviewKeyDown saw to the KeyPress and KeyDown handlers that
    ''' follow for the same key. PreviewKeyDown clears all of them first, and KeyDown clears the one
    ''' it acts on.
    ''' </summary>
    Private m_KeyDown_forced_comma As Boolean = False
    Private m_KeyDown_forced_return As Boolean = False
    Private m_KeyDown_forced_esc As Boolean = False
    Private m_KeyDown_forced_del As Boolean = False

    ''' <summary>
    ''' Requires a grid; Nothing raises MissingMemberException. The grid stays hidden with no data
    ''' source until Bind and then Use are called.
    ''' </summary>
    Public Sub New(ByVal l_scalare_DataGrid As DataGridView)

        If IsNothing(l_scalare_DataGrid) Then
            Throw New MissingMemberException("gestore_scalare_datagrid.New(): the DataGrid argument can't be Nothing.")
        Else
            m_scalare_DataGrid = l_scalare_DataGrid
        End If
        ' Passed the grid once, right after it is stored and before it is hidden or bound.
        riga_nuova_Mono.Aggancia(m_scalare_DataGrid)
        m_trimestre = Nothing
        m_conto = Nothing
        m_scalare_DataGrid.Hide()

    End Sub

    ''' <summary>
    ''' Hides the grid and forgets pending changes, so modified_controls reads False until the user
    ''' edits again. The bound list and the columns stay as they are.
    ''' </summary>
    Public Sub Hide()

        m_scalare_DataGrid.Hide()
        m_modified_controls = False

    End Sub

    ''' <summary>
    ''' Attaches the list to show and makes the grid visible; it throws unless a Bind has run. For a
    ''' trimestre, bind_residui_flag picks the residui list over the scalare list and the currency
    ''' comes from the trimestre. For a conto the flag is ignored and the currency is euro.
    ''' </summary>
    Public Sub Use(Optional ByVal bind_residui_flag As Boolean = False)

        Dim my_BindingList As MyBindingList(Of riga_scalare)

        If Not IsNothing(m_trimestre) Then
            If bind_residui_flag Then
                my_BindingList = m_trimestre.GetResiduiBindingList()
            Else
                my_BindingList = m_trimestre.GetScalareBindingList()
            End If
            m_tipo_valuta = m_trimestre.tipo_valuta
        ElseIf Not IsNothing(m_conto) Then
            my_BindingList = m_conto.GetScalareBindingList()
            m_tipo_valuta = tipo_valuta.euro
        Else
            Throw New MissingMemberException("gestore_scalare_datagrid.Use(): Bind method must be called before at least once.")
        End If

        ' Editing and adding follow the read-only choice made in Bind, while removal stays allowed
        ' on the list in every mode. In read-only mode the grid itself still blocks user deletion
        ' through AllowUserToDeleteRows.
        my_BindingList.AllowNew = Not m_read_only
        my_BindingList.AllowEdit = Not m_read_only
        my_BindingList.AllowRemove = True
        ' Clearing DataSource first makes the grid rebind even when the same list object is passed
        ' again, since assigning the current source again has no effect.
        m_scalare_DataGrid.DataSource = Nothing
        m_scalare_DataGrid.DataSource = my_BindingList
        my_BindingList = Nothing

        ' Runs only when the debitori and creditori columns exist, so their index is positive
        ' rather than -100. In lira the Name marks the figures as thousands, matching
        ' CellFormatting, which divides lira by 1000; in euro the plain name is restored.
        If m_Idebitori > 0 Then
            If m_tipo_valuta = tipo_valuta.lira Then
                m_scalare_DataGrid.Columns(m_Idebitori).Name = "Debitori / 1000"
            Else    ' attuali tipo_valuta.euro = 1
                m_scalare_DataGrid.Columns(m_Idebitori).Name = "Debitori"
            End If
        End If
        If m_Icreditori > 0 Then
            If m_tipo_valuta = tipo_valuta.lira Then
                m_scalare_DataGrid.Columns(m_Icreditori).Name = "Creditori / 1000"
            Else    ' attuali tipo_valuta.euro = 1
                m_scalare_DataGrid.Columns(m_Icreditori).Name = "Creditori"
            End If
        End If
        ' Rebinding can remove grid rows, which RowsRemoved may count as a change, so both change
        ' flags are reset only after the new list is attached.
        m_modified_controls = False
        m_modified_cell = False

        m_scalare_DataGrid.Show()

    End Sub

    ''' <summary>
    ''' Binds a dati_conto for display only: always read-only, with every column including giorni,
    ''' debitori and creditori. The columns are rebuilt now; the data arrives with the next Use,
    ''' which also fixes the currency to euro.
    ''' </summary>
    Public Sub Bind(ByVal l_conto As dati_conto)

        m_trimestre = Nothing
        m_conto = l_conto
        m_read_only = True
        m_show_NON_editable = True
        datagrid_setup()
        m_modified_controls = False

    End Sub

    ''' <summary>
    ''' Binds a dati_trimestre and rebuilds the columns. read_only_flag decides whether the user may
    ''' edit, and conto_consistente feeds the rule for the extra columns. Nothing is shown until
    ''' Use.
    ''' </summary>
    Public Sub Bind(ByVal l_trimestre As dati_trimestre, ByVal read_only_flag As Boolean, ByVal conto_consistente As Boolean)

        m_trimestre = l_trimestre
        m_conto = Nothing
        m_read_only = read_only_flag
        ' VB gives And higher precedence than Or, so this reads read_only And ((IsConsistente And
        ' conto_consistente) Or IsEmpty). For example, a read-only empty quarter shows the extra
        ' columns even when the conto is inconsistent, while an editable quarter never does.
        m_show_NON_editable = m_read_only And (m_trimestre.IsConsistente And conto_consistente Or m_trimestre.IsEmpty)
        datagrid_setup()
        m_modified_controls = False

    End Sub

    ''' <summary>
    ''' Rebuilds every column from scratch for the current mode and records each column's index in
    ''' the m_I fields that the event handlers compare against. It must run after m_read_only and
    ''' m_show_NON_editable are set, since the tooltips, the extra columns and the sort modes depend
    ''' on them.
    ''' </summary>
    Private Sub datagrid_setup()

        Dim column_obj As MyTextBoxColumn
        Dim row As DataGridViewRow
        Dim column As DataGridViewColumn

        ' WinForms does not allow clearing the rows of a data-bound grid, so the data source is
        ' detached before the rows and columns are disposed and cleared; Use attaches a list again
        ' later.
        m_scalare_DataGrid.DataSource = Nothing
        If m_scalare_DataGrid.Rows.Count > 0 Then
            For Each row In m_scalare_DataGrid.Rows
                row.Dispose()
            Next
            m_scalare_DataGrid.Rows.Clear()
        End If
        If m_scalare_DataGrid.Columns.Count > 0 Then
            For Each column In m_scalare_DataGrid.Columns
                column.Dispose()
            Next
            m_scalare_DataGrid.Columns.Clear()
        End If


        With m_scalare_DataGrid                                            ' formattazione che riguarda l'intero datagrid

            ' Read-only mode blocks editing, adding and deleting in the grid itself, on top of the
            ' list flags that Use sets.
            .ReadOnly = m_read_only
            .AllowDrop = True

            .AllowUserToAddRows = Not m_read_only
            .AllowUserToDeleteRows = Not m_read_only
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True           ' True va bene
            .AllowUserToResizeRows = False              ' False va bene
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowHeadersVisible = True
            ' Editing starts on a keystroke, and each time it does, EditingControlShowing hooks
            ' the key handlers onto the editing text box.
            .EditMode = DataGridViewEditMode.EditOnKeystroke
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect

            ' Only the columns built below are shown, each bound through DataPropertyName; no
            ' other riga_scalare property appears.
            .AutoGenerateColumns = False
            .ShowCellErrors = True
            .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO

            .DefaultCellStyle.WrapMode = DataGridViewTriState.True

        End With

        column_obj = New MyTextBoxColumn                                                   ' valuta
        With column_obj
            .DataPropertyName = "valuta"
            .Name = "Data valuta"
            .Width = 80
            .MinimumWidth = 80
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not m_read_only Then
                .ToolTipText = "E' necessario inserire giorno, mese e anno"
            End If
        End With
        m_scalare_DataGrid.Columns.Add(column_obj)
        ' The index is read back from the column count right after each Add, so inserting,
        ' removing or reordering columns here moves the indices with no further change. Valuta is
        ' always 0.
        m_Ivaluta = m_scalare_DataGrid.Columns.Count - 1

        column_obj = New MyTextBoxColumn                                                    ' saldo/i
        With column_obj
            .DataPropertyName = "saldi"
            .Name = "Saldi per valuta"
            .Width = 80
            .MinimumWidth = 80
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not m_read_only Then
                .ToolTipText = "Saldi positivi o negativi"
            End If

        End With
        m_scalare_DataGrid.Columns.Add(column_obj)
        m_Isaldi = m_scalare_DataGrid.Columns.Count - 1

        ' The next three columns exist only when m_show_NON_editable is True; otherwise their
        ' index is set to -100 so that no handler matches them.
        If m_show_NON_editable Then
            column_obj = New MyTextBoxColumn                                                       ' giorni
            With column_obj
                .DataPropertyName = "giorni"
                .Name = "Giorni"
                .Width = 45
                .MinimumWidth = 45
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                If Not m_read_only Then
                    .ToolTipText = "Significativi solo se il conto è aggiornato"
                End If
            End With
            m_scalare_DataGrid.Columns.Add(column_obj)
            m_Igiorni = m_scalare_DataGrid.Columns.Count - 1
        Else
            m_Igiorni = -100
        End If

        If m_show_NON_editable Then
            column_obj = New MyTextBoxColumn                                                    ' debitori
            With column_obj
                .DataPropertyName = "debitori"
                .Name = "Debitori"
                .Width = 90
                .MinimumWidth = 90
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                If Not m_read_only Then
                    .ToolTipText = "Solo valori positivi"
                End If
            End With
            m_scalare_DataGrid.Columns.Add(column_obj)
            m_Idebitori = m_scalare_DataGrid.Columns.Count - 1
        Else
            m_Idebitori = -100
        End If

        If m_show_NON_editable Then
            column_obj = New MyTextBoxColumn                                                    ' creditori
            With column_obj
                .DataPropertyName = "creditori"
                .Name = "Creditori"
                .Width = 90
                .MinimumWidth = 90
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                If Not m_read_only Then
                    .ToolTipText = "Solo valori positivi"
                End If
            End With
            m_scalare_DataGrid.Columns.Add(column_obj)
            m_Icreditori = m_scalare_DataGrid.Columns.Count - 1
        Else
            m_Icreditori = -100
        End If

        column_obj = New MyTextBoxColumn                                                    ' rettifica_banca
        With column_obj
            .DataPropertyName = "rettifica_banca"
            .Name = "Rettifica banca"
            .Width = 80
            .MinimumWidth = 80
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not m_read_only Then
                .ToolTipText = "Valori positivi/negativi. Doppio click per storno totale operazione"
            End If
        End With
        m_scalare_DataGrid.Columns.Add(column_obj)
        m_IrettBanca = m_scalare_DataGrid.Columns.Count - 1
        ' Rettifica banca is always built and indexed but hidden. Its value still exists in the
        ' row, CellDoubleClick and KeyDown still address it, and Save still writes it, because
        ' Save goes through every column.
        column_obj.Visible = False

        column_obj = New MyTextBoxColumn                                                    ' rettifica_ricalcolo
        With column_obj
            .DataPropertyName = "rettifica_ricalcolo"
            .Name = "Rettifica ricalcolo"
            .Width = 80
            .MinimumWidth = 80
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not m_read_only Then
                .ToolTipText = "Valori positivi/negativi. Doppio click per storno totale operazione"
            End If
        End With
        m_scalare_DataGrid.Columns.Add(column_obj)
        m_IrettRicalc = m_scalare_DataGrid.Columns.Count - 1

        column_obj = New MyTextBoxColumn                                               ' note
        With column_obj
            .DataPropertyName = "nota"
            .Name = "Nota"
            .MinimumWidth = 180
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            If Not m_read_only Then
                .ToolTipText = "Nota testuale aggiuntiva"
            End If
        End With
        m_scalare_DataGrid.Columns.Add(column_obj)
        m_Inota = m_scalare_DataGrid.Columns.Count - 1

        column_obj = Nothing
        ' Read-only grids sort on a header click by themselves. Editable grids use Programmatic
        ' mode so that ColumnHeaderMouseClick can ask for confirmation before sorting.
        For Each column In m_scalare_DataGrid.Columns
            If m_read_only Then     ' in sola lettura l'ordinamento per colonna è libero
                column.SortMode = DataGridViewColumnSortMode.Automatic
            Else
                column.SortMode = DataGridViewColumnSortMode.Programmatic
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the cell's tooltip each time the mouse enters the cell. It shows the formatted
    ''' text, the real currency amount for money columns, and the raw bound value. Example in euro:
    ''' a stored 12500000 in saldi shows 12.5 as the real amount and 12500000 as the underlying
    ''' value. The text only appears where datagrid_setup enabled ShowCellToolTips.
    ''' </summary>
    Private Sub m_scalare_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles m_scalare_DataGrid.CellMouseEnter

        Dim temp_value As Double
        Dim temp_string As String

        If IsNothing(e) Then Exit Sub
        ' Header cells (index -1) have no Cells entry to read, so they are skipped along with rows
        ' outside the grid.
        If e.ColumnIndex < 0 Or e.RowIndex < 0 Or e.RowIndex > m_scalare_DataGrid.Rows.Count - 1 Then Exit Sub

        temp_string = "Valore formattato e mostrato: "
        If m_scalare_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue.ToString = "" Then
            temp_string &= "stringa vuota"
        Else
            temp_string &= m_scalare_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue.ToString
        End If
        ' Only money columns get the real-amount line; in a grid without the extra columns,
        ' debitori and creditori are -100 and cannot match.
        If e.ColumnIndex = m_Isaldi Or e.ColumnIndex = m_IrettBanca Or e.ColumnIndex = m_IrettRicalc Or _
          e.ColumnIndex = m_Idebitori Or e.ColumnIndex = m_Icreditori Then
            temp_string &= vbCr & "Valuta reale considerata: "
            If IsNothing(m_scalare_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then
                temp_string &= "nothing"
            ElseIf m_tipo_valuta = tipo_valuta.lira Then
                ' Lira is stored unscaled, so the stored Long is the amount itself.
                temp_string &= CLng(m_scalare_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value).ToString
            Else    ' attuali tipo_valuta.euro = 1
                ' Euro is stored multiplied by 1,000,000, so dividing recovers the amount.
                temp_value = CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) / 1000000.0
                temp_string &= temp_value.ToString
            End If
        End If
        temp_string &= vbCr & "Valore sottostante elaborato: "
        If IsNothing(m_scalare_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then
            temp_string &= "nothing"
        ElseIf m_scalare_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString = "" Then
            temp_string &= "stringa vuota"
        Else
            temp_string &= m_scalare_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
        End If

        m_scalare_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = temp_string

    End Sub

    ''' <summary>
    ''' Conversion and formatting errors raised by the grid are swallowed instead of thrown; bad
    ''' input reaches the user through CellValidating.
    ''' </summary>
    Private Sub m_scalare_DataGrid_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles m_scalare_DataGrid.DataError
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' In an editable grid, double-clicking a row header inserts an empty riga_scalare before that
    ''' row. Double-clicking a rettifica cell fills it with the value that offsets the saldo change.
    ''' Read-only grids ignore header double-clicks, and other cells do nothing.
    ''' </summary>
    Private Sub m_scalare_DataGrid_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles m_scalare_DataGrid.CellDoubleClick

        Dim i As Integer
        Dim A As MyBindingList(Of riga_scalare)

        If IsNothing(e) Then Exit Sub
        If e.ColumnIndex = -1 And m_read_only Then Exit Sub         ' niente inserimento con il doppio click sull'intestazione di riga!

        ' Only existing data rows qualify: the last grid row is the new-row placeholder, so
        ' RowIndex must be below Rows.Count - 1.
        If e.ColumnIndex = -1 And e.RowIndex >= 0 And e.RowIndex < m_scalare_DataGrid.Rows.Count - 1 Then
            ' effettua inserimento di una riga vuota prima della riga selezionata

            A = DirectCast(m_scalare_DataGrid.DataSource, MyBindingList(Of riga_scalare))
            ' The last item is appended a second time to grow the list by one. The loop then
            ' shifts items down one place, and the clicked slot receives a new riga_scalare.
            ' Example: items a, b, c with row 1 double-clicked become a, b, c, c, then a, b, b, c,
            ' and finally a, new, b, c.
            If A.Count > 0 Then A.Add(A(A.Count - 1))           ' aggiunta non vuota perchè nel caso di un conto vuoto non collegherebbe la lista vuota al datagrid senza aver fatto un reset manuale!
            ' Copying from the end backwards moves each item down before its old slot is
            ' overwritten.
            For i = m_scalare_DataGrid.Rows.Count - 2 To e.RowIndex + 1 Step (-1)
                A(i) = A(i - 1)
            Next
            ' The new item replaces the duplicate left at the clicked position and is selected.
            A(e.RowIndex) = New riga_scalare
            m_scalare_DataGrid.Rows(e.RowIndex).Selected = True

            Exit Sub

        End If

        ' From here on only real cells are handled; header cells and rows outside the grid end
        ' here.
        If e.ColumnIndex < 0 Or e.RowIndex < 0 Or e.RowIndex > m_scalare_DataGrid.Rows.Count - 1 Then Exit Sub

        If (e.ColumnIndex = m_IrettBanca Or e.ColumnIndex = m_IrettRicalc) And Not m_read_only Then     ' può essere fatto solo dal conto scalare durante l'inserimento o la modifica

            ' caso 1: row <> 0
            ' c'è saldo e rettifica banca ma non rettifica ricalcolo
            ' se col rettifica banca è doppiocliccata allora col ric deve essere = saldo(row-1) - saldo(row)
            ' se col rettifica ric è doppiocliccata allora col banca deve essere = saldo(row-1) - saldo(row)

            ' caso 2: row = 0
            ' c'è saldo e rettifica banca ma non rettifica ricalcolo
            ' se col rettifica banca è doppiocliccata allora col ric deve essere = - saldo
            ' se col rettifica ric è doppiocliccata allora col banca deve essere = - saldo

            If e.RowIndex > 0 Then
                ' Works on the stored Long values, so it is the same for lira and euro. Example: a
                ' previous saldo of 1,000 and a current saldo of 700 put 300 into whichever
                ' rettifica column was double-clicked.
                m_scalare_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = _
                                          CLng(m_scalare_DataGrid.Rows(e.RowIndex - 1).Cells(m_Isaldi).Value) _
                                          - CLng(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_Isaldi).Value)
            ElseIf e.RowIndex = 0 Then
                ' The first row has no previous saldo, so the saldo is negated instead: a saldo of
                ' 700 gives -700.
                m_scalare_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = _
                                          -CLng(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_Isaldi).Value)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Turns stored values into display text. Money columns convert stored Longs into real currency
    ''' text. Debitori and creditori are passed through Arrotonda and shown without decimals. Dates
    ''' before year 1900 and most zero amounts show as empty, and notes pass through unchanged. A
    ''' FormatException leaves FormattingApplied False, so the grid formats the raw value itself.
    ''' </summary>
    Private Sub m_scalare_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles m_scalare_DataGrid.CellFormatting

        Dim double_value As Double
        Dim long_value As Long
        Dim tempstring As String
        Dim ex As FormatException

        If IsNothing(e) Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub                                     ' skip header!

        e.FormattingApplied = False

        ' Null and empty values keep the grid's default formatting; CStr here also accepts dates
        ' and numbers.
        If Not e.Value Is Nothing AndAlso Not String.IsNullOrEmpty(CStr(e.Value)) Then

            Try

                Select Case e.ColumnIndex      ' ATTENZIONE: formatting in valuta reale.

                    Case m_Isaldi, _
                         m_IrettBanca, _
                         m_IrettRicalc
                        ' A zero amount is shown blank, except in saldi. There it shows as a
                        ' number in read-only grids and on every data row of an editable grid, so
                        ' only the editable new-row placeholder keeps a blank zero saldo. A zero
                        ' rettifica is always blank.
                        If m_tipo_valuta = tipo_valuta.lira Then
                            long_value = CLng(e.Value)
                            ' attento alla differenza tra una stringa vuota e il valore nullo
                            If Not (long_value = 0) Or _
                               (e.ColumnIndex = m_Isaldi And m_read_only) Or _
                               (e.ColumnIndex = m_Isaldi And e.RowIndex < m_scalare_DataGrid.Rows.Count - 1 And Not m_read_only) Then
                                tempstring = FormatNumber(long_value, 0, TriState.True, TriState.False, TriState.True)
                            Else
                                tempstring = ""
                            End If
                        Else    ' attuali tipo_valuta.euro <> tipo_valuta.lira
                            ' Scala_arrotonda_EURO receives the stored Long, and its result is
                            ' shown with two decimals and digit grouping.
                            double_value = Scala_arrotonda_EURO(CLng(e.Value))
                            ' attento alla differenza tra una stringa vuota e il valore nullo
                            If Not (double_value = 0.0) Or _
                               (e.ColumnIndex = m_Isaldi And m_read_only) Or _
                               (e.ColumnIndex = m_Isaldi And e.RowIndex < m_scalare_DataGrid.Rows.Count - 1 And Not m_read_only) Then
                                tempstring = FormatNumber(double_value, 2, TriState.True, TriState.False, TriState.True)
                            Else
                                tempstring = ""
                            End If
                        End If
                        e.Value = tempstring
                        e.FormattingApplied = True

                    Case m_Idebitori, m_Icreditori
                        If m_tipo_valuta = tipo_valuta.lira Then
                            ' In lira, the stored value is divided by 1000 before Arrotonda,
                            ' matching the '/ 1000' column name set in Use. Example: a stored
                            ' 2500000 becomes 2500 and is shown digit-grouped. Whether the cell is
                            ' blank depends on the stored value, not the divided one, so any
                            ' non-zero stored value is shown.
                            long_value = Arrotonda(CDbl(e.Value) / 1000)
                            If CDbl(e.Value) <> 0.0 Then
                                tempstring = FormatNumber(long_value, 0, TriState.True, TriState.False, TriState.True)
                            Else
                                tempstring = ""
                            End If
                        Else    ' attuali tipo_valuta.euro <> tipo_valuta.lira
                            long_value = Arrotonda(CDbl(e.Value) / 1000000.0)        ' per separare le migliaia facendo delle approssimazioni viene troncata la parte decimale < 1 di ogni migliaio
                            ' In euro the divisor is 1,000,000: a stored 2500000000 shows as 2500
                            ' digit-grouped, and a stored 0 shows as empty.
                            If CDbl(e.Value) <> 0.0 Then
                                tempstring = FormatNumber(long_value, 0, TriState.True, TriState.False, TriState.True)
                            Else
                                tempstring = ""
                            End If
                        End If
                        e.Value = tempstring
                        e.FormattingApplied = True

                    Case m_Ivaluta
                        ' A year before 1900 is shown blank, which covers the default Date value
                        ' (year 1); other dates use the DTFI short date pattern.
                        If CDate(e.Value).Year >= 1900 Then
                            tempstring = CDate(e.Value).ToString(DTFI.ShortDatePattern)
                        Else
                            tempstring = ""
                        End If
                        e.Value = tempstring
                        e.FormattingApplied = True ' necessita di un tostring per evitare errori con datetimepickercol1

                    ' Giorni are shown as whole numbers without digit grouping.
                    Case m_Igiorni
                        long_value = CLng(e.Value)
                        tempstring = FormatNumber(long_value, 0, TriState.True, TriState.False, TriState.False)
                        e.Value = tempstring
                        e.FormattingApplied = True

                    ' Notes are left as stored; marking formatting as applied stops the grid from
                    ' converting them further.
                    Case m_Inota
                        e.FormattingApplied = True

                End Select

            Catch ex

                ' The catch takes FormatException only; FormattingApplied False hands the original
                ' value to the grid's own formatting.
                e.FormattingApplied = False

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Clears the error mark that CellValidating put on the cell once editing ends.
    ''' </summary>
    Private Sub m_scalare_DataGrid_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles m_scalare_DataGrid.CellEndEdit

        If IsNothing(e) Or m_read_only Then Exit Sub            ' non entra mai qui quando in readonly

        m_scalare_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = Nothing

    End Sub

    ''' <summary>
    ''' Converts m_validated_value, not the typed text, into the form kept in the row. Euro amounts
    ''' are multiplied by 1,000,000, so 12.5 is stored as 12500000. Lira amounts are stored as
    ''' given, and an empty amount arrives as 0 and stays 0.
    ''' </summary>
    Private Sub m_scalare_DataGrid_CellParsing(ByVal sender As Object, ByVal e As DataGridViewCellParsingEventArgs) Handles m_scalare_DataGrid.CellParsing

        Dim ex As FormatException

        If IsNothing(e) Or m_read_only Then Exit Sub            ' non entra mai qui quando in readonly

        Try

            Select Case e.ColumnIndex      ' ATTENZIONE: parsing in valuta reale.

                Case m_Isaldi, _
                     m_IrettBanca, _
                     m_IrettRicalc
                    If m_tipo_valuta = tipo_valuta.euro Then     ' attuali tipo_valuta.euro <> tipo_valuta.lira
                        e.Value = CLng(1000000.0 * CDbl(m_validated_value))
                    Else
                        e.Value = CLng(m_validated_value)
                    End If
                Case m_Ivaluta
                    ' For an empty date, CellValidating passed on the cell's current value, so the
                    ' stored date stays unchanged.
                    e.Value = CDate(m_validated_value)
                Case m_Inota
                    e.Value = Trim(CStr(m_validated_value))        ' così si mantiene invariato il valore di nota così come inserito

            End Select

            ' Columns with no case here, such as giorni, keep e.Value but are still marked as
            ' parsed. Those columns only exist in read-only grids, where this handler exits early.
            e.ParsingApplied = True

        Catch ex

            ' A FormatException leaves ParsingApplied False, so the grid tries its own conversion
            ' of the typed text.
            e.ParsingApplied = False

        End Try

    End Sub

    ''' <summary>
    ''' Checks what the user typed before the grid accepts it, and stores the converted value in
    ''' m_validated_value for CellParsing. Each Exit Sub inside the Try still runs the Finally
    ''' block, which reports any error found. It shows a message box, marks the cell with error text
    ''' and sets e.Cancel, which keeps the user in the cell.
    ''' </summary>
    Private Sub m_scalare_DataGrid_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles m_scalare_DataGrid.CellValidating

        Dim int_value As Int64
        Dim double_value As Double
        Dim string_value As String
        Dim date_value As Date
        Dim error_found As Boolean
        Dim error_message_found As String = ""

        error_found = False
        If IsNothing(e) Or m_read_only Then Exit Sub          ' non entra mai qui quando in readonly
        e.Cancel = False
        If Not e.FormattedValue Is Nothing Then               ' necessario per gestire la validazione degli elementi vuoti

            ' Leading and trailing spaces are dropped before any check, so a cell holding only
            ' spaces counts as empty.
            string_value = Trim(CStr(e.FormattedValue))
            Try

                Select Case e.ColumnIndex                           ' ricordarsi: la conversione avviene in formatted value!

                    Case m_Isaldi, m_IrettBanca, m_IrettRicalc

                        ' An empty amount is accepted as zero.
                        If String.IsNullOrEmpty(string_value) Then
                            m_validated_value = 0
                            Exit Sub
                        ElseIf m_tipo_valuta = tipo_valuta.lira Then
                            ' Lira accepts a sign, surrounding spaces and thousands separators in
                            ' the STILE_CULTURA format, but no decimal point. Its magnitude must
                            ' not exceed riga_scalare.MAX_VALUE_LIRA.
                            If Not Long.TryParse(string_value, NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowThousands, STILE_CULTURA, int_value) OrElse Math.Abs(int_value) > riga_scalare.MAX_VALUE_LIRA Then
                                error_message_found = "Valore in Lire non corretto"
                                error_found = True
                            End If
                            ' The value is stored even when an error is found; the Cancel set in
                            ' Finally then stops the grid from committing it.
                            m_validated_value = int_value
                            Exit Sub
                        Else  ' attuali tipo_valuta.euro <> tipo_valuta.lira
                            ' Euro also allows a decimal point. The limit
                            ' riga_scalare.MAX_VALUE_EURO is checked on the typed amount, before
                            ' CellParsing multiplies it by 1,000,000.
                            If Not Double.TryParse(string_value, NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint Or NumberStyles.AllowThousands, STILE_CULTURA, double_value) OrElse Math.Abs(double_value) > riga_scalare.MAX_VALUE_EURO Then
                                error_message_found = "Valore in Euro non corretto"
                                error_found = True
                            End If
                            m_validated_value = double_value
                            Exit Sub
                        End If

                    Case m_Ivaluta

                        ' An empty date keeps the cell's current date rather than clearing it.
                        If String.IsNullOrEmpty(string_value) Then
                            m_validated_value = m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_Ivaluta).Value
                            Exit Sub
                        Else

                            ' A date is accepted only when CalcolaData reads it, it falls no later
                            ' than the solar end of the bound quarter, and no other data row
                            ' already holds it.
                            If Not CalcolaData(string_value, date_value, -1) Then
                                error_message_found = "Data non valida"
                                error_found = True
                            End If

                            ' se il primo controllo è andato a buon fine procedi con il secondo controllo
                            If Not error_found And date_value > dati_trimestre.data_fine_solare(m_trimestre.anno, m_trimestre.quarto) Then
                                error_message_found = "Data valuta successiva alla fine del trimestre attuale."
                                error_found = True
                            End If

                            ' The scan skips the row being edited and the new-row placeholder, and
                            ' it stops at the first clash.
                            For i As Integer = 0 To m_scalare_DataGrid.Rows.Count - 2 ' controlla la non ripetizione della data valuta, esclusa la riga di input
                                If i <> e.RowIndex Then
                                    If date_value = CDate(m_scalare_DataGrid.Rows(i).Cells(m_Ivaluta).Value) Then
                                        error_message_found = "Data valuta già presente nel conto scalare."
                                        error_found = True
                                        Exit For
                                    End If
                                End If
                            Next

                        End If
                        m_validated_value = date_value
                        Exit Sub

                    Case m_Inota

                        ' Notes are only trimmed; any text is accepted.
                        m_validated_value = string_value
                        Exit Sub

                End Select

            Catch ex As Exception

                error_found = True
                error_message_found = "Errore di runtime nella conversione numerica del valore inserito."

            Finally

                ' Reached on every path, including each Exit Sub above.
                If error_found Then
                    MsgBox(error_message_found, MsgBoxStyle.Critical, MSG0x0000)
                    m_scalare_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Valore non corretto"
                    e.Cancel = True
                End If

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Example under Mono: a list of 5 items whose grid is cleared down to the placeholder has 1
    ''' row, and 1 - 1 = 0 is below 5, so nothing is marked. Deleting one of the 5 rows leaves 5
    ''' grid rows and 4 items; 4 is not below 4, so the change is marked.
    ''' </summary>
    Private Sub m_scalare_DataGrid_RowsRemoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles m_scalare_DataGrid.RowsRemoved

        ' A removal that leaves the grid with no rows does not mark a change. Nor, under Mono, a
        ' clearing of the rows (setup, the list shown again or sorted), which leaves Mono's
        ' placeholder row while the list, if any, keeps its items.
        If (m_scalare_DataGrid.Rows.Count > 0) _
            AndAlso Not (SU_MONO _
                         AndAlso (IsNothing(m_scalare_DataGrid.DataSource) OrElse m_scalare_DataGrid.Rows.Count - 1 < DirectCast(m_scalare_DataGrid.DataSource, MyBindingList(Of riga_scalare)).Count)) Then
            m_modified_controls = True
        End If

    End Sub

    ''' <summary>
    ''' Runs after a committed change to a data row of an editable grid. It marks the data as
    ''' changed and, depending on the column, raises warnings through GestisciNotifiche about
    ''' rettifiche and value dates that no longer fit the saldi or the row order. A warning never
    ''' undoes the change.
    ''' </summary>
    Private Sub m_scalare_DataGrid_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles m_scalare_DataGrid.CellValueChanged

        ' con questa funzione si possono fare controlli massimi e minimi tra i valori col saldo e similari
        ' ricordarsi che il notification di myRiga e' legato alla gestione della classe datagridrowheader, 
        ' ogni colonna che triggeri modified_cell deve essere controllata dalla roba dei warnings

        Dim my_date As Date
        Dim scalare_modificato As Boolean

        If IsNothing(e) Or m_read_only Then Exit Sub                                ' Logicamente una doppia precauzione ma non si sa mai
        ' The last row is the new-row placeholder; changes there, such as the defaults set by
        ' DefaultValuesNeeded, are not edits.
        If e.RowIndex >= m_scalare_DataGrid.Rows.Count - 1 Then Exit Sub            ' esclude la riga di input

        m_modified_controls = True
        m_modified_cell = True

        Select Case e.ColumnIndex
            Case m_Isaldi
                ' A saldo change is flagged only when a rettifica is already non-zero, and the
                ' message names which rettifica to recheck.
                If CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_IrettBanca).Value) <> 0.0 And CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_IrettRicalc).Value) = 0.0 Then
                    GestisciNotifiche(m_scalare_DataGrid, e.RowIndex, "Il valore del saldo è cambiato, verificare il valore di Rettifica Banca.", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                ElseIf CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_IrettBanca).Value) = 0.0 And CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_IrettRicalc).Value) <> 0.0 Then
                    GestisciNotifiche(m_scalare_DataGrid, e.RowIndex, "Il valore del saldo è cambiato, verificare il valore di Rettifica Ricalcolo.", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                ElseIf CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_IrettBanca).Value) <> 0.0 And CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_IrettRicalc).Value) <> 0.0 Then
                    GestisciNotifiche(m_scalare_DataGrid, e.RowIndex, "Il valore del saldo è cambiato, verificare i valori di Rettifica Banca e Rettifica Ricalcolo.", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                End If
            Case m_IrettBanca
                If e.RowIndex > 0 Then
                    ' A rettifica whose magnitude exceeds the saldo step from the previous row is
                    ' flagged. Example: saldi of 1,000 then 700 allow up to 300, so a rettifica of
                    ' -400 draws a warning.
                    If Math.Abs(CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_IrettBanca).Value)) > Math.Abs(CDbl(m_scalare_DataGrid.Rows(e.RowIndex - 1).Cells(m_Isaldi).Value) - CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_Isaldi).Value)) Then
                        GestisciNotifiche(m_scalare_DataGrid, e.RowIndex, "Il valore assoluto di Rettifica Banca è maggiore del valore assoluto della differenza tra il saldo attuale e il precedente. Verificare con attenzione.", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                    End If
                ElseIf e.RowIndex = 0 Then
                    ' On the first row the limit is the saldo itself.
                    If Math.Abs(CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_IrettBanca).Value)) > Math.Abs(CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_Isaldi).Value)) Then
                        GestisciNotifiche(m_scalare_DataGrid, e.RowIndex, "Il valore assoluto di Rettifica Banca è maggiore del valore assoluto del saldo attuale. Verificare con attenzione.", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                    End If
                End If
            Case m_IrettRicalc
                If e.RowIndex > 0 Then
                    If Math.Abs(CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_IrettRicalc).Value)) > Math.Abs(CDbl(m_scalare_DataGrid.Rows(e.RowIndex - 1).Cells(m_Isaldi).Value) - CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_Isaldi).Value)) Then
                        GestisciNotifiche(m_scalare_DataGrid, e.RowIndex, "Il valore assoluto di Rettifica Ricalcolo è maggiore del valore assoluto della differenza tra il saldo attuale e il precedente. Verificare con attenzione.", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                    End If
                ElseIf e.RowIndex = 0 Then
                    If Math.Abs(CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_IrettRicalc).Value)) > Math.Abs(CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_Isaldi).Value)) Then
                        GestisciNotifiche(m_scalare_DataGrid, e.RowIndex, "Il valore assoluto di Rettifica Ricalcolo è maggiore del valore assoluto del saldo attuale. Verificare con attenzione.", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                    End If
                End If
            Case m_Ivaluta

                scalare_modificato = False
                ' Flags a date that is not strictly after the previous row's date, or not strictly
                ' before the next data row's date; the next-row test stops short of the
                ' placeholder.
                If e.RowIndex > 0 AndAlso CDate(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_Ivaluta).Value) <= CDate(m_scalare_DataGrid.Rows(e.RowIndex - 1).Cells(m_Ivaluta).Value) Then
                    scalare_modificato = True
                End If
                If e.RowIndex < (m_scalare_DataGrid.Rows.Count - 2) AndAlso CDate(m_scalare_DataGrid.Rows(e.RowIndex + 1).Cells(m_Ivaluta).Value) <= CDate(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_Ivaluta).Value) Then
                    scalare_modificato = True
                End If
                If scalare_modificato Then
                    GestisciNotifiche(m_scalare_DataGrid, e.RowIndex, "La data valuta inserita è uguale o antecedente a quella della riga precedente ovvero uguale o successiva a quella delle riga seguente. I dati di questo conto scalare saranno comunque sottoposti a ordinamento per data valuta ma è opportuno verificare con attenzione.", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                End If
                If m_trimestre.quarto = 1 Then                                      ' se appare, appare una sola volta perché la prima volta che c'é il valore precedente non cambia più
                    ' For the first quarter, the previous quarter is the fourth quarter of the
                    ' previous year; otherwise it is quarto - 1 of the same year. Example: quarto
                    ' 3 compares against the accounting start of quarter 2.
                    my_date = dati_trimestre.data_inizio_contabile(m_trimestre.anno - 1, 4)
                Else
                    my_date = dati_trimestre.data_inizio_contabile(m_trimestre.anno, m_trimestre.quarto - 1)
                End If
                If CDate(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_Ivaluta).Value) < my_date Then
                    GestisciNotifiche(m_scalare_DataGrid, e.RowIndex, "La data valuta inserita è antecedente all'inizio del trimestre precedente. Verificare con attenzione.", MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                End If

            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Fills the new-row placeholder of an editable grid with a value date, zero amounts and an
    ''' empty note. The first row starts at the accounting start of the bound quarter. Later rows
    ''' take the day after the row above, unless that date is already at or past the quarter's solar
    ''' end, in which case the same date is reused.
    ''' </summary>
    Private Sub m_scalare_DataGrid_DefaultValuesNeeded(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs) Handles m_scalare_DataGrid.DefaultValuesNeeded

        Dim old_value As Boolean = m_modified_controls
        Dim data_valuta_temp As Date = Nothing

        If e.Row.Index < m_scalare_DataGrid.Rows.Count - 1 Or m_read_only Then Exit Sub       ' interviene solo sull'ultima riga, quella di input
        With m_scalare_DataGrid.Rows(e.Row.Index)
            If e.Row.Index = 0 Then
                data_valuta_temp = dati_trimestre.data_inizio_contabile(m_trimestre.anno, m_trimestre.quarto)
            Else
                data_valuta_temp = CDate(m_scalare_DataGrid.Rows(e.Row.Index - 1).Cells(m_Ivaluta).Value)
                If data_valuta_temp < dati_trimestre.data_fine_solare(m_trimestre.anno, m_trimestre.quarto) Then
                    data_valuta_temp = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, data_valuta_temp)
                End If
            End If
            .Cells(m_Ivaluta).Value = data_valuta_temp
            ' Amounts are set as Long (0L) to match the stored form that CellParsing produces.
            .Cells(m_Isaldi).Value = 0L
            .Cells(m_IrettBanca).Value = 0L
            .Cells(m_IrettRicalc).Value = 0L
            .Cells(m_Inota).Value = ""
        End With
        ' Setting the cells must not count as a user change, so the flag is put back as it was.
        m_modified_controls = old_value

    End Sub

    ''' <summary>
    ''' After a row with changed cells is validated, warns about a zero saldo on that data row.
    ''' old_index remembers the row checked last, so a second validation of the same row does not
    ''' repeat the warning. old_index is reset whenever a row is validated with no change. Static
    ''' locals keep both values between calls on this instance.
    ''' </summary>
    Private Sub m_scalare_DataGrid_RowValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles m_scalare_DataGrid.RowValidated

        ' m_modified_cell è true ogni volta che una cella è cambiata nel datagridview, a condizione che m_rowvalidated accada.
        Static flag_notifica_inserimento As Boolean = False
        Static old_index As Integer = -100

        If m_read_only Or Not m_modified_cell Then
            old_index = -100                                                               ' reset flag in uscita da inserimento. Meglio qui che in cellbeginedit perché non alza un evento rowvalidated ad ogni click!
            Exit Sub
        End If
        m_modified_cell = False
        ' Skips the placeholder row and the row checked last time.
        If e.RowIndex < m_scalare_DataGrid.Rows.Count - 1 And e.RowIndex <> old_index Then
            If CDbl(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_Isaldi).Value) = 0.0 Then
                GestisciNotifiche(m_scalare_DataGrid, e.RowIndex, "L'ultimo movimento inserito presenta un valore nullo del saldo. Verificare con attenzione.", MsgBoxStyle.Exclamation, MSG0x0000, "Vuoi continuare a ricevere questo messaggio anche per gli eventuali casi successivi?", flag_notifica_inserimento)
            End If
        End If
        old_index = e.RowIndex

    End Sub
    ''' <summary>
    ''' Runs in editable grids when the user leaves a data row whose value date shows as empty. It
    ''' removes that row, and any empty-dated rows below it, from the bound list, then tells the
    ''' user.
    ''' </summary>
    Private Sub m_scalare_DataGrid_RowLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles m_scalare_DataGrid.RowLeave

        Dim new_binding As MyBindingList(Of riga_scalare)
        Dim i As Integer

        If m_read_only Then Exit Sub        ' non entrerebbe ugualmente ma è bene prevenire la cancellazione in read_only

        ' a prescindere dal valore può accadere che qualcuno riempia qualsiasi riga
        ' col saldo al valore nullo e la data valuta vuota! Ho risolto così!!!!
        If e.RowIndex >= 0 And e.RowIndex <= m_scalare_DataGrid.Rows.Count - 2 Then
            ' Mono raises this also when the bound list is cleared, before it takes away the rows:
            ' a row the list no longer holds is no row left without a date by the user.
            If SU_MONO AndAlso e.RowIndex >= DirectCast(m_scalare_DataGrid.DataSource, MyBindingList(Of riga_scalare)).Count Then Exit Sub
            If CType(m_scalare_DataGrid.Rows(e.RowIndex).Cells(m_Ivaluta).FormattedValue, String) = "" Then
                new_binding = DirectCast(m_scalare_DataGrid.DataSource, MyBindingList(Of riga_scalare))
                ' Working from the last data row back to the row being left keeps the indices
                ' valid while items are removed. Rows beyond the list's count are skipped.
                For i = m_scalare_DataGrid.Rows.Count - 2 To e.RowIndex Step (-1)
                    If CType(m_scalare_DataGrid.Rows(i).Cells(m_Ivaluta).FormattedValue, String) = "" AndAlso i <= (new_binding.Count - 1) Then    ' serve l'AndAlso perché se capita che non l'abbia ancora disegnata me la trovo con data_valuta = null
                        new_binding.RemoveAt(i)
                        ' Each removal selects the row above, when there is one.
                        If (i > 0) Then m_scalare_DataGrid.Rows(i - 1).Selected = True
                    End If
                Next i
                MsgBox("Uno o più righe non avevano data valuta e quindi sono state eliminate.", MsgBoxStyle.Exclamation, MSG0x0000)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sorts an editable grid by the clicked column after the user confirms, toggling the
    ''' direction: an ascending grid becomes descending, and anything else becomes ascending.
    ''' Read-only columns use Automatic sort mode and are left to the grid.
    ''' </summary>
    Private Sub m_scalare_DataGrid_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles m_scalare_DataGrid.ColumnHeaderMouseClick

        Dim new_listsortdirection As ComponentModel.ListSortDirection

        If Not IsNothing(e) Then
            If e.ColumnIndex < 0 Then Exit Sub
            If Not m_read_only Then
                ' Only columns that datagrid_setup set to Programmatic are handled.
                If m_scalare_DataGrid.Columns(e.ColumnIndex).SortMode <> DataGridViewColumnSortMode.Programmatic Then Exit Sub
                If MsgBox("E' stato richiesto un ordinamento del conto scalare secondo una specifica colonna. I dati saranno successivamente sottoposti a ordinamento per data valuta, vuoi comunque procedere?", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel, MSG0x0000) = MsgBoxResult.Cancel Then Exit Sub
                If m_scalare_DataGrid.SortOrder = SortOrder.Ascending Then
                    new_listsortdirection = ComponentModel.ListSortDirection.Descending
                Else
                    new_listsortdirection = ComponentModel.ListSortDirection.Ascending
                End If
                ' The glyph is set by hand because Programmatic columns do not show one
                ' automatically.
                m_scalare_DataGrid.Sort(m_scalare_DataGrid.Columns(e.ColumnIndex), new_listsortdirection)
                If new_listsortdirection = ComponentModel.ListSortDirection.Ascending Then
                    m_scalare_DataGrid.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = SortOrder.Ascending
                Else
                    m_scalare_DataGrid.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = SortOrder.Descending
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Paints row warnings. A data row whose list item has a message, while
    ''' ABILITA_NOTIFICHE_INSERIMENTO is False, gets a centred warning icon in its header with the
    ''' message as tooltip, and its other cells take COLORE_WARNING_RIGHE. Otherwise the header
    ''' tooltip is emptied and the cells return to the default back colour.
    ''' </summary>
    Private Sub m_scalare_DataGrid_DataGrid_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles m_scalare_DataGrid.CellPainting

        ' Static locals are filled on the first paint: the icon resource is loaded once, and the
        ' rows' default back colour is taken as it was at that moment.
        Static m_warning_icon As Icon = My.Resources.warning
        Static m_rows_default_backcolor As Color = m_scalare_DataGrid.RowsDefaultCellStyle.BackColor
        ' Si fa il CellPainting per ogni cella della colonna di riga dopo aver verificato che l'elemento dentro sia warning or not
        ' impostare cellstyle.backcolor ogni volta che la riga è colorata

        If e.RowIndex >= 0 Then

            Dim my_BindingList As MyBindingList(Of riga_scalare)

            ' The editable new-row placeholder has no list item and is skipped. Read-only grids
            ' have no placeholder, so every row is looked up.
            If (e.RowIndex < m_scalare_DataGrid.Rows.Count - 1 And Not m_read_only) OrElse (e.RowIndex <= m_scalare_DataGrid.Rows.Count - 1 And m_read_only) Then

                my_BindingList = DirectCast(m_scalare_DataGrid.DataSource, MyBindingList(Of riga_scalare))

                If my_BindingList(e.RowIndex).HasMessaggio And Not ABILITA_NOTIFICHE_INSERIMENTO Then

                    If e.ColumnIndex = -1 Then
                        m_scalare_DataGrid.Rows(e.RowIndex).HeaderCell.ToolTipText = my_BindingList(e.RowIndex).messaggio
                        e.Paint(e.CellBounds, DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border Or _
                            DataGridViewPaintParts.ContentBackground Or DataGridViewPaintParts.ErrorIcon Or _
                            DataGridViewPaintParts.Focus Or DataGridViewPaintParts.SelectionBackground)
                        ' Centres the icon in the header cell: offset = (cell size - icon size) /
                        ' 2, rounded by CInt. Example: a header 41 pixels wide and a 16-pixel icon
                        ' give CInt(12.5) = 12, since CInt rounds halves to even.
                        Dim newrectangle As New Rectangle(e.CellBounds.X + CInt((e.CellBounds.Width - m_warning_icon.Width) / 2), _
                            e.CellBounds.Y + CInt((e.CellBounds.Height - m_warning_icon.Height) / 2), _
                            m_warning_icon.Width, m_warning_icon.Height)
                        ' Draw the icon
                        e.Graphics.DrawIcon(m_warning_icon, newrectangle)
                        ' Handled stops the grid from painting the header again over the icon.
                        e.Handled = True
                    Else
                        ' Only the cell style changes; the grid then paints the cell itself in the
                        ' new colour.
                        m_scalare_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = COLORE_WARNING_RIGHE
                    End If

                Else

                    If e.ColumnIndex = -1 Then
                        m_scalare_DataGrid.Rows(e.RowIndex).HeaderCell.ToolTipText = ""
                        Dim myfont As New Font("Microsoft Sans Serif", 10)
                        Dim mybrush As New SolidBrush(Color.Black)
                        e.Graphics.DrawString("", myfont, mybrush, e.CellBounds)
                        mybrush.Dispose()
                        myfont.Dispose()
                    Else
                        ' Resets the cell to the colour captured on the first paint, so a row
                        ' whose message was cleared loses its highlight.
                        m_scalare_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = m_rows_default_backcolor
                    End If

                    ' per lo scalare, se è False non posso reinserirlo di dovere nemmeno se è vero, per come l'ho costruito io
                    If ABILITA_NOTIFICHE_INSERIMENTO Then my_BindingList(e.RowIndex).messaggio = ""

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' In an editable grid, a click on a data row's header clears that row's message. The grid is
    ''' repainted so the icon and colour go, and the data is marked as changed. Read-only grids and
    ''' the placeholder row are left alone.
    ''' </summary>
    Private Sub m_scalare_DataGrid_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles m_scalare_DataGrid.CellClick

        Dim my_BindingList As MyBindingList(Of riga_scalare)

        If e.ColumnIndex = -1 And m_read_only Then Exit Sub         ' cambiamenti sul messaggio di riga non ammessi in sola lettura

        If e.ColumnIndex = -1 AndAlso e.RowIndex >= 0 AndAlso e.RowIndex < m_scalare_DataGrid.Rows.Count - 1 Then

            my_BindingList = DirectCast(m_scalare_DataGrid.DataSource, MyBindingList(Of riga_scalare))
            If my_BindingList(e.RowIndex).HasMessaggio Then
                my_BindingList(e.RowIndex).messaggio = ""
                m_scalare_DataGrid.Refresh()
                m_modified_controls = True                                          ' comunque così individuo una modifica al conto
            End If

        End If

    End Sub

    ''' <summary>
    ''' Hooks the key handlers onto the text box the grid uses for editing. The same methods also
    ''' handle the grid's own events through their Handles clauses, so each may run for either
    ''' sender.
    ''' </summary>
    Private Sub m_scalare_DataGrid_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles m_scalare_DataGrid.EditingControlShowing

        If m_read_only Then Exit Sub

        Try
            ' Only text-box editors are wired; other editing controls are ignored.
            If Not TypeOf e.Control Is DataGridViewTextBoxEditingControl Then Exit Sub
            ' The grid reuses its editing control between cells, so each handler is removed before
            ' being added again; otherwise every new edit would attach one more copy.
            With CType(e.Control, DataGridViewTextBoxEditingControl)        ' DataGridView.EditingControl returns a TextBox, ComboBox, or other editing control hosted by the DataGridView cell.
                ' Attenzione: KeyDown avviene dopo PreviewKeyDown! Non sparano in contemporanea!
                RemoveHandler .PreviewKeyDown, AddressOf m_scalare_DataGrid_PreviewKeyDown
                AddHandler .PreviewKeyDown, AddressOf m_scalare_DataGrid_PreviewKeyDown
                RemoveHandler .KeyPress, AddressOf m_scalare_DataGrid_KeyPress
                AddHandler .KeyPress, AddressOf m_scalare_DataGrid_KeyPress
                RemoveHandler .KeyDown, AddressOf m_scalare_DataGrid_KeyDown
                AddHandler .KeyDown, AddressOf m_scalare_DataGrid_KeyDown
            End With
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' The first of the key events for a key. It clears all four flags, then marks the keypad
    ''' decimal, Enter, Escape and Delete keys. Setting IsInputKey makes the control treat these as
    ''' input keys, so they still reach KeyDown.
    ''' </summary>
    Private Sub m_scalare_DataGrid_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs) Handles m_scalare_DataGrid.PreviewKeyDown

        m_KeyDown_forced_comma = False
        m_KeyDown_forced_return = False
        m_KeyDown_forced_esc = False
        m_KeyDown_forced_del = False
        ' attenzione a mandare in crash il programma coi forced_comma e la valuta in lire, forzato casting a euro in keypress
        If e.KeyCode = Keys.Decimal Then
            m_KeyDown_forced_comma = True
            e.IsInputKey = True
        ElseIf e.KeyCode = Keys.Return Or e.KeyCode = Keys.Enter Then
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

    ''' <summary>
    ''' In euro, replaces the character produced by the keypad decimal key with DECIMAL_SEPARATOR;
    ''' in lira the character is left alone. For Enter, Escape and Delete it marks the key press as
    ''' handled, so the control does not act on the character.
    ''' </summary>
    Private Sub m_scalare_DataGrid_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles m_scalare_DataGrid.KeyPress ' occhio potremmo essere sul datagridview o sull'editingcontrol!!!

        ' se pressi virgola (keydown = virgola) e formatto un valore in lire
        ' e in automatico passo al euro la keypress riconosce un .!!! E viene convertita in ,
        ' non sapendo distinguere il punto delle migliaia

        If m_KeyDown_forced_comma And m_tipo_valuta = tipo_valuta.euro Then   ' attuali tipo_valuta.euro <> tipo_valuta.lira
            e.KeyChar = Chr(DECIMAL_SEPARATOR)      ' forzo l'ascii della virgola se in euro
        End If
        If m_KeyDown_forced_return Or m_KeyDown_forced_esc Or m_KeyDown_forced_del Then e.Handled = True  ' questo evento serve per prevenire il beep, specialmente forzando il tasto invio!

    End Sub

    ''' <summary>
    ''' Acts on the key flagged by PreviewKeyDown and clears that flag. Outside edit mode, Enter
    ''' moves the current cell to the right, skipping one hidden column. From the last column it
    ''' goes to the first column of the next row, and from the last row back to the top-left cell.
    ''' Outside edit mode, Delete zeroes an amount or empties a note. Escape is only marked handled,
    ''' and any exception is swallowed.
    ''' </summary>
    Private Sub m_scalare_DataGrid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_scalare_DataGrid.KeyDown ' occhio potremmo essere sul datagridview o sull'editingcontrol!!!

        Try

            If m_KeyDown_forced_return Then

                Dim my_cell As DataGridViewCell = m_scalare_DataGrid.CurrentCell
                ' The current cell moves only outside edit mode; in edit mode this branch just
                ' marks the key as handled.
                If Not IsNothing(my_cell) AndAlso Not my_cell.IsInEditMode Then                     ' comportamento diverso in edit e non edit mode per evitare di entrare comunque in edit mode successivamente
                    If my_cell.ColumnIndex < m_scalare_DataGrid.Columns.Count - 1 Then
                        Dim next_index As Integer = my_cell.ColumnIndex + 1
                        ' Example without the extra columns: Enter on saldi (1) would go to
                        ' rettifica banca (2), which is hidden, so the current cell lands on
                        ' rettifica ricalcolo (3).
                        If Not m_scalare_DataGrid.Columns(next_index).Visible AndAlso next_index < m_scalare_DataGrid.Columns.Count - 1 Then next_index += 1
                        m_scalare_DataGrid.CurrentCell = m_scalare_DataGrid.Rows(my_cell.RowIndex).Cells(next_index)
                    ElseIf my_cell.RowIndex < m_scalare_DataGrid.Rows.Count - 1 Then
                        m_scalare_DataGrid.CurrentCell = m_scalare_DataGrid.Rows(my_cell.RowIndex + 1).Cells(0)
                    Else
                        m_scalare_DataGrid.CurrentCell = m_scalare_DataGrid.Rows(0).Cells(0)
                    End If
                End If
                e.Handled = True
                m_KeyDown_forced_return = False

            ElseIf m_KeyDown_forced_del Then    ' attenzione: non entra mai per i campi che devono ancora essere editabili con datagridview!

                e.Handled = True
                Dim my_cell As DataGridViewCell = m_scalare_DataGrid.CurrentCell
                ' In edit mode, Delete goes to the editor, which removes text as usual.
                If my_cell.IsInEditMode Then                                        ' comportamento diverso in edit e non edit mode per evitare di entrare comunque in edit mode successivamente
                    e.Handled = False       ' manda l'elaborazione all'editingcontrol!
                ElseIf my_cell.ColumnIndex = m_Isaldi OrElse _
                    my_cell.ColumnIndex = m_IrettBanca OrElse _
                    my_cell.ColumnIndex = m_IrettRicalc Then
                    ' Amounts become 0L, the same stored zero that an empty entry produces; other
                    ' columns, such as the value date, are left to the default handling.
                    m_scalare_DataGrid.Rows(my_cell.RowIndex).Cells(my_cell.ColumnIndex).Value = 0L
                ElseIf my_cell.ColumnIndex = m_Inota Then
                    m_scalare_DataGrid.Rows(my_cell.RowIndex).Cells(my_cell.ColumnIndex).Value = ""
                Else
                    e.Handled = False    ' manda l'elaborazione all'editingcontrol!
                End If
                m_KeyDown_forced_del = False

            ElseIf m_KeyDown_forced_esc Then

                e.Handled = True
                m_KeyDown_forced_esc = False

            End If

        Catch ex As Exception
            ' non c'è altro da fare che non alzare error
        End Try

    End Sub

    ''' <summary>
    ''' Writes the grid as tab-separated text to a file chosen through the dialog. The first line
    ''' holds the column header values, followed by one line per grid row with each cell's formatted
    ''' text and then the row's list message. Returns True when the file is written or the dialog is
    ''' not confirmed (DlgResult tells which), and False if writing throws.
    ''' </summary>
    Public Function Save(ByVal dialog As SaveFileDialog, Optional ByRef DlgResult As DialogResult = -1) As Boolean

        Dim my_print_file As IO.StreamWriter = Nothing
        Dim temp As String
        ' TryCast leaves Nothing when another kind of list is bound, in which case no messages are
        ' written.
        Dim my_BindingList As MyBindingList(Of riga_scalare) = TryCast(m_scalare_DataGrid.DataSource, MyBindingList(Of riga_scalare))

        dialog.Filter = "Dati scalare (*.scl)|*.scl|File di testo (*.txt)|*.txt|Tutti i file (*.*)|*.*"
        dialog.FilterIndex = 1
        dialog.RestoreDirectory = True
        dialog.FileName = ""

        Try
            DlgResult = dialog.ShowDialog()
            If DlgResult = Windows.Forms.DialogResult.OK Then
                my_print_file = My.Computer.FileSystem.OpenTextFileWriter(dialog.FileName, False)
            Else
                Return (True)
            End If

            temp = ""
            ' Every column is written in grid order, hidden rettifica banca included.
            For Each column As DataGridViewColumn In m_scalare_DataGrid.Columns      ' perde il formato
                temp &= column.HeaderCell.Value.ToString & vbTab
            Next
            my_print_file.WriteLine(temp)

            For Each row As DataGridViewRow In m_scalare_DataGrid.Rows
                temp = ""
                For Each cell As DataGridViewCell In row.Cells
                    ' Cells give their displayed text, so amounts are written in display form
                    ' (euro with two decimals, lira digit-grouped) and dates in the short pattern;
                    ' Load parses them back with STILE_CULTURA.
                    temp &= cell.FormattedValue.ToString & vbTab
                Next
                ' The row's warning message, taken from its list item, becomes the last
                ' field, which Load reads into the string after the note.
                If Not IsNothing(my_BindingList) AndAlso row.Index < my_BindingList.Count Then temp &= my_BindingList(row.Index).messaggio
                temp &= vbTab
                ' A line of nothing but tabs, such as a row whose cells all show blank, is not
                ' written.
                If Not String.IsNullOrEmpty(temp.Trim(CChar(vbTab))) Then my_print_file.WriteLine(temp)
            Next

        Catch ex As Exception

            ' The partial file is closed and left on disk.
            If Not IsNothing(my_print_file) Then my_print_file.Close()
            Return (False)

        End Try

        my_print_file.Close()
        Return (True)

    End Function

    ''' <summary>
    ''' Replaces the bound list's content with rows read from a tab-separated file, in the field
    ''' order Save writes without the extra columns: date, saldo, rettifica banca, rettifica
    ''' ricalcolo, note and message. Lines that fail a check are logged to a side file and skipped.
    ''' Returns False only when an exception escapes, and True otherwise, including on cancel. It
    ''' needs an editable grid bound to a trimestre, because dates are checked against that quarter.
    ''' </summary>
    Public Function Load(ByVal dialog As OpenFileDialog, Optional ByRef DlgResult As DialogResult = -1) As Boolean

        Dim forced_exception As Boolean = False

        ' lettura e costruzione buffer della tabella
        Dim my_read_file As IO.StreamReader = Nothing
        Dim int_index As Integer
        Dim boolean_extension As Boolean
        Dim str_reader, str_buffer_errori As String

        ' scrittura file di log caricamento
        Dim my_print_file As IO.StreamWriter = Nothing
        Dim str_path_caricamento, path_caricamento As String
        Dim str_lunico As String
        Dim data_valuta_temp As Date

        Dim long_value As Long
        Dim numero_riga As Long = 0
        Dim rettifica_banca, rettifica_ricalcolo As Long
        Dim double_value As Double
        Dim string_value As String

        Dim lista_scalare As MyBindingList(Of riga_scalare)

        If m_read_only Or IsNothing(m_trimestre) Then Return (False)     ' Logicamente una doppia precauzione ma non si sa mai

        dialog.Filter = "Dati scalare (*.scl)|*.scl|File di testo (*.txt)|*.txt|Tutti i file (*.*)|*.*"
        dialog.FilterIndex = 1
        dialog.RestoreDirectory = True
        dialog.FileName = ""

        Try

            DlgResult = dialog.ShowDialog()
            If DlgResult = Windows.Forms.DialogResult.OK Then
                my_read_file = My.Computer.FileSystem.OpenTextFileReader(dialog.FileName)
                int_index = InStrRev(dialog.FileName, ".")
                ' Detects a .scl extension without regard to case.
                If int_index > 0 AndAlso String.Compare(Right(dialog.FileName, Len(dialog.FileName) - int_index), "scl", True) = 0 Then
                    boolean_extension = True
                Else
                    boolean_extension = False
                End If
                str_path_caricamento = My.Computer.FileSystem.GetParentPath(dialog.FileName).TrimEnd("\"c)
                str_lunico = My.Computer.FileSystem.GetName(dialog.FileName)
                ' The log goes next to the loaded file, under a name that Genera_nome_file builds
                ' from the folder, the file name and the CARICAMENTO_SCL tag; it is deleted at the
                ' end when no line failed.
                path_caricamento = Genera_nome_file(str_path_caricamento, str_lunico, "CARICAMENTO_SCL", "txt")
                my_print_file = My.Computer.FileSystem.OpenTextFileWriter(path_caricamento, False)
                If Not IsNothing(my_print_file) Then my_print_file.WriteLine(DateTime.Now.ToString & ": log errori/eccezioni generate dal caricamento del file '" & dialog.FileName & "'")
            Else
                Return (True)
            End If

            ' caricamento dati vero e proprio
            lista_scalare = DirectCast(m_scalare_DataGrid.DataSource, MyBindingList(Of riga_scalare))

            ' prima di caricare elimino il vecchio scalare se presente: e' di vitale importanza col trimestre reagire una sola volta al cambiamento del datasource
            If lista_scalare.Count > 0 Then
                ' This is the only step that empties the list; each accepted line is then added
                ' one at a time.
                lista_scalare.Clear()
                m_modified_controls = True                                          ' comunque così individuo una modifica al conto
            End If

            ' lettura prima riga del file
            str_reader = my_read_file.ReadLine
            numero_riga += 1
            ' The first line is the header that Save writes and is never parsed. A missing or
            ' empty first line ends the Try, and the list is then reported as empty.
            If str_reader = Nothing Then
                str_buffer_errori = "Riga " & numero_riga.ToString & ": riga intestazione non trovata"
                forced_exception = True
                Exit Try
            End If
            ' acquisizione dei vari record e loro validazione (da cui vengono eventualmente segnalate incorrettezze)
            Do
                ' Each pass reads one line, and str_buffer_errori is reset so that only this
                ' line's problem is logged.
                str_buffer_errori = ""
                str_reader = my_read_file.ReadLine
                numero_riga += 1

                ' se tutti i dati sono stati caricati esce
                If str_reader Is Nothing Then
                    ' End of file ends the loop normally through Exit Try.
                    Exit Try
                End If

                ' una riga vuota viene saltata
                If String.IsNullOrEmpty(str_reader.Trim(CChar(vbTab))) Then
                    ' Lines holding only tabs are skipped without being logged.
                    Continue Do
                End If

                long_value = 0
                rettifica_banca = 0
                rettifica_ricalcolo = 0
                str_lunico = ""
                string_value = ""
                ' Fields are cut from the front of the line one tab at a time. Right keeps what
                ' follows the tab, and Trim drops spaces but not tabs, so an empty field between
                ' two tabs stays detectable. Example: a line holding a date, a tab and a saldo
                ' only yields rettifiche of 0 and an empty note.
                int_index = InStr(1, str_reader, vbTab, CompareMethod.Text)
                ' controllo la data valuta
                If int_index <= 1 Then          ' non trovata
                    ' A date is required before the first tab: no tab (0) and a leading tab (1)
                    ' both fail.
                    str_buffer_errori = "Riga " & numero_riga.ToString & ": data valuta non trovata"
                    GoTo registrazione_errore
                ElseIf Not CalcolaData(Left(str_reader, int_index - 1), data_valuta_temp, -1) Then
                    str_buffer_errori = "Riga " & numero_riga.ToString & ": data valuta non valida"
                    GoTo registrazione_errore
                ElseIf data_valuta_temp > dati_trimestre.data_fine_solare(m_trimestre.anno, m_trimestre.quarto) Then
                    str_buffer_errori = "Riga " & numero_riga.ToString & ": data valuta successiva alla fine del trimestre"
                    GoTo registrazione_errore
                End If
                ' controllo il saldo
                str_reader = Trim(Right(str_reader, Len(str_reader) - int_index))
                int_index = InStr(1, str_reader, vbTab, CompareMethod.Text)
                ' Without a further tab, the field runs to the end of the line, marked by
                ' int_index = Len + 1; that marker later sends control straight to add_record.
                If int_index < 1 Then int_index = Len(str_reader) + 1
                ' An empty field, where the tab comes first, means zero.
                If int_index = 1 Then
                    long_value = 0
                Else
                    If m_tipo_valuta = tipo_valuta.lira Then
                        If Not Long.TryParse(Left(str_reader, int_index - 1), NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowThousands, STILE_CULTURA, long_value) OrElse Math.Abs(long_value) > riga_scalare.MAX_VALUE_LIRA Then
                            str_buffer_errori = "Riga " & numero_riga.ToString & ": valore saldi non valido"
                            GoTo registrazione_errore
                        End If
                    Else    ' attuali tipo_valuta.euro = 1
                        If Not Double.TryParse(Left(str_reader, int_index - 1), NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint Or NumberStyles.AllowThousands, STILE_CULTURA, double_value) OrElse Math.Abs(double_value) > riga_scalare.MAX_VALUE_EURO Then
                            str_buffer_errori = "Riga " & numero_riga.ToString & ": valore saldi non valido"
                            GoTo registrazione_errore
                        Else
                            ' Euro amounts are scaled by 1,000,000, as in CellParsing: 12.5
                            ' becomes 12500000.
                            long_value = CLng(1000000.0 * double_value)
                        End If
                    End If
                End If
                ' controllo rettifica_banca
                If int_index = (Len(str_reader) + 1) Then GoTo add_record
                ' Rettifica banca, and after it rettifica ricalcolo, are read the same way as the
                ' saldo, each with its own error text.
                str_reader = Trim(Right(str_reader, Len(str_reader) - int_index))
                int_index = InStr(1, str_reader, vbTab, CompareMethod.Text)
                If int_index < 1 Then int_index = Len(str_reader) + 1
                If int_index = 1 Then
                    rettifica_banca = 0
                Else
                    If m_tipo_valuta = tipo_valuta.lira Then
                        If Not Long.TryParse(Left(str_reader, int_index - 1), NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowThousands, STILE_CULTURA, rettifica_banca) OrElse Math.Abs(rettifica_banca) > riga_scalare.MAX_VALUE_LIRA Then
                            str_buffer_errori = "Riga " & numero_riga.ToString & ": valore rettifica banca non valido"
                            GoTo registrazione_errore
                        End If
                    Else    ' attuali tipo_valuta.euro = 1
                        If Not Double.TryParse(Left(str_reader, int_index - 1), NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint Or NumberStyles.AllowThousands, STILE_CULTURA, double_value) OrElse Math.Abs(double_value) > riga_scalare.MAX_VALUE_EURO Then
                            str_buffer_errori = "Riga " & numero_riga.ToString & ": valore rettifica banca non valido"
                            GoTo registrazione_errore
                        Else
                            rettifica_banca = CLng(1000000.0 * double_value)
                        End If
                    End If
                End If
                ' controllo rettifica_ricalcolo
                If int_index = (Len(str_reader) + 1) Then GoTo add_record
                str_reader = Trim(Right(str_reader, Len(str_reader) - int_index))
                int_index = InStr(1, str_reader, vbTab, CompareMethod.Text)
                If int_index < 1 Then int_index = Len(str_reader) + 1
                If int_index = 1 Then
                    rettifica_ricalcolo = 0
                Else
                    If m_tipo_valuta = tipo_valuta.lira Then
                        If Not Long.TryParse(Left(str_reader, int_index - 1), NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowThousands, STILE_CULTURA, rettifica_ricalcolo) OrElse Math.Abs(rettifica_ricalcolo) > riga_scalare.MAX_VALUE_LIRA Then
                            str_buffer_errori = "Riga " & numero_riga.ToString & ": valore rettifica ricalcolo non valido"
                            GoTo registrazione_errore
                        End If
                    Else    ' attuali tipo_valuta.euro = 1
                        If Not Double.TryParse(Left(str_reader, int_index - 1), NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint Or NumberStyles.AllowThousands, STILE_CULTURA, double_value) OrElse Math.Abs(double_value) > riga_scalare.MAX_VALUE_EURO Then
                            str_buffer_errori = "Riga " & numero_riga.ToString & ": valore rettifica ricalcolo non valido"
                            GoTo registrazione_errore
                        Else
                            rettifica_ricalcolo = CLng(1000000.0 * double_value)
                        End If
                    End If
                End If
                ' controllo note
                If int_index <> (Len(str_reader) + 1) Then
                    ' Whatever follows rettifica ricalcolo is the note; if a further tab follows,
                    ' the text up to the next tab is the row's message.
                    str_reader = Trim(Right(str_reader, Len(str_reader) - int_index))
                    int_index = InStr(1, str_reader, vbTab, CompareMethod.Text)
                    If int_index = 0 Then
                        str_lunico = str_reader
                        string_value = ""
                    Else
                        str_lunico = Left(str_reader, int_index - 1)
                        str_reader = Trim(Right(str_reader, Len(str_reader) - int_index))
                        int_index = InStr(1, str_reader, vbTab, CompareMethod.Text)
                        If int_index < 1 Then int_index = Len(str_reader) + 1
                        string_value = Left(str_reader, int_index - 1)
                    End If
                End If

' Rows reach here with any missing field still at the values reset at the top of the loop.
add_record:
                ' se tutti i dati sono corretti e non già presenti nella lista si procede con l'aggiunta (controllo solo sulla data)
                For i As Integer = 0 To lista_scalare.Count - 1
                    ' A date already in the list rejects the whole line, so the first occurrence
                    ' in the file wins.
                    If data_valuta_temp = lista_scalare(i).valuta Then
                        str_buffer_errori = "Riga " & numero_riga.ToString & ": data valuta già precedentemente caricata"
                        GoTo registrazione_errore
                    End If
                Next i

                Dim new_singolo_record As New riga_scalare
                ' The loaded fields go into a new riga_scalare, with zeros in the three positions
                ' between the saldo and the rettifiche, and the row is added to the bound list.
                new_singolo_record.SetAllData(data_valuta_temp, long_value, 0, 0, 0, rettifica_banca, rettifica_ricalcolo, str_lunico, string_value)
                lista_scalare.Add(new_singolo_record)
                m_modified_controls = True
                new_singolo_record = Nothing
                Continue Do

registrazione_errore:
                ' Every rejected line lands here: its message is logged, the run is marked as
                ' having exceptions, and the loop goes on to the next line.
                If Not IsNothing(my_print_file) AndAlso str_buffer_errori <> "" Then my_print_file.WriteLine(str_buffer_errori)
                forced_exception = True

            Loop

        Catch ex As Exception

            ' An exception abandons the load with False; rows added so far stay in the list, and
            ' the log file is kept.
            If Not IsNothing(my_read_file) Then my_read_file.Close()
            If Not IsNothing(my_print_file) Then my_print_file.Close()
            Return (False)

        End Try

        If Not IsNothing(my_read_file) Then my_read_file.Close()
        If Not IsNothing(my_print_file) Then my_print_file.Close()

        ' When no row was loaded, the user is offered the log even if no line failed; otherwise
        ' the offer follows any failure.
        If Not IsNothing(lista_scalare) AndAlso lista_scalare.Count = 0 Then
            If MsgBox("Nessun dato valido è stato caricato per questo conto scalare." & vbCrLf & vbCrLf & "Vuoi controllare ora il file " & path_caricamento, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, MSG0x0000) = MsgBoxResult.Yes Then Visualizza_file(path_caricamento, True)
        ElseIf forced_exception Then
            If MsgBox("Il caricamento di questo conto scalare è terminato con alcune eccezioni" & vbCrLf & vbCrLf & "Vuoi controllare ora il file " & path_caricamento, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, MSG0x0000) = MsgBoxResult.Yes Then Visualizza_file(path_caricamento, True)
        End If
        ' A run with no failed line leaves no log behind.
        If Not forced_exception Then
            If My.Computer.FileSystem.FileExists(path_caricamento) Then My.Computer.FileSystem.DeleteFile(path_caricamento)
        End If

        Return (True)

    End Function

End Class
