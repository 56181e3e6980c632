' Fills a DataGridView with a side-by-side comparison of the account's bank movements and the
' recalculated overall movements between two year/quarter bounds. Nothing happens unless
' calculation has already run and both lists exist. The grid is rebuilt with 14 columns and two
' header rows. Both lists are then sorted, cut to the date range and merged by operation date:
' bank rows go in columns 0–7 and recalculated rows from column 8. Cells are written through
' Aggiungi_riga and Scrivi_cella, which work from m_DataGrid, m_row_index and m_col_index. If no
' movement falls in the range, the grid is replaced by a single message.
Partial Public Class ricalcolatore
    Implements IDisposable


	''' <summary>
	''' The default bounds run from the first quarter of 1900 to the fourth quarter of 2100, so a
	''' call without a range shows every movement. Any l_tipo_valuta other than VALUTA_EURO shows
	''' converted copies instead.
	''' </summary>
	Public Sub Aggiorna_Griglia_Movimenti_Complessivi(ByVal l_DataGrid As DataGridView, ByVal l_tipo_valuta As Byte, Optional ByVal ANNO As Integer = 1900, Optional ByVal QUARTO As Byte = 1, Optional ByVal ANNO_END As Integer = 2100, Optional ByVal QUARTO_END As Byte = 4)
		If IsNothing(l_DataGrid) Then Exit Sub
		' Before the calculation has run, the grid is left exactly as it was, including any
		' earlier content.
		If m_calcolato = False Then Exit Sub
		If IsNothing(m_movimenti_complessivi) Then Exit Sub
		If IsNothing(m_conto) Then Exit Sub
		If IsNothing(m_conto.lista_movimenti) Then Exit Sub

		' The grid and currency are kept in fields because the cell-writing helpers use m_DataGrid
		' rather than the parameter.
		m_DataGrid = l_DataGrid
		m_tipo_valuta = l_tipo_valuta

		Pulisci_Griglia(l_DataGrid)

		'Inizializzo la tabella
		With l_DataGrid
			.ReadOnly = True
			.AllowDrop = True
			.AllowUserToAddRows = False
			.AllowUserToDeleteRows = False
			.AllowUserToOrderColumns = False
			.AllowUserToResizeColumns = True
			.AllowUserToResizeRows = False
			.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
			.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
			.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
			.RowHeadersVisible = False
			.EditMode = DataGridViewEditMode.EditProgrammatically
			.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
			.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
			.AutoGenerateColumns = False
			.ShowCellErrors = True
			.ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO
			.DefaultCellStyle.WrapMode = DataGridViewTriState.True
		End With

		' Columns 0–6 hold the bank side (with RETTIFICA), column 7 is a narrow fixed spacer that
		' reaches the Else branch, and columns 8–13 hold the recalculated side, which has no
		' RETTIFICA column.
		Dim num_colonne As Integer = 14
		For i = 0 To num_colonne - 1
			Dim newcol As New DataGridViewTextBoxColumn()
			newcol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
			newcol.SortMode = DataGridViewColumnSortMode.NotSortable

			If i = 0 Or i = 1 Or i = 8 Or i = 9 Then
				newcol.Width = 80
				newcol.MinimumWidth = 80
			ElseIf i = 2 Or i = 3 Or i = 4 Or i = 10 Or i = 11 Then
				newcol.Width = 80
				newcol.MinimumWidth = 80
			ElseIf i = 5 Or i = 12 Then
				newcol.Width = 150
				newcol.MinimumWidth = 150
			ElseIf i = 6 Then
				newcol.Width = 160
				newcol.MinimumWidth = 160
			ElseIf i = 13 Then
				newcol.Width = 240
				newcol.MinimumWidth = 240
			Else
				newcol.Width = 20
				newcol.MinimumWidth = 20
				newcol.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
			End If

			m_DataGrid.Columns.Add(newcol)
			newcol = Nothing
		Next

		'Stampo la testata
		Aggiungi_riga()
		' The height is doubled so the two-line captions built with NewLine fit.
		m_DataGrid.Rows(m_row_index).Height = m_DataGrid.Rows(m_row_index).Height * 2
		' Four empty cells place the "da Banca" caption in column 4. The five empty cells after
		' column 5 place the "da Ricalcolo" caption in column 11.
		Scrivi_cella("", tipo_formato.testo)
		Scrivi_cella("", tipo_formato.testo)
		Scrivi_cella("", tipo_formato.testo)
		Scrivi_cella("", tipo_formato.testo)
		Scrivi_cella("MOVIMENTI" & ControlChars.NewLine & "(da Banca)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
		Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
		Scrivi_cella("", tipo_formato.testo)
		Scrivi_cella("", tipo_formato.testo)
		Scrivi_cella("", tipo_formato.testo)
		Scrivi_cella("", tipo_formato.testo)
		Scrivi_cella("", tipo_formato.testo)
		Scrivi_cella("MOVIMENTI" & ControlChars.NewLine & "(da Ricalcolo)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

		Aggiungi_riga()
		m_DataGrid.Rows(m_row_index).Height = m_DataGrid.Rows(m_row_index).Height * 2
		Scrivi_cella("DATA OPERAZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
		Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
		Scrivi_cella("DARE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
		Scrivi_cella("AVERE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
		Scrivi_cella("RETTIFICA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
		Scrivi_cella("DESCRIZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
		Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
		Scrivi_cella("", tipo_formato.testo)
		Scrivi_cella("DATA OPERAZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
		Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
		Scrivi_cella("DARE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
		Scrivi_cella("AVERE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
		Scrivi_cella("DESCRIZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
		Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)


		'Ordino le due liste
		m_conto.lista_movimenti.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValutaPrimaDare)
		m_movimenti_complessivi.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValutaPrimaDare)

		Dim ultima_pos As Integer
		Dim ultima_pos_new As Integer

		'Stampo le tabelle
		comparatore.data_confronto = dati_trimestre.data_inizio_solare(ANNO, QUARTO)
		' The first index shown is one past the last item matching OperazioneMovimentiPrecedente
		' against the start of ANNO/QUARTO. If items 0–2 match, display starts at 3. If none
		' match, -1 + 1 gives 0.
		ultima_pos = m_conto.lista_movimenti.FindLastIndex(AddressOf comparatore.OperazioneMovimentiPrecedente) + 1
		ultima_pos_new = m_movimenti_complessivi.FindLastIndex(AddressOf comparatore.OperazioneMovimentiPrecedente) + 1

		comparatore.data_confronto = dati_trimestre.data_fine_solare(ANNO_END, QUARTO_END)
		' The end index is inclusive. If nothing matches it is -1, and that side stays empty
		' because 0 <= -1 is false.
		Dim ultima_pos_end As Integer = m_conto.lista_movimenti.FindLastIndex(AddressOf comparatore.OperazioneMovimentiNonSuccessiva)
		Dim ultima_pos_new_end As Integer = m_movimenti_complessivi.FindLastIndex(AddressOf comparatore.OperazioneMovimentiNonSuccessiva)

		' This records whether at least one data row was written. It decides whether the "no data"
		' layout replaces the grid.
		Dim primo_giro_esecuzione As Boolean = False

		While 1
			Dim condizione_old As Boolean = False
			Dim condizione_new As Boolean = False

			' When both sides still have rows, only the earlier operation date is printed and
			' advanced. Equal dates set both flags, so the two movements share one grid row. For
			' example, bank 10 Mar against recalculated 12 Mar prints only the bank row; the next
			' bank item is then compared with 12 Mar.
			If (ultima_pos <= ultima_pos_end) And (ultima_pos_new <= ultima_pos_new_end) Then
				If m_conto.lista_movimenti.Item(ultima_pos).data <= m_movimenti_complessivi.Item(ultima_pos_new).data Then condizione_old = True
				If m_conto.lista_movimenti.Item(ultima_pos).data >= m_movimenti_complessivi.Item(ultima_pos_new).data Then condizione_new = True
			ElseIf ultima_pos <= ultima_pos_end Then
				condizione_old = True
			ElseIf ultima_pos_new <= ultima_pos_new_end Then
				condizione_new = True
			Else
				Exit While
			End If

			primo_giro_esecuzione = True

			Aggiungi_riga()

			Dim riga_corrente_disp As riga_movimenti

			If condizione_old Then
				' In euro the stored item is shown directly. Otherwise a clone is converted with
				' Converti_Euro2Lira, so the list the calculations use keeps its euro amounts.
				If l_tipo_valuta = VALUTA_EURO Then
					riga_corrente_disp = m_conto.lista_movimenti.Item(ultima_pos)
				Else
					riga_corrente_disp = m_conto.lista_movimenti.Item(ultima_pos).Clone
					riga_movimenti.Converti_Euro2Lira(riga_corrente_disp)
				End If


				Scrivi_cella(riga_corrente_disp.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
				Scrivi_cella(riga_corrente_disp.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
				Scrivi_cella(riga_corrente_disp.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
				Scrivi_cella(riga_corrente_disp.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
				Scrivi_cella(riga_corrente_disp.rettifica_ricalcolo, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
				Scrivi_cella(riga_movimenti.descrizione2stringa(riga_corrente_disp.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
				Scrivi_cella(riga_corrente_disp.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
				' This empty cell is the spacer column 7.
				Scrivi_cella("", tipo_formato.testo)

				ultima_pos = ultima_pos + 1
			End If

			riga_corrente_disp = Nothing

			' The column is forced to 8 so recalculated cells stay in their own columns even when
			' no bank cell was written on this row.
			m_col_index = 8
			If condizione_new Then
				If l_tipo_valuta = VALUTA_EURO Then
					riga_corrente_disp = m_movimenti_complessivi.Item(ultima_pos_new)
				Else
					riga_corrente_disp = m_movimenti_complessivi.Item(ultima_pos_new).Clone
					riga_movimenti.Converti_Euro2Lira(riga_corrente_disp)
				End If

				Scrivi_cella(riga_corrente_disp.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
				Scrivi_cella(riga_corrente_disp.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
				Scrivi_cella(riga_corrente_disp.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
				Scrivi_cella(riga_corrente_disp.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

				Scrivi_cella(riga_movimenti.descrizione2stringa(riga_corrente_disp.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
				Scrivi_cella(riga_corrente_disp.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

				ultima_pos_new = ultima_pos_new + 1
			End If

			riga_corrente_disp = Nothing
		End While

		'ReInizializzo l'ordinamento della lista ai valori di partenza per poter eseguire correttamente i calcoli
		m_conto.lista_movimenti.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)
		m_movimenti_complessivi.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)

		' This is reached when the merge loop exited on its first pass, with both ranges empty.
		If Not primo_giro_esecuzione Then
			'Assente dato disponibile...cancello tutto e metto la stringa alternativa "Nessun dato di pertinenza"
			For i = m_DataGrid.Columns.Count - 1 To 0 Step -1
				m_DataGrid.Columns(i).Dispose()
				m_DataGrid.Columns.RemoveAt(i)
			Next
			For i = 1 To 5
				Dim newcol As New DataGridViewTextBoxColumn()
				newcol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
				newcol.SortMode = DataGridViewColumnSortMode.NotSortable
				m_DataGrid.Columns.Add(newcol)
				newcol = Nothing
			Next

			' The indices are reset so writing starts again from the first column of the new
			' five-column layout.
			m_row_index = -1
			m_col_index = 0

			Aggiungi_riga()
			Aggiungi_riga()
			' Two blank cells put the message in column 2, the middle of the five columns, on the
			' second added row.
			Scrivi_cella("", tipo_formato.testo)
			Scrivi_cella("", tipo_formato.testo)
			Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
		End If

	End Sub


End Class
