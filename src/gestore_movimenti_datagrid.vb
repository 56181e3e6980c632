' Drives a DataGridView that shows and edits a list of account movements, either those of a
' quarter (dati_trimestre), editable or not, or those of an account (dati_conto), always
' read-only. Bind records the source and the mode, then calls datagrid_setup, which rebuilds the
' columns and stores each column's index in an m_I field. Use then binds the source's
' MyBindingList, sorts it by position and shows the grid, so Bind must come first. Edits pass
' through CellValidating, which checks the typed text and leaves the result in m_validated_value,
' and then through CellParsing, which turns that result into the stored value: amounts are Long,
' lire as they are and euro multiplied by 1,000,000. Key handlers share the m_KeyDown_forced flags
' and m_fast_combo to steer Enter, Delete, Escape and combo editing, while Save and Load write and
' read one tab-separated line layout, Load also logging the lines it rejects.
Option Explicit On
Option Compare Binary
Imports System.Globalization
Imports System.IO

''' <summary>
''' Grid events reach the handlers below through Handles clauses on the WithEvents field, except on
''' the editing controls, whose key events get the same handlers attached by EditingControlShowing.
''' </summary>
Public Class gestore_movimenti_datagrid
    ''' <summary>
    ''' WithEvents lets every Handles clause below attach to this grid. The constructor sets it once
    ''' and nothing replaces it, so all handlers act on the same control.
    ''' </summary>
    Protected WithEvents m_movimenti_DataGrid As DataGridView
    ''' <summary>
    ''' Column indices, each taken as Columns.Count - 1 right after its column is added in
    ''' datagrid_setup, so they follow the order of addition. Without the availability column the
    ''' indices are Pos. 0, data 1, valuta 2, Dare 3, Avere 4, Descrizione 5, rimessa 6, rettifica
    ''' banca 7, rettifica ricalcolo 8 and Nota 9. With it, that column is 3 and each later one
    ''' gains one. Until datagrid_setup runs they are all 0.
    ''' </summary>
    Protected m_Idare As Integer
    Protected m_Iavere As Integer
    Protected m_IrettBanca As Integer
    Protected m_IrettRicalc As Integer
    Protected m_Idata As Integer
    Protected m_Ivaluta As Integer
    Protected m_Idescrizione As Integer
    Protected m_Irimessa As Integer
    Protected m_Iposizione As Integer
    Protected m_Idisponibilità As Integer
    Protected m_Inota As Integer

    ''' <summary>
    ''' Result of the last CellValidating call, or of the combo checks run from PreviewKeyDown. It
    ''' holds a Long for lire, a Double in euro for euro amounts, a Date, a tipo_operazione, a
    ''' tipo_rimessa or a trimmed string. CellParsing reads it instead of e.Value, so it must have
    ''' been set for the same cell just before parsing.
    ''' </summary>
    Protected m_validated_value As Object
    ''' <summary>
    ''' Set by Bind. When True, the columns and the list refuse edits and most handlers return at
    ''' once.
    ''' </summary>
    Protected m_read_only As Boolean
    ''' <summary>
    ''' Set in Use, from the quarter or as VALUTA_EURO for an account. It chooses between lire and
    ''' euro in formatting, parsing, validation, totals and Load, so those read a meaningful value
    ''' only after Use.
    ''' </summary>
    Protected m_tipo_valuta As Byte
    ''' <summary>
    ''' Each Bind overload sets exactly one of these two and clears the other. Use prefers the
    ''' quarter, and Load requires it.
    ''' </summary>
    Protected m_trimestre As dati_trimestre
    Protected m_conto As dati_conto
    ''' <summary>
    ''' Unsaved-change flag, read through modified_controls. Row removal, cell changes, Load and the
    ''' clearing of a row message set it; Hide, Use and Bind clear it.
    ''' </summary>
    Protected m_modified_controls As Boolean
    ''' <summary>
    ''' Set when a cell value changes or a row is inserted by double click. RowValidated runs its
    ''' row checks only when it is set and clears it, so each change is checked once.
    ''' </summary>
    Protected m_modified_cell As Boolean
    ''' <summary>
    ''' Decides whether datagrid_setup creates the availability-date column.
    ''' </summary>
    Protected m_show_NON_editable As Boolean
    ''' <summary>
    ''' Quarter bounds, filled only by the quarter Bind overload. The solar pair limits operation
    ''' dates in CellValidating and Load, and gives the first new row its default date.
    ''' </summary>
    Protected m_data_inizio_solare As Date
    Protected m_data_fine_solare As Date
    Protected m_data_inizio_contabile As Date
    Protected m_data_fine_contabile As Date
    ''' <summary>
    ''' Set when PreviewKeyDown writes a combo value straight into the cell. CellValidating then
    ''' skips the cell, and CellValueChanged processes it even on the last grid row. CellEndEdit and
    ''' Use clear it.
    ''' </summary>
    Protected m_fast_combo As Boolean

    ''' <summary>
    ''' Key flags set by PreviewKeyDown, which resets all five before looking at each key. KeyPress
    ''' and KeyDown then read them for the same key, and KeyDown clears the flag it acted on.
    ''' </summary>
    Protected m_KeyDown_forced_comma As Boolean = False
    Protected m_KeyDown_forced_return As Boolean = False
    Protected m_KeyDown_forced_esc As Boolean = False
    Protected m_KeyDown_forced_del As Boolean = False
    Protected m_KeyDown_forced_down As Boolean = False

    ''' <summary>
    ''' Lets callers learn whether the grid holds changes not yet saved; they must ask before Hide,
    ''' which clears the flag.
    ''' </summary>
    Public ReadOnly Property modified_controls() As Boolean
        Get
            Return Me.m_modified_controls
        End Get
    End Property

    'Inizializzazione largamente incompleta
    Public Sub New(ByVal l_movimenti_DataGrid As DataGridView)
        ' The grid is required, because every other member uses it without checking.
        If IsNothing(l_movimenti_DataGrid) Then
            Throw New MissingMemberException("gestore_movimenti_datagrid.New(): the DataGrid argument can't be Nothing.")
        End If
        Me.m_movimenti_DataGrid = l_movimenti_DataGrid
        ' riga_nuova_Mono.Aggancia receives the grid before any binding or column setup takes
        ' place.
        riga_nuova_Mono.Aggancia(Me.m_movimenti_DataGrid)
        ' With no source set, Use throws until one of the Bind overloads has run.
        Me.m_trimestre = Nothing
        Me.m_conto = Nothing
        ' The grid stays hidden until Use has bound data to it.
        Me.m_movimenti_DataGrid.Hide()
    End Sub
    Public Sub Hide()
        Me.m_movimenti_DataGrid.Hide()
        ' Hiding also drops the unsaved-change flag, so a caller that needs it must read
        ' modified_controls first.
        Me.m_modified_controls = False
    End Sub
    'Carica gli eventuali dati sottostanti visibili e abilita le amministrazioni
    'Quando è necessario garantire la persistenza dei dati visibili è fondamentale non eseguire direttamente
    'il metodo gestore_movimenti_datagrid. Use() quanto passare attraverso eventuali metodi ridefiniti, ad esempio
    'gestore_movimenti_finestra_datagrid_movimenti_tri. Use
    Public Overridable Sub Use()
        Dim conto_movimenti As MyBindingList(Of riga_movimenti)
        ' A bound quarter wins over an account, and an account's list is always treated as euro.
        If Not IsNothing(Me.m_trimestre) Then
            conto_movimenti = Me.m_trimestre.GetMovimentiBindingList
            Me.m_tipo_valuta = Me.m_trimestre.tipo_valuta
        ElseIf Not IsNothing(Me.m_conto) Then
            conto_movimenti = Me.m_conto.GetMovimentiBindingList
            m_tipo_valuta = VALUTA_EURO
        Else
            Throw New MissingMemberException("gestore_movimenti_datagrid.Use(): Bind method must be called before at least once.")
        End If

        ' The list's own permissions follow the mode, except that removal stays allowed on the
        ' list even in read-only mode.
        With conto_movimenti
            .AllowNew = Not Me.m_read_only
            .AllowEdit = Not Me.m_read_only
            .AllowRemove = True
        End With

        ' Clearing the source first makes the grid rebuild its rows even when the same list object
        ' is bound again.
        Me.m_movimenti_DataGrid.DataSource = Nothing
        Me.m_movimenti_DataGrid.DataSource = conto_movimenti
        ' Only the local reference goes; the grid keeps the list as its DataSource.
        conto_movimenti = Nothing

        ' The position sort shows the movements in insertion order. m_Iposizione is 0 once
        ' datagrid_setup has run.
        If Me.m_Iposizione >= 0 Then Me.m_movimenti_DataGrid.Sort(Me.m_movimenti_DataGrid.Columns(Me.m_Iposizione), System.ComponentModel.ListSortDirection.Ascending)

        ' The flags are reset after binding because the removal and value events raised while the
        ' rows are rebuilt can set them. Freshly shown data counts as unmodified.
        Me.m_modified_controls = False
        Me.m_modified_cell = False
        Me.m_fast_combo = False

        Me.m_movimenti_DataGrid.Show()
    End Sub
    'associa al datagrid i dati dei movimenti di un trimestre
    'se read_only_flag=True allora le colonne vengono non editabili
    Public Sub Bind(ByVal l_conto As dati_conto)
        Me.m_trimestre = Nothing
        ' An account view is always read-only and always shows the availability column.
        Me.m_conto = l_conto
        Me.m_read_only = True
        Me.m_show_NON_editable = True
        ' datagrid_setup reads m_read_only and m_show_NON_editable, so these must be set before
        ' the call.
        datagrid_setup()
        Me.m_modified_controls = False
    End Sub
    Public Sub Bind(ByVal l_trimestre As dati_trimestre,
                    ByVal read_only_flag As Boolean,
                    ByVal conto_consistente As Boolean)
        Me.m_trimestre = l_trimestre
        Me.m_conto = Nothing
        Me.m_read_only = read_only_flag
        ' Availability dates are shown only in read-only mode, and then only when the quarter is
        ' empty or both the quarter and the caller's account are consistent. Example: read-only,
        ' quarter consistent, conto_consistente False and quarter not empty give False, so no
        ' availability column. A Nothing quarter fails on this line.
        Me.m_show_NON_editable = (Me.m_read_only And ((Me.m_trimestre.IsConsistente And conto_consistente) Or Me.m_trimestre.IsEmpty))
        ' The four bounds come from shared functions of dati_trimestre, given the quarter's year
        ' and quarter number.
        Me.m_data_inizio_solare = dati_trimestre.data_inizio_solare(Me.m_trimestre.anno, Me.m_trimestre.quarto)
        Me.m_data_fine_solare = dati_trimestre.data_fine_solare(Me.m_trimestre.anno, Me.m_trimestre.quarto)
        Me.m_data_inizio_contabile = dati_trimestre.data_inizio_contabile(Me.m_trimestre.anno, Me.m_trimestre.quarto)
        Me.m_data_fine_contabile = dati_trimestre.data_fine_contabile(Me.m_trimestre.anno, Me.m_trimestre.quarto)

        ' Setup runs after the mode fields are in place, as in the account overload.
        datagrid_setup()
        Me.m_modified_controls = False
    End Sub
    'Prepara le colonne e altre caratteristiche del datagrid
    'NB: occorre chiarire che l'ordine con il quale si richiamano i metodi di modifica delle colonne
    'può influenzare il risultato stesso e quindi va deciso con attenzione.:
    Protected Overridable Sub datagrid_setup()
        ' A bound grid's rows belong to its list and cannot be cleared directly, so the source is
        ' dropped first; Use binds it again.
        Me.m_movimenti_DataGrid.DataSource = Nothing
        If Me.m_movimenti_DataGrid.Rows.Count > 0 Then
            For Each r_row As DataGridViewRow In Me.m_movimenti_DataGrid.Rows
                ' Old rows and columns are disposed before their collections are cleared; the m_I
                ' fields are all reassigned below.
                r_row.Dispose()
            Next
            Me.m_movimenti_DataGrid.Rows.Clear()
        End If
        If Me.m_movimenti_DataGrid.Columns.Count > 0 Then
            For Each old_column As DataGridViewColumn In Me.m_movimenti_DataGrid.Columns
                old_column.Dispose()
            Next
            Me.m_movimenti_DataGrid.Columns.Clear()
        End If

        With Me.m_movimenti_DataGrid
            ' The grid-level ReadOnly and the add and delete permissions follow the mode; the
            ' column settings below can only add restrictions.
            .ReadOnly = Me.m_read_only
            'STRATEGIE GENERALI PER EVENTI PARTICOLARI
            .AllowDrop = True                                           'So we can have useful stuff like DragDrop
            .AllowUserToAddRows = Not Me.m_read_only
            .AllowUserToDeleteRows = Not Me.m_read_only
            .AllowUserToOrderColumns = False                            'So we stay away from useless stuff like Datagrid DragDrop
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            'LAYOUT GENERALE
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowHeadersVisible = True                                       'On Left : ">" shows current row, "*" shows empty new row
            .EditMode = DataGridViewEditMode.EditOnKeystroke                'F2 keypress is not necessary
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            .AutoGenerateColumns = False                                    'I will define columns manually
            .ShowCellErrors = True
            ' Cell tooltips, including the value tooltips built in CellMouseEnter, appear only
            ' when ABILITA_TOOLTIP_INSERIMENTO is True.
            .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        End With


        '*******************************************************************************
        '                                       COLONNE
        '*******************************************************************************
        Dim textbox_col As MyTextBoxColumn
        ' Columns are added in a fixed order that the handlers, Save and Load all rely on. Save
        ' writes them left to right from the data column onward, and Load reads the fields in that
        ' same order.
        Dim combo_col As MyComboBoxColumn

        'Colonna posizione
        textbox_col = New MyTextBoxColumn
        With textbox_col
            .DataPropertyName = "posizione"
            .Name = "Pos."
            .Width = 30
            .MinimumWidth = 30
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Position is never typed. DefaultValuesNeeded, the row-header double click,
            ' RowsRemoved and Load assign it.
            .ReadOnly = True
            .ToolTipText = "Numero progressivo (automatico) della riga inserita"
        End With
        Me.m_movimenti_DataGrid.Columns.Add(textbox_col)
        ' Recorded right after Add, while this column is the last one; the same pattern follows
        ' for every column.
        Me.m_Iposizione = Me.m_movimenti_DataGrid.Columns.Count - 1

        'Colonna data
        textbox_col = New MyTextBoxColumn
        With textbox_col
            .DataPropertyName = "data"
            .Name = "Data operazione"
            .Width = 80
            .MinimumWidth = 80
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not Me.m_read_only Then
                .ToolTipText = "E' possibile inserire anche solo giorno e mese"
            End If
        End With
        Me.m_movimenti_DataGrid.Columns.Add(textbox_col)
        Me.m_Idata = Me.m_movimenti_DataGrid.Columns.Count - 1

        'Colonna data valuta
        textbox_col = New MyTextBoxColumn
        With textbox_col
            .DataPropertyName = "valuta"
            .Name = "Data valuta"
            .Width = 80
            .MinimumWidth = 80
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not Me.m_read_only Then
                .ToolTipText = "E' necessario inserire giorno, mese e anno"
            End If
        End With
        Me.m_movimenti_DataGrid.Columns.Add(textbox_col)
        Me.m_Ivaluta = Me.m_movimenti_DataGrid.Columns.Count - 1

        'Colonna data disponibilita, rigorosamente non editabile
        If Me.m_show_NON_editable Then
            ' Created only when m_show_NON_editable is True, so in edit mode the data columns
            ' after valuta start one index earlier.
            textbox_col = New MyTextBoxColumn
            With textbox_col
                .DataPropertyName = "data_disponibilità"
                .Name = "Data disponibilità"
                .Width = 80
                .MinimumWidth = 80
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                If Not Me.m_read_only Then
                    .ToolTipText = "Significativa solo se il conto è aggiornato"
                End If
            End With
            Me.m_movimenti_DataGrid.Columns.Add(textbox_col)
            Me.m_Idisponibilità = Me.m_movimenti_DataGrid.Columns.Count - 1
        Else
            ' With no availability column its index is parked at -100, which no column index can
            ' equal, so every comparison with it in the handlers and in Save fails.
            Me.m_Idisponibilità = -100
        End If

        'Colonna importo in dare
        textbox_col = New MyTextBoxColumn
        With textbox_col
            .DataPropertyName = "dare"
            .Name = "Dare"
            .Width = 80
            .MinimumWidth = 80
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not Me.m_read_only Then
                .ToolTipText = "Solo valori positivi"
            End If
        End With
        Me.m_movimenti_DataGrid.Columns.Add(textbox_col)
        Me.m_Idare = Me.m_movimenti_DataGrid.Columns.Count - 1

        'Colonna importo in avere
        textbox_col = New MyTextBoxColumn
        With textbox_col
            .DataPropertyName = "avere"
            .Name = "Avere"
            .Width = 80
            .MinimumWidth = 80
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not Me.m_read_only Then
                .ToolTipText = "Solo valori positivi"
            End If
        End With
        Me.m_movimenti_DataGrid.Columns.Add(textbox_col)
        Me.m_Iavere = Me.m_movimenti_DataGrid.Columns.Count - 1

        'Colonna descrizione operazione
        If Not (Me.m_read_only Or EDITING_DESCRIZIONE_TEXT) Then
            'Con combobox
            combo_col = New MyComboBoxColumn
            ' A combo is used only when editing is allowed and EDITING_DESCRIZIONE_TEXT is False.
            ' Otherwise the Else branch builds a text column where the code number is typed, which
            ' CellValidating handles separately.
            With combo_col
                .DataPropertyName = "descrizione"
                .Name = "Descrizione"
                .Width = 190
                .MinimumWidth = 190
                ' Widened to the drop-down width when that exceeds the 190-pixel minimum.
                .Width = Math.Max(.DropDownWidth, .MinimumWidth)
                .FlatStyle = FlatStyle.Flat
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .AutoComplete = True
                ' Items come from riga_movimenti.elenco_descrizioni. MaxDropDownItems is set to
                ' their count so the list opens without scrolling. That property accepts only 1 to
                ' 100, so an empty or longer list would be refused.
                For Each elem As Object In riga_movimenti.elenco_descrizioni
                    .Items.Add(elem)
                Next
                .MaxDropDownItems = .Items.Count
                .ToolTipText = "Il tipo di operazione influenza la data disponibilità"
            End With
            Me.m_movimenti_DataGrid.Columns.Add(combo_col)
            Me.m_Idescrizione = Me.m_movimenti_DataGrid.Columns.Count - 1
        Else
            'Senza combobox
            textbox_col = New MyTextBoxColumn
            With textbox_col
                .DataPropertyName = "descrizione"
                .Name = "Descrizione"
                .Width = 170
                .MinimumWidth = 170
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            Me.m_movimenti_DataGrid.Columns.Add(textbox_col)
            Me.m_Idescrizione = Me.m_movimenti_DataGrid.Columns.Count - 1
        End If

        'Colonna della rimessa
        'AGGIORNAMENTO 3.4: si passa da un campo booleano a un campo intero (VB.Enum)
        If Not Me.m_read_only Then
            'Con combobox
            combo_col = New MyComboBoxColumn
            ' The rimessa column is a combo only in edit mode. In read-only mode a text column
            ' shows the code as CellFormatting renders it.
            With combo_col
                .DataPropertyName = "rimessa"
                .Name = "Condizione rimessa"
                .Width = 140
                .MinimumWidth = 140
                .Width = Math.Max(.DropDownWidth, .MinimumWidth)
                .FlatStyle = FlatStyle.Flat
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .AutoComplete = True
                ' Same item handling as the description combo, using the rimessa list.
                For Each elem As Object In riga_movimenti.elenco_tipo_rimesse()
                    .Items.Add(elem)
                Next
                .MaxDropDownItems = .Items.Count
                .ToolTipText = "Il tipo di rimessa influenza il ricalcolo ex sentenza"
            End With
            Me.m_movimenti_DataGrid.Columns.Add(combo_col)
            Me.m_Irimessa = Me.m_movimenti_DataGrid.Columns.Count - 1
        Else
            'Senza combobox
            textbox_col = New MyTextBoxColumn
            With textbox_col
                .DataPropertyName = "rimessa"
                .Name = "Condizione rimessa"
                .Width = 120
                .MinimumWidth = 120
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With
            Me.m_movimenti_DataGrid.Columns.Add(textbox_col)
            Me.m_Irimessa = Me.m_movimenti_DataGrid.Columns.Count - 1
        End If

        'Colonna rettifica in banca
        textbox_col = New MyTextBoxColumn
        With textbox_col
            .DataPropertyName = "rettifica_banca"
            .Name = "Rettifica banca"
            .Width = 80
            .MinimumWidth = 80
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not Me.m_read_only Then
                .ToolTipText = "Valori positivi/negativi. Doppio click per storno totale operazione"
            End If
        End With
        Me.m_movimenti_DataGrid.Columns.Add(textbox_col)
        Me.m_IrettBanca = Me.m_movimenti_DataGrid.Columns.Count - 1
        ' Hidden after being added, so it keeps its index; KeyDown's Enter handling steps over it.
        textbox_col.Visible = False

        'Colonna rettifica ricalcolo
        textbox_col = New MyTextBoxColumn
        With textbox_col
            .DataPropertyName = "rettifica_ricalcolo"
            .Name = "Rettifica ricalcolo"
            .Width = 80
            .MinimumWidth = 80
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not Me.m_read_only Then
                .ToolTipText = "Valori positivi/negativi. Doppio click per storno totale operazione"
            End If
        End With
        Me.m_movimenti_DataGrid.Columns.Add(textbox_col)
        Me.m_IrettRicalc = Me.m_movimenti_DataGrid.Columns.Count - 1

        'Colonna della nota
        textbox_col = New MyTextBoxColumn
        With textbox_col
            .DataPropertyName = "nota"
            .Name = "Nota"
            ' No fixed width: in Fill mode the note column takes the leftover space, at least 180
            ' pixels.
            .MinimumWidth = 180
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            If Not Me.m_read_only Then
                .ToolTipText = "Nota testuale aggiuntiva"
            End If

        End With
        Me.m_movimenti_DataGrid.Columns.Add(textbox_col)
        Me.m_Inota = Me.m_movimenti_DataGrid.Columns.Count - 1

        textbox_col = Nothing
        combo_col = Nothing

        Dim d_column As DataGridViewColumn
        ' In read-only mode the headers sort by themselves. In edit mode sorting is Programmatic,
        ' so a header click does nothing until ColumnHeaderMouseClick asks for confirmation and
        ' sorts.
        For Each d_column In Me.m_movimenti_DataGrid.Columns
            If Me.m_read_only Then
                d_column.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
            Else
                d_column.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
            End If
        Next

    End Sub
    'Restituisce un messaggio riepilogativo dei dati contabili del datagrid in fase di creazione
    Public Function messaggio_totali(ByVal saldo_iniziale As Long, Optional ByRef saldo_finale As Long = 0) As String
        ' Totals are summed from the bound list, not from grid rows, so the new-row placeholder is
        ' never counted. Amounts stay in stored units (lire, or euro times 1,000,000) until
        ' Formatta_Valuta formats them. Example with an initial balance of 1000: rows with Avere
        ' 500/Dare 200 and Avere 0/Dare 100 give a movement balance of 200 and a final balance of
        ' 1200.
        Dim msg As String
        Dim c As Integer
        Dim sum_avere_dare As Long = 0
        Dim sum_rett_banca As Long = 0
        Dim sum_rett_ricalc As Long = 0
        c = 0
        ' Any exception zeroes the sums, for example when no list is bound (the cast yields
        ' Nothing and Count then throws). The count keeps whatever value it had reached.
        Try
            If Not IsNothing(Me.m_movimenti_DataGrid) Then
                Dim conto_movimenti As MyBindingList(Of riga_movimenti) = CType(Me.m_movimenti_DataGrid.DataSource, MyBindingList(Of riga_movimenti))
                c = conto_movimenti.Count
                Dim j As Integer
                For j = 0 To conto_movimenti.Count - 1
                    sum_avere_dare += (conto_movimenti.Item(j).avere - conto_movimenti.Item(j).dare)
                    sum_rett_banca += conto_movimenti.Item(j).rettifica_banca
                    sum_rett_ricalc += conto_movimenti.Item(j).rettifica_ricalcolo
                Next
            End If
        Catch
            sum_avere_dare = 0
            sum_rett_banca = 0
            sum_rett_ricalc = 0
        Finally
            ' The message is built in Finally, so it exists whether or not summing failed.
            msg = "Numero movimenti inseriti: " & c.ToString
            msg &= vbCrLf & vbCrLf & "Saldo movimenti (Avere-Dare): " & Formatta_Valuta(sum_avere_dare)
            msg &= vbCrLf & "Saldo finale: " & Formatta_Valuta(sum_avere_dare + saldo_iniziale)
            msg &= vbCrLf & vbCrLf & "Totale rettifiche banca: " & Formatta_Valuta(sum_rett_banca)
            msg &= vbCrLf & "Saldo finale rettificato banca: " & Formatta_Valuta(sum_avere_dare + sum_rett_banca + saldo_iniziale)
            msg &= vbCrLf & vbCrLf & "Totale rettifiche ricalcolo: " & Formatta_Valuta(sum_rett_ricalc)
            msg &= vbCrLf & "Saldo finale rettificato ricalcolo: " & Formatta_Valuta(sum_avere_dare + sum_rett_ricalc + saldo_iniziale)
        End Try
        ' saldo_finale leaves out both kinds of adjustment, matching the plain final balance in
        ' the message.
        saldo_finale = sum_avere_dare + saldo_iniziale
        Return msg
    End Function
    'Formatta l'input value in base al tipo di valuta
    Private Function Formatta_Valuta(ByVal value As Long) As String
        ' Lire are shown as whole numbers; euro values pass through Scala_arrotonda_EURO and get
        ' two decimals. In both cases FormatNumber keeps a leading zero, shows negatives with a
        ' minus sign rather than parentheses, and groups thousands.
        If Me.m_tipo_valuta = VALUTA_LIRE Then
            'Lire
            Return FormatNumber(value, 0, TriState.True, TriState.False, TriState.True)
        Else
            'Euro
            Return FormatNumber(Scala_arrotonda_EURO(value), 2, TriState.True, TriState.False, TriState.True)
        End If
    End Function

    'Funzione utile a recuperare elegantemente la reale lunghezza del datagrid
    Public Function numero_righe() As Integer
        ' Counts list items rather than grid rows, which in edit mode include the empty new row.
        ' Any failure of the cast or the count, including no list bound, falls through to 0.
        Try
            If Not IsNothing(Me.m_movimenti_DataGrid) Then
                Dim conto_movimenti As MyBindingList(Of riga_movimenti) = CType(Me.m_movimenti_DataGrid.DataSource, MyBindingList(Of riga_movimenti))
                Return conto_movimenti.Count
            End If
        Catch
        End Try
        Return 0
    End Function
    'Tooltipping: mostra il valore formattato della cella sottopuntatore
    'e se la colonna fa parte dell'insieme Avere-Dare comunque ed
    'esclusivamente il valore Rettifica banca (la banca non ricalcola)
    Protected Sub m_movimenti_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_movimenti_DataGrid.CellMouseEnter
        ' Rebuilds the tooltip of the cell under the mouse on every entry, so it always reflects
        ' the current value.
        If IsNothing(e) Then
            Exit Sub
        End If
        ' Header cells (index -1) and rows beyond the grid get no tooltip.
        If e.ColumnIndex < 0 Or e.RowIndex < 0 Or e.RowIndex > Me.m_movimenti_DataGrid.Rows.Count - 1 Then
            Exit Sub
        End If

        Dim msg As String = "Valore formattato e mostrato: "
        Dim appo_value As Double

        If (Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue).ToString = "" Then
            msg &= "stringa vuota"
        Else
            msg &= (Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue).ToString
        End If

        ' For amount columns the stored Long is also shown in currency units: lire as they are,
        ' euro divided by 1,000,000. So a stored 12340000 shows as 12.34.
        If e.ColumnIndex = Me.m_Idare Or e.ColumnIndex = Me.m_Iavere _
            Or e.ColumnIndex = Me.m_IrettBanca _
            Or e.ColumnIndex = Me.m_IrettRicalc Then
            msg &= vbCr & "Valuta reale considerata: "
            If IsNothing(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then
                msg &= "nothing"
            ElseIf Me.m_tipo_valuta = VALUTA_LIRE Then
                msg &= CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, Long).ToString
            Else
                appo_value = CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, Double) / 1000000
                msg &= appo_value.ToString
            End If
        End If

        msg &= vbCr & "Valore sottostante elaborato: "
        If IsNothing(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then
            msg &= "nothing"
        ElseIf Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString = "" Then
            msg &= "stringa vuota"
        Else
            msg &= Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
        End If


        ' The text is stored on the cell itself and stays there until the next mouse entry
        ' rebuilds it.
        Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = msg
    End Sub
    'Gestione eccezioni datagrid
    Protected Sub m_movimenti_DataGrid_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles m_movimenti_DataGrid.DataError
        'Eccezioni gestite a livello di routine secondaria
        e.ThrowException = False
    End Sub

    'Active simple description string storno if under right area of the double click
    'NB: my_distance is based on the value of margin of the tiny left header column displaying the sort glyphs
    Protected Overridable Sub m_movimenti_DataGrid_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles m_movimenti_DataGrid.CellDoubleClick
        If IsNothing(e) Then
            Exit Sub
        End If
        'In this read_only mode only the left pane with sort glyphs of row header is active
        'so that nothing else works.
        If e.ColumnIndex = -1 And Me.m_read_only Then
            Exit Sub
        End If
        'CASO SINGOLARE: Inserisci Movimento Generico
        If e.ColumnIndex = -1 And e.RowIndex >= 0 And e.RowIndex < Me.m_movimenti_DataGrid.Rows.Count - 1 Then
            ' Marks the change so that RowValidated checks the inserted row.
            Me.m_modified_cell = True
            Dim conto_movimenti As MyBindingList(Of riga_movimenti) = CType(Me.m_movimenti_DataGrid.DataSource, MyBindingList(Of riga_movimenti))
            If conto_movimenti.Count > 0 Then conto_movimenti.Add(conto_movimenti.Item(conto_movimenti.Count - 1))
            Dim j As Integer
            ' The bound uses the grid's row count after the appended item has shown up. That count
            ' is the list count plus the new-row placeholder, so Rows.Count - 2 is the last list
            ' index.
            For j = (Me.m_movimenti_DataGrid.Rows.Count - 2) To (e.RowIndex + 1) Step -1
                conto_movimenti.Item(j) = conto_movimenti.Item(j - 1)
            Next
            Dim appo_movimento As New riga_movimenti
            ' In a position-ascending view the new item takes row index + 1 and every later item
            ' gains one. In a descending view it takes the count of items below it plus one, and
            ' every item above gains one. In any other order it gets the last position. Example,
            ' ascending with positions 1, 2, 3 and an insert at row 1: the new item gets 2, and
            ' the moved items become 3 and 4.
            If Me.m_Iposizione >= 0 Then
                Dim i As Integer
                Dim b_row As riga_movimenti
                If Me.m_movimenti_DataGrid.SortedColumn Is Me.m_movimenti_DataGrid.Columns(Me.m_Iposizione) _
                    AndAlso Me.m_movimenti_DataGrid.SortOrder = SortOrder.Ascending Then

                    appo_movimento.posizione = e.RowIndex + 1
                    For i = (Me.m_movimenti_DataGrid.Rows.Count - 2) To (e.RowIndex + 1) Step -1
                        b_row = conto_movimenti.Item(i)
                        b_row.posizione += 1
                    Next
                ElseIf Me.m_movimenti_DataGrid.SortedColumn Is Me.m_movimenti_DataGrid.Columns(Me.m_Iposizione) _
                    AndAlso Me.m_movimenti_DataGrid.SortOrder = SortOrder.Descending Then

                    ' Example, descending with positions 3, 2, 1 and an insert at row 1: after the
                    ' append Rows.Count is 5, so the new item gets 3 - 1 + 1 = 3 and the top row
                    ' goes from 3 to 4.
                    appo_movimento.posizione = (Me.m_movimenti_DataGrid.Rows.Count - 2) - e.RowIndex + 1
                    For i = e.RowIndex - 1 To 0 Step -1
                        b_row = conto_movimenti.Item(i)
                        b_row.posizione += 1
                    Next
                Else
                    ' After the append Rows.Count - 1 equals the new list count, so with three
                    ' items the new one gets position 4.
                    appo_movimento.posizione = Me.m_movimenti_DataGrid.Rows.Count - 1
                End If
            End If
            ' Only now is the slot replaced, dropping the shifted reference that was copied there
            ' a moment ago.
            conto_movimenti.Item(e.RowIndex) = appo_movimento
            Me.m_movimenti_DataGrid.Rows(e.RowIndex).Selected = True
            Exit Sub
        End If

        'Eventi in celle specifiche
        If e.ColumnIndex < 0 Or e.RowIndex < 0 Or e.RowIndex > Me.m_movimenti_DataGrid.Rows.Count - 1 Then Exit Sub

        ' A double click on an adjustment cell writes a full reversal, Dare minus Avere. Dare 500
        ' and Avere 0 give 500; Dare 0 and Avere 200 give -200.
        If (e.ColumnIndex = Me.m_IrettBanca Or e.ColumnIndex = Me.m_IrettRicalc) _
            And Not Me.m_read_only Then
            Dim value As Long = CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idare).Value, Long) - CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Iavere).Value, Long)
            Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = value
        End If
    End Sub
    'The only way to modify a cell value is setting unformatted CellValue
    Protected Sub m_movimenti_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles m_movimenti_DataGrid.CellFormatting
        ' Turns stored values into display text: formatted amounts, short dates, and codes shown
        ' as a number followed by their description.
        If Not IsNothing(e) Then
            If e.RowIndex < 0 Then
                Exit Sub
            End If
            ' FormattingApplied starts False, so columns not handled below fall back to the grid's
            ' own formatting; a FormatException in a case leaves it False as well.
            e.FormattingApplied = False
            ' Nothing and empty values are left alone, which also covers the cells of the empty
            ' new row.
            If e.Value Is Nothing Then
                Exit Sub
            ElseIf String.IsNullOrEmpty(CType(e.Value, String)) Then
                Exit Sub
            End If
            Try
                Select Case e.ColumnIndex
                    ' Non-zero amounts are formatted and zeros are shown blank. The exception is
                    ' read-only mode, where the Dare cell of a Dare-type operation whose Avere is
                    ' 0 shows 0, and likewise for Avere. Example, read-only, Dare-type, Dare 0 and
                    ' Avere 0: the Dare cell shows 0, and the Avere cell stays blank unless the
                    ' code also counts as Avere.
                    Case Me.m_Idare, Me.m_Iavere, Me.m_IrettBanca, Me.m_IrettRicalc    'COLONNE IMPORTO QUALSIASI
                        If Me.m_tipo_valuta = VALUTA_LIRE Then
                            'LIRE
                            Dim value As Long = CType(e.Value, Long)
                            If value <> 0 _
                                        OrElse (Me.m_read_only _
                                            AndAlso e.ColumnIndex = Me.m_Idare _
                                            AndAlso riga_movimenti.IsOperazioneDare(CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idescrizione).Value, tipo_operazione)) _
                                            AndAlso CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Iavere).Value, Long) = 0) _
                                        OrElse (Me.m_read_only _
                                            AndAlso e.ColumnIndex = Me.m_Iavere _
                                            AndAlso riga_movimenti.IsOperazioneAvere(CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idescrizione).Value, tipo_operazione)) _
                                            AndAlso CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idare).Value, Long) = 0) Then
                                e.Value = FormatNumber(value, 0, TriState.True, TriState.False, TriState.True)
                            Else
                                e.Value = ""
                            End If
                        Else
                            'EURO
                            Dim value As Double = Scala_arrotonda_EURO(CType(e.Value, Long))
                            ' A stored euro value passes through Scala_arrotonda_EURO before the
                            ' zero test and the two-decimal display.
                            If value <> 0 _
                                        OrElse (Me.m_read_only _
                                            AndAlso e.ColumnIndex = Me.m_Idare _
                                            AndAlso riga_movimenti.IsOperazioneDare(CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idescrizione).Value, tipo_operazione)) _
                                            AndAlso CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Iavere).Value, Long) = 0) _
                                        OrElse (Me.m_read_only _
                                            AndAlso e.ColumnIndex = Me.m_Iavere _
                                            AndAlso riga_movimenti.IsOperazioneAvere(CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idescrizione).Value, tipo_operazione)) _
                                            AndAlso CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idare).Value, Long) = 0) Then
                                e.Value = FormatNumber(value, 2, TriState.True, TriState.False, TriState.True)
                            Else
                                e.Value = ""
                            End If
                        End If
                        e.FormattingApplied = True
                    ' Dates before year 1900 display blank. These include New Date(0), which
                    ' DefaultValuesNeeded and Load use as an empty date, and RowValidated relies
                    ' on that blank text to find rows without dates.
                    Case Me.m_Idata, Me.m_Ivaluta, Me.m_Idisponibilità
                        Dim value As DateTime = CType(e.Value, DateTime)
                        If value.Year >= 1900 Then
                            e.Value = value.ToString(DTFI.ShortDatePattern)
                        Else
                            e.Value = ""
                        End If
                        e.FormattingApplied = True
                    ' Shown as the numeric code, a dash and its text, for example "3 - text".
                    ' CellValidating and the combo checks strip this form apart again.
                    Case Me.m_Idescrizione  'Colonna descrizione operazione
                        e.Value = CInt(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value).ToString & " - " & _
                                    riga_movimenti.descrizione2stringa(CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, tipo_operazione))
                        e.FormattingApplied = True
                    Case Me.m_Irimessa      'Colonna rimessa
                        e.Value = CInt(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value).ToString & " - " & _
                                    riga_movimenti.rimessa2stringa(CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, tipo_rimessa))
                        e.FormattingApplied = True
                    ' Notes pass through unchanged but are marked as formatted.
                    Case Me.m_Inota         'Colonna della nota
                        e.FormattingApplied = True
                End Select
            Catch Exc As FormatException
                e.FormattingApplied = False
            End Try
        End If
    End Sub
    'OTHER EVENTS HANDLING
    'Clear Cell Error
    Protected Sub m_movimenti_DataGrid_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_movimenti_DataGrid.CellEndEdit
        If IsNothing(e) Or Me.m_read_only Then
            Exit Sub
        End If
        ' Once the edit ends, this clears the error text that CellValidating set, and ends any
        ' direct combo write.
        Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = Nothing
        Me.m_fast_combo = False
    End Sub
    ''' <summary>
    ''' Builds the stored value from m_validated_value rather than from e.Value, so it relies on
    ''' CellValidating having just validated this same cell.
    ''' </summary>
    Protected Sub m_movimenti_DataGrid_CellParsing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellParsingEventArgs) Handles m_movimenti_DataGrid.CellParsing
        If IsNothing(e) Or Me.m_read_only Then
            Exit Sub
        End If
        Try
            Select Case e.ColumnIndex
                Case Me.m_Idare, Me.m_Iavere, Me.m_IrettBanca, Me.m_IrettRicalc
                    ' Euro amounts are stored as Long millionths, so 12.34 becomes 12340000; lire
                    ' go in unchanged.
                    If Me.m_tipo_valuta = VALUTA_EURO Then
                        e.Value = CLng(1000000 * CDbl(m_validated_value))
                    Else
                        e.Value = CLng(m_validated_value)
                    End If
                Case Me.m_Idata, Me.m_Ivaluta
                    e.Value = CDate(m_validated_value)
                Case Me.m_Idescrizione
                    e.Value = CType(m_validated_value, tipo_operazione)
                Case Me.m_Irimessa
                    e.Value = CType(m_validated_value, tipo_rimessa)
                Case Me.m_Inota
                    e.Value = Trim(CType(m_validated_value, String))
            End Select
            ' ParsingApplied makes the grid take e.Value as it is; columns with no case here keep
            ' e.Value as it arrived.
            e.ParsingApplied = True
        Catch ex As FormatException
            e.ParsingApplied = False
        End Try
    End Sub
    Protected Sub m_movimenti_DataGrid_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles m_movimenti_DataGrid.CellValidating
        Dim d_value As Double
        Dim l_value As Long
        Dim s_val As String
        Dim combo_index As Integer
        Dim data_value As DateTime
        Dim err_msg As String = ""
        Dim errore_presente As Boolean = False

        ' Nothing is checked in read-only mode, or while PreviewKeyDown is writing a combo value
        ' directly.
        If IsNothing(e) Or Me.m_read_only Or Me.m_fast_combo Then
            Exit Sub
        End If
        e.Cancel = False
        ' FormattedValue here is the text being committed; it is trimmed before any test.
        If Not e.FormattedValue Is Nothing Then
            s_val = Trim(CType(e.FormattedValue, String))
            Try
                Select Case e.ColumnIndex
                    Case Me.m_Idare, Me.m_Iavere
                        ' An empty amount means zero.
                        If String.IsNullOrEmpty(s_val) Then
                            Me.m_validated_value = 0
                        ElseIf Me.m_tipo_valuta = VALUTA_LIRE Then
                            'LIRE
                            If Not Long.TryParse(s_val, NumberStyles.AllowLeadingWhite Or _
                                                    NumberStyles.AllowTrailingWhite Or _
                                                    NumberStyles.AllowLeadingSign Or _
                                                    NumberStyles.AllowThousands, _
                                                    STILE_CULTURA, l_value) OrElse l_value > riga_movimenti.MAX_VALUE_LIRA Then
                                ' Lire accept only whole numbers, with an optional sign and
                                ' thousands separators under STILE_CULTURA, up to MAX_VALUE_LIRA.
                                ' On failure m_validated_value still takes l_value, but the
                                ' Finally block cancels the edit.
                                err_msg = "Valore in Lire non corretto"
                                errore_presente = True
                            End If
                            Me.m_validated_value = l_value
                        Else
                            'EURO
                            If Not Double.TryParse(s_val, NumberStyles.AllowLeadingWhite Or _
                                                    NumberStyles.AllowTrailingWhite Or _
                                                    NumberStyles.AllowLeadingSign Or _
                                                    NumberStyles.AllowDecimalPoint Or _
                                                    NumberStyles.AllowThousands, _
                                                    STILE_CULTURA, d_value) OrElse d_value > riga_movimenti.MAX_VALUE_EURO Then
                                ' Euro also accepts a decimal point, and the limit MAX_VALUE_EURO
                                ' is compared in euro units.
                                err_msg = "Valore in Euro non corretto"
                                errore_presente = True
                            End If
                            Me.m_validated_value = d_value
                        End If
                        'COMPLETA LA GESTIONE DEL DATO IN MODALITà EURO
                        'Il dato è sotto la soglia di errore
                        'Un valore negativo anche nullo non è consentito
                        If errore_presente = False AndAlso CDbl(Me.m_validated_value) < 0 Then
                            err_msg = "Valore negativo non ammesso"
                            errore_presente = True
                        End If

                    ' Adjustments are parsed like amounts but may be negative, and their limit
                    ' applies to the absolute value. So -1500 is accepted whenever 1500 is within
                    ' the limit.
                    Case Me.m_IrettBanca, Me.m_IrettRicalc      'COLONNE RETTIFICA
                        If String.IsNullOrEmpty(s_val) Then
                            Me.m_validated_value = 0
                            Exit Sub    'verrà successivamente rilevato come errore di parsing
                        ElseIf Me.m_tipo_valuta = VALUTA_LIRE Then
                            'LIRE
                            If Not Long.TryParse(s_val, NumberStyles.AllowLeadingWhite Or _
                                                    NumberStyles.AllowTrailingWhite Or _
                                                    NumberStyles.AllowLeadingSign Or _
                                                    NumberStyles.AllowThousands, _
                                                    STILE_CULTURA, l_value) OrElse Math.Abs(l_value) > riga_movimenti.MAX_VALUE_LIRA Then
                                'errore
                                err_msg = "Valore in Lire non corretto"
                                errore_presente = True
                            End If
                            Me.m_validated_value = l_value
                            Exit Sub
                        Else
                            'EURO
                            If Not Double.TryParse(s_val, NumberStyles.AllowLeadingWhite Or _
                                                    NumberStyles.AllowTrailingWhite Or _
                                                    NumberStyles.AllowLeadingSign Or _
                                                    NumberStyles.AllowDecimalPoint Or _
                                                    NumberStyles.AllowThousands, _
                                                    STILE_CULTURA, d_value) OrElse Math.Abs(d_value) > riga_movimenti.MAX_VALUE_EURO Then
                                'errore
                                err_msg = "Valore in Euro non corretto"
                                errore_presente = True
                            End If
                            Me.m_validated_value = d_value
                            Exit Sub
                        End If
                    Case Me.m_Idata
                        If String.IsNullOrEmpty(s_val) Then
                            ' An empty date keeps the cell's current value, so clearing the text
                            ' does not erase the date.
                            Me.m_validated_value = Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idata).Value
                            Exit Sub
                        End If
                        ' CalcolaData receives the quarter's year when a quarter is bound and -1
                        ' otherwise; this column's tooltip allows day and month alone.
                        If Not IsNothing(Me.m_trimestre) AndAlso Not CalcolaData(s_val, data_value, Me.m_trimestre.anno) _
                        OrElse IsNothing(Me.m_trimestre) AndAlso Not CalcolaData(s_val, data_value, -1) Then
                            err_msg = "Data non valida"
                            errore_presente = True
                        End If
                        ' Operation dates must fall within the quarter's solar bounds. The range
                        ' tests run only if the text parsed.
                        If Not errore_presente And data_value < Me.m_data_inizio_solare Then
                            err_msg = "Data operazione antecedente all'inizio del trimestre"
                            errore_presente = True
                        End If
                        If Not errore_presente And data_value > Me.m_data_fine_solare Then
                            err_msg = "Data operazione successiva alla fine del trimestre"
                            errore_presente = True
                        End If
                        Me.m_validated_value = data_value
                        Exit Sub
                    Case Me.m_Ivaluta
                        If String.IsNullOrEmpty(s_val) Then
                            Me.m_validated_value = Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Ivaluta).Value
                            Exit Sub
                        End If
                        ' The value date gets no quarter range check and is parsed with -1,
                        ' matching its tooltip, which asks for day, month and year.
                        If Not CalcolaData(s_val, data_value, -1) Then
                            err_msg = "Data non valida"
                            errore_presente = True
                        End If
                        Me.m_validated_value = data_value
                        Exit Sub
                    Case Me.m_Idescrizione  'Colonna descrizione operazione
                        ' InStr gives the 1-based start of " - ", or 0 when it is absent. For "12
                        ' - abc" it is 3. Combo mode keeps Right$(text, 8 - 3 - 2), which is
                        ' "abc"; text mode keeps Left$(text, 2), which is "12".
                        combo_index = InStr(s_val, " - ")
                        If Not EDITING_DESCRIZIONE_TEXT Then
                            'COMBOBOX
                            If combo_index > 0 Then
                                s_val = Microsoft.VisualBasic.Right$(s_val, Microsoft.VisualBasic.Len(s_val) - combo_index - 2)
                            End If
                            errore_presente = verifica_combo_descrizione(s_val, _
                                                                     e.RowIndex, e.ColumnIndex, _
                                                                     Me.m_validated_value, err_msg)
                        Else
                            'TEXTBOX
                            If combo_index > 0 Then
                                s_val = Microsoft.VisualBasic.Left$(s_val, combo_index - 1)
                            End If
                            ' In text mode the kept part must be a whole number before it reaches
                            ' verifica_combo_descrizione; combo_index is reused as the TryParse
                            ' target.
                            If String.IsNullOrEmpty(s_val) _
                            OrElse Not Integer.TryParse(s_val, combo_index) Then
                                'Equivale all'evento ESC
                                e.Cancel = True
                            Else
                                errore_presente = verifica_combo_descrizione(s_val, _
                                                                e.RowIndex, e.ColumnIndex, _
                                                                Me.m_validated_value, err_msg)
                            End If
                        End If
                        Exit Sub
                    Case Me.m_Irimessa      'Colonna rimessa
                        ' Rimessa text is cut the same way as in combo mode and is always checked
                        ' by verifica_combo_rimessa.
                        combo_index = InStr(s_val, " - ")
                        If combo_index > 0 Then
                            s_val = Microsoft.VisualBasic.Right$(s_val, Microsoft.VisualBasic.Len(s_val) - combo_index - 2)
                        End If
                        errore_presente = verifica_combo_rimessa(s_val, _
                                                             e.RowIndex, e.ColumnIndex, _
                                                             Me.m_validated_value, err_msg)
                        Exit Sub
                    Case Me.m_Inota         'Colonna della nota
                        ' The note is stored already trimmed, and CellParsing trims it once more.
                        Me.m_validated_value = s_val
                        Exit Sub
                End Select
            Catch Exc As Exception
                ' Any exception in the cases above becomes one generic error, which the Finally
                ' block reports like the others.
                errore_presente = True
                err_msg = "Errore di runtime nella conversione numerica del valore inserito."
            Finally
                ' Every Exit Sub inside the Try still passes through this Finally block. So each
                ' case that set errore_presente gets the message, the error icon and the cancel, even
                ' when it left early.
                If errore_presente Then
                    MsgBox(err_msg, MsgBoxStyle.Critical, MSG0x0000)
                    Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Valore non corretto"
                    e.Cancel = True
                End If
            End Try
        End If
    End Sub
    'Gestione errori inserimento combobox generico
    Protected Overridable Function verifica_combo_descrizione(ByVal value As String, _
                                                              ByVal RowIndex As Integer, _
                                                              ByVal ColumnIndex As Integer, _
                                                              ByRef validated_value As Object, _
                                                              ByRef err_msg As String) As Boolean
        ' Returns True on error and False on success, and fills validated_value only on success.
        ' Besides parsing the code, it requires the code to agree with the row's amounts: a
        ' Dare-type operation needs Dare at least equal to Avere, and an Avere-type one needs
        ' Avere at least equal to Dare. Example: Dare 0, Avere 100 and a Dare-type code are
        ' refused. Being Overridable, derived classes can change these rules for both
        ' CellValidating and PreviewKeyDown.
        Dim o_codice As tipo_operazione

        err_msg = ""
        If Not riga_movimenti.tipo_operazione_TryParse(value, o_codice) Then
            err_msg = "Codice operazione non valido."
            Return True
        ElseIf riga_movimenti.IsOperazioneDare(o_codice) _
                AndAlso CDbl(Me.m_movimenti_DataGrid.Rows(RowIndex).Cells(Me.m_Idare).Value) < _
                CDbl(Me.m_movimenti_DataGrid.Rows(RowIndex).Cells(Me.m_Iavere).Value) Then
            err_msg = "La descrizione operazione selezionata è una voce in Dare ma ciò è in disaccordo con i valori attuali di Dare/Avere."
            Return True
        ElseIf riga_movimenti.IsOperazioneAvere(o_codice) _
                AndAlso CDbl(Me.m_movimenti_DataGrid.Rows(RowIndex).Cells(Me.m_Idare).Value) > _
                CDbl(Me.m_movimenti_DataGrid.Rows(RowIndex).Cells(Me.m_Iavere).Value) Then
            err_msg = "La descrizione operazione selezionata è una voce in Avere ma ciò è in disaccordo con i valori attuali di Dare/Avere."
            Return True
        End If
        validated_value = o_codice
        Return False
    End Function
    'Gestione errori inserimento combobox rimessa
    Protected Overridable Function verifica_combo_rimessa(ByVal value As String, _
                                                          ByVal RowIndex As Integer, _
                                                          ByVal ColumnIndex As Integer, _
                                                          ByRef validated_value As Object, _
                                                          ByRef err_msg As String) As Boolean
        ' Same True-on-error convention as verifica_combo_descrizione, but only the code itself is
        ' checked, not the amounts.
        Dim r_codice As tipo_rimessa
        err_msg = ""
        If Not riga_movimenti.tipo_rimessa_TryParse(value, r_codice) Then
            err_msg = "Codice condizione rimessa non valido."
            Return True
        End If
        validated_value = r_codice
        Return False
    End Function
    'Update Posizione, alcuni controlli di validazione dell'ordine
    'e un abbozzo di controllo di ordine per quanto riguarda valuta e data dell'operazione
    Protected Overridable Sub m_movimenti_DataGrid_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles m_movimenti_DataGrid.RowsRemoved
        ' Mono also raises this when it takes away its placeholder row, the last one, and when it
        ' clears the rows (setup, the list shown again or sorted), leaving its placeholder row
        ' while the list, if any, keeps its items: neither is a removal of data. Mono's clearing
        ' leaves no current cell (an empty list too, when the grid is bound or its handle created);
        ' a removed row moves it to a row left.
        If Me.m_movimenti_DataGrid.Rows.Count > e.RowIndex _
            AndAlso Not (SU_MONO _
                         AndAlso (IsNothing(Me.m_movimenti_DataGrid.DataSource) OrElse IsNothing(Me.m_movimenti_DataGrid.CurrentCell) OrElse Me.m_movimenti_DataGrid.Rows.Count - 1 < CType(Me.m_movimenti_DataGrid.DataSource, MyBindingList(Of riga_movimenti)).Count)) Then
            Me.m_modified_controls = True   'Modifica di controlli: indica la presenza di dati variati non salvati
            ' Positions are renumbered only in edit mode; in read-only mode a removal only marks
            ' the change.
            If Me.m_Iposizione >= 0 AndAlso Not Me.m_read_only Then
                Dim conto_movimenti As MyBindingList(Of riga_movimenti) = CType(Me.m_movimenti_DataGrid.DataSource, MyBindingList(Of riga_movimenti))
                If Not IsNothing(conto_movimenti) Then
                    ' In a position-ascending view, the items from the removed index to the last
                    ' data row each lose one. Example: positions 1 to 5 and row 1 removed leave
                    ' four data rows, the loop runs from index 3 down to 1, and 3, 4, 5 become 2,
                    ' 3, 4.
                    If Me.m_movimenti_DataGrid.SortedColumn Is Me.m_movimenti_DataGrid.Columns(Me.m_Iposizione) _
                    AndAlso Me.m_movimenti_DataGrid.SortOrder = SortOrder.Ascending Then
                        Dim i As Integer
                        Dim b_row As riga_movimenti
                        For i = (Me.m_movimenti_DataGrid.Rows.Count - 2) To (e.RowIndex) Step -1
                            b_row = conto_movimenti.Item(i)
                            b_row.posizione -= 1
                        Next
                    ElseIf Me.m_movimenti_DataGrid.SortedColumn Is Me.m_movimenti_DataGrid.Columns(Me.m_Iposizione) _
                        AndAlso Me.m_movimenti_DataGrid.SortOrder = SortOrder.Descending Then
                        ' In a descending view, the items above the removed row hold the higher
                        ' positions, so each of them loses one.
                        Dim i As Integer
                        Dim b_row As riga_movimenti
                        For i = e.RowIndex - 1 To 0 Step -1
                            b_row = conto_movimenti.Item(i)
                            b_row.posizione -= 1
                        Next
                    Else
                        ' In any other order the grid is sorted by position, renumbered 1, 2, 3 in
                        ' list order, and then put back in the previous column and direction. With
                        ' no sorted column it stays sorted by position.
                        Dim colonna_ordinata As DataGridViewColumn = Me.m_movimenti_DataGrid.SortedColumn
                        Dim direzione_ordinata As System.ComponentModel.ListSortDirection
                        If Me.m_movimenti_DataGrid.SortOrder = SortOrder.Descending Then
                            direzione_ordinata = System.ComponentModel.ListSortDirection.Descending
                        Else
                            direzione_ordinata = System.ComponentModel.ListSortDirection.Ascending
                        End If
                        Me.m_movimenti_DataGrid.Sort(Me.m_movimenti_DataGrid.Columns(Me.m_Iposizione), System.ComponentModel.ListSortDirection.Ascending)
                        Dim p_val As Integer = 0
                        Dim riga_movimento As riga_movimenti
                        For Each riga_movimento In conto_movimenti
                            p_val += 1
                            riga_movimento.posizione = p_val
                        Next
                        If Not IsNothing(colonna_ordinata) Then
                            Me.m_movimenti_DataGrid.Sort(colonna_ordinata, direzione_ordinata)
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    'Controllo di coerenza dei valori modificati nella riga
    Protected Overridable Sub m_movimenti_DataGrid_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_movimenti_DataGrid.CellValueChanged
        If IsNothing(e) Or Me.m_read_only Then
            Exit Sub
        End If

        ' The empty new row is ignored unless the change came from a direct combo write.
        If Not Me.m_fast_combo And e.RowIndex >= Me.m_movimenti_DataGrid.Rows.Count - 1 Then
            Exit Sub
        End If
        Me.m_modified_controls = True
        Me.m_modified_cell = True

        Select Case e.ColumnIndex
            Case Me.m_Idescrizione
                'Nothing to do
            Case Me.m_Irimessa
                ' Any rimessa other than tipo_rimessa.mai on a row where Dare exceeds Avere
                ' triggers a notification through GestisciNotifiche, and the value is kept.
                Dim rimessa_inserita As tipo_rimessa = CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Irimessa).Value, tipo_rimessa)
                If rimessa_inserita <> tipo_rimessa.mai _
                        And CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idare).Value) > _
                        CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Iavere).Value) Then
                    GestisciNotifiche(Me.m_movimenti_DataGrid, e.RowIndex, _
                                    "La descrizione rimessa si riferisce a una voce in Avere in disaccordo con gli attuali valori di Dare/Avere, verificare con attenzione.", _
                                    MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                End If
            Case Me.m_Idare, Me.m_Iavere
                ' When Dare or Avere change while an adjustment is already set, the message names
                ' the non-zero adjustment or adjustments.
                If Me.m_IrettBanca >= 0 And Me.m_IrettRicalc >= 0 Then
                    If CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_IrettBanca).Value) <> 0 And _
                                CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_IrettRicalc).Value) = 0 Then
                        GestisciNotifiche(Me.m_movimenti_DataGrid, e.RowIndex, _
                                        "I valori Dare/Avere sono cambiati, verificare il valore di Rettifica Banca.", _
                                        MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                    ElseIf CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_IrettBanca).Value) = 0 And _
                                CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_IrettRicalc).Value) <> 0 Then
                        GestisciNotifiche(Me.m_movimenti_DataGrid, e.RowIndex, _
                                        "I valori Dare/Avere sono cambiati, verificare il valore di Rettifica Ricalcolo.", _
                                        MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                    ElseIf CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_IrettBanca).Value) <> 0 And _
                                CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_IrettRicalc).Value) <> 0 Then
                        GestisciNotifiche(Me.m_movimenti_DataGrid, e.RowIndex, _
                                        "I valori Dare/Avere sono cambiati, verificare i valori di Rettifica Banca e Rettifica Ricalcolo.", _
                                        MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                    End If
                End If

                'in seguito a modifiche di dare/avere...
                Dim pre_operazione As tipo_operazione = CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idescrizione).Value, tipo_operazione)
                ' If the operation type no longer agrees with the amounts, the description is
                ' reset to the generic code; an example is a Dare-type row with Dare 0 whose Avere
                ' becomes 100. Writing the description raises this event again for the description
                ' column, where nothing is done.
                If riga_movimenti.IsOperazioneDare(pre_operazione) AndAlso CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idare).Value) < _
                                CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Iavere).Value) Then
                    'Allinea specificamente la descrizione operazione. Tiro a indovinare l'utente
                    Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idescrizione).Value = tipo_operazione.generica_data_valuta
                    GestisciNotifiche(Me.m_movimenti_DataGrid, e.RowIndex, _
                                    "Non risultando una voce in Dare, per i valori attuali di Dare/Avere, la descrizione operazione è stata modificata in '" & _
                                    riga_movimenti.descrizione2stringa(CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idescrizione).Value, tipo_operazione)) & "'", _
                                    MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                End If
                If riga_movimenti.IsOperazioneAvere(pre_operazione) AndAlso CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idare).Value) > _
                                CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Iavere).Value) Then
                    'Allinea specificamente la descrizione operazione. Tiro a indovinare l'utente
                    Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idescrizione).Value = tipo_operazione.generica_data_valuta
                    GestisciNotifiche(Me.m_movimenti_DataGrid, e.RowIndex, _
                                    "Non risultando una voce in Avere, per i valori attuali di Dare/Avere, la descrizione operazione è stata modificata in '" & _
                                    riga_movimenti.descrizione2stringa(CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idescrizione).Value, tipo_operazione)) & "'", _
                                    MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                End If

            ' An adjustment larger in absolute value than the absolute value of Dare minus Avere
            ' is flagged. With Dare 100 and Avere 0, an adjustment of -150 triggers the notice and
            ' -100 does not.
            Case Me.m_IrettBanca
                If Math.Abs(CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_IrettBanca).Value)) > _
                    (Math.Abs(CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idare).Value) - _
                              CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Iavere).Value))) Then
                    GestisciNotifiche(Me.m_movimenti_DataGrid, e.RowIndex, _
                                    "Il valore assoluto di Rettifica Banca è maggiore del valore assoluto della differenza tra Dare e Avere. Verificare con attenzione.", _
                                    MsgBoxStyle.Exclamation, MSG0x0000, "", False)

                End If
            ' Same test, applied to the recalculation adjustment.
            Case Me.m_IrettRicalc
                If Math.Abs(CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_IrettRicalc).Value)) > _
                    (Math.Abs(CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idare).Value) - _
                              CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Iavere).Value))) Then
                    GestisciNotifiche(Me.m_movimenti_DataGrid, e.RowIndex, _
                                    "Il valore assoluto di Rettifica Ricalcolo è maggiore del valore assoluto della differenza tra Dare e Avere. Verificare con attenzione.", _
                                    MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                End If
            Case Me.m_Idata
                Dim evento_flag As Boolean = False
                ' The operation date is compared with the previous row and, when there is one,
                ' with the next data row; the bound Rows.Count - 2 leaves out the new row.
                ' Example: dates 10, 5, 12 with the middle one edited trigger the notice, since 5
                ' comes before 10.
                If e.RowIndex > 0 AndAlso CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idata).Value, Date) < _
                                CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex - 1).Cells(Me.m_Idata).Value, Date) Then
                    evento_flag = True
                End If
                If (e.RowIndex < (Me.m_movimenti_DataGrid.Rows.Count - 2)) AndAlso _
                    CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex + 1).Cells(Me.m_Idata).Value, Date) < _
                                CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idata).Value, Date) Then
                    evento_flag = True
                End If
                If evento_flag Then
                    GestisciNotifiche(Me.m_movimenti_DataGrid, e.RowIndex, _
                                    "La data operazione inserita è antecedente a quella della riga precedente ovvero successiva a quella della riga seguente. I dati di questo conto movimenti saranno comunque sottoposti a ordinamento per data operazione e valuta, ma è opportuno verificare con attenzione.", _
                                    MsgBoxStyle.Exclamation, MSG0x0000, "", False)
                End If
            Case Me.m_Ivaluta
        End Select
    End Sub
    'Valori predefiniti della nuova riga in fondo alla griglia
    Protected Overridable Sub m_movimenti_DataGrid_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles m_movimenti_DataGrid.DefaultValuesNeeded
        ' Fills the new row's cells with defaults. The flag is saved first so that these writes by
        ' code do not count as user changes.
        Dim old_modified_controls_flag As Boolean = Me.m_modified_controls
        Dim d1, d2 As Date

        ' New Date(0) falls in year 1, which CellFormatting displays blank.
        d1 = New Date(0)
        d2 = d1

        ' Only the last, placeholder row gets defaults, and only in edit mode.
        If e.Row.Index < Me.m_movimenti_DataGrid.Rows.Count - 1 Or Me.m_read_only Then
            Exit Sub
        ElseIf e.Row.Index = 0 Then
            ' The first row starts on the quarter's first solar day; later rows copy the previous
            ' row's operation date into both dates.
            d1 = Me.m_data_inizio_solare
            d2 = d1
        Else
            d1 = CType(Me.m_movimenti_DataGrid.Rows(e.Row.Index - 1).Cells(Me.m_Idata).Value, Date)
            d2 = d1
        End If

        With Me.m_movimenti_DataGrid.Rows(e.Row.Index)
            ' Position index + 1 assumes the grid is in position order.
            If Me.m_Iposizione >= 0 Then .Cells(Me.m_Iposizione).Value = e.Row.Index + 1
            .Cells(Me.m_Idata).Value = d1
            .Cells(Me.m_Ivaluta).Value = d2
            ' 0L keeps the amount cells Long, the type that CellParsing and the formatters work
            ' with.
            .Cells(Me.m_Idare).Value = 0L
            .Cells(Me.m_Iavere).Value = 0L
            .Cells(Me.m_Idescrizione).Value = tipo_operazione.generica_data_valuta
            .Cells(Me.m_Irimessa).Value = DEFAULT_RIMESSA_MOVIMENTI
            If Me.m_IrettBanca >= 0 Then
                .Cells(Me.m_IrettBanca).Value = 0L
            End If
            If Me.m_IrettRicalc >= 0 Then
                .Cells(Me.m_IrettRicalc).Value = 0L
            End If
            .Cells(Me.m_Inota).Value = ""
        End With

        Me.m_modified_controls = old_modified_controls_flag    'Evento non generato da modifica diretta dell'utente
    End Sub
    'This method clears the error icon no more necessary since last keydown
    'and validates the row only if something is changed
    Protected Overridable Sub m_movimenti_DataGrid_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_movimenti_DataGrid.RowValidated
        ' Static locals keep their values across calls on this instance. The two notification
        ' flags are handed to GestisciNotifiche together with its "keep receiving this message?"
        ' question. msg_possibile_riuso holds the index of the last row checked, so validating the
        ' same row twice in a row does not repeat the notices; -100 matches no row.
        Static ultima_riga_avere_dare_zero As Boolean = False
        Static ultima_riga_too_many_giorni_valuta As Boolean = False
        Static msg_possibile_riuso As Integer = -100

        If Me.m_read_only Or Not Me.m_modified_cell Then
            msg_possibile_riuso = -100 'qui è il momento di resettare ogni cosa, praticamente in un nuovo enter sulla griglia
            Exit Sub
        End If
        ' Cleared first, so the checks run once per change.
        Me.m_modified_cell = False

        ' If the validated data row shows a blank operation or value date, every data row from the
        ' end down to it that shows a blank date is removed from the list. Working from the bottom
        ' up keeps the indices still to visit valid, and the j <= Count - 1 test skips grid rows
        ' that have no list item.
        If e.RowIndex >= 0 And e.RowIndex <= Me.m_movimenti_DataGrid.Rows.Count - 2 _
            AndAlso ((CStr(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idata).FormattedValue)) = "" _
                    Or (CStr(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Ivaluta).FormattedValue)) = "") Then
            Dim conto_movimenti As MyBindingList(Of riga_movimenti) = CType(Me.m_movimenti_DataGrid.DataSource, MyBindingList(Of riga_movimenti))
            Dim j As Integer
            For j = Me.m_movimenti_DataGrid.Rows.Count - 2 To e.RowIndex Step -1
                If ((CStr(Me.m_movimenti_DataGrid.Rows(j).Cells(Me.m_Idata).FormattedValue)) = "" _
                        Or (CStr(Me.m_movimenti_DataGrid.Rows(j).Cells(Me.m_Ivaluta).FormattedValue)) = "") _
                    AndAlso j <= conto_movimenti.Count - 1 Then
                    conto_movimenti.RemoveAt(j)
                    If j > 0 Then
                        ' The row above a removed one is selected.
                        Me.m_movimenti_DataGrid.Rows(j - 1).Selected = True
                    End If
                End If
            Next
            MsgBox("Uno o più righe non avevano data operazione e/o data valuta e quindi sono state eliminate.", MsgBoxStyle.Exclamation, MSG0x0000)
            Exit Sub
        End If

        If e.RowIndex < Me.m_movimenti_DataGrid.Rows.Count - 1 And e.RowIndex <> msg_possibile_riuso Then
            'Avere - Dare nullo in riga con cella valuta modificata
            If CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idare).Value) = 0 And CDbl(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Iavere).Value) = 0 Then
                GestisciNotifiche(Me.m_movimenti_DataGrid, e.RowIndex, _
                                "L'ultimo movimento inserito presenta valori nulli sia in Dare sia in Avere. Verificare con attenzione.", _
                                MsgBoxStyle.Exclamation, MSG0x0000, _
                                "Vuoi continuare a ricevere questo messaggio anche per gli eventuali casi successivi?", _
                                ultima_riga_avere_dare_zero)
            End If
            Dim nuova_riga_operazione As tipo_operazione = CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idescrizione).Value, tipo_operazione)
            If Not (riga_movimenti.IsOperazioneDare(nuova_riga_operazione) Or riga_movimenti.IsOperazioneAvere(nuova_riga_operazione)) Then
            End If
            ' The gap is measured in whole days in either direction. An operation on 1 March with
            ' value date 5 April gives -35 days; its absolute value 35 exceeds 30, so the notice
            ' appears.
            Dim differenza_giorni_valuta As System.TimeSpan = CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Idata).Value, DateTime) - _
                                                              CType(Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(Me.m_Ivaluta).Value, DateTime)
            If Math.Abs(differenza_giorni_valuta.Days) > CInt("30") Then
                GestisciNotifiche(Me.m_movimenti_DataGrid, e.RowIndex, _
                                "I giorni di differenza tra data operazione e data valuta dell'ultimo movimento inserito sono più di 30. Ciò è consentito ma è preferibile verificare con attenzione.", _
                                MsgBoxStyle.Exclamation, MSG0x0000, _
                                "Vuoi continuare a ricevere questo messaggio anche per gli eventuali casi successivi?", _
                                ultima_riga_too_many_giorni_valuta)
            End If
            'Descrizione_codice e Condizioni di rimessa scollegate dai valori di Dare/Avere
            'Ciò è verificato al più sull'ultima riga inserita
        End If
        ' Recorded even when this row's checks were skipped as a repeat, so the next consecutive
        ' validation of the same row stays silent too.
        msg_possibile_riuso = e.RowIndex
    End Sub
    'Controllo non editabilita delle colonne (sort)
    Protected Sub m_movimenti_DataGrid_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles m_movimenti_DataGrid.ColumnHeaderMouseClick
        ' In edit mode every column is Programmatic, so a header click reaches the sort here only
        ' after the user confirms.
        If Not IsNothing(e) Then
            If e.ColumnIndex < 0 Then
                Exit Sub
            End If
            If Not Me.m_read_only Then
                If Me.m_movimenti_DataGrid.Columns(e.ColumnIndex).SortMode <> DataGridViewColumnSortMode.Programmatic Then
                    Exit Sub
                End If
                If MsgBox("E' stato richiesto un ordinamento del conto movimenti secondo una specifica colonna. I dati saranno successivamente sottoposti a ordinamento per data operazione e valuta, vuoi comunque procedere?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
                    Exit Sub
                End If

                Dim direzione As System.ComponentModel.ListSortDirection
                ' The new direction reverses the grid's current sort order, whatever column that
                ' order belongs to. After an ascending sort on the data column, a first click on
                ' Dare sorts Dare descending.
                If Me.m_movimenti_DataGrid.SortOrder = SortOrder.Ascending Then
                    direzione = System.ComponentModel.ListSortDirection.Descending
                Else
                    direzione = System.ComponentModel.ListSortDirection.Ascending
                End If
                Me.m_movimenti_DataGrid.Sort(Me.m_movimenti_DataGrid.Columns(e.ColumnIndex), direzione)
                If direzione = System.ComponentModel.ListSortDirection.Ascending Then
                    ' A programmatic sort leaves the header glyph to the code, so it is set to
                    ' match.
                    Me.m_movimenti_DataGrid.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = SortOrder.Ascending
                Else
                    Me.m_movimenti_DataGrid.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = SortOrder.Descending
                End If
            End If
        End If

    End Sub
    'Intercetta il passo del'editing che precede i comboevent
    Protected Sub m_movimenti_DataGrid_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_movimenti_DataGrid.CurrentCellDirtyStateChanged
        ' When a combo cell in the description or rimessa column becomes dirty and has no error,
        ' the current cell moves to the next column and back. Leaving the cell commits the choice
        ' at once, so CellValueChanged runs while the combo is still in use. On Error Resume Next
        ' swallows failures such as there being no current cell.
        Dim myb_cell As DataGridViewCell = Me.m_movimenti_DataGrid.CurrentCell
        On Error Resume Next
        If Not Me.m_KeyDown_forced_down Then
            If myb_cell.ColumnIndex = Me.m_Idescrizione Or myb_cell.ColumnIndex = Me.m_Irimessa Then
                If String.IsNullOrEmpty(myb_cell.ErrorText) Then
                    Me.m_movimenti_DataGrid.CurrentCell = Me.m_movimenti_DataGrid.Rows(myb_cell.RowIndex).Cells(myb_cell.ColumnIndex + 1)  'ESC,TAB o eventualmente nulla
                    Me.m_movimenti_DataGrid.CurrentCell = myb_cell
                End If
            End If
        End If
    End Sub
    'Display error icon on right hand if need be
    Protected Sub m_movimenti_DataGrid_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles m_movimenti_DataGrid.CellPainting
        'NB: icona caricata una sola volta dalle risorse
        Static buffer_warning As Icon = My.Resources.warning
        ' Static locals: the icon is loaded once per instance, and the default background is
        ' captured at the first paint, before any cell colour is changed here.
        Static default_rowcell_backcolor As Color = Me.m_movimenti_DataGrid.RowsDefaultCellStyle.BackColor
        If e.RowIndex >= 0 Then
            ' Covers data rows only in edit mode, and every row in read-only mode, where the grid
            ' adds no new row.
            If (e.RowIndex < Me.m_movimenti_DataGrid.Rows.Count - 1 And Not Me.m_read_only) _
               Or (e.RowIndex <= Me.m_movimenti_DataGrid.Rows.Count - 1 And Me.m_read_only) Then

                Dim conto_movimenti As MyBindingList(Of riga_movimenti) = CType(Me.m_movimenti_DataGrid.DataSource, MyBindingList(Of riga_movimenti))
                ' A row with a message, while inline notifications are off, gets a warning icon in
                ' its header, with the message as tooltip, and the warning colour on its cells.
                ' Otherwise the tooltip and the colour are reset.
                If conto_movimenti.Item(e.RowIndex).HasMessaggio And Not ABILITA_NOTIFICHE_INSERIMENTO Then
                    If e.ColumnIndex = -1 Then
                        'Intera riga
                        Me.m_movimenti_DataGrid.Rows(e.RowIndex).HeaderCell.ToolTipText = conto_movimenti.Item(e.RowIndex).messaggio
                        ' The header is painted without its foreground, then the icon is drawn
                        ' centred: for a 40-pixel-wide cell and a 16-pixel icon it sits 12 pixels
                        ' in. Handled stops the grid from painting over it.
                        e.Paint(e.CellBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.ContentForeground)
                        Dim rettang_icon As Rectangle = New Rectangle(e.CellBounds.X + CInt((e.CellBounds.Width - buffer_warning.Width) / 2), e.CellBounds.Y + CInt((e.CellBounds.Height - buffer_warning.Height) / 2), buffer_warning.Width, buffer_warning.Height)
                        e.Graphics.DrawIcon(buffer_warning, rettang_icon)
                        e.Handled = True
                    Else
                        'Singola cella
                        Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = COLORE_WARNING_RIGHE
                    End If
                Else
                    If e.ColumnIndex = -1 Then
                        Me.m_movimenti_DataGrid.Rows(e.RowIndex).HeaderCell.ToolTipText = ""
                        Using font As New Font("Microsoft Sans Serif", 10)
                            Using stringBrush As New SolidBrush(Color.Black)
                                e.Graphics.DrawString("", font, stringBrush, e.CellBounds)
                            End Using
                        End Using
                    Else
                        ' Back colour restored to the default captured at the first paint.
                        Me.m_movimenti_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = default_rowcell_backcolor
                    End If
                    'Rimuovere i tooltip significa togliere anche quelli informativi
                    If ABILITA_NOTIFICHE_INSERIMENTO Then conto_movimenti.Item(e.RowIndex).messaggio = ""
                End If
            End If
        End If
    End Sub
    Protected Sub m_movimenti_DataGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_movimenti_DataGrid.CellClick
        'In this read_only mode only the left pane with sort glyphs of row header is active
        'so that nothing else works.
        If e.ColumnIndex = -1 And Me.m_read_only Then
            Exit Sub
        End If
        ' A click on a data row's header clears its message, which also removes the warning icon.
        ' Refresh repaints at once, and because the message is saved in the file, this counts as a
        ' change.
        If e.ColumnIndex = -1 AndAlso e.RowIndex >= 0 AndAlso e.RowIndex < Me.m_movimenti_DataGrid.Rows.Count - 1 Then
            Dim conto_movimenti As MyBindingList(Of riga_movimenti) = CType(Me.m_movimenti_DataGrid.DataSource, MyBindingList(Of riga_movimenti))
            If conto_movimenti.Item(e.RowIndex).HasMessaggio Then
                conto_movimenti.Item(e.RowIndex).messaggio = ""
                Me.m_movimenti_DataGrid.Refresh()
                Me.m_modified_controls = True
            End If
        End If
    End Sub
    Protected Sub m_movimenti_DataGrid_RowLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_movimenti_DataGrid.RowLeave
        If Me.m_read_only Then
            Exit Sub
        End If
        ' On leaving the last grid row, a list as long as the grid means that row has a list item
        ' behind it. That item is removed, so an untouched new row leaves no blank movement.
        If e.RowIndex = Me.m_movimenti_DataGrid.Rows.Count - 1 Then
            Dim conto_movimenti As MyBindingList(Of riga_movimenti) = CType(Me.m_movimenti_DataGrid.DataSource, MyBindingList(Of riga_movimenti))
            ' Mono leaves the placeholder row current while Use has the grid unbound, and raises
            ' this event when the list is bound again.
            If IsNothing(conto_movimenti) Then Exit Sub
            If conto_movimenti.Count = Me.m_movimenti_DataGrid.Rows.Count Then
                conto_movimenti.RemoveAt(conto_movimenti.Count - 1)
            End If
        End If
    End Sub
    'Overriding one CtrlKey handling event
    Protected Sub m_movimenti_DataGrid_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles m_movimenti_DataGrid.EditingControlShowing
        If Me.m_read_only Then
            Exit Sub
        End If
        Try
            ' Editing controls are reused from cell to cell, so each handler is removed before it
            ' is added, keeping exactly one subscription.
            If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
                Dim ctl_myTextBox As DataGridViewTextBoxEditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)
                RemoveHandler ctl_myTextBox.PreviewKeyDown, AddressOf m_movimenti_DataGrid_PreviewKeyDown
                AddHandler ctl_myTextBox.PreviewKeyDown, AddressOf m_movimenti_DataGrid_PreviewKeyDown

                RemoveHandler ctl_myTextBox.KeyPress, AddressOf m_movimenti_DataGrid_KeyPress
                AddHandler ctl_myTextBox.KeyPress, AddressOf m_movimenti_DataGrid_KeyPress

                RemoveHandler ctl_myTextBox.KeyDown, AddressOf m_movimenti_DataGrid_KeyDown
                AddHandler ctl_myTextBox.KeyDown, AddressOf m_movimenti_DataGrid_KeyDown
            ElseIf TypeOf e.Control Is DataGridViewComboBoxEditingControl Then
                Dim ctl_myComboBox As DataGridViewComboBoxEditingControl = CType(e.Control, DataGridViewComboBoxEditingControl)
                ' DropDown style lets the user type into the combo, which the key handling in
                ' PreviewKeyDown relies on.
                ctl_myComboBox.DropDownStyle = ComboBoxStyle.DropDown
                ' Mono selects only an item equal to the cell's text ("0 - Generica ..." is none),
                ' where .NET's box shows that text: under Mono the box is given it here.
                If SU_MONO Then ctl_myComboBox.Text = CStr(Me.m_movimenti_DataGrid.CurrentCell.FormattedValue)
                RemoveHandler ctl_myComboBox.PreviewKeyDown, AddressOf m_movimenti_DataGrid_PreviewKeyDown
                AddHandler ctl_myComboBox.PreviewKeyDown, AddressOf m_movimenti_DataGrid_PreviewKeyDown

                RemoveHandler ctl_myComboBox.KeyPress, AddressOf m_movimenti_DataGrid_KeyPress
                AddHandler ctl_myComboBox.KeyPress, AddressOf m_movimenti_DataGrid_KeyPress

                RemoveHandler ctl_myComboBox.KeyDown, AddressOf m_movimenti_DataGrid_KeyDown
                AddHandler ctl_myComboBox.KeyDown, AddressOf m_movimenti_DataGrid_KeyDown
            End If
        Catch
        End Try
    End Sub
    'Se si scrive un numero su una ComboBox si espande automaticamente
    'Nei DataGrid viene tradotto in un evento EditingControlShowing
    Protected Sub m_movimenti_DataGrid_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles m_movimenti_DataGrid.PreviewKeyDown
        ' Attached both to the grid and to each editing control, so sender tells which one raised
        ' the key.
        Dim myComboBox As MyComboBoxCell
        Dim err_msg As String = ""
        Static myb_row As Boolean = False
        Static myb_flag_down As Boolean = False
        Static myb_tasto_sospeso As Char

        ' This is the second phase of the last-row sequence started further down. The first typed
        ' key was stored in myb_tasto_sospeso and Down was sent to open the list. When that Down
        ' arrives, the stored key is sent back to the control, and the next key event only clears
        ' myb_flag_down.
        If TypeOf (sender) Is DataGridViewComboBoxEditingControl And myb_row Then
            myComboBox = CType(Me.m_movimenti_DataGrid.CurrentCell, MyComboBoxCell)
            If Not IsNothing(myComboBox) AndAlso myComboBox.IsInEditMode Then
                'Se riga non è l'ultima basta non prendere margine da questa vittoria
                If Me.m_movimenti_DataGrid.CurrentCellAddress.Y = Me.m_movimenti_DataGrid.Rows.Count - 1 Then
                    'Caso particolare
                    'Altrimenti se riga è l'ultima prova subito con il secondo tasto abbassa 
                    'senza che il secondo intercetti questo tasto sulla riga ormai mutata(in eliminazione)                    
                    If myb_flag_down Then
                        myb_flag_down = False   'Non aggiungere abbasso alla lista del precedente
                        Exit Sub        'Comando subito superato chiara evidente
                    ElseIf e.KeyCode = Keys.Down Then
                        myb_flag_down = True
                        ' The stored first key is replayed into the combo that the Down key has
                        ' just opened.
                        SendKeys.Send(myb_tasto_sospeso) 'Il keydown successivo funzionerà
                        Exit Sub
                    Else
                        myb_row = False
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' Each flag marks the key for KeyPress and KeyDown. IsInputKey makes the control receive
        ' keys it would otherwise treat as navigation or dialog keys.
        Me.m_KeyDown_forced_comma = False
        Me.m_KeyDown_forced_return = False
        Me.m_KeyDown_forced_esc = False
        Me.m_KeyDown_forced_del = False
        Me.m_KeyDown_forced_down = False
        If e.KeyCode = Keys.Decimal Then
            Me.m_KeyDown_forced_comma = True
            e.IsInputKey = True
        ElseIf e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            Me.m_KeyDown_forced_return = True
            e.IsInputKey = True
        ElseIf e.KeyCode = Keys.Escape Then
            Me.m_KeyDown_forced_esc = True
            e.IsInputKey = True
        ElseIf e.KeyCode = Keys.Delete Then
            Me.m_KeyDown_forced_del = True
            e.IsInputKey = True
        ElseIf e.KeyCode = Keys.Down Then
            'Per una riga già inserita forza entra in edit mode le colonne combobox
            If Me.m_movimenti_DataGrid.CurrentCellAddress.X = Me.m_Idescrizione Or m_movimenti_DataGrid.CurrentCellAddress.X = Me.m_Irimessa Then
                Me.m_KeyDown_forced_down = True
                e.IsInputKey = True
            End If
        End If

        ' A key that follows a combo commit or a replayed key is consumed here and goes no
        ' further.
        If myb_flag_down Then
            myb_flag_down = False
            Exit Sub
        End If

        If TypeOf (sender) Is DataGridViewComboBoxEditingControl Then
            myComboBox = CType(Me.m_movimenti_DataGrid.CurrentCell, MyComboBoxCell)
            If Not IsNothing(myComboBox) AndAlso myComboBox.IsInEditMode Then
                ' Enter, Tab and the side arrows in an open combo commit its text directly,
                ' checked by the same function CellValidating uses. If the code differs from the
                ' cell's, m_fast_combo is set and the value is written, so CellValidating skips
                ' the cell and CellValueChanged still processes it.
                If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Return OrElse e.KeyCode = Keys.Tab OrElse e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right Then
                    Dim d_control As DataGridViewComboBoxEditingControl = CType(sender, DataGridViewComboBoxEditingControl)
                    'La combo non si aggiorna se il mouse non la ha sorvolata (problema riscontrato su win7)
                    If Me.m_movimenti_DataGrid.CurrentCellAddress.X = Me.m_Idescrizione Then
                        If Not verifica_combo_descrizione(d_control.Text, _
                                                          Me.m_movimenti_DataGrid.CurrentCellAddress.Y, Me.m_movimenti_DataGrid.CurrentCellAddress.X, _
                                                          Me.m_validated_value, err_msg _
                                                          ) Then
                            If CType(Me.m_movimenti_DataGrid.CurrentCell.Value, Integer) _
                               <> CType(Me.m_validated_value, Integer) Then
                                'Suppressing standard CellValueChanged event overwriting m_movimenti_DataGrid_CellValueChanged contents
                                Me.m_fast_combo = True
                                Me.m_movimenti_DataGrid.CurrentCell.Value = CType(Me.m_validated_value, tipo_operazione)
                            End If
                        End If
                    ElseIf Me.m_movimenti_DataGrid.CurrentCellAddress.X = Me.m_Irimessa Then
                        If Not verifica_combo_rimessa(d_control.Text, _
                                                           Me.m_movimenti_DataGrid.CurrentCellAddress.Y, Me.m_movimenti_DataGrid.CurrentCellAddress.X, _
                                                           Me.m_validated_value, err_msg _
                                                           ) Then
                            If CType(Me.m_movimenti_DataGrid.CurrentCell.Value, Integer) _
                            <> CType(Me.m_validated_value, Integer) Then
                                'Suppressing standard CellValueChanged event overwriting m_movimenti_DataGrid_CellValueChanged contents
                                Me.m_fast_combo = True
                                Me.m_movimenti_DataGrid.CurrentCell.Value = CType(Me.m_validated_value, tipo_rimessa)
                            End If
                        End If
                    End If
                    ' The next key event only clears this flag.
                    myb_flag_down = True

                Else
                    'Blocca l'eventuale primo set descrizione in ultima riga se la descrizione è vuota
                    If Me.m_movimenti_DataGrid.CurrentCellAddress.Y = Me.m_movimenti_DataGrid.Rows.Count - 1 _
                        AndAlso e.KeyCode <> Keys.F4 _
                        AndAlso e.KeyCode <> Keys.Down _
                        AndAlso e.KeyCode <> Keys.Up _
                        AndAlso e.KeyCode <> Keys.Enter _
                        AndAlso e.KeyCode <> Keys.Return _
                        AndAlso e.KeyCode <> Keys.Tab _
                        AndAlso e.KeyCode <> Keys.Left _
                        AndAlso e.KeyCode <> Keys.Right Then

                        If String.IsNullOrEmpty(CStr(Me.m_movimenti_DataGrid.Rows(Me.m_movimenti_DataGrid.CurrentCellAddress.Y).Cells(Me.m_movimenti_DataGrid.CurrentCellAddress.X).GetEditedFormattedValue(Me.m_movimenti_DataGrid.CurrentCellAddress.Y, _
                            DataGridViewDataErrorContexts.CurrentCellChange))) Then
                            'Al passo successivo la combobox si apre liberamente
                            myb_row = True
                            myb_tasto_sospeso = ChrW(e.KeyCode)
                            SendKeys.Send("{DOWN}")
                        End If
                    End If

                End If

            End If
        End If
    End Sub
    'Nuova gestione dell'evento KeyPress
    'myb_tipo_valuta = 0 per le Lire
    'Consente l'inserimento della virgola in valori in LIRE
    Protected Sub m_movimenti_DataGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles m_movimenti_DataGrid.KeyPress
        ' The keypad decimal key types DECIMAL_SEPARATOR instead of its own character, in lire as
        ' in euro.
        If Me.m_KeyDown_forced_comma And (Me.m_tipo_valuta = VALUTA_EURO Or True) Then
            e.KeyChar = Chr(DECIMAL_SEPARATOR)
        End If
        ' Enter, Escape, Delete and a forced Down are acted on in KeyDown, so their characters are
        ' dropped here.
        If Me.m_KeyDown_forced_return _
            OrElse Me.m_KeyDown_forced_esc _
            OrElse Me.m_KeyDown_forced_del _
            OrElse Me.m_KeyDown_forced_down Then
            e.Handled = True
        End If
    End Sub
    'Nuova gestione dell'evento KeyDown
    Protected Overridable Sub m_movimenti_DataGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_movimenti_DataGrid.KeyDown
        Dim myb_cell As DataGridViewCell = Me.m_movimenti_DataGrid.CurrentCell
        ' Enter outside edit mode moves right by one column, stepping over one hidden column: from
        ' rimessa it skips the hidden rettifica banca and lands on rettifica ricalcolo. From the
        ' last column it goes to the first cell of the next row, and from the last row it returns
        ' to the top-left cell.
        If Me.m_KeyDown_forced_return Then
            ' Any error in this branch jumps to RETURN_ERROR.
            On Error GoTo RETURN_ERROR
            If Not IsNothing(myb_cell) AndAlso Not myb_cell.IsInEditMode Then
                If myb_cell.ColumnIndex < Me.m_movimenti_DataGrid.Columns.Count - 1 Then
                    Dim next_index As Integer = myb_cell.ColumnIndex + 1
                    If Not Me.m_movimenti_DataGrid.Columns(next_index).Visible AndAlso next_index < Me.m_movimenti_DataGrid.Columns.Count - 1 Then next_index += 1
                    Me.m_movimenti_DataGrid.CurrentCell = Me.m_movimenti_DataGrid.Rows(myb_cell.RowIndex).Cells(next_index)
                ElseIf myb_cell.RowIndex < Me.m_movimenti_DataGrid.Rows.Count - 1 Then
                    Me.m_movimenti_DataGrid.CurrentCell = Me.m_movimenti_DataGrid.Rows(myb_cell.RowIndex + 1).Cells(0)
                Else
                    Me.m_movimenti_DataGrid.CurrentCell = Me.m_movimenti_DataGrid.Rows(0).Cells(0)
                End If
            End If
            ' Enter is marked handled even in edit mode, where nothing else is done.
            e.Handled = True
            Me.m_KeyDown_forced_return = False
        ElseIf Me.m_KeyDown_forced_del Then
            ' Delete outside edit mode resets the cell to its default: amounts 0, the generic
            ' description, the default rimessa, an empty note. In edit mode, and in other columns
            ' such as dates, the key goes on to the control or the grid.
            e.Handled = True
            If myb_cell.IsInEditMode Then
                e.Handled = False
            ElseIf myb_cell.ColumnIndex = Me.m_Idare Or myb_cell.ColumnIndex = Me.m_Iavere _
                                         Or myb_cell.ColumnIndex = Me.m_IrettBanca Or myb_cell.ColumnIndex = Me.m_IrettRicalc Then
                Me.m_movimenti_DataGrid.Rows(myb_cell.RowIndex).Cells(myb_cell.ColumnIndex).Value = 0L
            ElseIf myb_cell.ColumnIndex = Me.m_Idescrizione Then
                Me.m_movimenti_DataGrid.Rows(myb_cell.RowIndex).Cells(myb_cell.ColumnIndex).Value = tipo_operazione.generica_data_valuta
            ElseIf myb_cell.ColumnIndex = Me.m_Irimessa Then
                Me.m_movimenti_DataGrid.Rows(myb_cell.RowIndex).Cells(myb_cell.ColumnIndex).Value = DEFAULT_RIMESSA_MOVIMENTI
            ElseIf myb_cell.ColumnIndex = Me.m_Inota Then
                Me.m_movimenti_DataGrid.Rows(myb_cell.RowIndex).Cells(myb_cell.ColumnIndex).Value = ""
            Else
                e.Handled = False
            End If
            Me.m_KeyDown_forced_del = False

        ElseIf Me.m_KeyDown_forced_down AndAlso _
                        Not myb_cell.IsInEditMode _
                        Then
            'E' necessario cambiare leggermente la selezione attuale ottenuta da esercizi
            'inattiva quí altrimenti fa un danno tra MeDD.Keydown e MeDD.CellValueChanged
            Me.m_movimenti_DataGrid.CurrentCell = Me.m_movimenti_DataGrid.Rows(myb_cell.RowIndex).Cells(myb_cell.ColumnIndex)
            ' Marked handled so the grid does not act on the Down key itself; the list is opened
            ' below instead.
            e.Handled = True
            Me.m_KeyDown_forced_down = False
            ' Mono's SendKeys sends F4 as the letter s (X11 keycode of the keysym 0x73): the list
            ' is opened as F4 opens it.
            If Not SU_MONO Then
                SendKeys.Send("{F4}")
            ElseIf Me.m_movimenti_DataGrid.BeginEdit(True) Then
                CType(Me.m_movimenti_DataGrid.EditingControl, ComboBox).DroppedDown = True
            End If
        ElseIf Me.m_KeyDown_forced_esc Then
            ' Escape is only swallowed here.
            e.Handled = True
            Me.m_KeyDown_forced_esc = False
        End If
        Exit Sub

