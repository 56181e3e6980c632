' Binds a list of rate or commission condition rows to one DataGridView and converts between
' stored values and the text the user sees and types. The constructor hides the grid, one of the
' two Bind overloads records the quarter or account and rebuilds the four columns, and Use
' attaches the binding list and shows the grid, so Bind must run before Use. Text typed into a
' cell goes first to CellValidating, which checks it and leaves the result in m_validated_value,
' then to CellParsing, which turns that value into the stored form; CellFormatting goes the other
' way for display. Row and key events keep m_modified_controls, the row-message icons and the
' keyboard flags up to date, and Save and Load write and read the rows as a tab-separated section
' between a start tag line and a stop tag line.
Imports System.ComponentModel

''' <summary>
''' This class drives one DataGridView of rate or commission conditions (date, rate, limit, note)
''' for a quarter or an account. Bind or Use must be called before the grid is shown. Limits are
''' stored in lire, or in millionths of a euro, with Long.MaxValue meaning no limit. Rates are stored as
''' fractions.
''' </summary>
Public Class gestore_competenze_datagrid

    ''' <summary>
    ''' WithEvents lets every Handles clause below attach to this grid; it is assigned in New from
    ''' the constructor argument.
    ''' </summary>
    Protected WithEvents m_competenze_DataGrid As DataGridView
    ''' <summary>
    ''' Column positions filled by datagrid_setup as Columns.Count - 1 right after each Add, so on a
    ''' freshly cleared grid they come out 0, 1, 2, 3 for decorrenza, parametro, limite and nota.
    ''' Every handler dispatches on these through Select Case or equality tests, so the order of the
    ''' Add calls defines what each index means; until datagrid_setup runs all four are 0.
    ''' </summary>
    Protected m_Idecorrenza As Integer
    Protected m_Iparametro As Integer
    Protected m_Ilimite As Integer
    Protected m_Inota As Integer

    Protected m_tipo As tipo_competenza
    ''' <summary>
    ''' Handoff between CellValidating and CellParsing for the cell being committed. It holds a Long
    ''' (lire or Long.MaxValue) or a Double euro amount not yet scaled for the limit, a Double
    ''' percentage for the rate, a Date for the decorrenza and a trimmed String for the note. It is
    ''' only meaningful right after CellValidating has run for the same cell.
    ''' </summary>
    Protected m_validated_value As Object
    ''' <summary>
    ''' When True the grid is built without add, delete or edit rights and most handlers return at
    ''' once; the account overload of Bind always sets it, the quarter overload takes it from the
    ''' caller.
    ''' </summary>
    Protected m_read_only As Boolean
    ''' <summary>
    ''' Currency of the bound data; it selects lire or euro parsing, scaling and display for the
    ''' limit column, and Use sets it from its argument, from the quarter or, for an account, to
    ''' euro.
    ''' </summary>
    Protected m_tipo_valuta As Byte
    Protected m_trimestre As dati_trimestre
    Protected m_conto As dati_conto
    ''' <summary>
    ''' Set by user edits, row removals, limit double-clicks and message clears, and cleared by
    ''' Hide, Use and both Bind overloads, so it reports changes since the grid was last loaded.
    ''' </summary>
    Protected m_modified_controls As Boolean
    ''' <summary>
    ''' Raised by CellValueChanged and consumed by RowValidated, which resets it; it keeps the
    ''' zero-value warnings from firing when a row is only left without any change.
    ''' </summary>
    Protected m_modified_cell As Boolean
    Protected m_show_NON_editable As Boolean
    ''' <summary>
    ''' Quarter bounds, filled only by the quarter overload of Bind; the account overload leaves
    ''' whatever they held before. The solare pair limits the decorrenza accepted by CellValidating
    ''' and Load, inclusive at both ends, and gives the first default row its date.
    ''' </summary>
    Protected m_data_inizio_solare As DateTime
    Protected m_data_fine_solare As DateTime
    Protected m_data_inizio_contabile As DateTime
    Protected m_data_fine_contabile As DateTime
    ''' <summary>
    ''' Keyboard flags written by PreviewKeyDown, which clears all four on every key, and read by
    ''' KeyPress and KeyDown to swap the numeric keypad decimal key and to swallow or redirect
    ''' Enter, Escape and Delete.
    ''' </summary>
    Protected m_KeyDown_forced_comma As Boolean = False
    Protected m_KeyDown_forced_return As Boolean = False
    Protected m_KeyDown_forced_esc As Boolean = False
    Protected m_KeyDown_forced_del As Boolean = False

    ''' <summary>
    ''' True when the data changed since the last Bind, Use or Hide; callers must read it before
    ''' calling Hide, which clears it.
    ''' </summary>
    ReadOnly Property modified_controls() As Boolean
        Get
            Return m_modified_controls
        End Get
    End Property


    ''' <summary>
    ''' Stores the grid and the kind of condition, clears any quarter or account and hides the grid;
    ''' a Nothing grid raises MissingMemberException. The grid has no columns yet and stays hidden
    ''' until Bind and then Use are called.
    ''' </summary>
    Public Sub New(ByVal l_competenze_DataGrid As System.Windows.Forms.DataGridView, ByVal l_tipo As tipo_competenza)

        If IsNothing(l_competenze_DataGrid) Then

            Throw New MissingMemberException("gestore_costi_datagrid.New(): the DataGrid argument can't be Nothing.")

        End If

        m_competenze_DataGrid = l_competenze_DataGrid
        riga_nuova_Mono.Aggancia(m_competenze_DataGrid)

        m_tipo = l_tipo

        m_trimestre = Nothing
        m_conto = Nothing

        m_competenze_DataGrid.Hide()

    End Sub


    ''' <summary>
    ''' Besides hiding the grid it drops the modified flag, so any pending change state is lost once
    ''' this runs.
    ''' </summary>
    Public Sub Hide()

        m_competenze_DataGrid.Hide()

        m_modified_controls = False

    End Sub


    ''' <summary>
    ''' Chooses the list to show in a fixed order: an explicit list wins and takes the currency from
    ''' the second argument, otherwise the bound quarter supplies both list and currency, otherwise
    ''' the bound account supplies the list and euro is forced. With none of the three it throws,
    ''' which is why Bind has to run first.
    ''' </summary>
    Public Overridable Sub Use(Optional ByVal binding_costi As MyBindingList(Of riga_condizioni_competenza) = Nothing, _
                               Optional ByVal l_tipo_valuta As Byte = tipo_valuta.euro)

        If Not IsNothing(binding_costi) Then


            m_tipo_valuta = l_tipo_valuta


        ElseIf Not IsNothing(m_trimestre) Then


            binding_costi = m_trimestre.GetCostiBindingList(m_tipo)

            m_tipo_valuta = m_trimestre.tipo_valuta

        ElseIf Not IsNothing(m_conto) Then


            binding_costi = m_conto.GetCostiBindingList(m_tipo)

            m_tipo_valuta = tipo_valuta.euro


        Else

            Throw New MissingMemberException("gestore_costi_datagrid.Use(): Bind method must be called before at least once.")

        End If

        ' The list allows removal even in read-only mode; the user still cannot delete there
        ' because datagrid_setup turns off AllowUserToDeleteRows.
        binding_costi.AllowNew = Not m_read_only

        binding_costi.AllowEdit = Not m_read_only
        binding_costi.AllowRemove = True

        ' Setting DataSource to Nothing first makes a call that passes the same list again still
        ' rebind the grid instead of leaving the previous rows in place.
        m_competenze_DataGrid.DataSource = Nothing
        m_competenze_DataGrid.DataSource = binding_costi

        'libera la variabile
        binding_costi = Nothing

        ' Both flags are cleared after rebinding, since dropping and reattaching the DataSource
        ' can raise RowsRemoved, which would otherwise mark the grid as modified before the user
        ' did anything.
        m_modified_controls = False
        m_modified_cell = False

        m_competenze_DataGrid.Show()

    End Sub

    ''' <summary>
    ''' Account mode: the quarter is dropped, the grid is always read-only and the quarter date
    ''' bounds are not touched. The columns are rebuilt here, but no data is attached until Use is
    ''' called.
    ''' </summary>
    Public Sub Bind(Optional ByVal l_conto As dati_conto = Nothing)

        m_trimestre = Nothing
        m_conto = l_conto

        m_read_only = True
        m_show_NON_editable = True

        Call datagrid_setup()

        m_modified_controls = False

    End Sub

    ''' <summary>
    ''' Quarter mode: the quarter and the caller's read-only flag drive the column set-up, and the
    ''' four boundary dates are computed from the quarter's year and quarter number for the later
    ''' date checks.
    ''' </summary>
    Public Sub Bind(ByVal l_trimestre As dati_trimestre, ByVal read_only_flag As Boolean, ByVal conto_consistente As Boolean)

        m_trimestre = l_trimestre
        m_conto = Nothing

        m_read_only = read_only_flag

        ' True only in read-only mode and when either both the quarter and the account are
        ' consistent or the quarter is empty; for example a read-only empty quarter gives True
        ' even when conto_consistente is False, while any editable grid gives False.
        m_show_NON_editable = (m_read_only And ((m_trimestre.IsConsistente And conto_consistente) Or _
                                                m_trimestre.IsEmpty))

        m_data_inizio_solare = dati_trimestre.data_inizio_solare(m_trimestre.anno, m_trimestre.quarto)
        m_data_fine_solare = dati_trimestre.data_fine_solare(m_trimestre.anno, m_trimestre.quarto)
        m_data_inizio_contabile = dati_trimestre.data_inizio_contabile(m_trimestre.anno, m_trimestre.quarto)
        m_data_fine_contabile = dati_trimestre.data_fine_contabile(m_trimestre.anno, m_trimestre.quarto)

        Call datagrid_setup()

        m_modified_controls = False

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch: old rows and columns are disposed and cleared so a repeated
    ''' Bind does not append a second set, grid options follow m_read_only, and the four text
    ''' columns are added in a fixed order while their indexes are captured. Being Overridable, a
    ''' derived class can replace this set-up, but the handlers here still rely on the four index
    ''' fields.
    ''' </summary>
    Protected Overridable Sub datagrid_setup()


        If m_competenze_DataGrid.Rows.Count > 0 Then

            Dim row As DataGridViewRow

            For Each row In m_competenze_DataGrid.Rows
                row.Dispose()
            Next
            m_competenze_DataGrid.Rows.Clear()

        End If

        If m_competenze_DataGrid.Columns.Count > 0 Then

            Dim col As DataGridViewColumn

            For Each col In m_competenze_DataGrid.Columns
                col.Dispose()
            Next
            m_competenze_DataGrid.Columns.Clear()

        End If

        With m_competenze_DataGrid

            .ReadOnly = m_read_only
            .AllowDrop = True
            ' In editable mode the grid keeps a trailing new-row placeholder; most handlers skip
            ' it by comparing the row index with Rows.Count - 1, while read-only grids have no
            ' such row.
            .AllowUserToAddRows = Not m_read_only
            .AllowUserToDeleteRows = Not m_read_only
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False

            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowHeadersVisible = True

            ' Typing starts editing at once; Enter, Escape and Delete are instead routed through
            ' the keyboard flags so they do not reach the grid's own handling unchanged.
            .EditMode = DataGridViewEditMode.EditOnKeystroke

            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            ' With automatic generation off only the four columns built below appear, each bound
            ' to its list property through DataPropertyName.
            .AutoGenerateColumns = False

            'abilita le segnalazioni in caso di errore
            .ShowCellErrors = True
            .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO

            .DefaultCellStyle.WrapMode = DataGridViewTriState.True

        End With

        Dim comp_textbox_column As MyTextBoxColumn

        comp_textbox_column = New MyTextBoxColumn()


        With comp_textbox_column

            .DataPropertyName = "decorrenza"

            ' Only the rate and CMS kinds get the longer header; any other kind is titled plain
            ' "Data".
            Select Case m_tipo

                Case tipo_competenza.tasso_credito, tipo_competenza.tasso_debito, tipo_competenza.CMS

                    .Name = "Data decorrenza"

                Case Else

                    .Name = "Data"

            End Select

            .Width = 80
            .MinimumWidth = 80

            .DefaultCellStyle.Alignment() = DataGridViewContentAlignment.MiddleRight

            If Not m_read_only Then

                .ToolTipText = "E' possibile inserire anche solo giorno e mese"

            End If

        End With

        m_competenze_DataGrid.Columns.Add(comp_textbox_column)
        m_Idecorrenza = m_competenze_DataGrid.Columns.Count - 1


        comp_textbox_column = New MyTextBoxColumn()

        With comp_textbox_column

            .DataPropertyName = "parametro"
            .Width = 60
            .MinimumWidth = 60


            ' The rate name is set only for the two rate kinds and CMS, so any other kind leaves
            ' this column unnamed; CMS widens it by 14 pixels to 74 and raises the minimum width
            ' to match.
            Select Case m_tipo

                Case tipo_competenza.tasso_credito, tipo_competenza.tasso_debito

                    .Name = "Tasso (%)"

                Case tipo_competenza.CMS

                    .Name = "Aliquota (%)"
                    .Width += 14
                    .MinimumWidth = .Width

            End Select

            .DefaultCellStyle.Alignment() = DataGridViewContentAlignment.MiddleRight

            If Not m_read_only Then

                .ToolTipText = "Coefficiente in formato decimale"

            End If

        End With

        m_competenze_DataGrid.Columns.Add(comp_textbox_column)
        m_Iparametro = m_competenze_DataGrid.Columns.Count - 1


        comp_textbox_column = New MyTextBoxColumn()

        With comp_textbox_column

            .DataPropertyName = "limite"

            ' As with the rate column, the limit name is set only for the three known kinds.
            Select Case m_tipo

                Case tipo_competenza.tasso_debito

                    .Name = "Limite fido"

                Case tipo_competenza.tasso_credito

                    .Name = "Limite giacenza"

                Case tipo_competenza.CMS

                    .Name = "Limite scoperto"

            End Select

            .Width = 80
            .MinimumWidth = 80

            .DefaultCellStyle.Alignment() = DataGridViewContentAlignment.MiddleRight

            If Not m_read_only Then

                .ToolTipText = "Doppio click per ottenere il limite massimo"

            End If

        End With

        m_competenze_DataGrid.Columns.Add(comp_textbox_column)
        m_Ilimite = m_competenze_DataGrid.Columns.Count - 1


        comp_textbox_column = New MyTextBoxColumn()

        With comp_textbox_column

            .DataPropertyName = "nota"
            .Name = "Nota"

            ' No fixed width is given; with AutoSizeColumnsMode set to Fill the note column shares
            ' the spare width but never drops below 180 pixels.
            .MinimumWidth = 180


            .DefaultCellStyle.Alignment() = DataGridViewContentAlignment.MiddleLeft

            If Not m_read_only Then

                .ToolTipText = "Nota testuale aggiuntiva"

            End If

        End With

        m_competenze_DataGrid.Columns.Add(comp_textbox_column)
        m_Inota = m_competenze_DataGrid.Columns.Count - 1


        comp_textbox_column = Nothing


        Dim col2 As DataGridViewColumn


        ' Read-only grids sort themselves on a header click; editable grids use Programmatic mode,
        ' so a header click reaches ColumnHeaderMouseClick, which asks for confirmation before
        ' sorting.
        For Each col2 In m_competenze_DataGrid.Columns

            If m_read_only Then
                col2.SortMode = DataGridViewColumnSortMode.Automatic
            Else
                col2.SortMode = DataGridViewColumnSortMode.Programmatic
            End If

        Next

    End Sub

    ''' <summary>
    ''' Builds the cell tooltip each time the mouse enters a cell, from up to three parts: the shown
    ''' text, for limit and rate cells the real value behind it, and the raw stored value. For
    ''' example a euro limit stored as 1500000000 shows a real value of 1500, and a rate stored as
    ''' 0.0425 shows 4.25.
    ''' </summary>
    Protected Sub m_competenze_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_competenze_DataGrid.CellMouseEnter

        If IsNothing(e) Then

            Exit Sub

        End If

        ' The upper bound is inclusive, so the editable grid's placeholder row gets a tooltip as
        ' well; header cells at index -1 are skipped.
        If e.ColumnIndex < 0 Or e.RowIndex < 0 Or e.RowIndex > m_competenze_DataGrid.Rows.Count - 1 Then

            Exit Sub

        End If

        Dim str_tooltip As String

        Dim val_real As Double

        str_tooltip = "Valore formattato e mostrato: "

        If m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue.ToString() = "" Then

            str_tooltip += "stringa vuota"

        Else

            str_tooltip += m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue.ToString()

        End If

        If e.ColumnIndex = m_Ilimite Then

            str_tooltip += vbCr & "Valuta reale considerata: "

            ' Long.MaxValue is tested before the currency, so a no-limit cell is described in
            ' words in either currency.
            If IsNothing(m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then

                str_tooltip += "nothing"

            ElseIf CLng(m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) = Long.MaxValue Then

                str_tooltip += "limite massimo consentito"

            ElseIf m_tipo_valuta = tipo_valuta.lira Then

                str_tooltip += CLng(m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value).ToString

            Else

                ' Euro limits are divided by one million here, so a stored 2500000 is shown as
                ' 2.5.
                val_real = CDbl(m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) / 1000000

                str_tooltip += val_real.ToString

            End If

        ElseIf e.ColumnIndex = m_Iparametro Then

            Select Case m_tipo

                Case tipo_competenza.tasso_credito, tipo_competenza.tasso_debito

                    str_tooltip += vbCr & "Tasso reale considerato (%): "

                Case tipo_competenza.CMS

                    str_tooltip += vbCr & "Aliquota reale considerata (%): "

            End Select

            If IsNothing(m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then

                str_tooltip += "nothing"

            Else

                ' Rates are multiplied by 100, turning a stored fraction such as 0.035 into the
                ' percentage 3.5.
                val_real = CDbl(m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) * 100

                str_tooltip += val_real.ToString

            End If

        End If

        str_tooltip += vbCr & "Valore sottostante elaborato: "

        If IsNothing(m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then

            str_tooltip += "nothing"

        ElseIf m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString() = "" Then

            str_tooltip += "stringa vuota"

        Else

            str_tooltip += m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString

        End If

        m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = str_tooltip

    End Sub

    ''' <summary>
    ''' Conversion errors raised by the bound grid are swallowed without any message; input errors
    ''' are reported by CellValidating instead.
    ''' </summary>
    Protected Sub m_competenze_DataGrid_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles m_competenze_DataGrid.DataError

        e.ThrowException = False

    End Sub

    ''' <summary>
    ''' A double-click on a row header inserts an empty row above the clicked one, while a
    ''' double-click on a limit cell of an editable data row sets it to no limit. Read-only grids
    ''' ignore header double-clicks, and the placeholder row is excluded from both.
    ''' </summary>
    Protected Sub m_competenze_DataGrid_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_competenze_DataGrid.CellDoubleClick

        If IsNothing(e) Then

            Exit Sub

        End If

        If e.ColumnIndex = -1 And m_read_only Then

            Exit Sub

        End If

        ' Insertion works on the bound list: the last item is appended again, every item from the
        ' clicked row on is shifted down by one, and a new item goes into the freed slot. With [A,
        ' B, C] and a click on row 1 the list goes [A, B, C, C], then [A, B, B, C], then [A, new,
        ' B, C].
        If e.ColumnIndex = -1 And e.RowIndex >= 0 And e.RowIndex < m_competenze_DataGrid.Rows.Count - 1 Then

            Dim binCompList As MyBindingList(Of riga_condizioni_competenza) = _
                CType(m_competenze_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))

            Dim i As Integer

            If binCompList.Count > 0 Then
                binCompList.Add(binCompList.Item(binCompList.Count - 1))
            End If

            For i = m_competenze_DataGrid.Rows.Count - 2 To e.RowIndex + 1 Step -1
                binCompList.Item(i) = binCompList.Item(i - 1)
            Next i

            binCompList.Item(e.RowIndex) = New riga_condizioni_competenza()

            m_competenze_DataGrid.Rows(e.RowIndex).Selected = True

            Exit Sub

        End If


        If e.ColumnIndex < 0 Or e.RowIndex < 0 Or e.RowIndex > m_competenze_DataGrid.Rows.Count - 1 Then

            Exit Sub

        End If

        If e.ColumnIndex = m_Ilimite And e.RowIndex < m_competenze_DataGrid.Rows.Count - 1 And Not m_read_only Then

            ' Double-clicking a limit sets it to no limit (Long.MaxValue). Read-only grids and the
            ' placeholder row are left unchanged.
            If CLng(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Ilimite).Value) <> Long.MaxValue Then

                m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Ilimite).Value = Long.MaxValue
                m_modified_controls = True

            End If

        End If

    End Sub

    ''' <summary>
    ''' Turns stored values into display text. A no-limit value reads "Nessun limite", other limits
    ''' are grouped with no decimals in lire or two decimals in euro after Scala_arrotonda_EURO,
    ''' rates are shown as percentages with three decimals, and dates use the DTFI short date
    ''' pattern. For example a stored rate of 0.0425 is displayed as 4.250 with the current
    ''' culture's separator.
    ''' </summary>
    Protected Sub m_competenze_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles m_competenze_DataGrid.CellFormatting

        If IsNothing(e) Then

            Exit Sub

        End If

        If e.RowIndex < 0 Then

            Exit Sub

        End If

        ' Starting from False lets values in unmatched columns, and values that fail conversion,
        ' fall back to the grid's own formatting.
        e.FormattingApplied = False

        ' Nothing and empty values skip conversion entirely and keep the default display.
        If Not e.Value Is Nothing AndAlso Not String.IsNullOrEmpty(e.Value) Then


            Dim valore_reale As Long
            Dim valore_mostrato As String

            Try

                Select Case e.ColumnIndex

                    Case m_Ilimite

                        valore_reale = CLng(e.Value)

                        ' Long.MaxValue is the no-limit marker and is shown as text instead of a
                        ' number.
                        If valore_reale = Long.MaxValue Then

                            valore_mostrato = "Nessun limite"

                        Else

                            If m_tipo_valuta = tipo_valuta.lira Then

                                valore_mostrato = FormatNumber(valore_reale, 0, TriState.True, TriState.False, TriState.True)

                            Else

                                valore_mostrato = FormatNumber(Scala_arrotonda_EURO(CLng(e.Value)), 2, TriState.True, TriState.False, TriState.True)

                            End If

                        End If

                        e.Value = valore_mostrato

                        e.FormattingApplied = True

                    Case m_Iparametro

                        ' Format the output string and display it.
                        valore_mostrato = FormatNumber(CDbl(e.Value) * 100, 3, TriState.True, TriState.False, TriState.True)

                        e.Value = valore_mostrato

                        e.FormattingApplied = True

                    ' Dates before 1900, such as an unset Date, are shown as an empty string;
                    ' RowLeave treats a row whose date shows empty as having no decorrenza and
                    ' removes it.
                    Case m_Idecorrenza

                        'lo controllo è comodo per mascherare le date speciali
                        If CDate(e.Value).Year >= 1900 Then

                            valore_mostrato = CDate(e.Value).ToString(DTFI.ShortDatePattern)

                        Else

                            valore_mostrato = ""

                        End If

                        e.Value = valore_mostrato

                        e.FormattingApplied = True

                    ' The note text passes through unchanged, but marking it applied stops the
                    ' grid from formatting it further.
                    Case m_Inota

                        e.FormattingApplied = True

                End Select


            Catch exc As FormatException

                ' Set to false in case there are other handlers interested trying to
                ' format this DataGridViewCellFormattingEventArgs instance.
                e.FormattingApplied = False

            End Try

        End If

    End Sub

    Protected Sub m_competenze_DataGrid_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_competenze_DataGrid.CellEndEdit

        If IsNothing(e) Or m_read_only Then

            Exit Sub

        End If

        'anche se è impostato in RowValidating è necessario riproporlo qua
        'perchè CellEndEdit al termine dell'editing riporta ErrorText alla
        'sua configurazione
        m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = Nothing

    End Sub

    ''' <summary>
    ''' Writes the stored value of the cell being committed from m_validated_value, which
    ''' CellValidating has just filled for the same cell; the typed text in e.Value is not parsed
    ''' again. For example a euro limit validated as 1500.5 is stored as 1500500000, a rate of 4.25
    ''' as 0.0425, and a note is trimmed.
    ''' </summary>
    Protected Sub m_competenze_DataGrid_CellParsing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellParsingEventArgs) Handles m_competenze_DataGrid.CellParsing

        If IsNothing(e) Or m_read_only Then

            Exit Sub

        End If

        Try

            Select Case e.ColumnIndex

                Case m_Ilimite

                    ' The no-limit marker is checked first because multiplying Long.MaxValue by
                    ' one million would overflow.
                    If CLng(m_validated_value) = Long.MaxValue Then

                        e.Value = Long.MaxValue

                    ElseIf m_tipo_valuta = tipo_valuta.euro Then

                        e.Value = CLng(1000000 * CDbl(m_validated_value))

                    Else

                        e.Value = CLng(m_validated_value)

                    End If

                Case m_Iparametro

                    e.Value = CDbl(m_validated_value) / 100


                Case m_Idecorrenza

                    e.Value = CDate(m_validated_value)


                Case m_Inota

                    e.Value = Trim(m_validated_value)

            End Select

            ' ParsingApplied set to True stops the grid from converting e.Value again with its own
            ' parser.
            e.ParsingApplied = True

        Catch exc As FormatException

            ' Set to false in case there are other handlers interested trying to
            ' parse this DataGridViewCellParsingEventArgs  instance.
            e.ParsingApplied = False

        End Try

    End Sub


    ''' <summary>
    ''' Checks the text of the cell being left, column by column. On success the parsed value is
    ''' left in m_validated_value for CellParsing; on failure the Finally block shows a message box,
    ''' sets the cell's ErrorText and cancels, which keeps focus in the cell. Each Case ends with
    ''' Exit Sub, but leaving from inside the Try still runs Finally, so every error path goes
    ''' through that single report.
    ''' </summary>
    Protected Overridable Sub m_competenze_DataGrid_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles m_competenze_DataGrid.CellValidating

        Dim errore_str As String = ""
        Dim err As Boolean = False

        If IsNothing(e) Or m_read_only Then

            Exit Sub

        End If

        'inizializza la transazione di validazione dei dati
        e.Cancel = False

        Dim data_validata As Date

        If Not e.FormattedValue Is Nothing Then


            Dim valore_reale As Double
            Dim valore_limite As Long
            Dim formattedValue As String = Trim(e.FormattedValue)

            Try

                Select Case e.ColumnIndex

                    Case m_Ilimite

                        ' Empty text and the display text "Nessun limite", in any letter case,
                        ' both mean no limit, so leaving a formatted no-limit cell untouched keeps
                        ' its value.
                        If String.IsNullOrEmpty(formattedValue) Then

                            m_validated_value = Long.MaxValue

                        ElseIf String.Compare(formattedValue, "Nessun limite", True) = 0 Then

                            m_validated_value = Long.MaxValue

                        Else

                            If m_tipo_valuta = tipo_valuta.lira Then

                                If Not Long.TryParse(formattedValue, _
                                                     Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or _
                                                               Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowThousands, _
                                                               STILE_CULTURA, _
                                                               valore_limite) Then

                                    errore_str = "Valore in Lire non corretto"

                                    err = True

                                ElseIf valore_limite > riga_condizioni_competenza.MAX_VALUE_LIRA Then

                                    m_validated_value = Long.MaxValue

                                Else

                                    m_validated_value = valore_limite

                                End If

                            Else


                                If Not Double.TryParse(formattedValue, _
                                                       Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or _
                                                                 Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowDecimalPoint Or _
                                                                 Globalization.NumberStyles.AllowThousands, _
                                                                 STILE_CULTURA, _
                                                                 valore_reale) Then

                                    errore_str = "Valore in Euro non corretto"
                                    err = True

                                ElseIf valore_reale > (9223372036854775807 / 1000000 - 1) Then

                                    m_validated_value = Long.MaxValue

                                Else

                                    m_validated_value = valore_reale

                                End If

                            End If


                            If Not err Then

                                ' AllowLeadingSign lets a minus sign parse, so negative amounts
                                ' reach this explicit check and get their own message; no-limit
                                ' values pass it.
                                If CDbl(m_validated_value) < 0 Then

                                    errore_str = "Valore negativo non ammesso"

                                    err = True

                                End If

                            End If

                            If Not err Then

                                Dim i As Integer
                                Dim valore_confronto As Double = CDbl(m_validated_value)

                                ' Euro limits are compared on the stored scale, in millionths of a euro.
                                If m_tipo_valuta = tipo_valuta.euro AndAlso CLng(m_validated_value) <> Long.MaxValue Then
                                    valore_confronto = CLng(1000000 * CDbl(m_validated_value))
                                End If

                                ' Duplicate check: no other data row may have both the same
                                ' decorrenza and the same limit. The loop stops at Rows.Count - 2
                                ' to leave out the placeholder and compares against this row's
                                ' stored date, so a typed euro 1000, scaled above to 1000000000,
                                ' matches a stored 1000000000 on the same date.
                                For i = 0 To m_competenze_DataGrid.Rows.Count - 2

                                    If i <> e.RowIndex Then

                                        If CDate(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Idecorrenza).Value) = CDate(m_competenze_DataGrid.Rows(i).Cells(m_Idecorrenza).Value) And _
                                           valore_confronto = CDbl(m_competenze_DataGrid.Rows(i).Cells(m_Ilimite).Value) Then

                                            errore_str = "Decorrenza e limite già presenti nell'elenco."
                                            err = True

                                            Exit For

                                        End If

                                    End If

                                Next

                            End If

                        End If

                        Exit Sub


                    Case m_Iparametro

                        ' An empty rate is taken as 0.
                        If String.IsNullOrEmpty(formattedValue) Then

                            m_validated_value = 0

                        Else


                            ' No thousands separator is allowed in a rate. When parsing fails
                            ' TryParse leaves valore_reale at 0, so the range checks below do not
                            ' overwrite the parse error message, and the 0 put into
                            ' m_validated_value is not stored because the edit is cancelled.
                            If Not Double.TryParse(formattedValue, _
                                                   Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or _
                                                             Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowDecimalPoint, _
                                                             STILE_CULTURA, _
                                                             valore_reale) Then


                                Select Case m_tipo

                                    Case tipo_competenza.tasso_credito, tipo_competenza.tasso_debito

                                        errore_str = "Valore del tasso non corretto"

                                    Case tipo_competenza.CMS

                                        errore_str = "Valore dell'aliquota non corretto"

                                    Case Else

                                        errore_str = "Valore del parametro non corretto"

                                End Select


                                err = True

                            End If

                            If valore_reale < 0 Then

                                Select Case m_tipo

                                    Case tipo_competenza.tasso_credito, tipo_competenza.tasso_debito

                                        errore_str = "Valore negativo del tasso non ammesso"

                                    Case tipo_competenza.CMS

                                        errore_str = "Valore negativo dell'aliquota non ammesso"

                                    Case Else

                                        errore_str = "Valore negativo del parametro non ammesso"

                                End Select

                                err = True

                            End If

                            ' Accepted rates run from 0 to 100 percent inclusive, before
                            ' CellParsing divides them by 100.
                            If valore_reale > 100 Then

                                Select Case m_tipo

                                    Case tipo_competenza.tasso_credito, tipo_competenza.tasso_debito

                                        errore_str = "Valore percentuale del tasso eccedente il limite massimo consentito"

                                    Case tipo_competenza.CMS

                                        errore_str = "Valore percentuale dell'aliquota eccedente il limite massimo consentito"

                                    Case Else

                                        errore_str = "Valore percentuale del parametro eccedente il limite massimo consentito"

                                End Select

                                err = True

                            End If

                            m_validated_value = valore_reale

                        End If

                        Exit Sub


                    Case m_Idecorrenza

                        ' Clearing the date cell keeps the date already stored rather than
                        ' blanking it.
                        If String.IsNullOrEmpty(formattedValue) Then

                            m_validated_value = m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Idecorrenza).Value

                        Else

                            ' CalcolaData receives the quarter's year when a quarter is bound and
                            ' -1 otherwise; the column tooltip tells the user that day and month
                            ' alone are enough.
                            If Not IsNothing(m_trimestre) Then


                                If Not CalcolaData(formattedValue, data_validata, m_trimestre.anno) Then

                                    errore_str = "Data non valida"

                                    err = True

                                End If

                            Else

                                If Not CalcolaData(formattedValue, data_validata, -1) Then

                                    errore_str = "Data non valida"

                                    err = True

                                End If

                            End If


                            ' Both quarter bounds are inclusive, so a date equal to the first or
                            ' last solar day passes. Account mode is read-only and returns before
                            ' reaching these checks.
                            If Not err And DateTime.Compare(data_validata, m_data_inizio_solare) < 0 Then

                                errore_str = "Data decorrenza antecedente all'inizio del trimestre"

                                err = True

                            End If


                            If Not err And DateTime.Compare(data_validata, m_data_fine_solare) > 0 Then

                                errore_str = "Data decorrenza successiva alla fine del trimestre"

                                err = True

                            End If


                            If Not err Then

                                Dim j As Integer

                                ' Same duplicate rule as for the limit, now pairing the new date
                                ' with this row's stored limit.
                                For j = 0 To m_competenze_DataGrid.Rows.Count - 2

                                    If j <> e.RowIndex Then

                                        If data_validata = CDate(m_competenze_DataGrid.Rows(j).Cells(m_Idecorrenza).Value) And _
                                           CDbl(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Ilimite).Value) = CDbl(m_competenze_DataGrid.Rows(j).Cells(m_Ilimite).Value) Then

                                            errore_str = "Decorrenza e limite già presenti nell'elenco."
                                            err = True

                                            Exit For

                                        End If

                                    End If

                                Next

                            End If

                            ' Set even when a check failed; the cancelled edit means CellParsing
                            ' does not store it.
                            m_validated_value = data_validata

                        End If

                        Exit Sub


                    Case m_Inota

                        m_validated_value = formattedValue

                        Exit Sub

                    Case Else

                        Exit Sub

                End Select


            Catch exc As Exception

                ' Any conversion failure inside the checks, such as a cell value that cannot be
                ' read as a date or number, is turned into a generic error that Finally reports.
                err = True

                errore_str = "Errore di runtime nella conversione numerica del valore inserito"

            Finally

                If err Then

                    Call MsgBox(errore_str, MsgBoxStyle.Critical, MSG0x0000)

                    m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Valore non corretto"

                    'inibisce il change focus
                    e.Cancel = True

                End If

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Marks the data as modified when rows remain after a removal. Load also calls it directly
    ''' with Nothing arguments, only to set the flag after clearing the list and after each added
    ''' row.
    ''' </summary>
    Protected Sub m_competenze_DataGrid_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles m_competenze_DataGrid.RowsRemoved

        If m_competenze_DataGrid.Rows.Count > 0 Then

            m_modified_controls = True

        End If

    End Sub

    ''' <summary>
    ''' Reacts to a committed change in a data row: the modified flags are raised and, for dates and
    ''' limits, the new value is compared with its neighbours. An out-of-order value is only
    ''' reported through GestisciNotifiche and kept as entered. For example with rows on days 1, 15
    ''' and 28 of a month, moving the middle one past day 28 makes the next row's date smaller and
    ''' raises the date warning.
    ''' </summary>
    Protected Overridable Sub m_competenze_DataGrid_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_competenze_DataGrid.CellValueChanged

        If IsNothing(e) Or m_read_only Then

            Exit Sub

        End If

        ' Changes in the placeholder row are ignored, so they neither mark the data modified nor
        ' trigger warnings.
        If e.RowIndex >= m_competenze_DataGrid.Rows.Count - 1 Then

            Exit Sub

        End If

        m_modified_controls = True
        m_modified_cell = True

        Select Case e.ColumnIndex

            Case m_Idecorrenza

                Dim data_fuori_ordine As Boolean = False

                'controlla la coerenza delle riga aggiornata

                If e.RowIndex > 0 Then

                    If CDate(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Idecorrenza).Value) < _
                                CDate(m_competenze_DataGrid.Rows(e.RowIndex - 1).Cells(m_Idecorrenza).Value) Then

                        data_fuori_ordine = True

                    End If

                End If

                ' A following data row exists only when the index is below Rows.Count - 2, since
                ' the last row is the placeholder.
                If e.RowIndex < m_competenze_DataGrid.Rows.Count - 2 Then

                    If CDate(m_competenze_DataGrid.Rows(e.RowIndex + 1).Cells(m_Idecorrenza).Value) < _
                            CDate(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Idecorrenza).Value) Then

                        data_fuori_ordine = True

                    End If

                End If

                If data_fuori_ordine Then

                    Call GestisciNotifiche(m_competenze_DataGrid, _
                                           e.RowIndex, _
                                           "La data decorrenza inserita è antecedente a quella della riga precedente ovvero " & _
                                           " successiva a quella delle riga seguente. I dati di questo prospetto " & _
                                           "saranno comunque sottoposti a ordinamento per data decorrenza e limite " & _
                                           "ma è opportuno verificare con attenzione.", _
                                           MsgBoxStyle.Exclamation, _
                                           MSG0x0000, _
                                           "", _
                                           False)
                End If


            Case m_Iparametro


            Case m_Ilimite

                ' Limits are compared only between neighbours with the same decorrenza, so on one
                ' date the limits are expected to rise, while rows on different dates may carry
                ' any limits.
                Dim limite_fuori_ordine As Boolean = False

                If e.RowIndex > 0 Then

                    If CLng(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Ilimite).Value) < _
                                CLng(m_competenze_DataGrid.Rows(e.RowIndex - 1).Cells(m_Ilimite).Value) And _
                       CDate(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Idecorrenza).Value) = _
                                CDate(m_competenze_DataGrid.Rows(e.RowIndex - 1).Cells(m_Idecorrenza).Value) Then

                        limite_fuori_ordine = True

                    End If

                End If

                If e.RowIndex < m_competenze_DataGrid.Rows.Count - 2 Then

                    If CLng(m_competenze_DataGrid.Rows(e.RowIndex + 1).Cells(m_Ilimite).Value) < _
                            CLng(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Ilimite).Value) And _
                       CDate(m_competenze_DataGrid.Rows(e.RowIndex + 1).Cells(m_Idecorrenza).Value) = _
                                CDate(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Idecorrenza).Value) Then

                        limite_fuori_ordine = True

                    End If

                End If

                If limite_fuori_ordine Then

                    Call GestisciNotifiche(m_competenze_DataGrid, _
                                           e.RowIndex, _
                                           "Il limite inserito è inferiore a quello della riga precedente o della riga seguente " & _
                                           "avente medesima decorrenza. I dati di questo prospetto " & _
                                           "saranno comunque sottoposti a ordinamento per data decorrenza e limite " & _
                                           "ma è opportuno verificare con attenzione.", _
                                           MsgBoxStyle.Exclamation, _
                                           MSG0x0000, _
                                           "", _
                                           False)
                End If

            Case m_Inota


        End Select

    End Sub

    'USARE questo evento per l'impostazione dei valori di default nella riga aggiunta in coda alla List
    Protected Overridable Sub m_competenze_DataGrid_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles m_competenze_DataGrid.DefaultValuesNeeded


        ' Fills the placeholder row with defaults: the first row gets the quarter start, later
        ' rows copy the previous row's date and move it one day forward if an earlier row with
        ' that date already has no limit and the date is before quarter end; the rate is 0, the
        ' limit is no limit and the note empty. The modified flag is saved here and restored at
        ' the end, so filling defaults does not count as a change.
        Dim modified_control As Boolean = m_modified_controls

        Dim new_decorrenza As Date = Nothing

        Dim found_limite_max As Boolean = False
        Dim j As Integer

        ' Only the real placeholder row of an editable grid gets defaults.
        If e.Row.Index < m_competenze_DataGrid.Rows.Count - 1 Or m_read_only Then

            Exit Sub

        End If

        Dim row As DataGridViewRow = m_competenze_DataGrid.Rows(e.Row.Index)

        If e.Row.Index = 0 Then

            new_decorrenza = m_data_inizio_solare

        Else

            new_decorrenza = CDate(m_competenze_DataGrid.Rows(e.Row.Index - 1).Cells(m_Idecorrenza).Value)

            ' Example: if the rows above are (day 1, 5000) and (day 1, no limit), the new row
            ' starts on day 2; without the no-limit row it would start on day 1. The whole list
            ' above is scanned, not only the adjacent rows.
            For j = e.Row.Index - 1 To 0 Step -1

                If new_decorrenza = CDate(m_competenze_DataGrid.Rows(j).Cells(m_Idecorrenza).Value) AndAlso _
                   CLng(m_competenze_DataGrid.Rows(j).Cells(m_Ilimite).Value) = Long.MaxValue Then

                    found_limite_max = True

                End If

            Next j

            If found_limite_max And DateTime.Compare(new_decorrenza, m_data_fine_solare) < 0 Then

                new_decorrenza = DateAdd(DateInterval.Day, 1, new_decorrenza)

            End If

        End If


        row.Cells(m_Idecorrenza).Value = new_decorrenza
        If m_Iparametro >= 0 Then
            row.Cells(m_Iparametro).Value = 0.0
        End If
        row.Cells(m_Ilimite).Value = Long.MaxValue
        row.Cells(m_Inota).Value = ""


        row = Nothing
        m_modified_controls = modified_control


    End Sub


    ''' <summary>
    ''' Warns once about a data row whose rate or limit is zero right after the row was changed. The
    ''' Static locals keep their values between calls: last_row_index starts at -100 so no real row
    ''' matches, it remembers the row last checked so a second RowValidated for that row stays
    ''' silent, and it is reset whenever nothing changed. abort_message goes to GestisciNotifiche
    ''' together with a question asking whether to keep showing this warning.
    ''' </summary>
    Protected Sub m_competenze_DataGrid_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_competenze_DataGrid.RowValidated

        Static abort_message As Boolean = False
        Static last_row_index As Integer = -100
        Dim msg_warn As String = ""

        If m_read_only Or Not m_modified_cell Then

            last_row_index = -100

            Exit Sub

        End If

        m_modified_cell = False


        If e.RowIndex < m_competenze_DataGrid.Rows.Count - 1 And _
           Not e.RowIndex = last_row_index Then
            'uso un controllo inter-riga combinato con una condizione di abortmessage
            'e un maniglione di protezione su last_row_index per evitare di visualizzare
            'una seconda volta il MsgBox di una riga precendente sia in caso di selezione
            'di una cella diversa nella medesima riga che durante certi eventi DataGridView
            'che generano duplice passaggio su RowValidated (occorsi durante il verificarsi 
            'di verificarsi di sovraccarichi di messaggi relativi a una medesima riga)

            If m_Iparametro >= 0 Then
                ' Zero is tested on the stored values, so a rate of 0 or a limit of 0 in either
                ' currency triggers the message, while no limit does not.
                If CDbl(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Iparametro).Value) = 0 Then

                    If CDbl(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Ilimite).Value) = 0 Then

                        msg_warn = "I valori del limite e del tasso/aliquota dell'ultima riga inserita sono nulli. Verificare con attenzione."

                    Else

                        msg_warn = "Il valore del tasso/aliquota dell'ultima riga inserita è nullo. Verificare con attenzione."

                    End If

                ElseIf CDbl(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Ilimite).Value) = 0 Then

                    msg_warn = "Il valore del limite dell'ultima riga inserita è nullo. Verificare con attenzione."

                End If

            Else

                If CDbl(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Ilimite).Value) = 0 Then

                    msg_warn = "Il valore del limite dell'ultima riga inserita è nullo. Verificare con attenzione."

                End If

            End If

            If Not msg_warn = "" Then

                Call GestisciNotifiche(m_competenze_DataGrid, _
                                       e.RowIndex, _
                                       msg_warn, _
                                       MsgBoxStyle.Exclamation, _
                                       MSG0x0000, _
                                       "Vuoi continuare a ricevere questo messaggio anche per gli eventuali casi successivi?", _
                                       abort_message)

            End If


        End If

        last_row_index = e.RowIndex

    End Sub

    ''' <summary>
    ''' When the user leaves an editable data row whose decorrenza shows as empty, every row from
    ''' the last data row up to that one whose date also shows empty is removed from the bound list,
    ''' and then a message is shown. An empty display comes from CellFormatting, which blanks dates
    ''' before 1900.
    ''' </summary>
    Protected Sub m_competenze_DataGrid_RowLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_competenze_DataGrid.RowLeave

        If m_read_only Then

            Exit Sub

        End If

        ' The range test leaves out header positions and the placeholder row.
        If e.RowIndex >= 0 And Not e.RowIndex > m_competenze_DataGrid.Rows.Count - 2 Then

            ' Mono raises this also when the bound list is cleared, before it takes away the rows:
            ' a row the list no longer holds is no row left blank by the user.
            If SU_MONO AndAlso e.RowIndex >= CType(m_competenze_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza)).Count Then Exit Sub

            If CStr(m_competenze_DataGrid.Rows(e.RowIndex).Cells(m_Idecorrenza).FormattedValue) = "" Then

                Dim binCompList As MyBindingList(Of riga_condizioni_competenza) = _
                    CType(m_competenze_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))

                Dim i As Integer

                ' Removal runs from the bottom up, so removing an item does not shift the rows
                ' still to be examined; the row above each removed one is selected.
                For i = m_competenze_DataGrid.Rows.Count - 2 To e.RowIndex Step -1

                    If CStr(m_competenze_DataGrid.Rows(i).Cells(m_Idecorrenza).FormattedValue) = "" Then

                        If i <= binCompList.Count - 1 Then

                            binCompList.RemoveAt(i)

                            If i > 0 Then

                                m_competenze_DataGrid.Rows(i - 1).Selected = True

                            End If

                        End If

                    End If

                Next


                ' One message covers all removed rows.
                Call MsgBox("Uno o più righe non avevano data decorrenza e quindi sono state eliminate.", _
                    MsgBoxStyle.Exclamation, MSG0x0000)

            End If

        End If

    End Sub


    ''' <summary>
    ''' Sorts an editable grid by the clicked column after the user confirms. The direction is the
    ''' opposite of the grid's current SortOrder, so the first click sorts ascending and the next
    ''' one descending. In Programmatic mode the grid draws no sort arrow by itself, hence the
    ''' explicit SortGlyphDirection.
    ''' </summary>
    Protected Sub m_competenze_DataGrid_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles m_competenze_DataGrid.ColumnHeaderMouseClick

        If IsNothing(e) Then

            Exit Sub

        End If

        If e.ColumnIndex < 0 Then

            Exit Sub

        End If

        If Not Me.m_read_only Then

            ' Only columns that datagrid_setup put in Programmatic mode are handled here.
            If m_competenze_DataGrid.Columns(e.ColumnIndex).SortMode <> DataGridViewColumnSortMode.Programmatic Then
                Exit Sub
            End If

            If MsgBox("E' stato richiesto un ordinamento del prospetto competenze " & _
                      "secondo una specifica colonna. " & _
                      "I dati saranno successivamente sottoposti a " & _
                      "ordinamento per data decorrenza e limite, " & _
                      "vuoi comunque procedere?", _
                      vbExclamation Or vbOKCancel Or vbCritical, _
                      MSG0x0000) = vbCancel Then

                Exit Sub

            End If

            Dim sort_direction As ListSortDirection

            If m_competenze_DataGrid.SortOrder() = SortOrder.Ascending Then

                sort_direction = ListSortDirection.Descending

            Else

                sort_direction = ListSortDirection.Ascending

            End If


            m_competenze_DataGrid.Sort(m_competenze_DataGrid.Columns(e.ColumnIndex), sort_direction)

            If sort_direction = ListSortDirection.Ascending Then

                m_competenze_DataGrid.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = _
                    SortOrder.Ascending

            Else

                m_competenze_DataGrid.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = _
                    SortOrder.Descending

            End If

        End If

    End Sub

    ''' <summary>
    ''' Shows row messages: when a row's list item has a message and ABILITA_NOTIFICHE_INSERIMENTO
    ''' is off, the row header gets the message as tooltip and a warning icon, and the data cells
    ''' get COLORE_WARNING_RIGHE; otherwise the tooltip is cleared and the cells get back the
    ''' default colour. The Static icon and colour are fetched on the first paint and reused.
    ''' </summary>
    Protected Sub m_competenze_DataGrid_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles m_competenze_DataGrid.CellPainting

        Static warning_icon As Icon = My.Resources.warning
        Static color_by_default As Color = m_competenze_DataGrid.RowsDefaultCellStyle.BackColor


        If e.RowIndex >= 0 Then

            ' And binds tighter than Or here: editable grids skip the placeholder row, read-only
            ' grids paint every row.
            If e.RowIndex < m_competenze_DataGrid.Rows.Count - 1 And Not m_read_only Or _
               e.RowIndex <= m_competenze_DataGrid.Rows.Count - 1 And m_read_only Then

                Dim bndlist As MyBindingList(Of riga_condizioni_competenza) = CType(m_competenze_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))

                If bndlist(e.RowIndex).HasMessaggio And Not ABILITA_NOTIFICHE_INSERIMENTO Then


                    If e.ColumnIndex = -1 Then

                        m_competenze_DataGrid.Rows(e.RowIndex).HeaderCell.ToolTipText = bndlist(e.RowIndex).messaggio

                        ' Everything except the content is painted by the grid, then the icon is
                        ' drawn centred in the header, and Handled stops the grid from painting
                        ' over it. For a header 40 pixels wide and a 16-pixel icon the left offset
                        ' is 12.
                        e.Paint(e.CellBounds, DataGridViewPaintParts.Background Or _
                                              DataGridViewPaintParts.Border Or _
                                              DataGridViewPaintParts.ContentBackground Or _
                                              DataGridViewPaintParts.ErrorIcon Or _
                                              DataGridViewPaintParts.Focus Or _
                                              DataGridViewPaintParts.SelectionBackground)

                        ' Calculate where the warning icon should go 
                        Dim rowHeaderCellRect As New Rectangle(e.CellBounds.X, _
                            e.CellBounds.Y, _
                            e.CellBounds.Width, _
                            e.CellBounds.Height)

                        ' Draw a warning icon in the row header
                        Dim errorIconBounds As New Rectangle(rowHeaderCellRect.X + (e.CellBounds.Width - warning_icon.Width) / 2, _
                            e.CellBounds.Y + (e.CellBounds.Height - warning_icon.Height) / 2, _
                            warning_icon.Width, _
                            warning_icon.Height)

                        e.Graphics.DrawIcon(warning_icon, errorIconBounds)


                        ' Handle all drawing (important) 
                        e.Handled = True

                    Else

                        m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = COLORE_WARNING_RIGHE

                    End If

                Else

                    If e.ColumnIndex = -1 Then

                        m_competenze_DataGrid.Rows(e.RowIndex).HeaderCell.ToolTipText = ""

                        Using RowIndexFont As New System.Drawing.Font("Microsoft Sans Serif", 10), _
                              RowIndexBrush As New System.Drawing.SolidBrush(Color.Black)

                            e.Graphics.DrawString("", RowIndexFont, RowIndexBrush, e.CellBounds)

                        End Using

                    Else

                        m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = color_by_default

                    End If

                    ' With notifications enabled, each painted row clears its message in the bound
                    ' list item.
                    If ABILITA_NOTIFICHE_INSERIMENTO Then

                        bndlist(e.RowIndex).messaggio = ""

                    End If

                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' A click on the header of an editable data row that carries a message clears it, repaints the
    ''' grid so CellPainting drops the icon and colours, and marks the data as modified.
    ''' </summary>
    Protected Sub m_competenze_DataGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_competenze_DataGrid.CellClick


        If e.ColumnIndex = -1 And m_read_only Then

            Exit Sub

        End If

        If e.ColumnIndex = -1 AndAlso e.RowIndex >= 0 AndAlso e.RowIndex < m_competenze_DataGrid.Rows.Count - 1 Then

            Dim binlist As MyBindingList(Of riga_condizioni_competenza) = CType(m_competenze_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))

            If binlist(e.RowIndex).HasMessaggio Then

                binlist(e.RowIndex).messaggio = ""

                m_competenze_DataGrid.Refresh()

                m_modified_controls = True

            End If

        End If


    End Sub

    ''' <summary>
    ''' Attaches the key handlers to the text box that hosts the edit. The grid reuses that control
    ''' for later edits, so each handler is removed before being added; removal by a new delegate
    ''' for the same method and target drops the earlier copy, and without it every edit would add
    ''' one more call per key.
    ''' </summary>
    Protected Sub m_competenze_DataGrid_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles m_competenze_DataGrid.EditingControlShowing

        If m_read_only Then

            Exit Sub

        End If

        Try
            'cerca di tradurre il punto in separatore decimale se possibile

            If TypeOf (e.Control) Is DataGridViewTextBoxEditingControl Then

                Dim dtgtxtEditingControl As DataGridViewTextBoxEditingControl

                dtgtxtEditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)

                RemoveHandler dtgtxtEditingControl.PreviewKeyDown, New PreviewKeyDownEventHandler(AddressOf m_competenze_DataGrid_PreviewKeyDown)
                AddHandler dtgtxtEditingControl.PreviewKeyDown, New PreviewKeyDownEventHandler(AddressOf m_competenze_DataGrid_PreviewKeyDown)

                RemoveHandler dtgtxtEditingControl.KeyPress, New KeyPressEventHandler(AddressOf m_competenze_DataGrid_KeyPress)
                AddHandler dtgtxtEditingControl.KeyPress, New KeyPressEventHandler(AddressOf m_competenze_DataGrid_KeyPress)

                RemoveHandler dtgtxtEditingControl.KeyDown, New KeyEventHandler(AddressOf m_competenze_DataGrid_KeyDown)
                AddHandler dtgtxtEditingControl.KeyDown, New KeyEventHandler(AddressOf m_competenze_DataGrid_KeyDown)


            End If

        Catch exc As Exception

            'qualunque sia l'eccezione possibile è ignorata salvo l'impossibilità 
            'di rimuovere l'event handler dalla lista di una oggetto ancora non creato
            'come possibile nel corso della prima iterazione del programma

        End Try

    End Sub

    ''' <summary>
    ''' Runs first for every key on the grid or its editing box and resets all four flags, so a flag
    ''' set for one key does not carry over to the next. Marking the numpad decimal, Enter, Escape
    ''' and Delete as input keys makes them reach KeyDown and KeyPress instead of being taken as
    ''' dialog keys by the grid or form.
    ''' </summary>
    Protected Sub m_competenze_DataGrid_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles m_competenze_DataGrid.PreviewKeyDown

        m_KeyDown_forced_comma = False
        m_KeyDown_forced_return = False
        m_KeyDown_forced_esc = False
        m_KeyDown_forced_del = False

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


    ''' <summary>
    ''' The numpad decimal key types DECIMAL_SEPARATOR in euro mode only; lire are parsed as whole
    ''' numbers and the key keeps its own character. The characters of Enter, Escape and Delete are
    ''' swallowed so they do not land in the cell text.
    ''' </summary>
    Protected Sub m_competenze_DataGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles m_competenze_DataGrid.KeyPress

        If m_KeyDown_forced_comma And (m_tipo_valuta = tipo_valuta.euro Or m_tipo_valuta = tipo_valuta.euro) Then

            e.KeyChar = Chr(DECIMAL_SEPARATOR)

        End If

        If m_KeyDown_forced_return Or m_KeyDown_forced_esc Or m_KeyDown_forced_del Then

            e.Handled = True

        End If

    End Sub


    ''' <summary>
    ''' Enter outside edit mode moves to the next cell on the right, then to the first cell of the
    ''' next row, then back to the top-left cell; inside edit mode it is only marked handled. Delete
    ''' outside edit mode resets the rate to 0, the limit to no limit or the note to empty, and
    ''' leaves dates to the grid. Escape is swallowed, and exceptions are ignored.
    ''' </summary>
    Protected Overridable Sub m_competenze_DataGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_competenze_DataGrid.KeyDown

        Try
            If m_KeyDown_forced_return Then

                Dim currentCell As DataGridViewCell = m_competenze_DataGrid.CurrentCell

                If Not IsNothing(currentCell) Then

                    If Not currentCell.IsInEditMode Then

                        ' Example: with four columns and the current cell in column 3 of row 2,
                        ' Enter moves to column 0 of row 3.
                        If currentCell.ColumnIndex < m_competenze_DataGrid.Columns.Count - 1 Then

                            m_competenze_DataGrid.CurrentCell = m_competenze_DataGrid.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex + 1)

                        ElseIf currentCell.RowIndex < m_competenze_DataGrid.Rows.Count - 1 Then

                            m_competenze_DataGrid.CurrentCell = m_competenze_DataGrid.Rows(currentCell.RowIndex + 1).Cells(0)

                        Else

                            m_competenze_DataGrid.CurrentCell = m_competenze_DataGrid.Rows(0).Cells(0)

                        End If

                    End If

                End If

                e.Handled = True

                m_KeyDown_forced_return = False

            ElseIf m_KeyDown_forced_del Then

                e.Handled = True

                Dim currentCell As DataGridViewCell = m_competenze_DataGrid.CurrentCell

                If currentCell.IsInEditMode Or m_read_only Then

                    e.Handled = False

                ElseIf currentCell.ColumnIndex = m_Iparametro Then

                    m_competenze_DataGrid.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex).Value = 0.0

                ElseIf currentCell.ColumnIndex = m_Ilimite Then

                    m_competenze_DataGrid.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex).Value = Long.MaxValue

                ElseIf currentCell.ColumnIndex = m_Inota Then

                    m_competenze_DataGrid.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex).Value = ""

                Else

                    e.Handled = False

                End If

                m_KeyDown_forced_del = False

            ElseIf m_KeyDown_forced_esc Then

                e.Handled = True

                m_KeyDown_forced_esc = False

            End If

        Catch exc As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes the grid as one section of a text file: the tag line, a header line of column titles,
    ''' one tab-separated line per row with the row's message appended, and the stop tag. Only the
    ''' three known start tags are accepted. With no FileName a SaveFileDialog is shown; a missing
    ''' or cancelled dialog returns True without writing, and FileName returns the chosen path or
    ''' empty. An exception closes the file and returns False.
    ''' </summary>
    Public Function Save(ByVal dialog As SaveFileDialog, ByRef FileName As String, _
                         ByVal tag_row As String, ByVal tag_row_stop As String, _
                         ByVal append As Boolean) As Boolean

        If Not String.Compare(tag_row.Trim, "INIZIO_INTERESSI_DEBITORI", True) = 0 And _
           Not String.Compare(tag_row.Trim, "INIZIO_INTERESSI_CREDITORI", True) = 0 And _
           Not String.Compare(tag_row.Trim, "INIZIO_CMS", True) = 0 Then

            Return False

        End If


        Dim f_writer As IO.StreamWriter = Nothing
        Dim bndlist As MyBindingList(Of riga_condizioni_competenza) = TryCast(m_competenze_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))

        Dim pos_point As Integer
        Dim c1 As Boolean


        Try

            If IsNothing(FileName) OrElse String.IsNullOrEmpty(FileName) Then

                ' showing the save dialog box
                If IsNothing(dialog) Then
                    Return True
                End If

                dialog.Filter = "Dati competenze (*.cmp)|*.cmp|File di testo (*.txt)|*.txt|Tutti i file (*.*)|*.*"
                dialog.FilterIndex = 1
                dialog.RestoreDirectory = True

                dialog.FileName = ""

                If dialog.ShowDialog = DialogResult.OK Then

                    ' With append True the section is added after whatever the file already holds
                    ' instead of overwriting it.
                    f_writer = My.Computer.FileSystem.OpenTextFileWriter(dialog.FileName, append)

                    FileName = dialog.FileName

                Else

                    FileName = ""

                    Return True

                End If

            Else

                f_writer = My.Computer.FileSystem.OpenTextFileWriter(FileName, append)

            End If


            ' The extension check compares the text after the last dot without regard to case, so
            ' "conti.CMP" counts; it decides how no-limit values are written.
            pos_point = InStrRev(FileName, ".")

            If pos_point > 0 Then

                c1 = (String.Compare(Right(FileName, Len(FileName) - pos_point), "cmp", True) = 0)

            Else

                c1 = False

            End If


            'salvataggio della versione 1.1 o superiore
            f_writer.WriteLine(tag_row)

            'disegna intestazione
            With (f_writer)

                Dim str_row As String = ""

                Dim col As DataGridViewColumn
                For Each col In m_competenze_DataGrid.Columns

                    str_row += col.HeaderCell.Value.ToString & vbTab

                Next col

                f_writer.WriteLine(str_row)

            End With


            If c1 Then

                'create custom multiline content
                Dim datarow As DataGridViewRow
                For Each datarow In m_competenze_DataGrid.Rows

                    Dim str_row As String = ""

                    Dim datacell As DataGridViewCell
                    For Each datacell In datarow.Cells

                        ' In .cmp files a no-limit value is written as the token nessun_limite
                        ' instead of its display text; other files get the displayed "Nessun
                        ' limite", which Load also accepts.
                        If (datarow.Cells.IndexOf(datacell) = m_Ilimite AndAlso _
                            CLng(datacell.Value) = Long.MaxValue) Then

                            str_row += "nessun_limite" & vbTab

                        Else

                            str_row += datacell.FormattedValue.ToString() & vbTab

                        End If
                    Next datacell

                    ' The row's message, taken from its list item. Load reads it back as the
                    ' description column.
                    If Not IsNothing(bndlist) AndAlso datarow.Index < bndlist.Count Then str_row += bndlist(datarow.Index).messaggio
                    str_row += vbTab

                    ' Trimming tabs from both ends leaves nothing for a row whose cells and
                    ' message are all empty, so such a row is not written.
                    If Not String.IsNullOrEmpty(str_row.Trim(vbTab)) Then

                        f_writer.WriteLine(str_row)

                    End If

                Next datarow

            Else

                'create custom multiline content
                Dim datarow As DataGridViewRow
                For Each datarow In m_competenze_DataGrid.Rows

                    Dim str_row As String = ""

                    Dim datacell As DataGridViewCell
                    For Each datacell In datarow.Cells

                        str_row += datacell.FormattedValue.ToString() & vbTab

                    Next datacell

                    If Not IsNothing(bndlist) AndAlso datarow.Index < bndlist.Count Then str_row += bndlist(datarow.Index).messaggio
                    str_row += vbTab

                    If Not String.IsNullOrEmpty(str_row.Trim(vbTab)) Then

                        f_writer.WriteLine(str_row)

                    End If

                Next datarow

            End If

            f_writer.WriteLine(tag_row_stop)


        Catch exc As Exception

            If Not IsNothing(f_writer) Then
                f_writer.Close()
            End If

            Return False

        End Try

        f_writer.Close()

        Return True


    End Function

    ''' <summary>
    ''' Replaces the bound list with the rows of one section of a text file. Only editable quarter
    ''' grids are accepted, and the start tag decides the kind given to each loaded row. Lines that
    ''' fail a check are skipped, logged and set the error flag, loading goes on, and the function
    ''' still returns True. False comes back for an unknown tag, a missing named file, a read-only
    ''' or account grid, or an exception.
    ''' </summary>
    Public Function Load(ByVal dialog As OpenFileDialog, ByRef FileName As String, ByRef logfilename As String, _
                          ByVal tag_row As String, ByVal tag_row_stop As String, _
                          Optional ByRef err_propagation As Boolean = False, _
                          Optional ByVal check_exceptions As Boolean = True) As Boolean

        Dim l_data As Date
        Dim index_comma As Integer
        Dim with_extension As Boolean
        Dim error_flag As Boolean
        Dim msg_err As String

        Dim f_reader As IO.StreamReader = Nothing
        Dim str As String
        Dim lim As Long = 0
        Dim val_param As Double
        Dim str_notaSinistro As String
        Dim str_descrizione As String
        Dim binCompList As MyBindingList(Of riga_condizioni_competenza)
        Dim j As Integer
        Dim f_error_writer As IO.StreamWriter = Nothing

        Dim val_reale As Double
        Dim n_riga As Int64 = 0

        Dim rcc As riga_condizioni_competenza

        error_flag = False


        If m_read_only Or IsNothing(m_trimestre) Then

            Return False

        End If


        Dim l_tipo_competenza As tipo_competenza

        If String.Compare(tag_row.Trim(), "INIZIO_INTERESSI_DEBITORI", True) = 0 Then

            l_tipo_competenza = tipo_competenza.tasso_debito

        ElseIf String.Compare(tag_row.Trim(), "INIZIO_INTERESSI_CREDITORI", True) = 0 Then

            l_tipo_competenza = tipo_competenza.tasso_credito

        ElseIf String.Compare(tag_row.Trim(), "INIZIO_CMS", True) = 0 Then

            l_tipo_competenza = tipo_competenza.CMS

        Else

            Return False

        End If


        Try

            If IsNothing(FileName) OrElse String.IsNullOrEmpty(FileName) Then

                If IsNothing(dialog) Then

                    Return True

                End If

                dialog.Filter = "Dati competenze (*.cmp)|*.cmp|File di testo (*.txt)|*.txt|Tutti i file (*.*)|*.*"
                dialog.FilterIndex = 1
                dialog.RestoreDirectory = True

                dialog.FileName = ""

                If dialog.ShowDialog = DialogResult.OK Then

                    f_reader = My.Computer.FileSystem.OpenTextFileReader(dialog.FileName)

                    FileName = dialog.FileName

                Else

                    FileName = ""

                    Return True

                End If

            Else

                If My.Computer.FileSystem.FileExists(FileName) Then

                    f_reader = My.Computer.FileSystem.OpenTextFileReader(FileName)

                Else

                    Return False

                End If

            End If

            index_comma = InStrRev(FileName, ".")

            If index_comma > 0 Then

                with_extension = (String.Compare(Right(FileName, Len(FileName) - index_comma), "cmp", True) = 0)

            Else

                with_extension = False

            End If

            ' Without a log name one is generated next to the data file and started fresh with a
            ' heading; a supplied name is opened for appending, so repeated loads can share one
            ' log. The generated name goes back through the ByRef parameter.
            If IsNothing(logfilename) OrElse String.IsNullOrEmpty(logfilename) Then

                'crea mediante auto-generazione un logfile 
                logfilename = Genera_nome_file(My.Computer.FileSystem.GetParentPath(FileName).TrimEnd("\"), _
                                               My.Computer.FileSystem.GetName(FileName), _
                                               "CMP_CARICAMENTO", _
                                               "txt")

                f_error_writer = My.Computer.FileSystem.OpenTextFileWriter(logfilename, False)

                If Not IsNothing(f_error_writer) Then

                    f_error_writer.WriteLine(DateTime.Now.ToString & ": log errori/eccezioni generate dal caricamento del file '" _
                            & FileName & "'")

                End If

            Else

                'riusa il logfilename fornitogli
                f_error_writer = My.Computer.FileSystem.OpenTextFileWriter(logfilename, True)

            End If


            ' The list is emptied before reading, so an exception part-way leaves only the rows
            ' read up to that point.
            binCompList = DirectCast(m_competenze_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))

            'esegue la pulizia iniziale
            'allinea i valori di binCompList e del datasource associato
            If binCompList.Count > 0 Then

                binCompList.Clear()
                ' RowsRemoved is called here only to set m_modified_controls.
                Call m_competenze_DataGrid_RowsRemoved(Me, Nothing)

            End If


            'salta alla riga di tag
            Do

                str = f_reader.ReadLine()
                n_riga += 1

                ' The skip loop stops on the tag line or at end of file. Empty lines are skipped
                ' like any other line. That the tag was really found is never checked afterwards.
                If Not str Is Nothing AndAlso Not String.Compare(str.Trim, tag_row, True) = 0 Then Continue Do

                Exit Do

            Loop

            'legge la riga di titolo e la scarta sulla base dell'assunzione che sia corretta
            str = f_reader.ReadLine()
            n_riga += 1


            ' In Visual Basic a String compared with Nothing is also equal when it is empty, so a
            ' blank header line counts as missing; reaching end of file because the tag was never
            ' found ends up here as well.
            If str = Nothing Then

                msg_err = "Riga " & n_riga.ToString & ": riga intestazione non trovata"

                error_flag = True
                GoTo fine_lettura

            End If


            'inizia la lettura riga a riga
            Do

                msg_err = ""

                'legge la riga
                str = f_reader.ReadLine()

                n_riga += 1

                'controlli nel caso di file finito o di riga inattesa 
                If str Is Nothing Then Exit Do

                If String.Compare(str.Trim, tag_row_stop, True) = 0 Then Exit Do

                ' Lines made only of tabs are skipped silently, without logging.
                If String.IsNullOrEmpty(str.Trim(vbTab)) Then Continue Do

                ' Defaults for a line that stops right after the date: rate 0 and no limit, with
                ' an empty note and the description ": ".
                val_param = 0
                lim = Long.MaxValue

                'cerca il primo separatore
                str_descrizione = ": "
                str_notaSinistro = ""

                'la decorrenza è sempre la prima stringa del valore della cella
                index_comma = InStr(1, str, vbTab, CompareMethod.Text)

                ' A tab position of 0 (no tab) or 1 (empty first field) means there is no date.
                If index_comma <= 1 Then

                    msg_err = "Riga " & n_riga.ToString & ": data decorrenza non trovata"

                    GoTo salta_a_successivo

                Else

                    ' Unlike CellValidating, the quarter's year is not passed here, and the date
                    ' must fall inside the quarter, ends included.
                    If Not CalcolaData(Left(str, index_comma - 1), l_data, -1) Then

                        msg_err = "Riga " & n_riga.ToString & ": data decorrenza non valida"

                        GoTo salta_a_successivo

                    End If

                    If DateTime.Compare(l_data, m_data_inizio_solare) < 0 Or _
                       DateTime.Compare(l_data, m_data_fine_solare) > 0 Then

                        msg_err = "Riga " & n_riga.ToString & ": data decorrenza al di fuori del trimestre"

                        GoTo salta_a_successivo

                    End If

                    'legge la colonna successiva

                    str = Trim(Right(str, Len(str) - index_comma))

                End If


                'controlla il parametro (tasso/aliquota)
                index_comma = InStr(1, str, vbTab, CompareMethod.Text)

                ' Trim removes spaces but not tabs, so an empty rate field leaves a tab at
                ' position 1 and yields rate 0 below; with no tab left the field runs to the end
                ' of the line.
                If index_comma < 1 Then

                    index_comma = Len(str) + 1

                End If


                If index_comma = 1 Then

                    val_param = 0

                Else

                    'Il parametro (tasso/aliquota) è presente
                    If Not Double.TryParse(Left(str, index_comma - 1), _
                                       Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or _
                                                 Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowDecimalPoint, _
                                                 STILE_CULTURA, _
                                                 val_param) Then

                        msg_err = "Riga " & n_riga.ToString & ": valore parametro (tasso/aliquota) non valido"

                        GoTo salta_a_successivo

                    End If

                    If val_param < 0 Or val_param > 100 Then

                        msg_err = "Riga " & n_riga.ToString & ": valore parametro (tasso/aliquota) non ammesso"

                        GoTo salta_a_successivo

                    End If

                    ' Percent becomes a fraction: 4.25 read from the file is stored as 0.0425.
                    val_param /= 100

                End If


                'controlla il limite
                If index_comma <> Len(str) + 1 Then

                    'legge la colonna successiva

                    str = Trim(Right(str, Len(str) - index_comma))

                    index_comma = InStr(1, str, vbTab, CompareMethod.Text)


                    If index_comma < 1 Then

                        index_comma = Len(str) + 1

                    End If

                    ' An empty limit field between tabs gives a limit of 0, while a line that ends
                    ' before the limit field keeps no limit.
                    If index_comma = 1 Then

                        lim = 0

                    Else

                        'controlla se si tratta di limite massimo
                        If with_extension Then

                            ' .cmp files accept the digits of Long.MaxValue, nessun_limite and the
                            ' same words with a space, in any case; other files accept "Nessun
                            ' limite" in any case.
                            If (String.Compare(Left(str, index_comma - 1).Trim(), Long.MaxValue.ToString(), True) = 0 OrElse _
                                String.Compare(Left(str, index_comma - 1).Trim(), "nessun_limite", True) = 0 OrElse _
                                String.Compare(Left(str, index_comma - 1).Trim(), Replace("nessun_limite", "_", " ", 1, -1, CompareMethod.Binary), True) = 0) Then

                                lim = Long.MaxValue

                                GoTo salta_controllo_verosimiglianza_lim

                            End If

                        End If

                        If Not with_extension AndAlso String.Compare(Left(str, index_comma - 1).Trim(), "Nessun limite", True) = 0 Then

                            lim = Long.MaxValue

                        ElseIf m_tipo_valuta = tipo_valuta.lira Then

                            'prova a convertire il limite
                            If Not Long.TryParse(Left(str, index_comma - 1), _
                                             Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or _
                                                       Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowThousands, _
                                                       STILE_CULTURA, _
                                                       lim) Then

                                msg_err = "Riga " & n_riga.ToString & ": valore limite non valido"

                                GoTo salta_a_successivo

                            End If

                            If lim > riga_condizioni_competenza.MAX_VALUE_LIRA Then

                                lim = Long.MaxValue

                            End If

                        Else

                            'prova a convertire il limite
                            If Not Double.TryParse(Left(str, index_comma - 1), _
                                               Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or _
                                                         Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowDecimalPoint Or _
                                                         Globalization.NumberStyles.AllowThousands, _
                                                         STILE_CULTURA, _
                                                         val_reale) Then

                                msg_err = "Riga " & n_riga.ToString & ": valore limite non valido"

                                GoTo salta_a_successivo

                            End If

                            ' Same bound as in CellValidating; smaller euro amounts are scaled by
                            ' one million and rounded by CLng, so 1500 becomes 1500000000.
                            If val_reale > (9223372036854775807 / 1000000 - 1) Then

                                lim = Long.MaxValue

                            Else

                                lim = CLng(val_reale * 1000000)

                            End If

                        End If


' The no-limit tokens jump here past the number parsing; the negative test below then passes
' because Long.MaxValue is positive.
salta_controllo_verosimiglianza_lim:

                        If lim < 0 Then

                            msg_err = "Riga " & n_riga.ToString & ": limite negativo non ammesso"

                            GoTo salta_a_successivo

                        End If

                    End If


                    If Not index_comma = Len(str) + 1 Then

                        'controlla la nota sinistro

                        str = Trim(Right(str, Len(str) - index_comma))

                        index_comma = InStr(1, str, vbTab, CompareMethod.Text)

                        ' A note with no tab after it takes the rest of the line and clears the
                        ' description; otherwise the next field becomes the description, which
                        ' Save fills from the row's message.
                        If index_comma = 0 Then

                            str_notaSinistro = str
                            str_descrizione = ""

                        Else

                            str_notaSinistro = Left(str, index_comma - 1)

                            'controlla se c'è la descrizione

                            str = Trim(Right(str, Len(str) - index_comma))

                            index_comma = InStr(1, str, vbTab, CompareMethod.Text)
                            If index_comma < 1 Then

                                index_comma = Len(str) + 1

                            End If

                            str_descrizione = Left(str, index_comma - 1)

                        End If

                    End If

                End If

                ' Duplicates are checked only against rows already loaded from this file, since
                ' the list was cleared; of two lines with the same date and limit the first is
                ' kept.
                For j = 0 To binCompList.Count - 1

                    If DateTime.Compare(l_data, binCompList(j).decorrenza) = 0 And _
                        lim = binCompList(j).limite Then

                        msg_err = "Riga " & n_riga.ToString & ": combinato data decorrenza e valore limite già precedentemente caricati"

                        GoTo salta_a_successivo

                    End If

                Next

                rcc = New riga_condizioni_competenza()

                ' The kind stored in each row comes from the tag, not from m_tipo.
                rcc.SetAllData(l_data, val_param, lim, l_tipo_competenza, str_notaSinistro, str_descrizione)

                binCompList.Add(rcc)

                Call m_competenze_DataGrid_RowsRemoved(Me, Nothing)

                rcc = Nothing


                Continue Do

' Each skipped line writes its message to the log and sets error_flag; the loop then reads the
' next line.
salta_a_successivo:

                If Not IsNothing(f_error_writer) AndAlso Not msg_err = "" Then

                    f_error_writer.WriteLine(msg_err)

                End If


                error_flag = True

            Loop


        Catch exc As Exception

            ' An exception closes both files and returns False before err_propagation or the log
            ' are touched.
            If Not IsNothing(f_reader) Then
                f_reader.Close()
            End If

            If Not IsNothing(f_error_writer) Then

                f_error_writer.Close()

            End If

            Return False

        End Try

fine_lettura:

        If Not IsNothing(f_reader) Then
            f_reader.Close()
        End If

        If Not IsNothing(f_error_writer) Then

            f_error_writer.Close()

        End If


        ' err_propagation is combined with Or, so a caller running several loads with the same
        ' flag and log learns whether any of them had errors; with check_exceptions False
        ' reporting is left to the caller.
        err_propagation = err_propagation Or error_flag

        If check_exceptions Then

            If err_propagation Then

                If MsgBox("Il caricamento di questo conto competenze è terminato con " & _
                          "alcune eccezioni" & vbCrLf & vbCrLf & _
                          "Vuoi controllare ora il file " & logfilename, _
                        MsgBoxStyle.Question Or MsgBoxStyle.YesNo, MSG0x0000) = MsgBoxResult.Yes Then

                    Call Visualizza_file(logfilename, True)

                End If

            End If

            ' The log is deleted only when no load sharing err_propagation had errors; otherwise
            ' the user was offered the chance to open it.
            If Not err_propagation Then

                If My.Computer.FileSystem.FileExists(logfilename) Then

                    My.Computer.FileSystem.DeleteFile(logfilename)

                End If

            End If

        End If

        Return True

    End Function

End Class
