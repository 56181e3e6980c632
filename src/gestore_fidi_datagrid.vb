''' <summary>
''' Shows credit-limit rows in a DataGridView, each with a start date, a limit and a note, building
''' on gestore_competenze_datagrid. One of the two Bind overloads must run first. It stores or
''' clears the recalculation parameters, sets the read-only state and rebuilds the three columns
''' through datagrid_setup. Use then attaches a binding list, either the one passed in or the one
''' taken from the stored parameters, and resets the modification flags. While the user edits,
''' DefaultValuesNeeded pre-fills a new last row and CellValidating adds a duplicate start-date
''' check after the base class checks, both finding cells through the column index fields set in
''' datagrid_setup.
''' </summary>
Public Class gestore_fidi_datagrid
    Inherits gestore_competenze_datagrid

    'parametri per il ricalcolo dei fidi sforati
    Private m_parametri_ricalcolo As dati_ricalcolo = Nothing

    ''' <summary>
    ''' The type defaults to CMS; datagrid_setup reads it to choose the caption of the date column.
    ''' </summary>
    Public Sub New(ByVal l_competenze_DataGrid As DataGridView, Optional ByVal l_tipo As tipo_competenza = tipo_competenza.CMS)
        MyBase.New(l_competenze_DataGrid, l_tipo)
    End Sub

    ''' <summary>
    ''' A passed list is used with the passed currency; otherwise the list and currency come from
    ''' the parameters stored by Bind, and with neither it throws, as it does after the
    ''' parameterless Bind.
    ''' </summary>
    Public Overloads Overrides Sub Use(Optional ByVal binding_fidi As MyBindingList(Of riga_condizioni_competenza) = Nothing, Optional ByVal l_tipo_valuta As Byte = VALUTA_EURO)

        If Not IsNothing(binding_fidi) Then
            m_tipo_valuta = l_tipo_valuta
        Else
            If Not IsNothing(m_parametri_ricalcolo) Then
                binding_fidi = m_parametri_ricalcolo.GetFidiBindingList()
                m_tipo_valuta = m_parametri_ricalcolo.tipo_valuta
            Else
                Throw New MissingMemberException("gestore_competenze_ricalcolo_datagrid.Use(): Bind method must be called before at least once.")
            End If
        End If

        ' Adding and editing follow the read-only state, while removal stays enabled in both
        ' modes.
        binding_fidi.AllowNew = Not m_read_only
        binding_fidi.AllowEdit = Not m_read_only
        binding_fidi.AllowRemove = True

        ' Clearing DataSource first makes the grid drop its current binding before the list is
        ' attached, also when the same list is passed again.
        m_competenze_DataGrid.DataSource = Nothing
        m_competenze_DataGrid.DataSource = binding_fidi
        ' Only the local reference is released; the grid keeps the list as its DataSource.
        binding_fidi = Nothing
        ' Both flags are reset so a freshly bound list counts as unmodified.
        m_modified_controls = False
        m_modified_cell = False
        m_competenze_DataGrid.Show()

    End Sub

    ''' <summary>
    ''' Resets to a read-only grid with no recalculation parameters, so a later Use call must pass
    ''' its own list or it throws.
    ''' </summary>
    Public Sub Bind()

        m_parametri_ricalcolo = Nothing
        m_trimestre = Nothing
        m_conto = Nothing
        m_read_only = True
        m_show_NON_editable = True

        datagrid_setup()
        m_modified_controls = False

    End Sub

    ''' <summary>
    ''' Existing rows and columns are disposed and removed first, so either Bind overload can call
    ''' this again without stacking columns.
    ''' </summary>
    Protected Overrides Sub datagrid_setup()

        Dim Column As MyTextBoxColumn

        If m_competenze_DataGrid.Rows.Count > 0 Then
            Dim rowCollection As DataGridViewRowCollection = m_competenze_DataGrid.Rows
            Dim row As DataGridViewRow
            For Each row In rowCollection
                row.Dispose()
            Next
            m_competenze_DataGrid.Rows.Clear()
        End If

        If m_competenze_DataGrid.Columns.Count > 0 Then
            Dim columnCollection As DataGridViewColumnCollection = m_competenze_DataGrid.Columns
            Dim old_column As DataGridViewColumn
            For Each old_column In columnCollection
                old_column.Dispose()
            Next
            m_competenze_DataGrid.Columns.Clear()
        End If

        With m_competenze_DataGrid
            .ReadOnly = m_read_only
            .AllowDrop = True
            .AllowUserToAddRows = Not m_read_only
            .AllowUserToDeleteRows = Not m_read_only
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
            ' With generation off, only the three columns added below appear, each tied to a list
            ' property through DataPropertyName.
            .AutoGenerateColumns = False
            .ShowCellErrors = True
            .ShowCellToolTips = variabili_globali.ABILITA_TOOLTIP_INSERIMENTO
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True

            'data
            Column = New MyTextBoxColumn()
            Column.DataPropertyName = "decorrenza"
            ' tasso_credito, tasso_debito and CMS caption the column "Data decorrenza"; every
            ' other type captions it "Data".
            Select Case m_tipo
                Case tipo_competenza.tasso_credito, tipo_competenza.tasso_debito, tipo_competenza.CMS
                    Column.Name = "Data decorrenza"
                Case Else
                    Column.Name = "Data"
            End Select
            Column.Width = 80
            Column.MinimumWidth = 80
            Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not m_read_only Then
                Column.ToolTipText = "E' possibile inserire anche solo giorno e mese"
            End If
            m_competenze_DataGrid.Columns.Add(Column)
            ' Each index is taken right after its Add, so date, limit and note get 0, 1 and 2, and
            ' the handlers address cells through these fields.
            m_Idecorrenza = m_competenze_DataGrid.Columns.Count - 1

            'il parametro ci dovrebbe essere solo in commissioni_attive_datagrid
            m_Iparametro = -100


            'limite
            Column = New MyTextBoxColumn()
            Column.DataPropertyName = "limite"
            Column.Name = "Limite fido"
            Column.Width = 80
            Column.MinimumWidth = 80
            Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Not m_read_only Then
                Column.ToolTipText = "Doppio click per ottenere il limite massimo"
            End If
            m_competenze_DataGrid.Columns.Add(Column)
            m_Ilimite = m_competenze_DataGrid.Columns.Count - 1

            'nota
            Column = New MyTextBoxColumn()
            Column.DataPropertyName = "nota"
            Column.Name = "Nota"
            Column.MinimumWidth = 180
            Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            If Not m_read_only Then
                Column.ToolTipText = "Nota testuale aggiuntiva"
            End If
            m_competenze_DataGrid.Columns.Add(Column)
            m_Inota = m_competenze_DataGrid.Columns.Count - 1

            Column = Nothing

            'ordinamento
            For Each grid_column As DataGridViewColumn In m_competenze_DataGrid.Columns
                ' Read-only grids sort on a header click; editable grids use Programmatic, so a
                ' header click does not reorder the rows.
                If m_read_only Then
                    grid_column.SortMode = DataGridViewColumnSortMode.Automatic
                Else
                    grid_column.SortMode = DataGridViewColumnSortMode.Programmatic
                End If
            Next grid_column

        End With

    End Sub

    ''' <summary>
    ''' Fills only the row the user is adding, and leaves m_modified_controls as it was before.
    ''' </summary>
    Protected Overrides Sub m_competenze_DataGrid_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles m_competenze_DataGrid.DefaultValuesNeeded
        Dim decorrenza As Date
        Dim newRow As DataGridViewRow
        Dim last_limite As Long
        Dim tmp_modified_controls As Boolean = m_modified_controls

        decorrenza = New Date()

        ' Only the last row of an editable grid, which is the new row, receives defaults.
        If e.Row.Index < m_competenze_DataGrid.Rows.Count - 1 Or m_read_only Then
            Exit Sub
        End If

        newRow = m_competenze_DataGrid.Rows.Item(e.Row.Index)

        ' When parameters exist, the first row starts at the period's initial reference date with
        ' the limit set to Long.MaxValue.
        If e.Row.Index = 0 And Not IsNothing(m_parametri_ricalcolo) Then
            decorrenza = m_parametri_ricalcolo.data_riferimento_iniziale
            last_limite = Long.MaxValue
        Else
            ' Otherwise the date is the previous row's date plus one day, so 11 March above gives
            ' 12 March, and the limit is copied from the previous row.
            decorrenza = m_competenze_DataGrid.Rows.Item(e.Row.Index - 1).Cells(m_Idecorrenza).Value

            'aggiorna sempre la decorrenza al giorno seguente
            'se la decorrenza dell'ultima riga aggiunta è undici 
            'la ultima dovrebbe essere dodici (questa elimina anche la possibilità di aggiungere più righe senza dato)
            decorrenza = DateAdd(DateInterval.Day, +1, decorrenza)

            last_limite = m_competenze_DataGrid.Rows.Item(e.Row.Index - 1).Cells(m_Ilimite).Value
        End If

        newRow.Cells(m_Idecorrenza).Value = decorrenza
        ' m_Iparametro is -100 in this grid, so no parameter cell is set here.
        If m_Iparametro >= 0 Then newRow.Cells(m_Iparametro).Value = 0
        newRow.Cells(m_Ilimite).Value = last_limite
        newRow.Cells(m_Inota).Value = ""
        newRow = Nothing
        ' Restoring the saved flag keeps the default values from counting as a user change.
        m_modified_controls = tmp_modified_controls

    End Sub

    ''' <summary>
    ''' Runs the base class validation, then adds only a duplicate check on the date column.
    ''' </summary>
    Protected Overrides Sub m_competenze_DataGrid_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles m_competenze_DataGrid.CellValidating

        Dim msg As String = ""
        Dim myDate As Date
        Dim error_data As Boolean = False
        Dim i As Integer


        ' Static, so its value persists between calls of this handler.
        Static insideCellValidatingEvent As Boolean = False

        ' While the flag is set, the call clears it and m_KeyDown_forced_return and returns
        ' without validating; otherwise it sets the flag and goes on.
        If insideCellValidatingEvent Then
            insideCellValidatingEvent = False
            m_KeyDown_forced_return = False
            Exit Sub
        Else
            insideCellValidatingEvent = True
        End If

        If IsNothing(e) Or m_read_only Then Exit Sub

        ' A cancel from the base class ends the check here.
        MyBase.m_competenze_DataGrid_CellValidating(sender, e)

        If e.Cancel Then Exit Sub

        If e.FormattedValue IsNot Nothing Then

            Dim newDataValue = Trim(e.FormattedValue)

            Try
                Select Case e.ColumnIndex
                    Case m_Ilimite
                        Exit Sub
                    Case m_Idecorrenza      'data decorrenza

                        ' The value compared is m_validated_value, not the trimmed typed text.
                        myDate = m_validated_value
                        ' The loop ends at Rows.Count - 2, which skips the new row at the bottom,
                        ' and it skips the edited row by index. With rows dated 1 and 5 January,
                        ' typing 5 January on row 0 matches row 1.
                        For i = 0 To m_competenze_DataGrid.Rows.Count - 2
                            If i <> e.RowIndex AndAlso myDate = CDate(m_competenze_DataGrid.Rows.Item(i).Cells(m_Idecorrenza).Value) Then
                                msg = "Decorrenza già presente nell'elenco."
                                error_data = True
                                ' Leaving from inside Try still runs Finally, which shows the
                                ' message, marks the cell and cancels.
                                Exit Sub
                            End If
                        Next
                        Exit Sub
                    Case m_Inota
                        Exit Sub

                End Select
            Catch ex As Exception
                ' Any exception raised while checking goes through the same Finally path as a
                ' duplicate date.
                error_data = True
                msg = "Errore di runtime nell'analisi numerica del valore inserito"
            Finally
                If error_data Then
                    MsgBox(msg, MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
                    m_competenze_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Valore non corretto"
                    ' Cancelling the validation keeps the user in the cell until the value is
                    ' changed.
                    e.Cancel = True
                    m_competenze_DataGrid.Refresh()
                End If
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Binds the grid to the recalculation parameters that Use reads.
    ''' </summary>
    Public Sub Bind(ByVal l_parametri_ricalcolo As dati_ricalcolo, ByVal read_only_flag As Boolean)

        m_parametri_ricalcolo = l_parametri_ricalcolo
        m_trimestre = Nothing
        m_conto = Nothing
        m_read_only = read_only_flag
        ' Non-editable items are shown only when the grid is read-only.
        m_show_NON_editable = m_read_only
        ' Typed dates are checked against the account's period.
        m_data_inizio_solare = l_parametri_ricalcolo.data_riferimento_iniziale
        ' Both ends of the period come from the same parameters whose initial date also seeds the
        ' first new row.
        m_data_fine_solare = l_parametri_ricalcolo.data_riferimento_finale

        ' Setup runs after m_read_only is assigned, because it reads that flag for the grid and
        ' column options.
        datagrid_setup()
        m_modified_controls = False

    End Sub
End Class
