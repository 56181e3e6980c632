Option Explicit On
Option Infer Off
Option Strict On

''' <summary>
''' Classe specializzata nella gestione delle azioni disponibili su di una griglia
''' dati destinata alla visualizazione dei movimenti storno.
''' </summary>
''' <remarks>
''' In particolare, lo storno applicabile al coto è definitivo, come la
''' recupera tutto, pertanto la voce di interfaccia è omogenea a quella
''' dei movimenti.
''' </remarks>
Public Class gestore_storni_datagrid
    Inherits gestore_movimenti_datagrid

    ''' <summary>
    ''' Copia (riferimento) del parametro di ricalcolo cui è assegnato
    ''' l'istanza corrente
    ''' </summary>
    ''' <remarks>
    ''' Necessaria per il binding dei dati trattati dalla datagrid
    ''' </remarks>
    Private m_parametri_ricalcolo As dati_ricalcolo

    ''' <summary>
    ''' Costruttore d'istanza a partire dall'oggetto interfaccia di riferimento
    ''' </summary>
    ''' <param name="l_movimenti_DataGrid">Oggetto datagridview di riferimento</param>
    Public Sub New(ByVal l_movimenti_DataGrid As DataGridView)
        '-----------------------------------------------------------------------
        MyBase.New(l_movimenti_DataGrid)

        ' The parameters start unset, so Use throws until they have been assigned.
        m_parametri_ricalcolo = Nothing
    End Sub

    ''' <summary>
    ''' Inizializza i componenti propri della classe
    ''' </summary>
    ''' <remarks>In particolare imposta il legame tra la griglia e 
    ''' l'elenco dei movimenti storno assegnati all'oggetto parametri
    ''' di ricalcolo.</remarks>
    Public Overrides Sub Use()
        '-----------------------------------------------------------------------

        Dim l_storni_BindingList As MyBindingList(Of riga_movimenti) 'Variabile di tipo casting per facilitare l'uso

        'Controlla se il parametro di ricalcolo e' impostato
        If Not IsNothing(m_parametri_ricalcolo) Then
            l_storni_BindingList = m_parametri_ricalcolo.GetStorniBindingList()    'Imposta la variabile di casting interna
            ' Numeric values are formatted with the currency type of the parameters bound to
            ' this grid.
            m_tipo_valuta = m_parametri_ricalcolo.tipo_valuta   'Imposta le informazioni di formattazione dei valori numerici
        Else
            ' Binding cannot go on without the parameters, because both the list and the
            ' currency format come from them.
            Throw New MissingMemberException("gestore_storni_datagrid.Use(): Bind method must be called before at least once.")
        End If

        ' La griglia permette agginge e rimuove elementi solo in modalita' interattiva
        l_storni_BindingList.AllowNew = Not m_read_only
        l_storni_BindingList.AllowEdit = Not m_read_only
        ' Removal through the list stays allowed even in read-only mode. Whether the user can
        ' delete rows is decided by AllowUserToDeleteRows on the grid.
        l_storni_BindingList.AllowRemove = True

        'Crea l'associazione tra tabella dati e controllo di interfaccia
        m_movimenti_DataGrid.DataSource = Nothing   'Azzera l'elenco precendente
        ' The previous source is cleared first, so the grid rebinds fully even when the same
        ' list is assigned again.
        m_movimenti_DataGrid.DataSource = l_storni_BindingList   'Imposta il legame con il nuovo elenco
        ' Only the local reference is dropped. The grid still holds the list as its data
        ' source.
        l_storni_BindingList = Nothing  'Distacca la variabile, ma Lascia l'associazione grafica

        'Azzera i flag che indicano modifiche alla griglia dell'utente
        m_modified_controls = False
        ' The flags are reset after binding, so changes raised by the binding itself are not
        ' taken as user edits.
        m_modified_cell = False
        m_fast_combo = False

        'Attiva il componente grafico
        m_movimenti_DataGrid.Show()
    End Sub

    ''' <summary>
    ''' Configura la visulizzazione dell'istanza di DataGridView cui è legato
    ''' l'istanza corrente.
    ''' </summary>
    Protected Overrides Sub datagrid_setup()
        '---------------------------------------------------------------
        Dim newTextColumn As MyTextBoxColumn    'Colonna di testo
        Dim newComboColumn As MyComboBoxColumn     'Colonna di selezione
        Dim currentRow As DataGridViewRow       'Puntatore alla riga corrente
        Dim currentColumn As DataGridViewColumn    'Puntatore alla colonna corrente

        ' Setup may run again on a grid that is already configured. Old rows and columns are
        ' removed so the new columns are not added next to the old ones.
        If (m_movimenti_DataGrid.Rows.Count > 0) Then
            Dim iRow As DataGridViewRow
            For Each iRow In m_movimenti_DataGrid.Rows
                iRow.Dispose()
            Next
            m_movimenti_DataGrid.Rows.Clear()
        End If

        If m_movimenti_DataGrid.Columns.Count > 0 Then
            Dim iColumn As DataGridViewColumn
            For Each iColumn In m_movimenti_DataGrid.Columns
                iColumn.Dispose()
            Next
            m_movimenti_DataGrid.Columns.Clear()
        End If

        'Parametri specifici della gestione dei movimenti
        m_movimenti_DataGrid.ReadOnly = m_read_only
        m_movimenti_DataGrid.AllowDrop = True
        m_movimenti_DataGrid.AllowUserToAddRows = Not m_read_only
        m_movimenti_DataGrid.AllowUserToDeleteRows = Not m_read_only
        ' Users cannot reorder the columns, so the on-screen order always matches the column
        ' indices recorded below.
        m_movimenti_DataGrid.AllowUserToOrderColumns = False
        m_movimenti_DataGrid.AllowUserToResizeColumns = True
        m_movimenti_DataGrid.AllowUserToResizeRows = False
        m_movimenti_DataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        m_movimenti_DataGrid.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        m_movimenti_DataGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        m_movimenti_DataGrid.RowHeadersVisible = True   'Mostra le intestazioni in testa
        m_movimenti_DataGrid.EditMode = DataGridViewEditMode.EditOnKeystroke
        m_movimenti_DataGrid.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
        m_movimenti_DataGrid.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
        ' Columns are defined by hand below. Automatic generation would add a column for each
        ' public property of the bound rows.
        m_movimenti_DataGrid.AutoGenerateColumns = False
        m_movimenti_DataGrid.ShowCellErrors = True  'Mostra gli errori relativi all'immissione dati errata
        m_movimenti_DataGrid.ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO

        'Impostazioni predefinite per la cella
        m_movimenti_DataGrid.DefaultCellStyle.WrapMode = DataGridViewTriState.True 'Attiva a capo automatico

