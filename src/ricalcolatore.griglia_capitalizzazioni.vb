' Fills a DataGridView with one quarter's capitalization entries (creditor interest, debtor
' interest, CMS, and fees/reversals) and also holds a helper that pays part of a movement's
' residual credit out of a payable ceiling. Aggiorna_Griglia_Capitalizzazioni picks the four lists
' for a year and quarter from the class arrays and converts them between lire and euro when their
' stored currency differs from the requested one. It then writes them through a cursor kept in the
' shared fields m_DataGrid, m_row_index and m_col_index. Pulisci_Griglia resets that cursor,
' Scrivi_cella writes one cell and advances it, and Aggiungi_riga opens the next row, so
' m_DataGrid must be set and its columns created before the first write. Riserva_legittimo works
' on a single movement and reduces the caller's ceiling through a ByRef argument.
Imports CGSLib

Partial Public Class ricalcolatore : Implements IDisposable

    '*********************************************
    '*** SEZIONE INIZIALIZZAZIONE ERRORI 1300-1399
    '*********************************************

#Region "Dichiarazioni"

#Region "Dichiarazione array appoggio"
    '******************************************
    '*** ARRAY DI APPOGGIO
    '******************************************
    '*********************************************
    '*** AZZERAMENTO DELLE LISTE DI CAPITALIZZAZIONE
    '*********************************************

    'la seconda dimensione è il trimestre del semestre
#End Region

#End Region
#Region "Codice per riserva (in rosso) dell'extrafido"
    'Riserva la restituzione dell'extrafido, rimettendolo legittimamente a disposizione della banca
    '(in pratica ripaga la banca);
    'dall'avere e dalla rettifica del ricalcolo toglierà gradatamente l'importo versato e l'importo residuo, viene restituito
    '(ATTENZIONE duplicato della riposta in m_ext_attivo ma imputata al singolo movimento)
    '
    Private Function Riserva_legittimo(ByRef movimento As riga_movimenti, ByVal extrafido_rettif As Long, ByRef legittimo_pagato As Long, ByRef pagabile As Long) As Long

        ' Net residual credit of the movement: avere minus dare plus the recalculation adjustment,
        ' e.g. avere 1000, dare 200, rettifica 0 gives 800.
        Riserva_legittimo = movimento.avere - movimento.dare + movimento.rettifica_ricalcolo 'Avere residuo
        ' Reset first so that every early exit below reports nothing paid.
        legittimo_pagato = 0

        ' On any of these three exits the movement and pagabile are left untouched and the
        ' unchanged residual is returned, so the caller cannot tell which condition stopped the
        ' payment.
        If Riserva_legittimo <= 0 Then Return Riserva_legittimo 'Se non vi è avere disponibile esce
        If pagabile <= 0 Then Return Riserva_legittimo 'Se il plafond interesse legittimo è nullo esce
        If extrafido_rettif <= 0 Then Return Riserva_legittimo 'Se non vi è saldo in extrafido da riportare indietro esce

        ' In both branches the amount paid works out to the smallest of the residual,
        ' extrafido_rettif and pagabile: here extrafido covers the whole residual, so only the
        ' residual and the ceiling limit it.
        If extrafido_rettif >= Riserva_legittimo Then '24/526 LIRE la copertura del movimento  l'extra disponibile e il legittimo disponibile

            ' Example: residual 800, extrafido 1000, pagabile 300 gives 300 paid, avere 500,
            ' pagabile 0, and 500 returned.
            legittimo_pagato = Math.Min(Riserva_legittimo, pagabile)
            ' Zeroing dare and rettifica_ricalcolo alongside keeps avere - dare +
            ' rettifica_ricalcolo on the movement equal to the returned value, so a second call on
            ' the same movement starts from the reduced residual.
            movimento.avere = Riserva_legittimo - legittimo_pagato
            movimento.dare = 0
            movimento.rettifica_ricalcolo = 0

            ' pagabile is ByRef, so the caller's ceiling shrinks with each movement processed and
            ' reaches zero once exhausted, after which the exit above returns early.
            pagabile = pagabile - legittimo_pagato
            Return movimento.avere 'DEfinisco il nuovo extrafido disponibile 

        Else '24/524 ATTIVO la copertura del movimento supera l'extra disponibile

            ' Here extrafido is smaller than the residual and caps the payment. Example: residual
            ' 800, extrafido 500, pagabile 1000 gives 500 paid, avere 300, pagabile 500.
            legittimo_pagato = Math.Min(extrafido_rettif, pagabile)
            movimento.avere = Riserva_legittimo - legittimo_pagato
            movimento.dare = 0
            movimento.rettifica_ricalcolo = 0

            pagabile = pagabile - legittimo_pagato
            Return movimento.avere

        End If


    End Function

#End Region
#Region "Routine di popolamento di un datagrid"
    ' Variabili globali per le routine comuni di popolamento
    ' Font grassetto riutilizzato tra gli aggiornamenti e font della griglia da cui deriva
    Private m_boldFont As Font
    ''' <summary>
    ''' Compared by reference with the grid's Font, so assigning any new Font object to the grid,
    ''' even an identical one, makes the bold font be rebuilt on the next refresh.
    ''' </summary>
    Private m_boldFont_base As Font


#Region "Pulisci_Griglia"
    ''' <summary>
    ''' Public entry also used before every refresh; it resets the shared write cursor even when the
    ''' grid passed is not m_DataGrid.
    ''' </summary>
    Public Sub Pulisci_Griglia(ByVal l_DataGrid As DataGridView)
        'Pulisce il datagrid passato e azzera le variabili locali
        Dim l_r As DataGridViewRow
        Dim l_col As DataGridViewColumn

        ' A missing grid leaves the cursor fields as they were.
        If IsNothing(l_DataGrid) Then Exit Sub

        ' Each row and column is disposed before the collection is cleared, and columns go only
        ' after rows so no row is left without cells.
        If l_DataGrid.Rows.Count > 0 Then
            ' Remove all rows and columns
            For Each l_r In l_DataGrid.Rows
                l_r.Dispose()
            Next
            l_DataGrid.Rows.Clear()
        End If
        If l_DataGrid.Columns.Count > 0 Then
            For Each l_col In l_DataGrid.Columns
                l_col.Dispose()
            Next
            l_DataGrid.Columns.Clear()
        End If

        ' Row index -1 means no row is open yet, so the first Scrivi_cella call adds a row before
        ' writing.
        m_row_index = -1
        m_col_index = 0


    End Sub
#End Region
#Region "Aggiungi_riga"
    ''' <summary>
    ''' Always appends at the end of m_DataGrid and moves the cursor to column 0 of the new row; any
    ''' cells not written in the previous row stay empty.
    ''' </summary>
    Private Sub Aggiungi_riga()

        m_DataGrid.Rows.Add()
        m_row_index += 1
        m_col_index = 0

    End Sub
#End Region
#Region "Scrivi_cella"
    ''' <summary>
    ''' Writes value, format tag and alignment into the cell under the cursor and then moves one
    ''' column right, so consecutive calls fill a row from left to right.
    ''' </summary>
    Private Sub Scrivi_cella(ByVal value As Object, Optional ByVal tag As tipo_formato = tipo_formato.testo, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.NotSet)
        ''Funzione locale di scrittura dati all'interno dell'area dati del datagrid
        While (m_col_index >= m_DataGrid.ColumnCount) Or (m_row_index < 0)
            ' Opens a new row when the cursor has passed the last column or no row exists yet;
            ' columns must already exist, because the loop only ends once m_col_index is below
            ' ColumnCount.
            Aggiungi_riga()
        End While
        m_DataGrid.Rows(m_row_index).Cells(m_col_index).Value = value
        m_DataGrid.Rows(m_row_index).Cells(m_col_index).Tag = tag
        m_DataGrid.Rows(m_row_index).Cells(m_col_index).Style.Alignment = alignment
        ' The cursor may now equal ColumnCount; the wrap to a new row happens lazily on the next
        ' write.
        m_col_index += 1

    End Sub
#End Region

    ' Stato capitalizzazioni
    ' Colonna e riga del datagrid
#End Region

    '*********************************************
    '*** SEZIONE ESTRAZIONE DATI 900-999
    '*********************************************

#Region "Aggiornamento griglia capitalizzazioni"
#Region "La routine pubblica"
    ''' <summary>
    ''' l_anno is reduced by ANNO_OFFSET and l_quarto counts from 1, so quarter 1 reads index 0 of
    ''' the second dimension; l_tipo_valuta selects lire or euro for display and may convert the
    ''' stored lists.
    ''' </summary>
    Public Sub Aggiorna_Griglia_Capitalizzazioni(ByVal l_DataGrid As DataGridView, ByVal l_anno As Integer, ByVal l_quarto As Byte, ByVal l_tipo_valuta As Byte)


        Dim l_str_temp As String
        Dim l_d As Double
        Dim deb_trimestre As List(Of riga_movimenti) 'era una copia della lista esistente
        Dim cr_trimestre As List(Of riga_movimenti) 'era una copia della lista esistente
        Dim CMS_trimestre As List(Of riga_movimenti) 'era una copia della lista esistente
        Dim spese_trimestre As List(Of riga_movimenti) 'era una copia della lista esistente

        ' No grid means nothing is read, converted or written.
        If IsNothing(l_DataGrid) Then Exit Sub

        ' The four locals refer to the lists held in the class arrays; any of them may be Nothing
        ' when that category has no data for the quarter.
        deb_trimestre = m_capitalizzazioni_debitori(l_anno - ANNO_OFFSET, l_quarto - 1)
        cr_trimestre = m_capitalizzazioni_creditori(l_anno - ANNO_OFFSET, l_quarto - 1)
        CMS_trimestre = m_capitalizzazioni_CMS(l_anno - ANNO_OFFSET, l_quarto - 1)
        spese_trimestre = m_capitalizzazioni_spese(l_anno - ANNO_OFFSET, l_quarto - 1)


        ' From here on every helper writes into this grid through m_DataGrid.
        m_DataGrid = l_DataGrid

        m_tipo_valuta = l_tipo_valuta

        ' Create a new cell style.
        Dim boldStyle As New DataGridViewCellStyle

        ' Set details of style.
        If m_boldFont Is Nothing OrElse Not m_boldFont_base Is m_DataGrid.Font Then
            ' Bold font is cached and rebuilt only when it does not exist yet or the grid's font
            ' object has changed.
            m_boldFont_base = m_DataGrid.Font
            m_boldFont = New Font(m_DataGrid.Font, FontStyle.Bold)
        End If
        boldStyle.Font = m_boldFont

        ' Clear the DataGrid.
        Pulisci_Griglia(l_DataGrid)

        With l_DataGrid
            .ReadOnly = True
            .AllowDrop = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            ' With Fill the widths set below act as starting fill weights, while MinimumWidth
            ' stops dates, amounts, description and note from being squeezed.
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill ' colonne autosize dentro il datagrid
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText ' abilita copia intestazioni con Select All
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize ' la dimensione dela riga di testi può essere variabile
            .RowHeadersVisible = False ' nasconde la barra piccola all'inizio della riga per far stare più colonne nel data grid. Da vedere
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            ' consente la selezione di righe
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            ' Non colonne pre-impostate, ma solo quelle che io indico
            .AutoGenerateColumns = False
            ' Attiva la lista con gli errori inaspettati
            .ShowCellErrors = True
            'Disattivazione dei tooltip degli errori (dipende non della grid ma direttamente del form)
            .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True


        End With

        ' Seven columns: column 0 carries the title and section labels, then date, value date,
        ' dare, avere, description (170) and note (250); column 0 keeps the default width.
        For j As Integer = 1 To 7
            Dim col = New DataGridViewTextBoxColumn
            With col
                .SortMode = DataGridViewColumnSortMode.NotSortable
                ' Set column width
                'notare che i campi sono numerati partendo da uno, poiché il campo uno è riservato alle euro
                If j = 2 Or j = 3 Then
                    .Width = 80
                    .MinimumWidth = 80
                ElseIf j = 4 Or j = 5 Then
                    .Width = 80
                    .MinimumWidth = 80
                ElseIf j = 6 Then
                    .Width = 170
                    .MinimumWidth = 170
                ElseIf j = 7 Then
                    .Width = 250
                    .MinimumWidth = 250
                End If
            End With

            ' Columns must be added before the first Scrivi_cella, which otherwise would keep
            ' adding rows.
            m_DataGrid.Columns.Add(col)
        Next

        ' Only when all four categories are Nothing is the grid rebuilt with five plain fill
        ' columns showing the message; if at least one exists, the full layout is used and missing
        ' categories get their own message.
        If IsNothing(deb_trimestre) And IsNothing(cr_trimestre) And IsNothing(CMS_trimestre) And IsNothing(spese_trimestre) Then
            ' Walks backwards so RemoveAt does not shift the indices still to be visited.
            For j = m_DataGrid.Columns.Count - 1 To 0 Step -1
                m_DataGrid.Columns(j).Dispose()
                m_DataGrid.Columns.RemoveAt(j)

            Next

            For j As Integer = 1 To 5
                Dim col = New DataGridViewTextBoxColumn
                With col
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    'notare che i campi sono numerati partendo da uno, poiché il campo uno è riservato alle euro

                End With

                m_DataGrid.Columns.Add(col)
            Next
            ' Reset by hand because Pulisci_Griglia ran before these columns were replaced.
            m_row_index = -1
            m_col_index = 0

            ' Add title
            l_str_temp = "TRIMESTRE "
            ' Example: quarter 2 of year 2001 gives "TRIMESTRE 2-2001".
            l_str_temp += l_quarto.ToString & "-" & l_anno.ToString
            Scrivi_cella(l_str_temp, tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Aggiungi_riga()
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("", tipo_formato.testo)
            ' The two empty writes skip columns 0 and 1 of the second row, so the message lands in
            ' the middle one of the five columns.
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Exit Sub
        End If

        ' Add title
        l_str_temp = "TRIMESTRE "
        l_str_temp += l_quarto.ToString & "-" & l_anno.ToString
        ' Written at row 0, column 0; the cursor stays on this row at column 1.
        Scrivi_cella(l_str_temp, tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)


        ' Convert to displayed currency (m_capitalizzazioni_valuta altrimenti viene convertita d'ufficio)
        If m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = VALUTA_EURO And m_tipo_valuta = VALUTA_LIRE Then
            ' Runs when the quarter is stored in euro but lire are requested; if the stored and
            ' requested currencies already match, neither branch runs and the lists are shown as
            ' they are.
            If Not IsNothing(cr_trimestre) Then
                riga_movimenti.Converti_Euro2Lira(cr_trimestre)
            End If

            If Not IsNothing(deb_trimestre) Then
                riga_movimenti.Converti_Euro2Lira(deb_trimestre)
            End If

            If Not IsNothing(CMS_trimestre) Then
                riga_movimenti.Converti_Euro2Lira(CMS_trimestre)
            End If

            If Not IsNothing(spese_trimestre) Then
                riga_movimenti.Converti_Euro2Lira(spese_trimestre)
            End If

            ' Flag updated together with the conversion so a later refresh of the same quarter in
            ' the same currency does not convert again.
            m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = VALUTA_LIRE

        ElseIf m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = VALUTA_LIRE And m_tipo_valuta = VALUTA_EURO Then
            If Not IsNothing(cr_trimestre) Then
                riga_movimenti.Converti_Lira2Euro(cr_trimestre)
            End If

            If Not IsNothing(deb_trimestre) Then
                riga_movimenti.Converti_Lira2Euro(deb_trimestre)
            End If

            If Not IsNothing(CMS_trimestre) Then
                riga_movimenti.Converti_Lira2Euro(CMS_trimestre)
            End If

            If Not IsNothing(spese_trimestre) Then
                riga_movimenti.Converti_Lira2Euro(spese_trimestre)
            End If

            ' Same bookkeeping as the lire branch, in the opposite direction.
            m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = VALUTA_EURO

        End If

        ' Add header
        Scrivi_intestazione_capitalizzazioni()
        ' Add creditori data
        Scrivi_cella("Interessi creditori (netti)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        ' Without data the label row gets the message in column 3, then a row is opened; the next
        ' section opens another, leaving one blank row between sections.
        If IsNothing(cr_trimestre) Then
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Aggiungi_riga()
        Else
            ' l_d is the running net avere - dare for this section, reset for each category, and
            ' feeds the total row only.
            l_d = 0
            For Each l_rm As riga_movimenti In cr_trimestre
                ' Example: avere 100 and dare 250 across the quarter give l_d = -150.
                l_d = l_d + l_rm.avere - l_rm.dare ' inverto il segno dare o avere
                Scrivi_cella(l_rm.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                Scrivi_cella(riga_movimenti.descrizione2stringa(l_rm.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ' After the six movement cells the cursor is at column 7; the next row is opened
                ' and column 0 is left blank so every movement lines up under column 1, beside the
                ' label.
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo)
            Next


            ' A total is only shown for two or more movements, since a single movement already
            ' shows its own amounts.
            If cr_trimestre.Count > 1 Then
                Scrivi_cella("", tipo_formato.testo)

                ' Bold applies to the row under the cursor, which is the row that receives
                ' "Totale" in column 2 and the amounts in columns 3 and 4.
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = boldStyle
                Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                ' Net debit goes, as a positive figure, into the dare column; l_d = -150 shows 150
                ' dare and 0 avere. A zero net goes to avere here but to dare in the other three
                ' sections.
                If l_d < 0 Then
                    Scrivi_cella(-l_d, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(l_d, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If

                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo)
            End If
            m_col_index -= 1
        End If

        ' Add debitori data
        Aggiungi_riga()
        Scrivi_cella("Interessi debitori", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        ' Same layout as the creditor section: label in column 0, then either the message or one
        ' row per movement.
        If IsNothing(deb_trimestre) Then
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Aggiungi_riga()
        Else
            l_d = 0
            For Each l_rm As riga_movimenti In deb_trimestre
                ' Same sum as for creditors, with no sign change: a net debit yields a negative
                ' l_d and is shown in the dare column.
                l_d = l_d + l_rm.avere - l_rm.dare
                Scrivi_cella(l_rm.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                Scrivi_cella(riga_movimenti.descrizione2stringa(l_rm.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo)
            Next

            If deb_trimestre.Count > 1 Then
                Scrivi_cella("", tipo_formato.testo)
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = boldStyle
                Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                ' Uses <= so a net of zero is written in the dare column.
                If l_d <= 0 Then
                    Scrivi_cella(-l_d, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(l_d, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If


                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo)
            End If
            m_col_index -= 1
        End If

        ' Add CMS data
        Aggiungi_riga()
        Scrivi_cella("Commissione massimo scoperto", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        ' Same structure for the CMS entries.
        If IsNothing(CMS_trimestre) Then
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Aggiungi_riga()
        Else
            l_d = 0
            For Each l_rm As riga_movimenti In CMS_trimestre
                l_d = l_d + l_rm.avere - l_rm.dare
                Scrivi_cella(l_rm.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                Scrivi_cella(riga_movimenti.descrizione2stringa(l_rm.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo)
            Next

            If CMS_trimestre.Count > 1 Then
                Scrivi_cella("", tipo_formato.testo)
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = boldStyle
                Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                ' Same rule as for the debtor total, zero included.
                If l_d <= 0 Then
                    Scrivi_cella(-l_d, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(l_d, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If


                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo)
            End If
            m_col_index -= 1
        End If

        ' Add Spese data
        Aggiungi_riga()
        Scrivi_cella("Spese/storni/rettif. banca", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        ' The last section is handled like the others except for how its trailing row is closed.
        If IsNothing(spese_trimestre) Then
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Aggiungi_riga()
        Else
            l_d = 0
            For Each l_rm As riga_movimenti In spese_trimestre
                l_d = l_d + l_rm.avere - l_rm.dare
                Scrivi_cella(l_rm.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                Scrivi_cella(riga_movimenti.descrizione2stringa(l_rm.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_rm.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo)
            Next

            ' With more than one movement the total row is the last row and no new row is opened
            ' after it.
            If spese_trimestre.Count > 1 Then
                Scrivi_cella("", tipo_formato.testo)
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = boldStyle
                Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                If l_d <= 0 Then
                    Scrivi_cella(-l_d, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(l_d, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If

            Else
                ' Otherwise the trailing row opened after the last movement, holding only an empty
                ' column 0, is dropped so the grid does not end in a blank line.
                m_DataGrid.Rows.RemoveAt(m_DataGrid.Rows.Count - 1)
            End If


        End If

        ' Only the local references are cleared; the lists remain stored in the class arrays.
        deb_trimestre = Nothing
        cr_trimestre = Nothing
        CMS_trimestre = Nothing
        spese_trimestre = Nothing

    End Sub
#End Region

#End Region
End Class
