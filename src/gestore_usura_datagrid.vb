' Manages a WinForms DataGridView that shows one row per quarter of a usury check. The columns are
' built around the calculation type (tipo_calcolo_usura) passed to the constructor. The
' constructor only stores the type, the quarter list and the credit-line list. Use then attaches a
' grid and calls datagrid_setup, which clears the grid, adds the columns, and records each
' column's position in an m_I... field that the rest of the class uses instead of hard-coded
' positions. Columns that the chosen type does not create have their index field set to -100.
' Managers can be linked to each other through Add_Sister.
Imports System.Windows.Forms

Partial Public Class gestore_usura_datagrid
    ''' <summary>
    ''' Currency labels compared against the trimmed text of the currency column by IsRowLire and
    ''' IsRowEuro; a cell holding any other text matches neither.
    ''' </summary>
    Private Const STRINGA_LIRE As String = "Lire"
    Private Const STRINGA_EURO As String = "Euro"
    Private m_ROW_OFFSET As Integer
    ''' <summary>
    ''' Other managers linked by Add_Sister; holds each instance at most once and never this manager
    ''' itself.
    ''' </summary>
    Private m_sisters As List(Of gestore_usura_datagrid)
    Private m_tot_valuta As Byte
    Private m_salto_CMS As Boolean
    ''' <summary>
    ''' Shared, so its value is one flag for every instance of this class rather than one per grid.
    ''' </summary>
    Private Shared m_salto_SAID As Boolean = False
    ''' <summary>
    ''' Declared WithEvents, so assigning a grid in Use connects any handler written with a Handles
    ''' clause on this field to that grid.
    ''' </summary>
    Private WithEvents m_usura_DataGrid As DataGridView
    ''' <summary>
    ''' Chosen in the constructor and read by datagrid_setup to decide which optional columns exist
    ''' and in what order, so it must be set before Use is called.
    ''' </summary>
    Private m_tipo As tipo_calcolo_usura
    ''' <summary>
    ''' From here to m_Itiporettifiche, the m_I... integers hold column positions assigned by
    ''' datagrid_setup; a value of -100 means the current layout has no such column.
    ''' </summary>
    Private m_Itipovaluta As Integer
    Private m_Itrimestre As Integer
    Private m_Inumeri As Integer
    Private m_Iaccordato As Integer
    Private m_Imaxscoperto As Integer
    Private m_Iaccscoperto As Integer
    Private m_Iinteressi As Integer
    Private m_ICMS As Integer
    Private m_Ispese As Integer
    Private m_Ialtrespese As Integer
    Private m_Irettificausura_spese As Integer
    Private m_Irettificausura_CMS As Integer
    Private m_Irettificausura_interessi As Integer
    Private m_Itotale As Integer ' totale competenze a debito
    Private m_Isogliausura As Integer
    Private m_Iteg As Integer
    Private m_Itegmedio As Integer
    Private m_Irispetto As Integer
    Private m_Iannualizzati As Integer ' competenze annualizzate a debito nel trimestre
    Private m_Icapienza As Integer ' capienza CMS
    Private m_IdebordoCMS As Integer
    Private m_INONannualizzati As Integer ' competenze non annualizzate a debito nel trimestre considerato
    Private m_Irettificausura_NONannualizzati As Integer
    Private m_IsogliaCMS As Integer
    Private m_IaliquotaCMS As Integer
    Private m_Itipoconto As Integer ' indice colonna della griglia
    Private m_Itiporettifiche As Integer
    Private m_validated_value As Object ' USATO DALL'EVENTO VALIDATE
    ''' <summary>
    ''' Highest item index loaded into the matching combo column, so the combo holds at most UPBOUND
    ''' + 1 items; for example, 2 allows three account types.
    ''' </summary>
    Public Const UPBOUND_tipo_conto_usura As Integer = 2
    Public Const UPBOUND_tipo_caricamento_numeri_usura As Integer = 2
    Public Const UPBOUND_tipo_caricamento_competenze_usura As Integer = 2

    Public Const UPBOUND_tipo_rettifica_competenze_usura As Integer = 1

    ''' <summary>
    ''' Both lists are stored as the references passed to the constructor, so this manager and the
    ''' caller share the same list objects.
    ''' </summary>
    Private m_trimestri As List(Of dati_trimestre)
    Private m_lista_fidi As List(Of riga_condizioni_competenza)

    Private m_controllo_form As Form_banca_usura
    Private m_controllo_tipo_conto As System.Windows.Forms.ComboBox
    Private m_controllo_tipo_caricamento_numeri As System.Windows.Forms.ComboBox
    Private m_controllo_tipo_caricamento_competenze As System.Windows.Forms.ComboBox
    Private m_controllo_tipo_riferimento_rettifiche As System.Windows.Forms.ComboBox
    Private m_controllo_tipo_riduzione_rettifiche As System.Windows.Forms.ComboBox
    Private m_controllo_rettifiche_coerenti As System.Windows.Forms.CheckBox
    Private m_controllo_soglie_modificate As System.Windows.Forms.CheckBox
    Private m_modified_controls As Boolean

    Private m_OnModifying As Boolean ' SPEGNE QUALSIASI OPERAZIONE SU EVENTI QUANDO il campo dati è in caricamento
    Private m_KeyDown_forced_comma As Boolean ' QUANDO È IMPOSTATO, L'EVENTO VALIDATED NON EFFETTUA IL CONTROLLO PER LA VIRGOLA
    Private m_KeyDown_forced_return As Boolean ' QUANDO È IMPOSTATO, L'EVENTO VALIDATED NON EMETTE IL SUONO DI ERRORE PER LA VALIDAZIONE FALLITA DOPO IL RITORNO
    Private m_KeyDown_forced_esc As Boolean ' QUANDO È IMPOSTATO, L'EVENTO VALIDATING NON EFFETTUA LA VALIDAZIONE
    Private m_KeyDown_forced_del As Boolean ' QUANDO È IMPOSTATO, L'EVENTO VALIDATING NON EFFETTUA LA VALIDAZIONE
    ''' <summary>
    ''' Returns False for any row outside 0 to Rows.Count - 1 instead of failing, so callers can
    ''' pass a neighbouring row index without checking it first.
    ''' </summary>
    Private Function IsRowLire(ByVal row As Integer) As Boolean
        If row < 0 Or row > m_usura_DataGrid.Rows.Count - 1 Then Return False
        Return (Trim(CStr(m_usura_DataGrid.Rows(row).Cells(m_Itipovaluta).Value)) = STRINGA_LIRE)
    End Function
    ''' <summary>
    ''' Same bounds rule as IsRowLire; a row whose currency cell is empty is neither Lire nor Euro.
    ''' </summary>
    Private Function IsRowEuro(ByVal row As Integer) As Boolean
        If row < 0 Or row > m_usura_DataGrid.Rows.Count - 1 Then Return False
        Return (Trim(CStr(m_usura_DataGrid.Rows(row).Cells(m_Itipovaluta).Value)) = STRINGA_EURO)
    End Function
    ''' <summary>
    ''' col must be a column that really exists; passing a -100 index kept for an absent column
    ''' makes the Columns indexer fail.
    ''' </summary>
    Private Function IsColumnReadOnly(ByVal col As Integer) As Boolean
        Return m_usura_DataGrid.Columns(col).ReadOnly
    End Function
    ''' <summary>
    ''' Cleared by Use once the columns are built and by resetta_modified_controls, so building the
    ''' grid itself never counts as a change.
    ''' </summary>
    Public ReadOnly Property modified_controls() As Boolean
        Get
            Return m_modified_controls
        End Get
    End Property
    Public Sub resetta_modified_controls()
        m_modified_controls = False
    End Sub

    ''' <summary>
    ''' Sets up only the state and the shared lists and attaches no grid; every method that touches
    ''' m_usura_DataGrid needs Use to have run first, and Pulisci_Griglia is the only one that
    ''' checks for this.
    ''' </summary>
    Public Sub New(ByVal l_tipo As tipo_calcolo_usura, ByVal l_trimestri As List(Of dati_trimestre), ByVal l_lista_fidi As List(Of riga_condizioni_competenza))
        m_OnModifying = False
        m_KeyDown_forced_comma = False
        m_KeyDown_forced_return = False
        m_KeyDown_forced_esc = False
        m_KeyDown_forced_del = False
        m_tipo = l_tipo
        m_trimestri = l_trimestri
        m_lista_fidi = l_lista_fidi
        m_sisters = New List(Of gestore_usura_datagrid)
        m_salto_CMS = False
    End Sub
    ''' <summary>
    ''' Attaches a grid and rebuilds all of its columns; calling it again on the same or another
    ''' grid discards the previous rows and columns and recomputes every column index.
    ''' </summary>
    Public Sub Use(ByVal l_usura_DataGrid As DataGridView)
        ' Refuses a missing grid up front, because datagrid_setup reads and changes
        ' m_usura_DataGrid without checking it.
        If IsNothing(l_usura_DataGrid) Then Throw New System.MissingMemberException("gestore_usura_datagrid.New(): the DataGrid argument can't be Nothing.")
        m_usura_DataGrid = l_usura_DataGrid
        ' Called with the grid before the columns are rebuilt.
        riga_nuova_Mono.Aggancia(m_usura_DataGrid)
        '
        m_usura_DataGrid.Hide()
        datagrid_setup()
        ' Cleared after setup so that the column rebuild is not reported as a user change.
        m_modified_controls = False
        m_usura_DataGrid.Show()
    End Sub
    ''' <summary>
    ''' Builds the layout in a fixed order and captures each column's index just before adding it.
    ''' The order is currency, quarter, two combos, then up to eleven fixed numeric columns, then
    ''' the type-dependent charge columns, and finally the rate columns. With BdI_2009, for example,
    ''' Tipo valuta is 0, Trimestre 1, Numeri debitori 4, Totale 18 and Rispetto soglia 22, for 23
    ''' columns in all.
    ''' </summary>
    Private Sub datagrid_setup()
        ' Rows are removed before columns, and the columns are then cleared too, so the index
        ' counting below always starts at zero.
        If m_usura_DataGrid.Rows.Count > 0 Then
            Dim riga As DataGridViewRow
            For Each riga In m_usura_DataGrid.Rows
                riga.Dispose()
            Next
            m_usura_DataGrid.Rows.Clear()
        End If
        If m_usura_DataGrid.Columns.Count > 0 Then
            Dim colonna As DataGridViewColumn
            For Each colonna In m_usura_DataGrid.Columns
                colonna.Dispose()
            Next
            m_usura_DataGrid.Columns.Clear()
        End If

        Dim el_tipi_conto As Object
        Dim el_tipi_rettifica_compentenze As Object
        Dim combo_col As MyComboBoxColumn
        Dim testo_col As MyTextBoxColumn
        With m_usura_DataGrid
            ' Rows can't be added or deleted by the user, so every row comes from code. Columns
            ' fill the width, and editing starts as soon as a key is typed in a cell.
            .ReadOnly = False
            .DataSource = Nothing
            .AllowDrop = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowHeadersVisible = False
            .EditMode = DataGridViewEditMode.EditOnKeystroke
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            .AutoGenerateColumns = False
            .ShowCellErrors = True
            ' Cell tooltips show only when the ABILITA_TOOLTIP_INSERIMENTO flag is set.
            .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        End With

        testo_col = New MyTextBoxColumn
        With testo_col
            .Name = "Tipo valuta"
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .ReadOnly = True
            .Width = 35
            .MinimumWidth = 35
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .ToolTipText = "Tipo valuta nel trimestre considerato"
        End With
        ' Columns.Count is read before Add, and it equals the index the appended column will
        ' receive; for example, 0 for this first column.
        m_Itipovaluta = m_usura_DataGrid.Columns.Count
        m_usura_DataGrid.Columns.Add(testo_col)

        testo_col = New MyTextBoxColumn
        With testo_col
            .Name = "Trimestre"
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .ReadOnly = True
            .Width = 80
            .MinimumWidth = 80
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .ToolTipText = "Ultimo giorno del trimestre considerato"
        End With
        m_Itrimestre = m_usura_DataGrid.Columns.Count
        m_usura_DataGrid.Columns.Add(testo_col)

        combo_col = New MyComboBoxColumn
        With combo_col
            .Name = "Tipologia conto"
            .Width = 150
            .MinimumWidth = 150
            ' Keeps the 150-pixel width unless the drop-down is wider, in which case the column
            ' grows to match it.
            .Width = Math.Max(.DropDownWidth, .MinimumWidth)
            .FlatStyle = FlatStyle.Flat
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            .AutoComplete = True

            Dim Iel As Integer = 0
            ' Loads at most UPBOUND_tipo_conto_usura + 1 items from elenco_tipo_conto and ignores
            ' any further items.
            For Each el_tipi_conto In elenco_tipo_conto()
                If Iel > UPBOUND_tipo_conto_usura Then Exit For
                .Items.Add(el_tipi_conto)
                Iel = Iel + 1
            Next
            ' Makes the drop-down tall enough to list every loaded item without scrolling.
            .MaxDropDownItems = .Items.Count
            .ToolTipText = "Tipologia di conto del trimestre considerato"
        End With
        m_Itipoconto = m_usura_DataGrid.Columns.Count
        m_usura_DataGrid.Columns.Add(combo_col)
        combo_col = Nothing

        combo_col = New MyComboBoxColumn
        With combo_col
            .Name = "Criterio riduzione competenze"
            .Width = 150
            .MinimumWidth = 150
            .Width = Math.Max(.DropDownWidth, .MinimumWidth)
            .FlatStyle = FlatStyle.Flat
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            .AutoComplete = True

            Dim Iel As Integer = 0
            ' With UPBOUND_tipo_rettifica_competenze_usura = 1, no more than two correction
            ' criteria are loaded, even if the source list holds more.
            For Each el_tipi_rettifica_compentenze In elenco_tipo_rettifica_competenze_usura()
                If Iel > UPBOUND_tipo_rettifica_competenze_usura Then Exit For
                .Items.Add(el_tipi_rettifica_compentenze)
                Iel = Iel + 1
            Next
            .MaxDropDownItems = .Items.Count
            .ToolTipText = "Tipologia di rettifica competenze in usura del trimestre considerato"
        End With
        m_Itiporettifiche = m_usura_DataGrid.Columns.Count
        m_usura_DataGrid.Columns.Add(combo_col)
        combo_col = Nothing

        ' Fifteen candidate slots. Slots 1 to 11 are created for every type, while slots 12 to 15
        ' are created or skipped depending on m_tipo, so the number of columns added here ranges
        ' from 12 to 15.
        For Iel As Integer = 1 To 15
            testo_col = New MyTextBoxColumn
            With testo_col
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .Width = 80
                .MinimumWidth = 80
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' Reset on every pass so that a slot which matches no branch for the current type
                ' adds nothing.
                Dim iscreato As Boolean = False
                Select Case Iel
                    Case 1
                        .Name = "Numeri debitori"
                        .ReadOnly = False
                        .ToolTipText = "Numeri debitori del trimestre considerato"
                        m_Inumeri = m_usura_DataGrid.Columns.Count
                        iscreato = True
                    Case 2
                        .Name = "Accordato"
                        .ReadOnly = False
                        .ToolTipText = "fido accordato (v. parametri ricalcolo)"
                        m_Iaccordato = m_usura_DataGrid.Columns.Count
                        iscreato = True
                    Case 3
                        .Name = "Massimo scoperto"
                        .ReadOnly = False
                        .ToolTipText = "Massimo scoperto nel trimestre"
                        m_Imaxscoperto = m_usura_DataGrid.Columns.Count
                        iscreato = True
                    Case 4
                        ' Read-only because it holds the choice between the credit line and the
                        ' maximum overdraft, not a value typed by the user.
                        .Name = "Accordato /" & vbCrLf & "max scoperto"
                        .ReadOnly = True
                        .ToolTipText = "Selezione tra fido accordato e massimo scoperto"
                        m_Iaccscoperto = m_usura_DataGrid.Columns.Count
                        iscreato = True
                    Case 5
                        .Name = "Interessi debitori"
                        .ReadOnly = False
                        .ToolTipText = "Interessi debitori del trimestre considerato"
                        m_Iinteressi = m_usura_DataGrid.Columns.Count
                        iscreato = True
                    Case 6
                        .Name = "CMS"
                        .ReadOnly = False
                        .ToolTipText = "CMS del trimestre considerato"
                        m_ICMS = m_usura_DataGrid.Columns.Count
                        iscreato = True
                    Case 7
                        .Name = "Spese"
                        .ReadOnly = False
                        .ToolTipText = "Spese (cartacee) del trimestre considerato"
                        m_Ispese = m_usura_DataGrid.Columns.Count
                        iscreato = True
                    Case 8
                        .Name = "Spese addebitate" & vbCrLf & "in conto"
                        .ReadOnly = False
                        .ToolTipText = "Ulteriori spese addebitate in conto imputabili nel trimestre considerato"
                        m_Ialtrespese = m_usura_DataGrid.Columns.Count
                        iscreato = True
                    Case 9
                        .Name = "Rettifica interessi"
                        .ReadOnly = False
                        .ToolTipText = "Movimento di rettifica (avere) sugli interessi per rientrare nella soglia di usura"
                        m_Irettificausura_interessi = m_usura_DataGrid.Columns.Count
                        iscreato = True
                    Case 10
                        .Name = "Rettifica CMS"
                        .ReadOnly = False
                        .ToolTipText = "Movimento di rettifica (avere) sulle CMS per rientrare nella soglia di usura"
                        m_Irettificausura_CMS = m_usura_DataGrid.Columns.Count
                        iscreato = True
                    Case 11
                        .Name = "Rettifica spese"
                        .ReadOnly = False
                        .ToolTipText = "Movimento di rettifica (avere) sulle spese per rientrare nella soglia di usura"
                        m_Irettificausura_spese = m_usura_DataGrid.Columns.Count
                        iscreato = True
                    Case 12
                        ' Three layouts share slots 12 to 15. BdI_2009, BdI_vigente and
                        ' BdI_vig_cass_18 use annualised, non-annualised, correction and total.
                        ' BdI_2016 uses non-annualised, correction and total. Every other type
                        ' gets only the total here.
                        If m_tipo = tipo_calcolo_usura.BdI_2009 OrElse m_tipo = tipo_calcolo_usura.BdI_vigente OrElse m_tipo = tipo_calcolo_usura.BdI_vig_cass_18 Then
                            .Name = "Oneri annualizzati"
                            .ReadOnly = True
                            .ToolTipText = "Oneri annualizzati nel trimestre considerato"
                            m_Iannualizzati = m_usura_DataGrid.Columns.Count
                            iscreato = True
                        ElseIf m_tipo = tipo_calcolo_usura.BdI_2016 Then
                            .Name = "Oneri non annualizzati"
                            .ReadOnly = False
                            .ToolTipText = "Oneri non annualizzati nel trimestre considerato"
                            m_INONannualizzati = m_usura_DataGrid.Columns.Count
                            ' BdI_2016 has no annualised column, so its index is set to -100 and
                            ' code that reads it can tell the column is absent.
                            m_Iannualizzati = -100
                            iscreato = True
                        Else
                            ' For the other types, the total sits in slot 12 and all three
                            ' annualised-charge indices are set to -100, because slots 13 to 15
                            ' create nothing for them.
                            .Name = "Totale"
                            .ReadOnly = True
                            .ToolTipText = "Totale competenze (a debito) del trimestre considerato"
                            m_Itotale = m_usura_DataGrid.Columns.Count
                            m_Iannualizzati = -100
                            m_INONannualizzati = -100
                            m_Irettificausura_NONannualizzati = -100
                            iscreato = True
                        End If
                    ' Slot 13 is skipped for types outside the two lists above, which matches the
                    ' -100 indices set in slot 12.
                    Case 13
                        If m_tipo = tipo_calcolo_usura.BdI_2009 OrElse m_tipo = tipo_calcolo_usura.BdI_vigente OrElse m_tipo = tipo_calcolo_usura.BdI_vig_cass_18 Then
                            .Name = "Oneri non annualizzati"
                            .ReadOnly = False
                            .ToolTipText = "Oneri non annualizzati nel trimestre considerato"
                            m_INONannualizzati = m_usura_DataGrid.Columns.Count
                            iscreato = True
                        ElseIf m_tipo = tipo_calcolo_usura.BdI_2016 Then
                            .Name = "Rettifica" & vbCrLf & "oneri non" & vbCrLf & "annualizzati"
                            .ReadOnly = False
                            .ToolTipText = "Movimento di rettifica (avere) sugli oneri non annualizzati per rientrare nella soglia di usura"
                            m_Irettificausura_NONannualizzati = m_usura_DataGrid.Columns.Count
                            iscreato = True
                        End If
                    Case 14
                        If m_tipo = tipo_calcolo_usura.BdI_2009 OrElse m_tipo = tipo_calcolo_usura.BdI_vigente OrElse m_tipo = tipo_calcolo_usura.BdI_vig_cass_18 Then
                            .Name = "Rettifica" & vbCrLf & "oneri non" & vbCrLf & "annualizzati"
                            .ReadOnly = False
                            .ToolTipText = "Movimento di rettifica (avere) sugli oneri non annualizzati per rientrare nella soglia di usura"
                            m_Irettificausura_NONannualizzati = m_usura_DataGrid.Columns.Count
                            iscreato = True
                        ElseIf m_tipo = tipo_calcolo_usura.BdI_2016 Then
                            .Name = "Totale"
                            .ReadOnly = True
                            .ToolTipText = "Totale competenze (a debito) del trimestre considerato"
                            m_Itotale = m_usura_DataGrid.Columns.Count
                            iscreato = True
                        End If
                    ' Only the BdI_2009, BdI_vigente and BdI_vig_cass_18 layouts reach four charge
                    ' columns, so only they place the total in slot 15.
                    Case 15
                        If m_tipo = tipo_calcolo_usura.BdI_2009 OrElse m_tipo = tipo_calcolo_usura.BdI_vigente OrElse m_tipo = tipo_calcolo_usura.BdI_vig_cass_18 Then
                            .Name = "Totale"
                            .ReadOnly = True
                            .ToolTipText = "Totale competenze (a debito) del trimestre considerato"
                            m_Itotale = m_usura_DataGrid.Columns.Count
                            iscreato = True
                        End If
                End Select
                ' A column object prepared for a skipped slot is never added, so the indices of
                ' the columns that are added stay consecutive.
                If iscreato Then m_usura_DataGrid.Columns.Add(testo_col)
            End With
        Next

        ' Rate-only tail of four columns: average rate, threshold, rate and compliance. With
        ' BdI_2016 these get indices 18 to 21, for 22 columns in all. The CMS columns are not
        ' created for these types.
        If m_tipo = tipo_calcolo_usura.BdI_2002_oneri Or m_tipo = tipo_calcolo_usura.BdI_2002_interessi Or m_tipo = tipo_calcolo_usura.BdI_2009 Or m_tipo = tipo_calcolo_usura.BdI_2016 Or m_tipo = tipo_calcolo_usura.TAEG Then
            For I As Integer = 1 To 4
                testo_col = New MyTextBoxColumn
                With testo_col
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    .Width = 60
                    .MinimumWidth = 60
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Select Case I
                        Case 1
                            .Name = "T.E.G.M. (tasso medio)"
                            .ReadOnly = False
                            .ToolTipText = "T.E.G. medio nel trimestre considerato"
                            m_Itegmedio = m_usura_DataGrid.Columns.Count
                        Case 2
                            .Name = "Soglia tasso usura"
                            .ReadOnly = False
                            .ToolTipText = "Limite tasso usura nel trimestre considerato"
                            m_Isogliausura = m_usura_DataGrid.Columns.Count
                        Case 3
                            ' Only the label and tooltip change for TAEG; the index field is
                            ' m_Iteg either way.
                            If m_tipo = tipo_calcolo_usura.TAEG Then
                                .Name = "T.A.E.G."
                                .ToolTipText = "Tasso annuale effettivo globale del trimestre considerato"
                            Else
                                .Name = "T.E.G."
                                .ToolTipText = "Tasso effettivo globale del trimestre considerato"
                            End If
                            .ReadOnly = True
                            m_Iteg = m_usura_DataGrid.Columns.Count
                        Case 4
                            .Name = "Rispetto soglia"
                            .ReadOnly = True
                            .ToolTipText = "Valore di rispetto soglia del trimestre considerato"
                            m_Irispetto = m_usura_DataGrid.Columns.Count
                    End Select
                    m_usura_DataGrid.Columns.Add(testo_col)
                End With
            Next
            ' In this layout none of the CMS-specific columns exist, so all four of their indices
            ' are set to -100.
            m_Icapienza = -100 ' CAMPO RIMOSSO IL 04/10/2007
            m_IdebordoCMS = -100
            m_IsogliaCMS = -100
            m_IaliquotaCMS = -100
        Else
            ' For BdI_vigente, BdI_vig_cass_18 and any type not listed above, CMS threshold, CMS
            ' rate and CMS overshoot come before the rate columns. With BdI_vigente they take
            ' indices 19 to 21, and compliance ends at 25.
            For I As Integer = 1 To 2
                testo_col = New MyTextBoxColumn
                With testo_col
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    .Width = 60
                    .MinimumWidth = 60
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Select Case I
                        Case 1
                            .Name = "Soglia CMS"
                            .ReadOnly = False
                            .ToolTipText = "Soglia CMS nel trimestre considerato"
                            m_IsogliaCMS = m_usura_DataGrid.Columns.Count
                        Case 2
                            .Name = "Aliquota CMS"
                            .ReadOnly = True
                            .ToolTipText = "Aliquota CMS nel trimestre considerato"
                            m_IaliquotaCMS = m_usura_DataGrid.Columns.Count
                    End Select
                    m_usura_DataGrid.Columns.Add(testo_col)
                End With
            Next

            testo_col = New MyTextBoxColumn
            With testo_col
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .Width = 80
                .MinimumWidth = 80
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Name = "Debordo CMS"
                .ReadOnly = True
                .ToolTipText = "Debordo CMS nel trimestre considerato"
                m_IdebordoCMS = m_usura_DataGrid.Columns.Count
                m_usura_DataGrid.Columns.Add(testo_col)
            End With

            ' These three columns don't set SortMode here; the final loop below sets it for them
            ' as it does for every other column.
            For I As Integer = 1 To 3
                testo_col = New MyTextBoxColumn
                With testo_col
                    .Width = 60
                    .MinimumWidth = 60
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Select Case I
                        Case 1
                            .Name = "T.E.G.M. (tasso medio)"
                            .ReadOnly = False
                            .ToolTipText = "T.E.G. medio nel trimestre considerato"
                            m_Itegmedio = m_usura_DataGrid.Columns.Count
                        Case 2
                            .Name = "Soglia tasso usura"
                            .ReadOnly = False
                            .ToolTipText = "Limite tasso usura nel trimestre considerato"
                            m_Isogliausura = m_usura_DataGrid.Columns.Count
                        Case 3
                            .Name = "T.E.G."
                            .ReadOnly = True
                            .ToolTipText = "Tasso effettivo globale del trimestre considerato"
                            m_Iteg = m_usura_DataGrid.Columns.Count
                    End Select
                    m_usura_DataGrid.Columns.Add(testo_col)
                End With
            Next
            ' Capacity has no column in either layout, so its index is -100 here as well.
            m_Icapienza = -100 ' CAMPO RIMOSSO IL 04/10/2007
            testo_col = New MyTextBoxColumn
            With testo_col
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .Width = 60
                .MinimumWidth = 60
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Name = "Rispetto soglia"
                .ReadOnly = True
                .ToolTipText = "Valore di rispetto soglia del trimestre considerato"
                m_Irispetto = m_usura_DataGrid.Columns.Count
                m_usura_DataGrid.Columns.Add(testo_col)
            End With
        End If
        testo_col = Nothing
        ' LE COLONNE NON SONO ORDINABILI
        Dim column As DataGridViewColumn
        ' Overrides any SortMode set earlier with Programmatic, so clicking a header never
        ' reorders the quarter rows and only code could sort them.
        For Each column In m_usura_DataGrid.Columns
            column.SortMode = DataGridViewColumnSortMode.Programmatic
        Next
    End Sub
    ''' <summary>
    ''' Removes only the rows, while the columns and every stored index stay valid. It does nothing
    ''' if no grid has been attached yet.
    ''' </summary>
    Private Sub Pulisci_Griglia()
        If IsNothing(m_usura_DataGrid) Then Exit Sub
        If m_usura_DataGrid.Rows.Count > 0 Then
            Dim riga As DataGridViewRow
            For Each riga In m_usura_DataGrid.Rows
                riga.Dispose()
            Next
            m_usura_DataGrid.Rows.Clear()
        End If
    End Sub
    Private ReadOnly Property datagrid() As DataGridView
        Get
            Return m_usura_DataGrid
        End Get
    End Property
    ''' <summary>
    ''' Links another manager to this one. Nothing, this manager itself and a manager already in the
    ''' list are all ignored. The argument is passed ByRef but is never reassigned.
    ''' </summary>
    Public Sub Add_Sister(ByRef l_sister As gestore_usura_datagrid)
        If IsNothing(l_sister) Then Exit Sub
        If (l_sister Is Me) Then Exit Sub
        ' Duplicates are detected by reference identity with Is, so two separate managers are both
        ' kept even when their content is the same.
        For Each elemento As gestore_usura_datagrid In m_sisters
            If (elemento Is l_sister) Then Exit Sub
        Next
        m_sisters.Add(l_sister)
    End Sub


End Class
