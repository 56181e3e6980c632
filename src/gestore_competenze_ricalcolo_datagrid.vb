Public Class gestore_competenze_ricalcolo_datagrid
    Inherits gestore_competenze_datagrid

    '-----------------------------------------------------------------------------------------------------------
    ' PROPRIETA'
    '-----------------------------------------------------------------------------------------------------------
    'Chiave di ricerca per tassi sul tipo di competenza da gestire, usata per eventuale inserimento automatico delle competenze
    Public Enum tipo_tasso
        BOT_credito
        BOT_debito
        Legale
    End Enum

    Private m_parametri_ricalcolo As dati_ricalcolo = Nothing   'parametri contenuti nel file di configurazione attivo
    Private m_Itasso_BOT As Int32
    Private m_Itasso_legale As Int32
    Private m_OnModifying As Boolean = False

    '-----------------------------------------------------------------------------------------------------------
    ' METODI
    '-----------------------------------------------------------------------------------------------------------
    'Costruttore del gestore
    Public Sub New(ByVal l_competenze_DataGrid As DataGridView, ByVal l_tipo As tipo_competenza)
        MyBase.New(l_competenze_DataGrid, l_tipo)
    End Sub

    'Ottiene datasource e aggiorna il rispettivo controllo DataGridView
    Public Overloads Sub Use()

        'Controllo che metodo bind sia gia' stato chiamato almeno una volta
        Dim l_buffer_BindingList As MyBindingList(Of riga_condizioni_competenza)
        ' Without m_parametri_ricalcolo there is no list to show, so Use fails with
        ' MissingMemberException.
        If Not IsNothing(m_parametri_ricalcolo) Then
            l_buffer_BindingList = m_parametri_ricalcolo.GetCostiBindingList(m_tipo)
            m_tipo_valuta = m_parametri_ricalcolo.tipo_valuta   'Salvo tipo di valuta per eventuale interrogazione da parte del parent
        Else
            Throw New MissingMemberException("gestore_competenze_ricalcolo_datagrid.Use(): Bind method must be called before at least once.")
        End If

        'Classe BindingList quando fa databinding con DataGridView fa la lettura in stile FIFO
        'Database viene letto seguendo l'ordine della lista per indici (interno e rappresentato agli utenti)
        '-> Reset dataGridView data binding cancella i valori del DataGridView, che non hanno controparte nella BindingList
        l_buffer_BindingList.AllowNew = Not m_read_only
        l_buffer_BindingList.AllowEdit = Not m_read_only
        ' The list always allows removal, while the grid's AllowUserToDeleteRows decides what the
        ' user may delete.
        l_buffer_BindingList.AllowRemove = True
        ' Setting Nothing first makes the next assignment a real change, so the grid rebinds even
        ' to the same list.
        m_competenze_DataGrid.DataSource = Nothing
        m_competenze_DataGrid.DataSource = l_buffer_BindingList
        l_buffer_BindingList = Nothing

        'Azzero indicatori di modifica
        m_modified_controls = False
        m_modified_cell = False

        'Visualizzo datagrid
        m_competenze_DataGrid.Show()

    End Sub

    ''' <summary>
    ''' Rebuilds the BOT and legal checks from dates and rates, since those columns are not bound to
    ''' the list. This runs only for credit and debit rates, and only with more than one row. A row
    ''' gets the BOT check when its rate matches a BOT rate for its date and the row above or below
    ''' has no legal check. Otherwise it gets the legal check under the mirror rule. Rows are walked
    ''' bottom-up, so a check set on a row is already seen by the row above.
    ''' </summary>
    Public Sub Aggiorna_CheckBox()

        Dim l_tipo_tasso As tipo_tasso

        If m_tipo = tipo_competenza.tasso_credito Then
            l_tipo_tasso = tipo_tasso.BOT_credito
        ElseIf m_tipo = tipo_competenza.tasso_debito Then
            l_tipo_tasso = tipo_tasso.BOT_debito
        Else
            Exit Sub
        End If

        ' Makes CellValueChanged exit at once, so writing the checks here runs neither
        ' Update_check nor the base handler.
        m_OnModifying = True
        'Ciclo 
        For i_competenza As Int32 = m_competenze_DataGrid.Rows.Count - 1 To 0 Step -1
            'Verifico se il valore corrisponde a un tasso BOT
            If IsValoreTasso(CDate(m_competenze_DataGrid.Rows(i_competenza).Cells(m_Idecorrenza).Value), l_tipo_tasso, CDbl(m_competenze_DataGrid.Rows(i_competenza).Cells(m_Iparametro).Value)) AndAlso _
                Not CBool(m_competenze_DataGrid.Rows(i_competenza).Cells(m_Itasso_legale).Value) AndAlso _
                Not IsNothing(m_competenze_DataGrid.Rows(i_competenza).Cells(m_Idecorrenza).Value) AndAlso m_competenze_DataGrid.Rows.Count > 1 Then

                'Spunto il BOT se una riga adiacente non usa il tasso legale, altrimenti passo al controllo sul legale
                If (i_competenza > 0 AndAlso Not CBool(m_competenze_DataGrid.Rows(i_competenza - 1).Cells(m_Itasso_legale).Value)) OrElse _
                    (i_competenza < m_competenze_DataGrid.Rows.Count - 1 AndAlso Not CBool(m_competenze_DataGrid.Rows(i_competenza + 1).Cells(m_Itasso_legale).Value)) Then
                    m_competenze_DataGrid.Rows(i_competenza).Cells(m_Itasso_BOT).Value = 1
                    ' BOT takes precedence: once it is checked, the legal test is skipped for this
                    ' row.
                    Continue For
                End If
            End If

            'Verifico se il valore corrisponde a un tasso legale
            If IsValoreTasso(CDate(m_competenze_DataGrid.Rows(i_competenza).Cells(m_Idecorrenza).Value), tipo_tasso.Legale, CDbl(m_competenze_DataGrid.Rows(i_competenza).Cells(m_Iparametro).Value)) AndAlso _
                Not CBool(m_competenze_DataGrid.Rows(i_competenza).Cells(m_Itasso_BOT).Value) AndAlso _
                Not IsNothing(m_competenze_DataGrid.Rows(i_competenza).Cells(m_Idecorrenza).Value) AndAlso m_competenze_DataGrid.Rows.Count > 1 Then

                If (i_competenza > 0 AndAlso Not CBool(m_competenze_DataGrid.Rows(i_competenza - 1).Cells(m_Itasso_BOT).Value)) OrElse _
                    (i_competenza < m_competenze_DataGrid.Rows.Count - 1 AndAlso Not CBool(m_competenze_DataGrid.Rows(i_competenza + 1).Cells(m_Itasso_BOT).Value)) Then
                    m_competenze_DataGrid.Rows(i_competenza).Cells(m_Itasso_legale).Value = 1
                End If

            End If
        Next
        m_OnModifying = False
    End Sub

    'Prepara datagrid per la visualizzazione/editing delle competenze
    Protected Overrides Sub datagrid_setup()

        'Cancello contenuto esistente del datagrid (per sicurezza, impedisce che in caso di errore successivo datagrid appaia vuoto)
        If m_competenze_DataGrid.Rows.Count > 0 Then
            For Each l_row As DataGridViewRow In m_competenze_DataGrid.Rows
                l_row.Dispose()
            Next
            m_competenze_DataGrid.Rows.Clear()
        End If

        '-> Se datasource e' ancora attivo, columns.clear() non scatena un datagridview.remove corrispondente
        '   ->rimane in attesa della prossima write delle strutture colonne o di eventi relativi a datasource
        '-> Sincronizzazione datagridview.columns.has_values con datagridview.datasource.has_values

        If m_competenze_DataGrid.Columns.Count > 0 Then
            For Each l_colonna As DataGridViewColumn In m_competenze_DataGrid.Columns
                l_colonna.Dispose()
            Next
            m_competenze_DataGrid.Columns.Clear()
        End If

        With m_competenze_DataGrid
            .ReadOnly = m_read_only              'Sola lettura
            .AllowDrop = True                    'Permette drag/drop esterni 

            'Impostazioni visuali
            .AllowUserToAddRows = Not m_read_only     'Aggiunta consentita solo se non siamo in sola lettura
            .AllowUserToDeleteRows = Not m_read_only  'Rimozione consentita solo se non siamo in sola lettura
            .AllowUserToOrderColumns = False     'Ordinamento manuale colonne non consentito
            .AllowUserToResizeColumns = True     'Ridimensionamento colonne consentito
            .AllowUserToResizeRows = False       'Ridimensionamento righe non consentito
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill 'Estensione colonne automatica
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText  'Copia
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize 'Altezza colonna pari all'intestazione
            .RowHeadersVisible = True                                               'Indicatore corrente orizzontale
            .EditMode = DataGridViewEditMode.EditOnKeystroke                        'Agevola registrazione risultati
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing 'Altezza indicatore rigida
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect              'Seleziona riga, non colonna o cella
            .AutoGenerateColumns = False         'Colonne definite esplicitamente
            .ShowCellErrors = True               'Visualizza errori di cella
            .ShowCellToolTips = variabili_globali.ABILITA_TOOLTIP_INSERIMENTO
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True      'Wrap delle celle
        End With

        Dim l_txt_Column As MyTextBoxColumn

        'Campo: Data decorrenza
        l_txt_Column = New MyTextBoxColumn
        l_txt_Column.DataPropertyName = "decorrenza"
        Select Case m_tipo
            Case tipo_competenza.tasso_credito, tipo_competenza.tasso_debito, tipo_competenza.CMS
                l_txt_Column.Name = "Data decorrenza"
            Case Else
                l_txt_Column.Name = "Data"
        End Select
        l_txt_Column.Width = 80
        l_txt_Column.MinimumWidth = 80
        l_txt_Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        If Not m_read_only Then l_txt_Column.ToolTipText = "E' possibile inserire anche solo giorno e mese"

        m_competenze_DataGrid.Columns.Add(l_txt_Column)
        ' Each index is the column count right after Add, so indices follow the order of the Add
        ' calls, and moving a block shifts every later index.
        m_Idecorrenza = m_competenze_DataGrid.Columns.Count - 1

        'Campo: Aliquota
        l_txt_Column = New MyTextBoxColumn
        l_txt_Column.DataPropertyName = "parametro"
        l_txt_Column.Width = 60
        l_txt_Column.MinimumWidth = 60
        Select Case m_tipo
            Case tipo_competenza.tasso_credito, tipo_competenza.tasso_debito
                l_txt_Column.Name = "Tasso (%)"
            Case tipo_competenza.CMS
                l_txt_Column.Name = "Aliquota (%)"
                l_txt_Column.Width = l_txt_Column.Width + 14
                l_txt_Column.MinimumWidth = l_txt_Column.Width
        End Select
        l_txt_Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        If Not m_read_only Then l_txt_Column.ToolTipText = "Coefficiente in formato decimale"

        m_competenze_DataGrid.Columns.Add(l_txt_Column)
        m_Iparametro = m_competenze_DataGrid.Columns.Count - 1

        'Campo: Usa tasso BOT
        If variabili_globali.TASSI_BOT_LEGALI_ABILITATI And (m_tipo = tipo_competenza.tasso_debito Or m_tipo = tipo_competenza.tasso_credito) Then

            ' These columns have no DataPropertyName: their values live only in the grid rows, not
            ' in riga_condizioni_competenza.
            Dim l_cbox_Column As New MyCheckBoxColumn

            l_cbox_Column = New MyCheckBoxColumn
            With l_cbox_Column
                .Name = "Usa tasso BOT"
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                .Width = 40
                .MinimumWidth = 40
                .CellTemplate = New DataGridViewCheckBoxCell 'necessario alla creazione di un check box editabile
            End With
            If Not m_read_only Then l_cbox_Column.ToolTipText = "Utilizza il tasso dei BOT riscontrato nel periodo di decorrenza"
            m_competenze_DataGrid.Columns.Add(l_cbox_Column)
            m_Itasso_BOT = m_competenze_DataGrid.Columns.Count - 1
            l_cbox_Column = Nothing

            'Campo: Usa tasso legale
            l_cbox_Column = New MyCheckBoxColumn
            With l_cbox_Column
                .Name = "Usa tasso legale"
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                .Width = 40
                .MinimumWidth = 40
                .CellTemplate = New DataGridViewCheckBoxCell 'necessario alla creazione di un check box editabile
            End With
            If Not m_read_only Then l_cbox_Column.ToolTipText = "Utilizza il tasso legale riscontrato nel periodo di decorrenza"
            m_competenze_DataGrid.Columns.Add(l_cbox_Column)
            m_Itasso_legale = m_competenze_DataGrid.Columns.Count - 1
            l_cbox_Column = Nothing
        Else
            ' -100 marks an absent column, and the indices are tested with >= 0 before use.
            m_Itasso_BOT = -100
            m_Itasso_legale = -100
        End If


        'Campo: Limite di fido / Limite Giacenza / Limite scoperto
        l_txt_Column = New MyTextBoxColumn
        l_txt_Column.DataPropertyName = "limite"
        Select Case m_tipo
            Case tipo_competenza.tasso_debito
                l_txt_Column.Name = "Limite fido"
            Case tipo_competenza.tasso_credito
                l_txt_Column.Name = "Limite giacenza"
            Case tipo_competenza.CMS
                l_txt_Column.Name = "Limite scoperto"
        End Select
        l_txt_Column.Width = 80
        l_txt_Column.MinimumWidth = 80
        l_txt_Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        If Not m_read_only Then l_txt_Column.ToolTipText = "Doppio click per ottenere il limite massimo"

        m_competenze_DataGrid.Columns.Add(l_txt_Column)
        m_Ilimite = m_competenze_DataGrid.Columns.Count - 1

        'Campo: Nota 
        l_txt_Column = New MyTextBoxColumn
        l_txt_Column.DataPropertyName = "nota"
        l_txt_Column.Name = "Nota"
        l_txt_Column.MinimumWidth = 180
        l_txt_Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        If Not m_read_only Then l_txt_Column.ToolTipText = "Nota testuale aggiuntiva"

        m_competenze_DataGrid.Columns.Add(l_txt_Column)
        m_Inota = m_competenze_DataGrid.Columns.Count - 1


        l_txt_Column = Nothing

        'Attivo ordinamento
        Dim l_col As DataGridViewColumn
        For Each l_col In Me.m_competenze_DataGrid.Columns
            If m_read_only Then
                l_col.SortMode = DataGridViewColumnSortMode.Automatic
            Else
                ' Editable grids do not sort on a header click. This keeps grid rows in list
                ' order, which the insert methods rely on when they use grid row indices into the
                ' list.
                l_col.SortMode = DataGridViewColumnSortMode.Programmatic
            End If
        Next
        If m_Itasso_BOT >= 0 Then
            m_competenze_DataGrid.Columns(m_Itasso_BOT).SortMode = DataGridViewColumnSortMode.NotSortable
        End If
        If m_Itasso_legale >= 0 Then
            m_competenze_DataGrid.Columns(m_Itasso_legale).SortMode = DataGridViewColumnSortMode.NotSortable
        End If

    End Sub


    ''' <summary>
    ''' Tells whether a rate equals a table rate valid on the given date. Each table row's data is
    ''' the last day of its period, so every row whose data is on or after l_data is tested: the
    ''' period containing the date and all later ones. A zero rate in the first row never matches.
    ''' </summary>
    Private Function IsValoreTasso(ByVal l_data As Date, ByVal l_tipo_tasso As tipo_tasso, ByVal l_tasso As Double) As Boolean
        Dim l_aliquote As List(Of funzioni_tabelle.riga_aliquota) = Nothing

        Select Case l_tipo_tasso
            Case tipo_tasso.BOT_credito
                l_aliquote = variabili_globali.TABELLA_TASSI_BOT_CREDITO
            Case tipo_tasso.BOT_debito
                l_aliquote = variabili_globali.TABELLA_TASSI_BOT_DEBITO
            Case tipo_tasso.Legale
                l_aliquote = variabili_globali.TABELLA_TASSI_LEGALI
        End Select

        'Ciclo su tabella aliquote
        Dim i_aliquota As Int32 = 0
        For Each r_aliquota As funzioni_tabelle.riga_aliquota In l_aliquote
            If l_data <= r_aliquota.data Then
                If l_tasso = r_aliquota.aliquota AndAlso Not (i_aliquota = 0 And r_aliquota.aliquota = 0) Then Return True
            End If
            i_aliquota += 1
        Next

        Return False
    End Function

    ' -----------------------------------------------------
    ' Converte range date in lista di tassi applicati "giorno per giorno"
    ' -----------------------------------------------------
    Private Function Estrai_tassi(ByVal l_data_iniziale As Date, ByVal l_data_finale As Date, ByVal l_tipo_tasso As tipo_tasso, ByRef lista_tassi As List(Of funzioni_tabelle.riga_aliquota)) As Boolean

        Dim l_aliquote As List(Of funzioni_tabelle.riga_aliquota) = Nothing
        Dim l_inserimento As Boolean
        Dim r_aliquota As funzioni_tabelle.riga_aliquota
        Dim i_aliquota As Int32

        'Seleziono tabella di tassi d'interesse da usare
        Select Case l_tipo_tasso
            Case tipo_tasso.BOT_credito
                l_aliquote = variabili_globali.TABELLA_TASSI_BOT_CREDITO
            Case tipo_tasso.BOT_debito
                l_aliquote = variabili_globali.TABELLA_TASSI_BOT_DEBITO
            Case tipo_tasso.Legale
                l_aliquote = variabili_globali.TABELLA_TASSI_LEGALI
        End Select

        lista_tassi = New List(Of funzioni_tabelle.riga_aliquota)
        l_inserimento = False

        Try
            'Ciclo su tabella aliquote
            For i_aliquota = 0 To l_aliquote.Count - 1
                'Verifico se i_aliquota e' il periodo da cui far partire inserimento
                If l_data_iniziale <= l_aliquote(i_aliquota).data Then
                    If l_inserimento = False Then
                        'Primo periodo interessato: inserisco la sua aliquota
                        r_aliquota = New funzioni_tabelle.riga_aliquota
                        If i_aliquota > 0 Then
                            'Aliquota inizia il primo giorno successivo del periodo precedente
                            r_aliquota.data = DateAdd(DateInterval.Day, 1, l_aliquote(i_aliquota - 1).data)
                        Else
                            'Il periodo e' il primo della tabella
                            'Aliquota inizia alla data iniziale richiesta
                            r_aliquota.data = l_data_iniziale
                        End If
                        'Inserisco resto dell'aliquota
                        r_aliquota.aliquota = l_aliquote(i_aliquota).aliquota
                        r_aliquota.limite = l_aliquote(i_aliquota).limite
                        lista_tassi.Add(r_aliquota)
                        l_inserimento = True
                        'Se periodo di interesse ha termine entro il primo periodo
                        If l_data_finale <= l_aliquote(i_aliquota).data Then Exit For
                    Else
                        r_aliquota = New funzioni_tabelle.riga_aliquota
                        'Aliquota inizia il primo giorno successivo del periodo precedente
                        r_aliquota.data = DateAdd(DateInterval.Day, 1, l_aliquote(i_aliquota - 1).data)
                        'Inserisco resto dell'aliquota
                        r_aliquota.aliquota = l_aliquote(i_aliquota).aliquota
                        r_aliquota.limite = l_aliquote(i_aliquota).limite
                        lista_tassi.Add(r_aliquota)
                        'Se periodo di interesse ha termine prima del periodo associato all'aliquota i_aliquota
                        If l_data_finale <= l_aliquote(i_aliquota).data Then Exit For
                    End If
                End If
            Next

            If lista_tassi.Count = 0 Then lista_tassi = Nothing

            If IsNothing(lista_tassi) Then
                Return False
            Else
                Return True
            End If
        Catch
            Return False
        End Try

    End Function

    ' -----------------------------------------------------
    ' Ottiene il tasso applicato in quella data
    ' -----------------------------------------------------
    Private Function Calcola_tassi(ByVal l_data As Date, ByVal l_tipo_tasso As tipo_tasso, ByRef tasso As Double, Optional ByVal l_data_successiva As Date = Nothing, Optional ByRef tassi_successivi As List(Of funzioni_tabelle.riga_aliquota) = Nothing) As Boolean
        ' Returns in tasso the rate of the first table row ending on or after l_data, or the last
        ' row's rate when l_data is past the table. When l_data_successiva lies beyond the day
        ' after that period's end, tassi_successivi receives the later periods up to it. Each of
        ' those starts the day after the previous row's end. Example: rows ending 31/03 (1.0),
        ' 30/06 (1.5) and 30/09 (2.0), with l_data 15/02 and l_data_successiva 15/08, give tasso
        ' 1.0 plus later rates 01/04 at 1.5 and 01/07 at 2.0.
        Dim l_aliquote As List(Of funzioni_tabelle.riga_aliquota) = Nothing
        Dim r_aliquota As funzioni_tabelle.riga_aliquota

        Dim i_aliquota As Int32
        Dim r_aliquota_da_aggiungere As funzioni_tabelle.riga_aliquota
        Dim r_aliquota_successiva As funzioni_tabelle.riga_aliquota
        Dim i_aliquota_successiva As Int32

        Select Case l_tipo_tasso
            Case tipo_tasso.BOT_credito
                l_aliquote = variabili_globali.TABELLA_TASSI_BOT_CREDITO
            Case tipo_tasso.BOT_debito
                l_aliquote = variabili_globali.TABELLA_TASSI_BOT_DEBITO
            Case tipo_tasso.Legale
                l_aliquote = variabili_globali.TABELLA_TASSI_LEGALI
        End Select

        Try
            'Assumo il tasso di ricerca stia nel primo tasso della tabella
            i_aliquota = 0
            tasso = 0.0
            Do 'ciclo su tabella aliquote
                'Verifico se l'aliquota parte gia' dalla data di ricerca o se e' l'ultimo tasso della tabella
                If l_data <= l_aliquote(i_aliquota).data OrElse i_aliquota = l_aliquote.Count - 1 Then
                    Exit Do
                End If
                i_aliquota += 1
            Loop

            r_aliquota = l_aliquote(i_aliquota) 'aliquota valida per data di ricerca

            tasso = r_aliquota.aliquota

            'Controllo ricerca di tassi successivi a quello trovato nella data di ricerca in questione:
            'eventuali altri tassi successivi potrebbero comportare modifiche importanti al tasso di interesse
            'da assegnare ad un trimestre e comportare delle implicazioni a valle in eventuali ricalcoli futuri.

            'Verifico se la data successiva va oltre il giorno seguente alla fine del periodo del tasso trovato
            If Not IsNothing(l_data_successiva) AndAlso l_data_successiva > DateAdd(DateInterval.Day, 1, r_aliquota.data) Then
                'Raccolgo i tassi dei periodi successivi fino alla data successiva
                tassi_successivi = New List(Of funzioni_tabelle.riga_aliquota)
                ' When l_data_successiva keeps its default Date, the enclosing test is false and
                ' tassi_successivi is left as passed in.
                For i_aliquota_successiva = i_aliquota + 1 To l_aliquote.Count - 1
                    r_aliquota_da_aggiungere = New funzioni_tabelle.riga_aliquota
                    r_aliquota_da_aggiungere.data = DateAdd(DateInterval.Day, 1, l_aliquote(i_aliquota_successiva - 1).data) 'Inzio del tasso successivo
                    r_aliquota_da_aggiungere.aliquota = l_aliquote(i_aliquota_successiva).aliquota
                    r_aliquota_da_aggiungere.limite = l_aliquote(i_aliquota_successiva).limite

                    tassi_successivi.Add(r_aliquota_da_aggiungere)

                    r_aliquota_successiva = New funzioni_tabelle.riga_aliquota
                    'Se periodo di interesse ha termine prima del periodo associato all'aliquota i_aliquota_successiva
                    If l_data_successiva <= DateAdd(DateInterval.Day, 1, l_aliquote(i_aliquota_successiva).data) Then Exit For
                Next

                'Pulisco variabile se no tassi
                If tassi_successivi.Count = 0 Then tassi_successivi = Nothing
            End If

            'Ritorno attendibilita' dei risultati
            'Se primo elemento della tabella con tasso 0 e nessun tasso successivo, non ci sono dati disponibili sulla tabella dei tassi
            If i_aliquota = 0 And tasso = 0 And IsNothing(tassi_successivi) Then Return False

            ' False is returned above only when the first row matched with a zero rate and nothing
            ' later was collected.
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Toggles the BOT or legal check on a row. Turning one on writes the table rate into the rate
    ''' cell and clears the other check, since the two are exclusive. When the table changes rate
    ''' before the next row's date, it also inserts copies for each later rate. If the lookup fails,
    ''' the rate is set to 0 and the check stays off. Any other column changes nothing but the edit
    ''' refresh.
    ''' </summary>
    Private Sub Update_check(ByVal RowIndex As Int32, ByVal ColumnIndex As Int32)
        Dim l_data As Date
        Dim l_data_successiva As Date
        Dim l_ok As Boolean
        Dim tassi_successivi As List(Of funzioni_tabelle.riga_aliquota) = Nothing

        'Data di decorrenza della riga
        l_data = CDate(m_competenze_DataGrid.Rows(RowIndex).Cells(m_Idecorrenza).Value)
        'Determino la data successiva alla l_data (se esistente)
        l_data_successiva = Nothing
        ' The next date is the first later row with a different date, so rows sharing this date
        ' with other limits are skipped. With no such row, l_data_successiva stays the default
        ' Date and no later rates are inserted.
        For i_data_successiva As Int32 = RowIndex + 1 To m_competenze_DataGrid.Rows.Count - 1
            If l_data <> CDate(m_competenze_DataGrid.Rows(i_data_successiva).Cells(m_Idecorrenza).Value) Then
                l_data_successiva = CDate(m_competenze_DataGrid.Rows(i_data_successiva).Cells(m_Idecorrenza).Value)
                Exit For
            End If
        Next

        Dim aliquota As Double

        ' The indices are -100 when the check columns are absent, so no ColumnIndex can match
        ' then.
        If ColumnIndex = m_Itasso_BOT Then

            'Se stato iniziale e' usa tasso BOT
            If CBool(m_competenze_DataGrid.Rows(RowIndex).Cells(m_Itasso_BOT).Value) Then
                m_competenze_DataGrid.Rows(RowIndex).Cells(m_Itasso_BOT).Value = 0
            Else
                'Cerco e applico tasso BOT appropriato
                If m_tipo = tipo_competenza.tasso_credito Then
                    l_ok = Calcola_tassi(l_data, tipo_tasso.BOT_credito, aliquota, l_data_successiva, tassi_successivi)
                ElseIf m_tipo = tipo_competenza.tasso_debito Then
                    l_ok = Calcola_tassi(l_data, tipo_tasso.BOT_debito, aliquota, l_data_successiva, tassi_successivi)
                End If

                If l_ok Then
                    m_competenze_DataGrid.Rows(RowIndex).Cells(m_Iparametro).Value = aliquota
                    m_competenze_DataGrid.Rows(RowIndex).Cells(m_Itasso_BOT).Value = 1

                    If Not IsNothing(tassi_successivi) Then Inserisci_tassi_successivi(l_data, tassi_successivi, ColumnIndex)
                Else
                    funzioni_generali.GestisciNotifiche(m_competenze_DataGrid, RowIndex, "La decorrenza del tasso BOT non è presente nell'archivio del programma.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000, "", False)
                    m_competenze_DataGrid.Rows(RowIndex).Cells(m_Iparametro).Value = 0
                    m_competenze_DataGrid.Rows(RowIndex).Cells(m_Itasso_BOT).Value = 0
                End If

                'L'inserimento di un tasso e' incompatibile con due tipi di tasso
                m_competenze_DataGrid.Rows(RowIndex).Cells(m_Itasso_legale).Value = 0
            End If

        ElseIf ColumnIndex = m_Itasso_legale Then

            'Se m_Itasso_legale e' gia' spuntata
            If CBool(m_competenze_DataGrid.Rows(RowIndex).Cells(m_Itasso_legale).Value) Then
                m_competenze_DataGrid.Rows(RowIndex).Cells(m_Itasso_legale).Value = 0
            Else
                l_ok = Calcola_tassi(l_data, tipo_tasso.Legale, aliquota, l_data_successiva, tassi_successivi)

                If l_ok Then
                    m_competenze_DataGrid.Rows(RowIndex).Cells(m_Iparametro).Value = aliquota
                    m_competenze_DataGrid.Rows(RowIndex).Cells(m_Itasso_legale).Value = 1

                    If Not IsNothing(tassi_successivi) Then Inserisci_tassi_successivi(l_data, tassi_successivi, ColumnIndex)
                Else
                    funzioni_generali.GestisciNotifiche(m_competenze_DataGrid, RowIndex, "La decorrenza del tasso legale non è presente nell'archivio del programma.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000, "", False)
                    m_competenze_DataGrid.Rows(RowIndex).Cells(m_Iparametro).Value = 0
                    m_competenze_DataGrid.Rows(RowIndex).Cells(m_Itasso_legale).Value = 0
                End If

                'L'inserimento di un tasso e' incompatibile con due tipi di tasso
                m_competenze_DataGrid.Rows(RowIndex).Cells(m_Itasso_BOT).Value = 0
            End If
        End If

        ' RefreshEdit reloads a cell in edit mode from the values written above, discarding the
        ' value the click put into the editor.
        m_competenze_DataGrid.RefreshEdit()

    End Sub

    ''' <summary>
    ''' Copies the block of rows dated data_corrente once per later rate. Each copy keeps its limit
    ''' and note but takes the later start date and rate, and copies are inserted in sequence right
    ''' after the block. Example: a block at rows 2-3 with two later rates inserts four rows at 4-7,
    ''' sets the check on rows 4-7 and moves the current cell to row 7. Grid row indices are used as
    ''' list indices, so the grid must show the list in its own order.
    ''' </summary>
    Private Sub Inserisci_tassi_successivi(ByVal data_corrente As Date, ByVal tassi_successivi As List(Of funzioni_tabelle.riga_aliquota), ByVal ColumnIndex As Int32)

        Dim l_lista As MyBindingList(Of riga_condizioni_competenza)
        l_lista = CType(m_competenze_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))

        Dim riga_inizio As Int32 = 0
        For riga_inizio = 0 To l_lista.Count - 1
            If data_corrente = CDate(m_competenze_DataGrid.Rows(riga_inizio).Cells(m_Idecorrenza).Value) Then Exit For
        Next
        Dim riga_fine As Int32
        For riga_fine = l_lista.Count - 1 To 0 Step -1
            If data_corrente = CDate(m_competenze_DataGrid.Rows(riga_fine).Cells(m_Idecorrenza).Value) Then Exit For
        Next

        Dim riga_inserimento As Int32 = riga_fine
        Dim i_tasso As Int32
        Dim i_competenza As Int32
        Dim r_competenza As riga_condizioni_competenza
        For i_tasso = 0 To tassi_successivi.Count - 1
            For i_competenza = riga_inizio To riga_fine
                r_competenza = l_lista.Item(i_competenza).Clone
                r_competenza.decorrenza = tassi_successivi(i_tasso).data
                r_competenza.parametro = tassi_successivi(i_tasso).aliquota
                riga_inserimento += 1
                l_lista.Insert(riga_inserimento, r_competenza)
            Next
        Next

        ' The check columns are unbound, so the clones carry no check state and it is set on the
        ' grid rows here.
        For i_competenza = riga_fine + 1 To riga_inserimento
            m_competenze_DataGrid.Rows(i_competenza).Cells(ColumnIndex).Value = 1
        Next

        m_competenze_DataGrid.CurrentCell = m_competenze_DataGrid.Rows(riga_inserimento).Cells(ColumnIndex)
    End Sub


    '-----------------------------------------------------------------------------------------------------------
    ' EVENTI
    '-----------------------------------------------------------------------------------------------------------
    Public Sub Inserisci_competenze_da_BOT_Legali(ByVal l_conto As dati_conto, ByVal l_tipo_tasso As tipo_tasso)

        ' Replaces all rows with the historical rates of l_tipo_tasso, from the start of the first
        ' consistent quarter to the end of the last one, and checks the matching column on each
        ' row. It needs at least one consistent quarter and both check columns. On failure the
        ' list stays empty and a message is shown.
        Dim onLoading As Boolean
        Dim l_lista As MyBindingList(Of riga_condizioni_competenza)
        Dim l_tassi_rimossi As List(Of funzioni_tabelle.riga_aliquota) = Nothing

        'Ottengo classe per associazione prestazione bancaria - dataGrid
        l_lista = CType(m_competenze_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))
        onLoading = False

        Dim r_competenza As riga_condizioni_competenza

        ' Mono moves the grid before it adds or removes the row of an item: on the last removal it
        ' leaves a row whose item is gone, on the first insert it lands on the new row and adds one
        ' more item. The new row is off until the rates are in.
        m_competenze_DataGrid.AllowUserToAddRows = False
        ' Removed from the end so the remaining indices stay valid.
        For i_competenza As Int32 = l_lista.Count - 1 To 0 Step -1
            l_lista.RemoveAt(i_competenza)
        Next

        'Estraggo i tassi del tipo richiesto sui trimestri di interesse
        onLoading = Estrai_tassi(dati_trimestre.data_inizio_solare(l_conto.lista_trimestri_consistenti(0).anno, l_conto.lista_trimestri_consistenti(0).quarto), _
            dati_trimestre.data_fine_solare(l_conto.lista_trimestri_consistenti(l_conto.lista_trimestri_consistenti.Count - 1).anno, l_conto.lista_trimestri_consistenti(l_conto.lista_trimestri_consistenti.Count - 1).quarto), l_tipo_tasso, l_tassi_rimossi)

        If onLoading Then
            'Inserisco tassi estratti in datasource centrale
            For i_competenza As Int32 = 0 To l_tassi_rimossi.Count - 1
                r_competenza = New riga_condizioni_competenza
                r_competenza.decorrenza = l_tassi_rimossi(i_competenza).data
                r_competenza.parametro = l_tassi_rimossi(i_competenza).aliquota
                ' The list was emptied first, so i_competenza is also the grid row index used
                ' below.
                l_lista.Insert(i_competenza, r_competenza)

                If l_tipo_tasso = tipo_tasso.BOT_credito OrElse l_tipo_tasso = tipo_tasso.BOT_debito Then
                    m_competenze_DataGrid.Rows(i_competenza).Cells(m_Itasso_BOT).Value = 1
                    m_competenze_DataGrid.Rows(i_competenza).Cells(m_Itasso_legale).Value = 0
                ElseIf l_tipo_tasso = tipo_tasso.Legale Then
                    m_competenze_DataGrid.Rows(i_competenza).Cells(m_Itasso_BOT).Value = 0
                    m_competenze_DataGrid.Rows(i_competenza).Cells(m_Itasso_legale).Value = 1
                End If

            Next
            l_tassi_rimossi.Clear()
            l_tassi_rimossi = Nothing
        Else
            If l_tipo_tasso = tipo_tasso.BOT_credito Then
                MsgBox("L'inserimento in elenco dei tassi storici BOT a credito non è andato a buon fine.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
            ElseIf l_tipo_tasso = tipo_tasso.BOT_debito Then
                MsgBox("L'inserimento in elenco dei tassi storici BOT a debito non è andato a buon fine.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
            ElseIf l_tipo_tasso = tipo_tasso.Legale Then
                MsgBox("L'inserimento in elenco dei tassi storici legali non è andato a buon fine.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
            End If
        End If

        m_competenze_DataGrid.AllowUserToAddRows = Not m_read_only
        m_competenze_DataGrid.CurrentCell = m_competenze_DataGrid.Rows(0).Cells(0)
        m_competenze_DataGrid.RefreshEdit()
    End Sub

    'Valori di default per riga
    Protected Overrides Sub m_competenze_DataGrid_DefaultValuesNeeded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles m_competenze_DataGrid.DefaultValuesNeeded
        ' The flag is saved and restored so that filling in defaults does not mark the grid as
        ' modified.
        Dim l_modified_controls As Boolean = m_modified_controls
        Dim l_data As Date = Nothing
        Dim l_datasourceincrement As Boolean = False

        ' Only the new row at the bottom gets defaults, and never in read-only mode.
        If e.Row.Index < m_competenze_DataGrid.Rows.Count - 1 Or m_read_only Then Exit Sub

        'Impongo i valori di default sulla riga aggiunta
        Dim i_riga As Int32
        Dim l_riga As DataGridViewRow = m_competenze_DataGrid.Rows(e.Row.Index)
        'Se e' la prima riga inserita uso data-riferimento-iniziale come default minimo
        If e.Row.Index = 0 Then
            l_data = m_parametri_ricalcolo.data_riferimento_iniziale
        Else
            'Altrimenti uso l'ultima data inserita
            l_data = CDate(m_competenze_DataGrid.Rows(e.Row.Index - 1).Cells(m_Idecorrenza).Value)

            ' The new row repeats the previous row's date unless a row on that date already has
            ' the maximum limit, Long.MaxValue. In that case it moves to the next day: a previous
            ' date of 01/01 with such a row gives 02/01.
            For i_riga = e.Row.Index - 1 To 0 Step -1
                If l_data = CDate(m_competenze_DataGrid.Rows(i_riga).Cells(m_Idecorrenza).Value) Then
                    'Se una riga con la stessa data ha gia' il limite massimo, passo al giorno successivo
                    If CLng(m_competenze_DataGrid.Rows(i_riga).Cells(m_Ilimite).Value) = Long.MaxValue Then l_datasourceincrement = True
                End If
            Next
            If l_datasourceincrement Then l_data = DateAdd(DateInterval.Day, 1, l_data)
        End If
        l_riga.Cells(m_Idecorrenza).Value = l_data
        If m_Iparametro >= 0 Then l_riga.Cells(m_Iparametro).Value = 0
        If m_Itasso_BOT >= 0 Then l_riga.Cells(m_Itasso_BOT).Value = 0
        If m_Itasso_legale >= 0 Then l_riga.Cells(m_Itasso_legale).Value = 0
        ' Long.MaxValue is also what Delete writes into the limit cell.
        l_riga.Cells(m_Ilimite).Value = Long.MaxValue
        l_riga.Cells(m_Inota).Value = ""
        l_riga = Nothing
        m_modified_controls = l_modified_controls
    End Sub

    'Aggiornamento dei check dei tassi al cambio di valore di una cella
    Protected Overrides Sub m_competenze_DataGrid_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_competenze_DataGrid.CellValueChanged

        If m_OnModifying Then Exit Sub

        ' The flag is left True after a handled call and is cleared only by the next call, which
        ' it then skips. Calls therefore alternate between handled and skipped, and this includes
        ' the nested calls raised by the cell writes below.
        Static onLoading As Boolean = False

        'Controllo in caso si siamo gia' dentro la procedura
        If onLoading Then
            onLoading = False
            Exit Sub
        Else
            onLoading = True
        End If

        'Controllo se modifica da correggere solo se abbiamo una riga corrente
        If e.RowIndex >= 0 AndAlso Not m_read_only Then
            ' A typed rate no longer comes from a table, so both checks are cleared.
            If e.ColumnIndex = m_Iparametro Then
                'Cancello il check legale (in quanto trattasi di tasso non legale)
                If m_Itasso_legale >= 0 Then
                    m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Itasso_legale).Value = 0
                    m_competenze_DataGrid.UpdateCellValue(m_Itasso_legale, e.RowIndex)
                End If
                'Cancello il check BOT (in quanto trattasi di tasso non BOT)
                If m_Itasso_BOT >= 0 Then
                    m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Itasso_BOT).Value = 0
                    m_competenze_DataGrid.UpdateCellValue(m_Itasso_BOT, e.RowIndex)
                End If
            ElseIf e.ColumnIndex = m_Idecorrenza Then
                'Se cambiamento di data, aggiorno i check dei tassi spuntati
                If m_Itasso_BOT >= 0 AndAlso CBool(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Itasso_BOT).Value) Then
                    ' Update_check toggles, so on a checked row this call clears the check and
                    ' leaves the rate as it was.
                    Update_check(e.RowIndex, m_Itasso_BOT)
                End If
                If m_Itasso_legale >= 0 AndAlso CBool(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Itasso_legale).Value) Then
                    Update_check(e.RowIndex, m_Itasso_legale)
                End If
            End If
        End If

        MyBase.m_competenze_DataGrid_CellValueChanged(sender, e)

        m_competenze_DataGrid.RefreshEdit()
    End Sub


    'KeyDown - Called each time a key is pressed
    Protected Overrides Sub m_competenze_DataGrid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_competenze_DataGrid.KeyDown
        Try
            Dim l_CurrentCell As DataGridViewCell = m_competenze_DataGrid.CurrentCell
            'Controllo campi notevoli
            If m_KeyDown_forced_return Then
                'A seconda della colonna corrente, l'inserimento del return deve o essere ridirezionato o fare default con apertura dell'editing (in questo ultimo caso, non lo gestisco io)
                If Not IsNothing(l_CurrentCell) Then
                    ' Enter in an edited check cell moves right. The legal column is always
                    ' followed by the limit column, so ColumnIndex + 1 exists.
                    If l_CurrentCell.IsInEditMode AndAlso (m_competenze_DataGrid.CurrentCell.ColumnIndex = m_Itasso_BOT Or m_competenze_DataGrid.CurrentCell.ColumnIndex = m_Itasso_legale) Then
                        'Check boxes
                        m_competenze_DataGrid.CurrentCell = m_competenze_DataGrid.Rows(m_competenze_DataGrid.CurrentCell.RowIndex).Cells(m_competenze_DataGrid.CurrentCell.ColumnIndex + 1)
                    ElseIf Not l_CurrentCell.IsInEditMode Then
                        ' Enter outside edit mode moves right, then to the next row's first cell,
                        ' and wraps to the top-left from the last cell.
                        If l_CurrentCell.ColumnIndex < m_competenze_DataGrid.Columns.Count - 1 Then
                            m_competenze_DataGrid.CurrentCell = m_competenze_DataGrid.Rows(l_CurrentCell.RowIndex).Cells(l_CurrentCell.ColumnIndex + 1)
                        ElseIf l_CurrentCell.RowIndex < m_competenze_DataGrid.Rows.Count - 1 Then
                            m_competenze_DataGrid.CurrentCell = m_competenze_DataGrid.Rows(l_CurrentCell.RowIndex + 1).Cells(0)
                        Else
                            m_competenze_DataGrid.CurrentCell = m_competenze_DataGrid.Rows(0).Cells(0)
                        End If
                    End If
                End If
                e.Handled = True
                ' Each forced flag covers one key press and is cleared once handled.
                m_KeyDown_forced_return = False
            ElseIf m_KeyDown_forced_del Then
                'Verifico se e' in editing mode...
                e.Handled = True
                ' Delete outside edit mode resets the rate to 0, the limit to Long.MaxValue and
                ' the note to empty, the same values a new row gets. Other columns keep default
                ' handling.
                If l_CurrentCell.IsInEditMode Then
                    'Se in editing mode erase normale
                    e.Handled = False
                ElseIf l_CurrentCell.ColumnIndex = m_Iparametro Then
                    m_competenze_DataGrid.Rows(l_CurrentCell.RowIndex).Cells(l_CurrentCell.ColumnIndex).Value = 0.0
                ElseIf l_CurrentCell.ColumnIndex = m_Ilimite Then
                    m_competenze_DataGrid.Rows(l_CurrentCell.RowIndex).Cells(l_CurrentCell.ColumnIndex).Value = Long.MaxValue
                ElseIf l_CurrentCell.ColumnIndex = m_Inota Then
                    m_competenze_DataGrid.Rows(l_CurrentCell.RowIndex).Cells(l_CurrentCell.ColumnIndex).Value = ""
                Else
                    e.Handled = False
                End If
                m_KeyDown_forced_del = False
            ElseIf m_KeyDown_forced_esc Then
                e.Handled = True
                m_KeyDown_forced_esc = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    'Gestione del click su check box
    Private Sub m_competenze_DataGrid_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_competenze_DataGrid.CellContentClick
        ' Update_check reads the cell's committed Value, which on this event still holds the state
        ' before the click, and then writes the new state itself.
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Or m_read_only Then Exit Sub
        ' Mono leaves the clicked check box in edit mode with no editing control, where RefreshEdit
        ' throws: there the click's toggle is dropped and the edit left, as RefreshEdit does on .NET.
        If SU_MONO AndAlso TypeOf m_competenze_DataGrid.CurrentCell Is DataGridViewCheckBoxCell Then
            CType(m_competenze_DataGrid.CurrentCell, DataGridViewCheckBoxCell).EditingCellValueChanged = False
            m_competenze_DataGrid.CancelEdit()
        End If
        Update_check(e.RowIndex, e.ColumnIndex)
    End Sub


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
