Option Explicit On
Option Strict On

Imports System.Windows.Forms

Partial Public Class calcolatore_banca : Implements IDisposable

    ' da Conto obbiettivo

    ' da calcolatore

    ''' <summary>
    ''' Grid of the last call; the row and column cursors below refer to it.
    ''' </summary>

#Region "INTERFACCIA PUBBLICA"
    ''' <summary>
    ''' Rebuilds l_DataGrid with bank movements beside calculated ones for quarters ANNO/QUARTO
    ''' through ANNO_END/QUARTO_END; the defaults run from 1900 Q1 to 2100 Q4. It exits without
    ''' touching the grid if the grid is Nothing, the account is not calculated, or either list is
    ''' Nothing.
    ''' </summary>
    Public Sub Aggiorna_Griglia_Movimenti_Complessivi(ByVal l_DataGrid As DataGridView, l_tipo_valuta As Byte, Optional ByVal ANNO As Integer = 1900, Optional ByVal QUARTO As Byte = 1, Optional ByVal ANNO_END As Integer = 2100, Optional ByVal QUARTO_END As Byte = 4)
        ' se l'oggetto è nullo esce
        If IsNothing(l_DataGrid) Then Exit Sub
        ' se il conto non è stato calcolato esce
        If Not m_calcolato Then Exit Sub
        ' verifica della presenza dei dati necessari alla scrittura
        ' movimenti complessivi
        If IsNothing(m_movimenti_complessivi) Then Exit Sub
        ' conto
        If IsNothing(m_conto) Then Exit Sub
        If IsNothing(m_conto.lista_movimenti) Then Exit Sub

        ' imposta l'oggetto a livello di classe
        m_DataGrid = l_DataGrid
        m_tipo_valuta = l_tipo_valuta
        ' pulisce la griglia di rimborsi e imposta le colonne
        Pulisci_Griglia(l_DataGrid)

        ' Modifica stato della griglia
        With l_DataGrid
            ' ReadOnly with EditProgrammatically lets the user select and copy but never edit
            ' cells.
            .ReadOnly = True
            .AllowDrop = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            ' non regola l'altezza delle righe automaticamente
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            ' non visualizza nessuna icona sulla sinistra
            .RowHeadersVisible = False
            ' permette di modificare il contenuto della cella solo se
            ' viene visualizzata una casella di testo
            .EditMode = DataGridViewEditMode.EditProgrammatically
            ' guadagna 1 pixel
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            .AutoGenerateColumns = False
            ' abilita il controllo dei dati
            .ShowCellErrors = True
            ' abilita i messaggi in fase di editing
            .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO

            ' consente il wrap delle stringhe
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        End With

        ' creazione delle colonne
        Dim lunghezza As Integer = 14
        ' Layout of 14 columns: 0-6 bank movement with rettifica, 7 narrow spacer, 8-13 calculated
        ' movement, which has no rettifica column.
        For i As Integer = 0 To lunghezza - 1
            ' aggiunge una colonna
            Dim c_new_Column As New DataGridViewTextBoxColumn()
            ' proprietà delle colonne
            c_new_Column.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            c_new_Column.SortMode = DataGridViewColumnSortMode.NotSortable

            If i = 0 Or i = 1 Or i = 8 Or i = 9 Then
                ' colonne delle date della banca
                c_new_Column.Width = 80
                c_new_Column.MinimumWidth = 80
            ElseIf i = 2 Or i = 3 Or i = 4 Or i = 10 Or i = 11 Then
                ' colonne in cui inserire valuta
                c_new_Column.Width = 80
                c_new_Column.MinimumWidth = 80
            ElseIf i = 5 Or i = 12 Then
                ' colonne descrizione
                c_new_Column.Width = 150
                c_new_Column.MinimumWidth = 150
            ElseIf i = 6 Then
                ' colonna nota
                c_new_Column.Width = 160
                c_new_Column.MinimumWidth = 160
            ElseIf i = 13 Then
                ' nota
                c_new_Column.Width = 240
                c_new_Column.MinimumWidth = 240
            Else
                ' colonne vuote
                c_new_Column.Width = 20
                c_new_Column.MinimumWidth = 20
                ' The spacer keeps a fixed 20 px instead of sharing the Fill space.
                c_new_Column.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            End If

            m_DataGrid.Columns.Add(CType(c_new_Column, DataGridViewColumn))
        Next i

        ' stampa la prima riga di intestazione
        Aggiungi_riga()
        ' Double height leaves room for the two-line titles.
        With m_DataGrid.Rows(m_row_index)
            ' riga doppia udzioni
            .Height = CInt(.Height * 2)
        End With
        ' Cells are filled in call order, so the blank calls are placeholders that push the titles
        ' to columns 4 and 11.
        Scrivi_cella("")
        Scrivi_cella("")
        Scrivi_cella("")
        Scrivi_cella("")
        Scrivi_cella("MOVIMENTI" + vbNewLine + "(da Banca)", , DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("", , DataGridViewContentAlignment.MiddleLeft)
        Scrivi_cella("")
        Scrivi_cella("")
        Scrivi_cella("")
        Scrivi_cella("")
        Scrivi_cella("")
        Scrivi_cella("MOVIMENTI" + vbNewLine + "(da Calcolo)", , DataGridViewContentAlignment.MiddleCenter)

        ' stampa della riga di intestazione
        Aggiungi_riga()
        With m_DataGrid.Rows(m_row_index)
            ' riga doppia udzioni
            .Height = CInt(.Height * 2)
        End With
        Scrivi_cella("DATA OPERAZIONE", , DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DATA VALUTA", , DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DARE", , DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("AVERE", , DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("RETTIFICA", , DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DESCRIZIONE", , DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("NOTA", , DataGridViewContentAlignment.MiddleCenter)
        ' Blank cell under the spacer column 7.
        Scrivi_cella("")

        Scrivi_cella("DATA OPERAZIONE", , DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DATA VALUTA", , DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DARE", , DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("AVERE", , DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DESCRIZIONE", , DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("NOTA", , DataGridViewContentAlignment.MiddleCenter)

        ' lista ordinata da questa funzione solo se necessario
        m_conto.lista_movimenti.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValutaPrimaDare)
        ' The merge below walks both lists in step and needs them in the same order. The sort is
        ' in place, so the stored lists stay reordered.
        m_movimenti_complessivi.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValutaPrimaDare)

        ' spazio di toleranza
        comparatore.data_confronto = dati_trimestre.data_inizio_solare(ANNO, QUARTO)

        Dim i_finito_toll As Integer
        ' comparatore.data_confronto is shared by both predicates, so it must hold the start date
        ' here and the end date only afterwards. FindLastIndex returns -1 when nothing precedes
        ' the start, so +1 gives 0, the first index in range.
        i_finito_toll = m_conto.lista_movimenti.FindLastIndex(AddressOf comparatore.OperazioneMovimentiPrecedente) + 1
        Dim j_finito_toll As Integer
        j_finito_toll = m_movimenti_complessivi.FindLastIndex(AddressOf comparatore.OperazioneMovimentiPrecedente) + 1

        ' spazio normale
        comparatore.data_confronto = dati_trimestre.data_fine_solare(ANNO_END, QUARTO_END)
        Dim i_finito As Integer
        ' FindLastIndex gives -1 when no movement is on or before the end, so the start index is
        ' already past it and that side prints nothing.
        i_finito = m_conto.lista_movimenti.FindLastIndex(AddressOf comparatore.OperazioneMovimentiNonSuccessiva)
        Dim j_finito As Integer
        j_finito = m_movimenti_complessivi.FindLastIndex(AddressOf comparatore.OperazioneMovimentiNonSuccessiva)

        ' Stays False when neither list has a movement in range; the grid is then replaced by a
        ' notice.
        Dim elem_scritto As Boolean
        elem_scritto = False

        ' cicla fintanto che non è stato scritto uno dei due elementi
        Do
            Dim stampa_conto As Boolean
            Dim stampa_dare_avere As Boolean

            stampa_conto = False
            stampa_dare_avere = False

            ' stampa il minore, poi incrementa l'indice se gli indici sono entrambi minori della fine
            If i_finito_toll <= i_finito And j_finito_toll <= j_finito Then
                ' compara
                If m_conto.lista_movimenti(i_finito_toll).data <= m_movimenti_complessivi(j_finito_toll).data Then stampa_conto = True
                If m_conto.lista_movimenti(i_finito_toll).data >= m_movimenti_complessivi(j_finito_toll).data Then stampa_dare_avere = True
            Else
                ' i minori indici sono arrivati al termine
                ' quindi stampa solo quelli ancora non finiti
                If i_finito_toll <= i_finito Then stampa_conto = True
                If j_finito_toll <= j_finito Then stampa_dare_avere = True
            End If
            ' Every pass advances at least one index, so the loop ends once both sides pass their
            ' end index.
            If Not (stampa_conto Or stampa_dare_avere) Then Exit Do

            ' stampa solo un movimento per riga + ogni volta una nuova riga

            ' una coppia di movimenti di confronto stampata
            elem_scritto = True

            Aggiungi_riga()

            Dim r_conto As riga_movimenti
            ' l_tipo_valuta 1 means euro; any other value converts to lire.
            If stampa_conto = True Then
                ' è preso in considerazione movimento del conto

                If l_tipo_valuta = VALUTA_EURO Then
                    ' euro
                    r_conto = m_conto.lista_movimenti(i_finito_toll)
                Else
                    ' lire 
                    ' la riga di conto non viene modificata in alcun caso
                    r_conto = m_conto.lista_movimenti(i_finito_toll).Clone
                    ' The clone keeps the converted lira values off the stored euro row.
                    riga_movimenti.Converti_Euro2Lira(r_conto)
                End If

                Scrivi_cella(r_conto.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(r_conto.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(r_conto.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(r_conto.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(r_conto.rettifica_banca, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(riga_movimenti.descrizione2stringa(r_conto.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(r_conto.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                Scrivi_cella("")

                i_finito_toll += 1
            End If
            r_conto = Nothing

            ' Moves the cursor to the first calculated column, so that side stays aligned even
            ' when the bank side was skipped on this row.
            m_col_index = 8

            Dim r_movimento As riga_movimenti
            If stampa_dare_avere = True Then
                ' è preso in considerazione movimento complessivo
                If l_tipo_valuta = VALUTA_EURO Then
                    ' euro
                    r_movimento = m_movimenti_complessivi(j_finito_toll)
                Else
                    ' lire
                    ' la riga di conto non viene modificata in alcun caso
                    r_movimento = m_movimenti_complessivi(j_finito_toll).Clone
                    ' The clone keeps the converted lira values off the stored euro row.
                    riga_movimenti.Converti_Euro2Lira(r_movimento)
                End If

                Scrivi_cella(r_movimento.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(r_movimento.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(r_movimento.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(r_movimento.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(riga_movimenti.descrizione2stringa(r_movimento.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(r_movimento.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                j_finito_toll += 1
            End If
            r_movimento = Nothing
        Loop

        ' lista ordinata da questa funzione
        m_conto.lista_movimenti.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)
        ' After the merge both stored lists are left in this order rather than the dare-first one
        ' used for printing.
        m_movimenti_complessivi.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)

        ' la scrittura della griglia non ha prodotto risultati
        ' sostituisce la scrittura col messaggio
        If Not elem_scritto Then
            ' rimuove le colonne precedenti
            For i As Integer = m_DataGrid.Columns.Count - 1 To 0 Step -1
                With m_DataGrid
                    ' Columns are removed from the end so the remaining indices stay valid; each
                    ' is disposed before removal.
                    .Columns(i).Dispose()
                    .Columns.RemoveAt(i)
                End With
            Next i

            ' tabula le colonne
            For i As Integer = 1 To 5
                ' creazione delle colonne
                Dim c_new_Column As New DataGridViewTextBoxColumn()
                ' proprietà delle colonne
                c_new_Column.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                c_new_Column.SortMode = DataGridViewColumnSortMode.NotSortable
                m_DataGrid.Columns.Add(CType(c_new_Column, DataGridViewColumn))
            Next

            ' scrive nelle prime due colonne i due messaggi
            m_row_index = -1
            m_col_index = 0
            Aggiungi_riga()
            Aggiungi_riga()

            ' Two blank cells put the notice in the middle of the five columns, on the second row.
            Scrivi_cella("")
            Scrivi_cella("")
            Scrivi_cella("Nessun dato di pertinenza", , DataGridViewContentAlignment.MiddleCenter)
        End If
    End Sub

#End Region

End Class
