' Builds read-only bank-interest reports in a DataGridView supplied by the caller.
' Aggiorna_Griglia_Residui_Competenze reads one year/quarter slot of m_competenze and
' m_competenze_extra, may convert it to lire, and prints three sections (debit interest, CMS,
' fees/reversals), each with an intra row, an extra row and a signed total.
' Aggiorna_Griglia_Competenze prints a dati_trimestre's competences, either as a summary or, for
' one type, as per-period rows plus the quarter's global figure. Both set m_DataGrid and
' m_tipo_valuta, clear and reconfigure the grid, add columns, then write rows. Scrivi_cella takes
' no column index, so the order of calls decides which column each value lands in.
Partial Public Class calcolatore_banca
    Implements IDisposable
    ' ** AREA DICHIARAZIONI

#Region "Aggiornamento Griglia Movimenti bancari"
    ''' <summary>
    ''' l_anno and l_quarto index the stored arrays as (l_anno - ANNO_OFFSET, l_quarto - 1,
    ''' category), so the year must not be below ANNO_OFFSET and the quarter must start at 1, or the
    ''' reads below go out of bounds. These reads happen before the m_calcola_extra check, so they
    ''' run even when only the message is shown. A missing grid returns at once and leaves
    ''' m_DataGrid and m_tipo_valuta unchanged.
    ''' </summary>
    Public Sub Aggiorna_Griglia_Residui_Competenze(ByVal l_DataGrid As DataGridView, ByVal l_anno As Integer, ByVal l_quarto As Byte, ByVal l_tipo_valuta As Byte)

        If IsNothing(l_DataGrid) Then
            Return
        End If

        Dim l_testo As String
        ' Each array holds two entries: index 0 comes from m_competenze (intra credit line), index
        ' 1 from m_competenze_extra (extra credit line), matching the two labels in tipo_gestione.
        Dim righe_ins(1) As riga_movimenti
        Dim righe_CMS(1) As riga_movimenti
        Dim righe_spese(1) As riga_movimenti

        ' Category index 0 feeds the debit interest section, 1 the CMS section and 2 the
        ' fees/reversals section. A Nothing slot is kept as Nothing and later printed as "Nessun
        ' dato".
        If IsNothing(Me.m_competenze(l_anno - ANNO_OFFSET, l_quarto - 1, 0)) = False Then
            righe_ins(0) = Me.m_competenze(l_anno - ANNO_OFFSET, l_quarto - 1, 0).Clone
        Else
            righe_ins(0) = Nothing
        End If
        If IsNothing(Me.m_competenze_extra(l_anno - ANNO_OFFSET, l_quarto - 1, 0)) = False Then
            righe_ins(1) = Me.m_competenze_extra(l_anno - ANNO_OFFSET, l_quarto - 1, 0).Clone
        Else
            righe_ins(1) = Nothing
        End If

        If IsNothing(Me.m_competenze(l_anno - ANNO_OFFSET, l_quarto - 1, 1)) = False Then
            righe_CMS(0) = Me.m_competenze(l_anno - ANNO_OFFSET, l_quarto - 1, 1).Clone
        Else
            righe_CMS(0) = Nothing
        End If
        If IsNothing(Me.m_competenze_extra(l_anno - ANNO_OFFSET, l_quarto - 1, 1)) = False Then
            righe_CMS(1) = Me.m_competenze_extra(l_anno - ANNO_OFFSET, l_quarto - 1, 1).Clone
        Else
            righe_CMS(1) = Nothing
        End If

        If IsNothing(Me.m_competenze(l_anno - ANNO_OFFSET, l_quarto - 1, 2)) = False Then
            righe_spese(0) = Me.m_competenze(l_anno - ANNO_OFFSET, l_quarto - 1, 2).Clone
        Else
            righe_spese(0) = Nothing
        End If
        If IsNothing(Me.m_competenze_extra(l_anno - ANNO_OFFSET, l_quarto - 1, 2)) = False Then
            righe_spese(1) = Me.m_competenze_extra(l_anno - ANNO_OFFSET, l_quarto - 1, 2).Clone
        Else
            righe_spese(1) = Nothing
        End If

        ' The grid and currency are stored on the instance because the row-writing helpers and the
        ' bold-style assignments below reach the grid through m_DataGrid, so it must be set before
        ' any row is written.
        Me.m_DataGrid = l_DataGrid
        Me.m_tipo_valuta = l_tipo_valuta

        Dim stile As DataGridViewCellStyle = New DataGridViewCellStyle
        ' Bold version of the grid's own font, applied only to the three "Totale" rows.
        stile.Font = New Drawing.Font(Me.m_DataGrid.Font, FontStyle.Bold)

        ' Cleared before any column is added, since the column counts and widths below assume a
        ' grid with no earlier columns.
        Me.Pulisci_Griglia(l_DataGrid)

        With l_DataGrid
            .ReadOnly = True
            .AllowDrop = True
            .AllowUserToAddRows = False ' impongo che l'utente non possa aggiungere righe o colonne direttamente
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowHeadersVisible = False ' oscuro le intestazioni delle righe
            .EditMode = DataGridViewEditMode.EditProgrammatically  ' permetto la modifica solo al programma, non all'utente
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            .AutoGenerateColumns = False
            .ShowCellErrors = True
            .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO  ' faccio si che le tooltip della cella mi visualizzino l'errore
            ' faccio si che i testi vengano visualizzati in maniera ottimale sulla griglia
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        End With

        ' Without an intra/extra split there is nothing to break down, so the report becomes one
        ' column holding a message in its second row and the method stops. The copied entries and
        ' the currency are then never printed.
        If Me.m_calcola_extra = False Then
            ' creo una sola colonna
            Dim dtgc_tmp As DataGridViewTextBoxColumn
            dtgc_tmp = New DataGridViewTextBoxColumn
            dtgc_tmp.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dtgc_tmp.SortMode = DataGridViewColumnSortMode.NotSortable

            Me.m_DataGrid.Columns.Add(dtgc_tmp)
            dtgc_tmp = Nothing

            ' messaggio
            Me.Aggiungi_riga()
            ' The first added row stays blank and the message goes in the second, which is the
            ' current row when Scrivi_cella is called.
            Me.Aggiungi_riga()
            Me.Scrivi_cella("Ripartizione intra/extra fido non determinata nell'ultimo calcolo bancario", calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Exit Sub
        End If

        ' ora aggiungo le colonne (totale 7 colonne)
        Dim i As Integer
        ' The data rows fill these seven columns in order: label, data, valuta, dare, avere,
        ' descrizione, nota. Because each column uses Fill mode, the visible width is recomputed
        ' from fill weights, so MinimumWidth is what keeps a column from shrinking below the value
        ' set here: 80 for the first five, 170 for the description and 250 for the note.
        For i = 1 To 7 Step 1
            Dim dtgc_tmp As DataGridViewTextBoxColumn
            dtgc_tmp = New DataGridViewTextBoxColumn
            dtgc_tmp.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dtgc_tmp.SortMode = DataGridViewColumnSortMode.NotSortable


            If i <= 3 Then
                dtgc_tmp.Width = 80
                dtgc_tmp.MinimumWidth = 80
            ElseIf i = 4 Or i = 5 Then
                dtgc_tmp.Width = 80
                dtgc_tmp.MinimumWidth = 80
            ElseIf i = 6 Then
                dtgc_tmp.Width = 170
                dtgc_tmp.MinimumWidth = 170
            ElseIf i = 7 Then
                dtgc_tmp.Width = 250
                dtgc_tmp.MinimumWidth = 250
            End If
            Me.m_DataGrid.Columns.Add(dtgc_tmp)
            dtgc_tmp = Nothing
        Next

        ' imposto il nome della testata della prima colonna
        l_testo = "TRIMESTRE "
        ' For l_quarto = 3 this yields "TRIMESTRE 3-" followed by the year.
        l_testo = l_testo & l_quarto.ToString & "-" & l_anno.ToString
        Me.Scrivi_cella(l_testo, calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

        Dim j As Integer
        ' Converto i dati in lire
        If Me.m_tipo_valuta = VALUTA_LIRE Then
            ' Conversion covers the intra and extra entries of all three categories and skips
            ' Nothing slots. It runs before any amount is written or summed, so both the rows and
            ' the totals below come out in the currency chosen by l_tipo_valuta.
            For j = 0 To 1 Step 1
                If IsNothing(righe_ins(j)) = False Then
                    Call riga_movimenti.Converti_Euro2Lira(righe_ins(j))
                End If
                If IsNothing(righe_CMS(j)) = False Then
                    Call riga_movimenti.Converti_Euro2Lira(righe_CMS(j))
                End If
                If IsNothing(righe_spese(j)) = False Then
                    Call riga_movimenti.Converti_Euro2Lira(righe_spese(j))
                End If
            Next j
        End If

        Me.Scrivi_intestazione_capitalizzazioni()

        ' Labels for the first column, indexed by the same j (0 intra, 1 extra) used to index the
        ' entry arrays.
        Dim tipo_gestione(1) As String
        tipo_gestione(0) = "Banca (intra fido)"
        tipo_gestione(1) = "Banca (extra fido)"

        ' Running balance of one section, computed as avere minus dare over its intra and extra
        ' rows. Int64 leaves room for the lire amounts. For example, intra dare 1500 and avere 0
        ' plus extra dare 200 and avere 50 give -1650.
        Dim parziale As Int64
        parziale = 0

        ' scrivo ANALISI PIWDR
        Me.Aggiungi_riga()
        Me.Scrivi_cella("ANALISI INTERESSI DEBITORI", calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

        ' The loop writes one row for the intra entry and one for the extra entry, then closes the
        ' section with a total row after the second.
        For j = 0 To 1 Step 1
            ' scrivo i singoli movimenti
            Me.Aggiungi_riga()
            Me.Scrivi_cella(tipo_gestione(j), calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

            ' For a missing entry, "Nessun dato" lands in the valuta column and zeros land in dare
            ' and avere, and parziale is left unchanged.
            If IsNothing(righe_ins(j)) = True Then
                Me.Scrivi_cella("", calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Me.Scrivi_cella("Nessun dato", calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Me.Scrivi_cella(0, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Me.Scrivi_cella(0, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Call Me.Scrivi_cella(righe_ins(j).data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(righe_ins(j).valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(righe_ins(j).dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(righe_ins(j).avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(riga_movimenti.descrizione2stringa(righe_ins(j).descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(righe_ins(j).nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ' Credits add to the balance and debits subtract from it, so the sign of parziale
                ' tells which column the total belongs in.
                parziale = parziale + righe_ins(j).avere - righe_ins(j).dare
            End If
            ' Clears only the local copy of the entry; the arrays on the instance keep their
            ' values.
            righe_ins(j) = Nothing

            ' The total row starts with two blank cells so that "Totale" falls under valuta and
            ' the amounts fall under dare and avere, aligned with the rows above.
            If j = 1 Then
                Me.Aggiungi_riga()
                Me.Scrivi_cella("", calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Me.Scrivi_cella("", calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                ' Set as the row's DefaultCellStyle so the whole total row is bold, not only the
                ' cells written after this line.
                Me.m_DataGrid.Rows.Item(Me.m_row_index).DefaultCellStyle = stile
                Me.Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ' A non-negative balance is shown as avere with dare 0; a negative one is shown by
                ' its magnitude as dare. For the -1650 example, the row reads dare 1650 and avere
                ' 0. A zero balance prints 0 in both columns.
                If parziale >= 0 Then
                    Me.Scrivi_cella(0, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Me.Scrivi_cella(parziale, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Me.Scrivi_cella(-parziale, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Me.Scrivi_cella(0, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If

                ' Reset so the next section's total does not carry over the figures of this one.
                parziale = 0
            End If
        Next j

        ' scrivo ANALISI CMS
        Me.Aggiungi_riga()
        ' The first row is an empty separator and the second receives the section title.
        Me.Aggiungi_riga()
        Me.Scrivi_cella("ANALISI CMS", calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

        ' Same layout and balance rule as the debit interest section, fed by the CMS entries
        ' (category index 1).
        For j = 0 To 1 Step 1
            ' scrivo i singoli movimenti
            Me.Aggiungi_riga()
            Call Me.Scrivi_cella(tipo_gestione(j), tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

            If IsNothing(righe_CMS(j)) = True Then
                Call Me.Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Call Me.Scrivi_cella("Nessun dato", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Call Me.Scrivi_cella(righe_CMS(j).data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(righe_CMS(j).valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(righe_CMS(j).dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(righe_CMS(j).avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(riga_movimenti.descrizione2stringa(righe_CMS(j).descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(righe_CMS(j).nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                parziale = parziale + righe_CMS(j).avere - righe_CMS(j).dare
            End If
            righe_CMS(j) = Nothing

            ' After the extra row, the CMS total row is written with the same column alignment and
            ' sign rule as the debit interest total.
            If j = 1 Then
                Me.Aggiungi_riga()
                Call Me.Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Call Me.Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Me.m_DataGrid.Rows.Item(Me.m_row_index).DefaultCellStyle = stile
                Me.Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                If parziale >= 0 Then
                    Me.Scrivi_cella(0, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Me.Scrivi_cella(parziale, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Me.Scrivi_cella(-parziale, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Me.Scrivi_cella(0, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If

                parziale = 0
            End If
        Next j

        ' scrivo ANALISI SPESE/STORNI
        Me.Aggiungi_riga()
        ' The first row is an empty separator and the second receives the section title.
        Me.Aggiungi_riga()
        Me.Scrivi_cella("ANALISI SPESE/STORNI", calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

        ' Same layout and balance rule again, fed by the fees/reversals entries (category index
        ' 2).
        For j = 0 To 1 Step 1
            ' scrivo i singoli movimenti
            Me.Aggiungi_riga()
            Me.Scrivi_cella(tipo_gestione(j), calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

            If IsNothing(righe_spese(j)) = True Then
                Me.Scrivi_cella("", calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Me.Scrivi_cella("Nessun dato", calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Me.Scrivi_cella(0, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Me.Scrivi_cella(0, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Call Me.Scrivi_cella(righe_spese(j).data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(righe_spese(j).valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(righe_spese(j).dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(righe_spese(j).avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(riga_movimenti.descrizione2stringa(righe_spese(j).descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Call Me.Scrivi_cella(righe_spese(j).nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                parziale = parziale + righe_spese(j).avere - righe_spese(j).dare
            End If
            righe_spese(j) = Nothing

            If j = 1 Then
                Me.Aggiungi_riga()
                Me.Scrivi_cella("", calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Me.Scrivi_cella("", calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Me.m_DataGrid.Rows.Item(Me.m_row_index).DefaultCellStyle = stile
                Me.Scrivi_cella("Totale", calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                If parziale >= 0 Then
                    Me.Scrivi_cella(0, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Me.Scrivi_cella(parziale, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Me.Scrivi_cella(-parziale, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Me.Scrivi_cella(0, calcolatore_banca.tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If

                ' Resetting here keeps parziale at zero when the method returns.
                parziale = 0
            End If
        Next j

    End Sub
#End Region

#Region "Congelamento nuove competenze"
    ''' <summary>
    ''' l_tipo selects the report. The default -1 prints the overall summary of the quarter.
    ''' tasso_debito, tasso_credito or CMS prints that one competence type, with a row for each
    ''' period when more than one entry has it.
    ''' </summary>
    Public Sub Aggiorna_Griglia_Competenze(ByVal l_DataGrid As DataGridView, ByVal l_trimestre As dati_trimestre, Optional ByVal l_tipo As tipo_competenza = -1)

        ' Exits without touching the grid when no grid is given, when the quarter's competences
        ' are flagged invalid, or when it has no competence list.
        If IsNothing(l_DataGrid) Or l_trimestre.competenze_calcolo_banca_valide = False Then
            Exit Sub
        End If
        If IsNothing(l_trimestre.lista_competenze_calcolo_banca) = True Then
            Exit Sub
        End If
        ' Any l_tipo other than the three handled types or -1 also exits early. Because this check
        ' precedes Pulisci_Griglia, the grid keeps whatever it showed before.
        If l_tipo <> tipo_competenza.tasso_debito And l_tipo <> tipo_competenza.tasso_credito And _
           l_tipo <> tipo_competenza.CMS And l_tipo <> -1 Then
            Exit Sub
        End If
        Me.m_DataGrid = l_DataGrid

        ' Unlike the residual report, the currency comes from the quarter's own data rather than
        ' from a parameter.
        Me.m_tipo_valuta = l_trimestre.tipo_valuta

        Me.Pulisci_Griglia(l_DataGrid)

        ' svuoto la griglia e disattivo tutte le impostazioni utente
        With l_DataGrid
            .ReadOnly = True
            .AllowDrop = True
            .AllowUserToAddRows = False ' impongo che l'utente non possa aggiungere righe o colonne direttamente
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowHeadersVisible = False ' oscuro le intestazioni delle righe
            .EditMode = DataGridViewEditMode.EditProgrammatically  ' permetto la modifica solo al programma, non all'utente
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            .AutoGenerateColumns = False
            .ShowCellErrors = True
            .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO  ' faccio si che le tooltip della cella mi visualizzino l'errore
            ' faccio si che i testi vengano visualizzati in maniera ottimale sulla griglia
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        End With


        ' ora aggiungo le colonne
        Dim i As Integer
        Dim num_colonne As Integer
        ' The summary uses eight columns and a single type uses five. Only in the summary are the
        ' first and fourth columns given a 180 minimum width; the others follow the grid's Fill
        ' mode.
        If l_tipo = -1 Then
            num_colonne = 8 ' (totale 8 colonne)
        Else
            num_colonne = 5 ' (totale 5 colonne)
        End If
        For i = 1 To num_colonne Step 1
            Dim dtgc_tmp As DataGridViewTextBoxColumn
            dtgc_tmp = New DataGridViewTextBoxColumn
            dtgc_tmp.SortMode = DataGridViewColumnSortMode.NotSortable
            If l_tipo = -1 And (i = 1 Or i = 4) Then
                dtgc_tmp.Width = 180
                dtgc_tmp.MinimumWidth = 180
            End If
            Me.m_DataGrid.Columns.Add(dtgc_tmp)
            dtgc_tmp = Nothing
        Next

        ' ora aggiungo le righe: inizio intestazione
        Dim l_testo As String
        Dim conta_competenze_int As Integer
        Dim riga, contatore_pos As Integer
        conta_competenze_int = 0
        contatore_pos = 0
        ' The first pass counts the entries that carry the requested type and keeps in
        ' contatore_pos the index of the last one found. When the count is 1, that index is the
        ' only matching entry.
        If l_tipo <> -1 Then
            ' verifico quali sono quelle valide per semplicità
            For riga = 0 To l_trimestre.lista_competenze_calcolo_banca.Count - 1 Step 1
                ' carico la riga
                Dim competenza As dati_competenze = l_trimestre.lista_competenze_calcolo_banca.Item(riga)
                ' An entry matches when the field for the requested type (interessi_debitori,
                ' interessi_creditori or CMS) is not Nothing.
                If (l_tipo = tipo_competenza.tasso_debito AndAlso _
                    IsNothing(competenza.interessi_debitori) = False) Or _
                    (l_tipo = tipo_competenza.tasso_credito AndAlso _
                    IsNothing(competenza.interessi_creditori) = False) Or _
                    (l_tipo = tipo_competenza.CMS AndAlso _
                    IsNothing(competenza.CMS) = False) Then
                    conta_competenze_int = conta_competenze_int + 1
                    contatore_pos = riga
                End If
            Next riga
            ' A single row is added up front. Every later branch writes its heading into this row,
            ' and the multi-period loop adds a new row after each entry.
            Me.Aggiungi_riga()
            ' With several matching entries, each gets a heading cell followed by its own
            ' competence cells. The row added after the last one receives the "RIEPILOGO" label,
            ' and the global figure is written after it.
            If conta_competenze_int > 1 Then
                For Each competenza As dati_competenze In l_trimestre.lista_competenze_calcolo_banca
                    ' carico la riga
                    If (l_tipo = tipo_competenza.tasso_debito AndAlso _
                        IsNothing(competenza.interessi_debitori) = False) Or _
                        (l_tipo = tipo_competenza.tasso_credito AndAlso _
                        IsNothing(competenza.interessi_creditori) = False) Or _
                        (l_tipo = tipo_competenza.CMS AndAlso _
                        IsNothing(competenza.CMS) = False) Then
                        ' scrivo il periodo, se supero il valore trimestrale dell'anno corrente ci aggiungo 
                        ' la scrtta antergato
                        If competenza.anno_finale <> competenza.anno_iniziale Or _
                        competenza.quarto_finale <> competenza.quarto_iniziale Then
                            ' A span longer than one quarter is headed "PERIODO da q-a a q-a", and
                            ' a single quarter is headed "TRIMESTRE q-a".
                            l_testo = "PERIODO "
                            ' And binds tighter than Or, so this reads: ends in an earlier year,
                            ' or ends in an earlier quarter of the same year. For a quarter 3
                            ' report, an entry ending in quarter 2 of the same year gets
                            ' "(antergato)", while one ending in quarter 3 does not.
                            If competenza.anno_finale < l_trimestre.anno Or _
                            competenza.quarto_finale < l_trimestre.quarto And competenza.anno_finale = l_trimestre.anno Then
                                l_testo = l_testo & "(antergato) "
                            End If
                            l_testo = l_testo & "da " & competenza.quarto_iniziale.ToString & "-" & _
                                competenza.anno_iniziale.ToString & " a " & _
                                competenza.quarto_finale.ToString & "-" & competenza.anno_finale.ToString
                        Else
                            l_testo = "TRIMESTRE "
                            If competenza.anno_finale < l_trimestre.anno Or _
                            competenza.quarto_finale < l_trimestre.quarto And competenza.anno_finale = l_trimestre.anno Then
                                l_testo = l_testo & "(antergato) "
                            End If
                            l_testo = l_testo & competenza.quarto_finale.ToString & "-" & competenza.anno_finale.ToString
                        End If
                        Me.Scrivi_cella(l_testo, calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                        ' Per-entry rows pass False and no creditor details, unlike the closing
                        ' global row below.
                        Me.scrivi_competenza(competenza, l_tipo, l_trimestre, False, Nothing)
                        Me.Aggiungi_riga()
                    End If
                Next
                ' inserisco il riepilogo
                Call Me.Scrivi_cella("RIEPILOGO", calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            ElseIf conta_competenze_int = 1 Then
                ' inserisco il periodo
                If l_trimestre.lista_competenze_calcolo_banca.Item(contatore_pos).anno_finale <> l_trimestre.lista_competenze_calcolo_banca.Item(contatore_pos).anno_iniziale Or _
                 l_trimestre.lista_competenze_calcolo_banca.Item(contatore_pos).quarto_finale <> l_trimestre.lista_competenze_calcolo_banca.Item(contatore_pos).quarto_iniziale Then
                    ' With exactly one matching entry, only the heading is written, without the
                    ' "(antergato)" marker, and the quarter's global figure follows directly on
                    ' the same row.
                    l_testo = "PERIODO da "
                    l_testo = l_testo & _
                        l_trimestre.lista_competenze_calcolo_banca.Item(contatore_pos).quarto_iniziale.ToString & "-" & _
                        l_trimestre.lista_competenze_calcolo_banca.Item(contatore_pos).anno_iniziale.ToString & " a " & _
                        l_trimestre.lista_competenze_calcolo_banca.Item(contatore_pos).quarto_finale.ToString & "-" & _
                        l_trimestre.lista_competenze_calcolo_banca.Item(contatore_pos).anno_finale.ToString
                Else
                    l_testo = "TRIMESTRE "
                    l_testo = l_testo & _
                        l_trimestre.lista_competenze_calcolo_banca.Item(contatore_pos).quarto_finale.ToString & "-" & _
                        l_trimestre.lista_competenze_calcolo_banca.Item(contatore_pos).anno_finale.ToString
                End If
                Me.Scrivi_cella(l_testo, calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Else
                ' inserisco il periodo
                ' In questo caso scrivo il trimestre attuale
                l_testo = "TRIMESTRE "
                ' With no matching entry, the heading falls back to the quarter being shown.
                l_testo = l_testo & l_trimestre.quarto.ToString & "-" & l_trimestre.anno.ToString
                Me.Scrivi_cella(l_testo, calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            End If

            ' ora aggiungo le righe: inizio competenze
            If l_tipo = tipo_competenza.tasso_debito Or l_tipo = tipo_competenza.CMS Then
                ' Debit interest and CMS share the same global competence record, while credit
                ' interest uses its own record plus the creditor details stored for this quarter.
                ' Those details are indexed by year offset and quarter - 1, like the residual
                ' arrays.
                Call Me.scrivi_competenza(l_trimestre.competenza_globale_DebCMS_calcolo_banca, l_tipo, l_trimestre, True, Nothing)
            Else
                Call Me.scrivi_competenza(l_trimestre.competenza_globale_Cred_calcolo_banca, l_tipo, l_trimestre, _
                    True, Me.m_dettagli_creditori(l_trimestre.anno - ANNO_OFFSET, l_trimestre.quarto - 1))
            End If
        Else
            ' The summary path writes only the quarter heading and hands the rest of the layout to
            ' scrivi_riassunto_competenza.
            l_testo = "TRIMESTRE "
            l_testo = l_testo & l_trimestre.quarto.ToString & "-" & l_trimestre.anno.ToString
            Call Me.Scrivi_cella(l_testo, calcolatore_banca.tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

            ' inserisco il riassunto
            Call Me.scrivi_riassunto_competenza(l_trimestre)
        End If

    End Sub
#End Region


End Class