#Region "Creazione delle colonne"
        ''''''''''''''''''''''''''''''''''''''
        'Creazione delle colonne
        ''''''''''''''''''''''''''''''''''''''

        m_Iposizione = -100 'colonna inesistente per i movimenti

        'Data operazione
        newTextColumn = New MyTextBoxColumn
        'La colonna e' associata alla proprieta data se l'oggetto collegato
        'e' del tipo movimento
        newTextColumn.DataPropertyName = "data"
        newTextColumn.Name = "Data operazione"
        newTextColumn.Width = 80
        newTextColumn.MinimumWidth = 80
        newTextColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' Input hints are shown only when the grid is editable. In that mode the operation
        ' date also accepts just the day and the month.
        If Not m_read_only Then newTextColumn.ToolTipText = "E' possibile inserire anche solo giorno e mese"
        m_movimenti_DataGrid.Columns.Add(CType(newTextColumn, DataGridViewColumn))
        ' Each index is read right after its Add, so it is the position of that column. The
        ' default-values handler relies on these indices to address cells.
        m_Idata = m_movimenti_DataGrid.Columns.Count - 1

        'Data valuta
        newTextColumn = New MyTextBoxColumn
        'La colonna e' associata alla proprieta data se l'oggetto collegato
        'e' del tipo movimento
        newTextColumn.DataPropertyName = "valuta"
        newTextColumn.Name = "Data valuta"
        newTextColumn.Width = 80
        newTextColumn.MinimumWidth = 80
        newTextColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' Unlike the operation date, the value date has to be entered with day, month and
        ' year.
        If Not m_read_only Then newTextColumn.ToolTipText = "E' necessario inserire giorno, mese e anno"
        m_movimenti_DataGrid.Columns.Add(CType(newTextColumn, DataGridViewColumn))
        m_Ivaluta = m_movimenti_DataGrid.Columns.Count - 1

        'data disponibilità
        If m_show_NON_editable Then
            newTextColumn = New MyTextBoxColumn
            'La colonna e' associata alla proprieta data se l'oggetto collegato
            'e' del tipo movimento
            newTextColumn.DataPropertyName = "data_disponibilità"
            newTextColumn.Name = "Data disponibilità"
            newTextColumn.Width = 80
            newTextColumn.MinimumWidth = 80
            newTextColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not m_read_only Then newTextColumn.ToolTipText = "Significativa solo se il conto è aggiornato"
            m_movimenti_DataGrid.Columns.Add(CType(newTextColumn, DataGridViewColumn))
            m_Idisponibilità = m_movimenti_DataGrid.Columns.Count - 1
        Else
            ' A negative index means the column is not shown. Code that writes cells checks
            ' for a non-negative index before using it.
            m_Idisponibilità = -100
        End If

        'dare
        newTextColumn = New MyTextBoxColumn
        newTextColumn.DataPropertyName = "dare"
        newTextColumn.Name = "Dare"
        newTextColumn.Width = 80
        newTextColumn.MinimumWidth = 80
        newTextColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        If Not m_read_only Then newTextColumn.ToolTipText = "Solo valori positivi"
        m_movimenti_DataGrid.Columns.Add(CType(newTextColumn, DataGridViewColumn))
        m_Idare = m_movimenti_DataGrid.Columns.Count - 1

        'avere
        newTextColumn = New MyTextBoxColumn
        newTextColumn.DataPropertyName = "avere"
        newTextColumn.Name = "Avere"
        newTextColumn.Width = 80
        newTextColumn.MinimumWidth = 80
        newTextColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        If Not m_read_only Then newTextColumn.ToolTipText = "Solo valori positivi"
        m_movimenti_DataGrid.Columns.Add(CType(newTextColumn, DataGridViewColumn))
        m_Iavere = m_movimenti_DataGrid.Columns.Count - 1

        'descrizione
        If Not (m_read_only Or EDITING_DESCRIZIONE_TEXT) Then
            ' A drop-down list is used only when the grid is editable and free-text editing of
            ' the description is off. In every other case a plain text column is used.
            newComboColumn = New MyComboBoxColumn
            newComboColumn.DataPropertyName = "descrizione"
            newComboColumn.Name = "Descrizione"
            newComboColumn.Width = 190
            newComboColumn.MinimumWidth = 190
            ' The final width comes from the drop-down width, which replaces the 190 set just
            ' above.
            newComboColumn.Width = Math.Max(newComboColumn.DropDownWidth, newComboColumn.MinimumWidth)
            newComboColumn.FlatStyle = FlatStyle.Flat
            newComboColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            'Popola l'elenco con le varie voci
            Dim iDescr As Object

            newComboColumn.AutoComplete = True  'Attiva auto completamento in edit

            ' The number of items sets MaxDropDownItems below. That property accepts only
            ' values from 1 to 100, so the list must contain between 1 and 100 entries.
            For Each iDescr In riga_movimenti.elenco_descrizioni()
                newComboColumn.Items.Add(iDescr)
            Next

            'Aggiorna le informazioni di dimensione
            newComboColumn.MaxDropDownItems = newComboColumn.Items.Count
            newComboColumn.ToolTipText = "Il tipo di operazione influenza la data disponibilità"

            m_movimenti_DataGrid.Columns.Add(CType(newComboColumn, DataGridViewColumn))
            m_Idescrizione = m_movimenti_DataGrid.Columns.Count - 1
        Else
            'descrizione
            newTextColumn = New MyTextBoxColumn
            newTextColumn.DataPropertyName = "descrizione"
            newTextColumn.Name = "Descrizione"
            newTextColumn.Width = 170
            newTextColumn.MinimumWidth = 170
            newTextColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            m_movimenti_DataGrid.Columns.Add(CType(newTextColumn, DataGridViewColumn))
            m_Idescrizione = m_movimenti_DataGrid.Columns.Count - 1
        End If

        'rimessa
        If Not m_read_only Then
            ' Remittance can be chosen from a list only when the grid is editable. In
            ' read-only mode it is shown as narrower plain text.
            newComboColumn = New MyComboBoxColumn
            newComboColumn.DataPropertyName = "rimessa"
            newComboColumn.Name = "Condizione rimessa"
            newComboColumn.Width = 140
            newComboColumn.MinimumWidth = 140
            ' As for the description column, the final width is the drop-down width, not the
            ' 140 set above.
            newComboColumn.Width = Math.Max(newComboColumn.DropDownWidth, newComboColumn.MinimumWidth)
            newComboColumn.FlatStyle = FlatStyle.Flat
            newComboColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            'Popola l'elenco con le varie voci
            Dim iRimessa As Object

            newComboColumn.AutoComplete = True  'Attiva auto completamento in edit

            ' The same range applies here: MaxDropDownItems is set from this count, so the
            ' list of remittance types must hold between 1 and 100 entries.
            For Each iRimessa In riga_movimenti.elenco_tipo_rimesse()
                newComboColumn.Items.Add(iRimessa)
            Next

            'Aggiorna le informazioni di dimensione
            newComboColumn.MaxDropDownItems = newComboColumn.Items.Count
            newComboColumn.ToolTipText = "Il tipo di rimessa influenza il ricalcolo ex sentenza"

            m_movimenti_DataGrid.Columns.Add(CType(newComboColumn, DataGridViewColumn))
            m_Irimessa = m_movimenti_DataGrid.Columns.Count - 1
        Else
            'rimessa
            newTextColumn = New MyTextBoxColumn
            newTextColumn.DataPropertyName = "rimessa"
            newTextColumn.Name = "Condizione rimessa"
            newTextColumn.Width = 120
            newTextColumn.MinimumWidth = 120
            newTextColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            m_movimenti_DataGrid.Columns.Add(CType(newTextColumn, DataGridViewColumn))
            m_Irimessa = m_movimenti_DataGrid.Columns.Count - 1
        End If

        'rettificata per la banca [non supportata]
        m_IrettBanca = -100

        'rettificata per il ricalcolo
        m_IrettRicalc = -100

        'Intestazione
        newTextColumn = New MyTextBoxColumn

        ' No width is given for this column. With the Fill sizing mode set above, the columns
        ' share the available space, and this one keeps at least 180.
        newTextColumn.DataPropertyName = "nota"
        newTextColumn.Name = "Nota"
        newTextColumn.MinimumWidth = 180
        newTextColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        If Not m_read_only Then newTextColumn.ToolTipText = "Nota testuale aggiuntiva"
        m_movimenti_DataGrid.Columns.Add(CType(newTextColumn, DataGridViewColumn))
        m_Inota = m_movimenti_DataGrid.Columns.Count - 1

        'Eliminazione variabili ausiliare
        newTextColumn = Nothing
        newComboColumn = Nothing