RETURN_ERROR:
        ' Any failure in the Enter move falls back to the top-left cell.
        e.Handled = True
        Me.m_KeyDown_forced_return = False
        Me.m_movimenti_DataGrid.CurrentCell = Me.m_movimenti_DataGrid.Rows(0).Cells(0)
    End Sub

    'SALVATAGGIO DATI CONTO MOVIMENTI VISIBILI IN TABELLA
    Public Function Save(ByVal dialog As SaveFileDialog, _
                         Optional ByRef DlgResult As DialogResult = CType(-1, DialogResult)) As Boolean
        ' Returns False only when an exception occurs. A cancelled dialog returns True as well,
        ' and DlgResult tells the two apart.
        Dim salva_testo As StreamWriter = Nothing
        Dim i As Integer
        dialog.Filter = "Dati movimenti (*.mvn)|*.mvn|File di testo (*.txt)|*.txt|Tutti i file (*.*)|*.*"
        dialog.FilterIndex = 1
        dialog.RestoreDirectory = True
        dialog.FileName = ""
        Dim output_mvn As Boolean
        Dim output_string As String
        Dim conto_movimenti As MyBindingList(Of riga_movimenti) = TryCast(Me.m_movimenti_DataGrid.DataSource, MyBindingList(Of riga_movimenti))

        Dim old_sort_column As DataGridViewColumn
        Dim old_sort_direction As System.ComponentModel.ListSortDirection

        Try
            DlgResult = dialog.ShowDialog()
            If DlgResult = DialogResult.OK Then
                ' The file is opened for overwrite before any grid state changes.
                salva_testo = My.Computer.FileSystem.OpenTextFileWriter(dialog.FileName, False)
                'Determina l'output come standard
                i = InStrRev(dialog.FileName, ".", , CompareMethod.Binary)
                ' A case-insensitive .mvn extension ("conto.MVN" counts) makes description and
                ' rimessa be written as numeric codes; any other name writes their ToString text.
                If i > 0 AndAlso _
                    String.Compare(Microsoft.VisualBasic.Right$(dialog.FileName, Microsoft.VisualBasic.Len(dialog.FileName) - i), "mvn", True) = 0 Then
                    output_mvn = True
                Else
                    output_mvn = False
                End If
            Else
                Return True
            End If

            'Ordinamento DataGrid source
            'Ripristino giocoforza anche del tipo di ordinamento effettuato precedentemente da utente
            old_sort_column = Me.m_movimenti_DataGrid.SortedColumn
            If Me.m_movimenti_DataGrid.SortOrder = SortOrder.Descending Then
                old_sort_direction = System.ComponentModel.ListSortDirection.Descending
            Else
                old_sort_direction = System.ComponentModel.ListSortDirection.Ascending
            End If
            If Me.m_Iposizione >= 0 Then
                Me.m_movimenti_DataGrid.Sort(Me.m_movimenti_DataGrid.Columns(Me.m_Iposizione), System.ComponentModel.ListSortDirection.Ascending)
            End If

            ' The header line holds every column name from the data column onward, skipping Pos.
            ' and availability, each followed by a tab.
            output_string = ""
            '1) OutPut commento campi + nota
            For i = 1 To Me.m_movimenti_DataGrid.Columns.Count - 1
                If i = Me.m_Idisponibilità Then Continue For
                output_string &= Me.m_movimenti_DataGrid.Columns(i).HeaderCell.Value.ToString & vbTab
            Next
            salva_testo.WriteLine(output_string)

            Dim d_row As DataGridViewRow
            ' In edit mode the rows include the new row; its line holds only tabs and is skipped
            ' below.
            For Each d_row In Me.m_movimenti_DataGrid.Rows
                output_string = ""
                For i = 1 To d_row.Cells.Count - 1
                    If i = Me.m_Idisponibilità Then Continue For
                    If i = Me.m_Idescrizione Or i = Me.m_Irimessa Then
                        'Analizza Codici descrizione operazione e condizione rimessa
                        If Not IsNothing(d_row.Cells(i).Value) Then
                            If output_mvn Then
                                output_string &= CType(d_row.Cells(i).Value, Integer).ToString & vbTab
                            Else
                                output_string &= d_row.Cells(i).Value.ToString & vbTab
                            End If
                        Else
                            output_string &= vbTab
                        End If
                    Else
                        ' Other columns are written as displayed: amounts carry grouping and zeros
                        ' are blank, dates use the short pattern. Load reads these forms back and
                        ' treats blank amounts as 0.
                        output_string &= d_row.Cells(i).FormattedValue.ToString & vbTab
                    End If
                Next
                ' The row's message, taken from its list item, closes the line and matches the
                ' message field read by Load.
                If Not IsNothing(conto_movimenti) AndAlso d_row.Index < conto_movimenti.Count Then output_string &= conto_movimenti(d_row.Index).messaggio
                output_string &= vbTab
                ' A line of tabs only, such as the new row's, is not written.
                If Not String.IsNullOrEmpty(output_string.Trim(CChar(vbTab))) Then
                    salva_testo.WriteLine(output_string)
                End If
            Next
            If Not IsNothing(old_sort_column) Then
                Me.m_movimenti_DataGrid.Sort(old_sort_column, old_sort_direction)
            End If

        Catch Except As Exception
            If Not IsNothing(salva_testo) Then salva_testo.Close()
            Return False
        End Try
        ' On the normal path the writer is closed here; the earlier sort was already restored
        ' inside the Try.
        salva_testo.Close()
        Return True
    End Function
    'CARICAMENTO DATI CONTO MOVIMENTI VISIBILI IN TABELLA
    Public Function Load(ByVal dialog As OpenFileDialog, _
                         Optional ByRef DlgResult As DialogResult = CType(-1, DialogResult)) As Boolean

        Dim carica_testo As StreamReader = Nothing
        Dim i As Integer
        Dim riga_data As DateTime
        Dim riga_data_valuta As DateTime
        Dim riga_Dare As Long
        Dim riga_Avere As Long
        Dim riga_operazione As tipo_operazione
        Dim riga_rimessa As tipo_rimessa
        Dim riga_rettifica_banca As Long
        Dim riga_rettifica_ricalcolo As Long
        Dim riga_nota As String
        Dim riga_messaggio As String
        Dim out_string As String
        Dim create_error As Boolean = False
        Dim conto_movimenti As MyBindingList(Of riga_movimenti)
        Dim appo_movimento As riga_movimenti
        Dim posizione_progressiva As Integer = 0
        Dim flag_output_file As Boolean
        Dim out_file_log As String
        Dim cartella_log As String
        Dim nome_file_log As String
        Dim out_file As StreamWriter = Nothing

        Dim riga As String
        Dim num_riga As Long = 0 'Numero riga

        ' Loading needs an editable quarter; without one nothing happens and False is returned.
        ' Otherwise the result is False on an exception and True on cancel or after reading, even
        ' when no line was accepted.
        If Me.m_read_only Or IsNothing(Me.m_trimestre) Then Return False

        Dim valore_euro_letto As Double

        dialog.Filter = "Dati movimenti (*.mvn)|*.mvn|File di testo (*.txt)|*.txt|Tutti i file (*.*)|*.*"
        dialog.FilterIndex = 1
        dialog.RestoreDirectory = True
        dialog.FileName = ""

        Try
            DlgResult = dialog.ShowDialog()
            If DlgResult = DialogResult.OK Then
                carica_testo = My.Computer.FileSystem.OpenTextFileReader(dialog.FileName)
                'Determina l'output istruzione come standard
                i = InStrRev(dialog.FileName, ".", , CompareMethod.Binary)
                If i > 0 AndAlso _
                    String.Compare(Microsoft.VisualBasic.Right$(dialog.FileName, Microsoft.VisualBasic.Len(dialog.FileName) - i), "mvn", True) = 0 Then
                    flag_output_file = True
                Else
                    flag_output_file = False
                End If
                ' The log is written next to the source file, under a name Genera_nome_file builds
                ' from the folder, the file name and "CARICAMENTO_MVN". It is opened for overwrite
                ' and starts with a timestamped line.
                Dim cartella_con_backslash As String = My.Computer.FileSystem.GetParentPath(dialog.FileName)
                cartella_log = cartella_con_backslash.TrimEnd("\"c)
                nome_file_log = My.Computer.FileSystem.GetName(dialog.FileName)
                out_file_log = Genera_nome_file(cartella_log, nome_file_log, _
                                                "CARICAMENTO_MVN", "txt")
                out_file = My.Computer.FileSystem.OpenTextFileWriter(out_file_log, False)
                If Not IsNothing(out_file) Then
                    out_file.WriteLine(Date.Now.ToString & ": log errori/eccezioni generate dal caricamento del file '" & dialog.FileName & "'")
                End If
            Else
                Return True
            End If

            ' Mono moves the grid onto its new row when the first item comes into the empty list,
            ' and the new row then adds blank items: under Mono the new row is off while reading.
            If SU_MONO Then Me.m_movimenti_DataGrid.AllowUserToAddRows = False
            conto_movimenti = CType(Me.m_movimenti_DataGrid.DataSource, MyBindingList(Of riga_movimenti))
            ' The current list is emptied before reading, so after a failure only the lines
            ' accepted before it remain.
            If conto_movimenti.Count > 0 Then
                conto_movimenti.Clear()
                Me.m_modified_controls = True
            End If
            posizione_progressiva = 0
            ' The first line is the header that Save writes, and is otherwise ignored. In VB a
            ' string equals Nothing also when it is empty, so an empty first line also counts as a
            ' missing header, and the load then stops with an empty list.
            riga = carica_testo.ReadLine
            num_riga += 1
            If riga = Nothing Then
                out_string = "Riga " & num_riga.ToString & ": riga intestazione non trovata"
                create_error = True
                GoTo FINE_CARICAMENTO
            End If


            'CICLO SULLE RIGHE DEL FILE DI INPUT
            'ad ogni completamento di elemento di lista caricabile la riga viene aggiunta al conto
            Do
                out_string = ""
                riga = carica_testo.ReadLine
                num_riga += 1
                ' Only end of file ends the reading. Empty lines and lines that hold only tabs are
                ' skipped just below.
                If riga Is Nothing Then
                    Exit Do
                End If

                If String.IsNullOrEmpty(riga.Trim(CChar(vbTab))) Then
                    'Si salta le righe vuote
                    Continue Do
                End If

                ' Defaults for the fields a line may omit, reset for every line.
                riga_Dare = 0
                riga_Avere = 0
                riga_operazione = tipo_operazione.generica_data_valuta
                riga_rimessa = DEFAULT_RIMESSA_MOVIMENTI
                riga_rettifica_banca = 0
                riga_rettifica_ricalcolo = 0
                riga_nota = ""
                riga_messaggio = ""

                ' Fields are cut one at a time. i is the 1-based position of the next tab,
                ' Left$(riga, i - 1) is the field, and the rest after the tab is trimmed of spaces
                ' (Trim leaves tabs alone). A tab at position 1 means an empty field. The
                ' operation date needs a tab after it, must parse with CalcolaData using -1, and
                ' must fall within the quarter's solar bounds.
                i = InStr(1, riga, vbTab, CompareMethod.Text)   'Da utilizzare come variabile temporanea: rappresenta un progressivo della riga carico
                If i <= 1 Then
                    'La lunghezza della stringa di data eventualmente è solo quella di separazione 
                    '("1/" da prima versione ma ancora supportato o "" da seconda versione
                    'OR
                    'La stringa di data inizia direttamente con TAB senza giorno
                    out_string = "Riga " & num_riga.ToString & ": data operazione non trovata"
                    GoTo NOT_VALID_LINE
                ElseIf Not CalcolaData(Microsoft.VisualBasic.Left$(riga, i - 1), riga_data, -1) Then
                    'Data non corretta
                    out_string = "Riga " & num_riga.ToString & ": data operazione non valida"
                    GoTo NOT_VALID_LINE
                ElseIf riga_data < Me.m_data_inizio_solare Or riga_data > Me.m_data_fine_solare Then
                    'Data operazione non ammissibile
                    out_string = "Riga " & num_riga.ToString & ": data operazione al di fuori del trimestre"
                    GoTo NOT_VALID_LINE
                End If

                riga = Trim(Microsoft.VisualBasic.Right$(riga, (Microsoft.VisualBasic.Len(riga) - i)))

                'Lunghezza variabile se aggiornato a parte TAB. Se non vuol dire che i TAB sottintesi
                'sono venuti a mancare.
                i = InStr(1, riga, vbTab, CompareMethod.Text)
                ' The value date must also be followed by a tab, so a line ending right after it
                ' is rejected.
                If i <= 1 Then
                    'La data manca dopo la data operazione per lo standard errato alla prima o seconda versione
                    out_string = "Riga " & num_riga.ToString & ": data valuta non trovata"
                    GoTo NOT_VALID_LINE
                ElseIf Not CalcolaData(Microsoft.VisualBasic.Left$(riga, i - 1), riga_data_valuta, -1) Then
                    'Stringa non trasformabile in data
                    out_string = "Riga " & num_riga.ToString & ": data valuta non valida"
                    GoTo NOT_VALID_LINE
                End If

                riga = Trim(Microsoft.VisualBasic.Right$(riga, (Microsoft.VisualBasic.Len(riga) - i)))
                i = InStr(1, riga, vbTab, CompareMethod.Text)
                ' From Dare onward, a missing tab means this is the last field: i becomes Len + 1,
                ' so Left$ takes the whole rest, and after parsing, the jump to NEXT_FIELD leaves
                ' the later fields at their defaults.
                If i < 1 Then
                    'Primo valore assente
                    i = Len(riga) + 1
                End If
                If i = 1 Then
                    'Valore Dare vuoto
                    riga_Dare = 0
                ElseIf Me.m_tipo_valuta = VALUTA_LIRE Then
                    'LIRE
                    If Not Long.TryParse(Microsoft.VisualBasic.Left$(riga, i - 1), NumberStyles.AllowLeadingWhite Or _
                                            NumberStyles.AllowTrailingWhite Or _
                                            NumberStyles.AllowLeadingSign Or _
                                            NumberStyles.AllowThousands, _
                                            STILE_CULTURA, _
                                            riga_Dare) OrElse riga_Dare > riga_movimenti.MAX_VALUE_LIRA Then
                        out_string = "Riga " & num_riga.ToString & ": valore Dare non valido"
                        GoTo NOT_VALID_LINE
                    End If
                Else
                    'EURO
                    If Not Double.TryParse(Microsoft.VisualBasic.Left$(riga, i - 1), NumberStyles.AllowLeadingWhite Or _
                                            NumberStyles.AllowTrailingWhite Or _
                                            NumberStyles.AllowLeadingSign Or _
                                            NumberStyles.AllowDecimalPoint Or _
                                            NumberStyles.AllowThousands, _
                                            STILE_CULTURA, _
                                            valore_euro_letto) OrElse valore_euro_letto > riga_movimenti.MAX_VALUE_EURO Then
                        out_string = "Riga " & num_riga.ToString & ": valore Dare non valido"
                        GoTo NOT_VALID_LINE
                    End If
                    'ADATTAMENTO EURO
                    riga_Dare = CLng(1000000 * valore_euro_letto)
                End If
                ' Euro text is scaled by 1,000,000 into a Long as in CellParsing, so 12.34 becomes
                ' 12340000. The parse accepted a sign so that negative values reach this explicit
                ' check.
                If riga_Dare < 0 Then
                    out_string = "Riga " & num_riga.ToString & ": valore Dare negativo non ammesso"
                    GoTo NOT_VALID_LINE
                End If


                If i = Len(riga) + 1 Then
                    GoTo NEXT_FIELD 'Primo valore assente equivalente a terminazione stringa
                End If

                'RECUPERO DEL SECONDO VALORE (AVERE) se ancora presente
                riga = Trim(Microsoft.VisualBasic.Right$(riga, (Microsoft.VisualBasic.Len(riga) - i)))
                i = InStr(1, riga, vbTab, CompareMethod.Text)
                If i < 1 Then
                    'Secondo valore assente
                    i = Len(riga) + 1
                End If
                If i = 1 Then
                    'Secondo valore vuoto forse di Prestazione
                    riga_Avere = 0
                ElseIf Me.m_tipo_valuta = VALUTA_LIRE Then
                    'LIRE
                    If Not Long.TryParse(Microsoft.VisualBasic.Left$(riga, i - 1), NumberStyles.AllowLeadingWhite Or _
                                            NumberStyles.AllowTrailingWhite Or _
                                            NumberStyles.AllowLeadingSign Or _
                                            NumberStyles.AllowThousands, _
                                            STILE_CULTURA, _
                                            riga_Avere) OrElse riga_Avere > riga_movimenti.MAX_VALUE_LIRA Then
                        out_string = "Riga " & num_riga.ToString & ": valore Avere non valido"
                        GoTo NOT_VALID_LINE
                    End If
                Else
                    'EURO
                    If Not Double.TryParse(Microsoft.VisualBasic.Left$(riga, i - 1), NumberStyles.AllowLeadingWhite Or _
                                            NumberStyles.AllowTrailingWhite Or _
                                            NumberStyles.AllowLeadingSign Or _
                                            NumberStyles.AllowDecimalPoint Or _
                                            NumberStyles.AllowThousands, _
                                            STILE_CULTURA, _
                                            valore_euro_letto) OrElse valore_euro_letto > riga_movimenti.MAX_VALUE_EURO Then
                        out_string = "Riga " & num_riga.ToString & ": valore Avere non valido"
                        GoTo NOT_VALID_LINE
                    End If
                    'ADATTAMENTO EURO
                    riga_Avere = CLng(1000000 * valore_euro_letto)
                End If
                If riga_Avere < 0 Then
                    out_string = "Riga " & num_riga.ToString & ": valore Avere negativo non ammesso"
                    GoTo NOT_VALID_LINE
                End If

                If i = Len(riga) + 1 Then
                    GoTo NEXT_FIELD 'Secondo valore assente equivalente a terminazione stringa
                End If

                'TENTATIVO DI RECUPERO DEL CODICE ISTRUZIONE
                riga = Trim(Microsoft.VisualBasic.Right$(riga, (Microsoft.VisualBasic.Len(riga) - i)))
                i = InStr(1, riga, vbTab, CompareMethod.Text)
                If i < 1 Then
                    'Codice descrizione operazine assente
                    i = Len(riga) + 1
                End If
                ' An empty code field means the generic operation; otherwise the code must parse
                ' with tipo_operazione_TryParse.
                If i = 1 Then
                    riga_operazione = tipo_operazione.generica_data_valuta
                ElseIf Not riga_movimenti.tipo_operazione_TryParse(Microsoft.VisualBasic.Left$(riga, i - 1), riga_operazione) Then
                    out_string = "Riga " & num_riga.ToString & ": descrizione operazione non valida"
                    GoTo NOT_VALID_LINE
                End If

                If i = Len(riga) + 1 Then
                    GoTo NEXT_FIELD 'Terzo valore di operazione assente
                End If

                'TENTATIVO DI RECUPERO DEL CODICE RIMESSA
                riga = Trim(Microsoft.VisualBasic.Right$(riga, (Microsoft.VisualBasic.Len(riga) - i)))
                i = InStr(1, riga, vbTab, CompareMethod.Text)
                If i < 1 Then
                    'Codice condizione rimessa assente
                    i = Len(riga) + 1
                End If
                ' An empty rimessa field means DEFAULT_RIMESSA_MOVIMENTI.
                If i = 1 Then
                    riga_rimessa = DEFAULT_RIMESSA_MOVIMENTI
                ElseIf Not riga_movimenti.tipo_rimessa_TryParse(Microsoft.VisualBasic.Left$(riga, i - 1), riga_rimessa) Then
                    out_string = "Riga " & num_riga.ToString & ": condizione rimessa non valida"
                    GoTo NOT_VALID_LINE
                End If

                If i = Len(riga) + 1 Then
                    GoTo NEXT_FIELD 'Valore di rimessa assente
                End If

                'TENTATIVO DI RECUPERO DEL VALORE RETTIFICA BANCA
                riga = Trim(Microsoft.VisualBasic.Right$(riga, (Microsoft.VisualBasic.Len(riga) - i)))
                i = InStr(1, riga, vbTab, CompareMethod.Text)
                If i < 1 Then
                    'Valore rettifica banca assente
                    i = Len(riga) + 1
                End If
                ' Adjustments may be negative, and their limit applies to the absolute value, as
                ' in CellValidating.
                If i = 1 Then
                    riga_rettifica_banca = 0
                ElseIf Me.m_tipo_valuta = VALUTA_LIRE Then
                    'LIRE
                    If Not Long.TryParse(Microsoft.VisualBasic.Left$(riga, i - 1), NumberStyles.AllowLeadingWhite Or _
                                            NumberStyles.AllowTrailingWhite Or _
                                            NumberStyles.AllowLeadingSign Or _
                                            NumberStyles.AllowThousands, _
                                            STILE_CULTURA, _
                                            riga_rettifica_banca) OrElse Math.Abs(riga_rettifica_banca) > riga_movimenti.MAX_VALUE_LIRA Then
                        out_string = "Riga " & num_riga.ToString & ": valore rettifica banca non valido"
                        GoTo NOT_VALID_LINE
                    End If
                Else
                    'EURO
                    If Not Double.TryParse(Microsoft.VisualBasic.Left$(riga, i - 1), NumberStyles.AllowLeadingWhite Or _
                                            NumberStyles.AllowTrailingWhite Or _
                                            NumberStyles.AllowLeadingSign Or _
                                            NumberStyles.AllowDecimalPoint Or _
                                            NumberStyles.AllowThousands, _
                                            STILE_CULTURA, _
                                            valore_euro_letto) OrElse Math.Abs(valore_euro_letto) > riga_movimenti.MAX_VALUE_EURO Then
                        out_string = "Riga " & num_riga.ToString & ": valore rettifica banca non valido"
                        GoTo NOT_VALID_LINE
                    End If
                    'ADATTAMENTO EURO
                    riga_rettifica_banca = CLng(1000000 * valore_euro_letto)
                End If

                If i = Len(riga) + 1 Then
                    GoTo NEXT_FIELD 'Valore rettifica banca terminale
                End If

                'TENTATIVO DI RECUPERO DEL VALORE RETTIFICA RICALCOLO
                riga = Trim(Microsoft.VisualBasic.Right$(riga, (Microsoft.VisualBasic.Len(riga) - i)))
                i = InStr(1, riga, vbTab, CompareMethod.Text)
                If i < 1 Then
                    'Valore rettifica ricalcolo assente
                    i = Len(riga) + 1
                End If
                If i = 1 Then
                    riga_rettifica_ricalcolo = 0
                ElseIf Me.m_tipo_valuta = VALUTA_LIRE Then
                    'LIRE
                    If Not Long.TryParse(Microsoft.VisualBasic.Left$(riga, i - 1), NumberStyles.AllowLeadingWhite Or _
                                            NumberStyles.AllowTrailingWhite Or _
                                            NumberStyles.AllowLeadingSign Or _
                                            NumberStyles.AllowThousands, _
                                            STILE_CULTURA, _
                                            riga_rettifica_ricalcolo) OrElse Math.Abs(riga_rettifica_ricalcolo) > riga_movimenti.MAX_VALUE_LIRA Then
                        out_string = "Riga " & num_riga.ToString & ": valore rettifica ricalcolo non valido"
                        GoTo NOT_VALID_LINE
                    End If
                Else
                    'EURO
                    If Not Double.TryParse(Microsoft.VisualBasic.Left$(riga, i - 1), NumberStyles.AllowLeadingWhite Or _
                                            NumberStyles.AllowTrailingWhite Or _
                                            NumberStyles.AllowLeadingSign Or _
                                            NumberStyles.AllowDecimalPoint Or _
                                            NumberStyles.AllowThousands, _
                                            STILE_CULTURA, _
                                            valore_euro_letto) OrElse Math.Abs(valore_euro_letto) > riga_movimenti.MAX_VALUE_EURO Then
                        out_string = "Riga " & num_riga.ToString & ": valore rettifica ricalcolo non valido"
                        GoTo NOT_VALID_LINE
                    End If
                    'ADATTAMENTO EURO
                    riga_rettifica_ricalcolo = CLng(1000000 * valore_euro_letto)
                End If

                If i = Len(riga) + 1 Then
                    GoTo NEXT_FIELD 'Valore rettifica ricalcolo terminale
                End If

                riga = Trim(Microsoft.VisualBasic.Right$(riga, (Microsoft.VisualBasic.Len(riga) - i)))

                'LETTURA DELLA NOTA E DEL MESSAGGIO
                i = InStr(1, riga, vbTab, CompareMethod.Text)
                ' After the adjustments, the rest is the note, then the message up to the next
                ' tab. Save ends each line with the message and a tab, so both are found. With no
                ' tab at all, the whole rest is the note.
                If Not i > 0 Then
                    riga_nota = riga
                    riga_messaggio = ""
                Else
                    riga_nota = Microsoft.VisualBasic.Left$(riga, i - 1)
                    riga = Trim(Microsoft.VisualBasic.Right$(riga, (Microsoft.VisualBasic.Len(riga) - i)))
                    i = InStr(1, riga, vbTab, CompareMethod.Text)
                    If Not i > 0 Then
                        i = Microsoft.VisualBasic.Len(riga) + 1
                    End If
                    riga_messaggio = Microsoft.VisualBasic.Left$(riga, i - 1)
                End If


NEXT_FIELD:

                ' Applies the same agreement between operation type and amounts that
                ' verifica_combo_descrizione enforces. A disagreeing line is logged and skipped,
                ' not corrected.
                If riga_movimenti.IsOperazioneDare(riga_operazione) AndAlso riga_Dare < riga_Avere Then
                    out_string = "Riga " & num_riga.ToString & ": descrizione per operazione in dare in disaccordo con i valori attuali di dare/avere"
                    GoTo NOT_VALID_LINE
                End If
                If riga_movimenti.IsOperazioneAvere(riga_operazione) AndAlso riga_Dare > riga_Avere Then
                    out_string = "Riga " & num_riga.ToString & ": descrizione per operazione in avere in disaccordo con i valori attuali di dare/avere"
                    GoTo NOT_VALID_LINE
                End If


                appo_movimento = New riga_movimenti
                With appo_movimento
                    ' The availability date is left as New Date(0), which displays blank.
                    ' Positions run 1, 2, 3 over the accepted lines in file order.
                    .SetAllData(riga_data, riga_data_valuta, riga_Dare, riga_Avere, _
                                  riga_operazione, riga_rimessa, riga_rettifica_banca, riga_rettifica_ricalcolo, _
                                  New Date(0), riga_nota, riga_messaggio)
                    posizione_progressiva = posizione_progressiva + 1
                    .posizione = posizione_progressiva
                    conto_movimenti.Add(appo_movimento)
                    Me.m_modified_controls = True
                End With
                appo_movimento = Nothing
                Continue Do

' Rejected lines are logged with their line number and flagged, and the loop goes on with the next
' line.
NOT_VALID_LINE:

                'SALVATAGGIO NEL LOG DI EVENTUALI CASI PARZIALMENTE ERRATI
                If Not IsNothing(out_file) AndAlso out_string <> "" Then
                    out_file.WriteLine(out_string)
                End If
                create_error = True

            Loop

        Catch Except As Exception
            ' On an exception the reader and the log are closed and the new-row permission is
            ' restored; the list keeps whatever was added before the failure.
            If Not IsNothing(carica_testo) Then
                carica_testo.Close()
            End If
            If Not IsNothing(out_file) Then
                out_file.Close()
            End If
            Me.m_movimenti_DataGrid.AllowUserToAddRows = Not Me.m_read_only
            Return False
        End Try

' Reached after the last line or when the header is missing; it restores the new row that the Mono
' branch turned off.
FINE_CARICAMENTO:
        Me.m_movimenti_DataGrid.AllowUserToAddRows = Not Me.m_read_only
        If Not IsNothing(carica_testo) Then
            carica_testo.Close()
        End If
        If Not IsNothing(out_file) Then
            out_file.Close()
        End If

        ' When nothing was loaded the user is offered the log; when only some lines were rejected
        ' the same offer comes with a different message.
        If Not IsNothing(conto_movimenti) _
            AndAlso conto_movimenti.Count = 0 Then

            If MsgBox("Nessun dato valido è stato caricato per questo conto movimenti." & vbCrLf & vbCrLf & "Vuoi controllare ora il file " & out_file_log, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, MSG0x0000) = MsgBoxResult.Yes Then
                Visualizza_file(out_file_log, True)
            End If
        Else
            If create_error Then
                If MsgBox("Il caricamento di questo conto movimenti è terminato con alcune eccezioni" & vbCrLf & vbCrLf & "Vuoi controllare ora il file " & out_file_log, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, MSG0x0000) = MsgBoxResult.Yes Then
                    Visualizza_file(out_file_log, True)
                End If
            End If
        End If
        ' A load with no rejected line deletes the log, so a log file remains only when something
        ' was rejected.
        If create_error = False _
              AndAlso My.Computer.FileSystem.FileExists(out_file_log) _
              Then
            My.Computer.FileSystem.DeleteFile(out_file_log)
        End If

        Return True
    End Function
End Class