#End Region

        'abilita l'ordinamento della griglia
        'tramite selezione della colonna
        For Each currentColumn In m_movimenti_DataGrid.Columns
            ' Read-only grids sort themselves when a header is clicked. Editable grids use
            ' programmatic sorting, so a header click only raises the event and the sort is
            ' left to the code that handles it.
            If m_read_only Then
                'Nei conti aggiornati, consente l'ordinamento in base agli
                'applicativi .NET
                currentColumn.SortMode = DataGridViewColumnSortMode.Automatic
            Else
                'Al momento, nei conti in aggiornamento, applica l'ordinamento
                'manuale su richiesta per forzare il ricalcolo automatico in
                'seguito alle modifiche da parte dell'utente
                currentColumn.SortMode = DataGridViewColumnSortMode.Programmatic
            End If
        Next

    End Sub

    ''' <summary>
    ''' Gestore dell'evento generico di creazione di una nuova riga.
    ''' Imposta valori iniziali standardizzati per la creazione di
    ''' movimenti fittizi, relativi a inserimento/rimozione di sentenze
    ''' provvisorie.
    ''' </summary>
    Protected Overrides Sub m_movimenti_DataGrid_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles m_movimenti_DataGrid.DefaultValuesNeeded
        '-----------------------------------------------------------------------
        Dim salva_stato_modificato As Boolean
        Dim l_new_value_data, l_new_value_valuta As DateTime    'date predefinite nuove righe

        ' Filling the defaults must not count as a user change, so the modified flag is saved
        ' here and restored at the end of the handler.
        salva_stato_modificato = m_modified_controls
        l_new_value_data = Nothing
        l_new_value_valuta = Nothing

        ' Defaults are filled only for the last row, the new row the grid adds for input, and
        ' never in read-only mode; any other row keeps the values already bound to it.
        If e.Row.Index < m_movimenti_DataGrid.Rows.Count - 1 Or m_read_only Then Exit Sub

        'Associa un gestore local istanziandolo dalla datagrid in uso
        Dim curRow As DataGridViewRow = m_movimenti_DataGrid.Rows(e.Row.Index)

        ' The first row takes both dates from the reference start date of the recalculation
        ' parameters. This needs m_parametri_ricalcolo to be assigned, which Use also
        ' requires.
        If e.Row.Index = 0 Then
            'Inizializza la data iniziale calcolata
            l_new_value_data = Me.m_parametri_ricalcolo.data_riferimento_iniziale
            'Imposta la data valuta uguale a quella dell'operazione
            l_new_value_valuta = l_new_value_data
        Else
            'Inizializza la data di partenza come quella della riga precendente
            l_new_value_data = CDate(m_movimenti_DataGrid.Rows(e.Row.Index - 1).Cells(m_Idata).Value)
            ' After the first row, the value date copies the operation date of the row above.
            ' For example, if row 2 has operation date 15/03, a new row 3 gets 15/03 as both
            ' its operation date and its value date.
            l_new_value_valuta = l_new_value_data
        End If

        curRow.Cells(m_Idata).Value = l_new_value_data
        curRow.Cells(m_Ivaluta).Value = l_new_value_valuta

        ' Debit and credit start at zero as Long values.
        curRow.Cells(m_Idare).Value = 0L
        curRow.Cells(m_Iavere).Value = 0L
        'Nota: l'impostazione della data disponibilità avviene direttamente
        'con il cambio delle descrizioni disponibili, partendo dalla prima
        'impostata (vedi sotto)
        curRow.Cells(m_Idescrizione).Value = tipo_operazione.generica_data_valuta

        'Imposta la rimessa in base all'impostazione di default
        curRow.Cells(m_Irimessa).Value = DEFAULT_RIMESSA_MOVIMENTI

        ' In this grid both adjustment indices are set to -100, so these two assignments do
        ' not run here.
        If m_IrettBanca >= 0 Then curRow.Cells(m_IrettBanca).Value = 0L
        If m_IrettRicalc >= 0 Then curRow.Cells(m_IrettRicalc).Value = 0L

        ' The note starts as an empty string rather than no value.
        curRow.Cells(m_Inota).Value = ""

        curRow = Nothing

        'Ripristina lo stato precedente dalla modifica
        m_modified_controls = salva_stato_modificato
    End Sub

    ''' <summary>
    ''' Salva i movimenti contenuti in griglia, utilizzando le stesse
    ''' regole adottate per la gestione dei movimenti, tranne per ciò
    ''' che riguarda le disponibilità (comunque non trattate dalla gestione
    ''' degli storni).
    ''' </summary>
    ''' <remarks>Per ora non feuria alcuna operazione, anche se richiamata,
    ''' in quanto il conto cui è collegata non è segnalato come aggiornato.
    ''' Se ciò non è vero la gestione utilizzata non è quella corretta.</remarks>
    Public Function Salva_movimenti() As Boolean
        '-------------------------------------------------------------------------

        MsgBox("Il salvataggio dei dati di storno per il ricalcolo non è supportato.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, MSG0x0000)

        ' The function always returns False after the message, so callers see every save as
        ' failed.
        Return False
    End Function

    ''' <summary>
    ''' Carica in DataGrid i movimenti associati al conto, applicando 
    ''' le regole di calcolo/sicurezza appropriate.
    ''' </summary>
    ''' <returns>
    ''' Ritorna il valore TRUE se il caricamento è andato a buon fine.
    ''' </returns>
    ''' <remarks>Per ora non feuria alcuna operazione, anche se richiamata,
    ''' in quanto il conto cui è collegata non è segnalato come aggiornato.
    ''' In questa situazione è impossibile che l'utente riesca a modificare
    ''' informazioni sugli storni al conto, utilizzando quindi questa funzionalità.</remarks>
    Public Function Carica_movimenti() As Boolean
        '---------------------------------------------------------------
        MsgBox("Il caricamento dei dati di storno per il ricalcolo non è supportato.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, MSG0x0000)

        ' As with saving, the function always returns False, so no load is ever reported as
        ' successful.
        Return False
    End Function


    ''' <summary>
    ''' Binds the grid to the recalculation parameters that Use reads.
    ''' </summary>
    Public Overloads Sub Bind(ByVal l_parametri_ricalcolo As dati_ricalcolo, ByVal read_only_flag As Boolean)

        m_parametri_ricalcolo = l_parametri_ricalcolo
        m_trimestre = Nothing
        m_conto = Nothing
        m_read_only = read_only_flag
        m_show_NON_editable = m_read_only
        ' Typed dates are checked against the account's period.
        m_data_inizio_solare = l_parametri_ricalcolo.data_riferimento_iniziale
        m_data_fine_solare = l_parametri_ricalcolo.data_riferimento_finale

        datagrid_setup()
        m_modified_controls = False

    End Sub
End Class
