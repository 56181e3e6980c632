' Renders the remittances held in m_rimesse_solutorie into a WinForms DataGridView in one of two
' forms: a summary list with one row per remittance, or a detail view of a single remittance with
' its balances and the payments linked to it. Both methods store the target grid and currency in
' m_DataGrid and m_tipo_valuta, then call the helpers Aggiungi_riga and Scrivi_cella, which take
' no grid argument and fill the current row cell by cell in column order. The summary method
' returns, through its ByRef list, the position in m_rimesse_solutorie of each row it shows, which
' is the kind of index the detail method takes as l_indice. Stored amounts are converted from euro
' to lire only on local copies, and only when VALUTA_LIRE is requested. When nothing matches, both
' methods rebuild the grid with five plain columns and show a "Nessun dato di pertinenza" message.
Imports System.Math
Imports System.Data.OleDb
Imports CG_VB2DB
Imports CGConvertitore_DB
Imports CGTipoDatoDocumentale
Imports System.Data.Common

Partial Public Class ricalcolatore
    Implements IDisposable



    ''' <summary>
    ''' Fills the grid with one row per remittance of the selected quarter, or of every quarter when
    ''' both l_anno and l_quarto are 0, and ends with a bold totals row. On return, l_indici_rimesse
    ''' holds the list position of each row shown, in display order.
    ''' </summary>
    Sub Aggiorna_Griglia_Rimesse_Solutorie(ByVal l_DataGrid As DataGridView, ByVal l_tipo_valuta As Byte, ByRef l_indici_rimesse As List(Of Integer), Optional ByVal l_anno As Integer = 0, Optional ByVal l_quarto As Byte = 0)
        ' Leaving here happens before l_indici_rimesse is touched, so with no grid the caller's
        ' list is returned unchanged.
        If (IsNothing(l_DataGrid)) Then Exit Sub

        Dim l_riga_rimessa As rimessa_solutoria = Nothing
        Dim l_rimesse_solutorie As List(Of rimessa_solutoria) = m_rimesse_solutorie
        Dim l_riga_movimenti As riga_movimenti
        Dim l_saldo_disponibile_pagamento As Long
        Dim l_saldo_disponibile_assorbimento As Long
        Dim l_num_pagamenti As Integer
        Dim l_sum_pagamenti As Long
        Dim l_sum_assorbimenti As Long
        Dim l_dato_trovato As Boolean
        Dim l_stringa As String
        Dim l_stile As DataGridViewCellStyle

        ' Clear empties the list object the caller passed in, so any other variable that refers to
        ' it also sees it empty. The caller then receives a new list.
        If Not IsNothing(l_indici_rimesse) Then
            If l_indici_rimesse.Count > 0 Then l_indici_rimesse.Clear()
            l_indici_rimesse = Nothing
        End If
        l_indici_rimesse = New List(Of Integer)

        ' Aggiungi_riga, Scrivi_cella and Scrivi_intestazione_rimessa are called without a grid or
        ' currency argument, so these fields must be set before any of them runs.
        m_DataGrid = l_DataGrid
        m_tipo_valuta = l_tipo_valuta

        ' The bold copy of the grid font is used only for the totals row.
        l_stile = New DataGridViewCellStyle
        l_stile.Font = New Font(m_DataGrid.Font, FontStyle.Bold)

        Pulisci_Griglia(l_DataGrid)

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
            .ShowCellToolTips = variabili_globali.ABILITA_TOOLTIP_INSERIMENTO
            .DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
        End With

        ' Ten columns in this order: three dates, dare, avere, description, note, count of linked
        ' payments, amount paid, amount absorbed. MinimumWidth stops Fill sizing from shrinking a
        ' column below its starting width.
        Dim l_num_colonne As Integer = 10
        For l_col_ind As Integer = 1 To l_num_colonne
            Dim col As New DataGridViewTextBoxColumn
            col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            col.SortMode = DataGridViewColumnSortMode.NotSortable

            If l_col_ind = 1 Or l_col_ind = 2 Or l_col_ind = 3 Then
                col.Width = 80
                col.MinimumWidth = 80
            ElseIf l_col_ind = 4 Or l_col_ind = 5 Or l_col_ind = 9 Or l_col_ind = 10 Then
                col.Width = 80
                col.MinimumWidth = 80
            ElseIf l_col_ind = 6 Then
                col.Width = 170
                col.MinimumWidth = 170
            ElseIf l_col_ind = 7 Then
                col.Width = 250
                col.MinimumWidth = 250
            ElseIf l_col_ind = 8 Then
                col.Width = 60
                col.MinimumWidth = 60
            End If

            m_DataGrid.Columns.Add(col)
            col = Nothing
        Next

        l_dato_trovato = False
        ' The header is written only when the list has entries. An empty or missing list goes
        ' straight to the fallback layout below.
        If Not IsNothing(l_rimesse_solutorie) AndAlso l_rimesse_solutorie.Count <> 0 Then
            Scrivi_intestazione_rimessa()

            l_num_pagamenti = 0
            l_sum_pagamenti = 0
            l_sum_assorbimenti = 0
            For Each l_riga_rimessa In l_rimesse_solutorie
                ' A remittance passes if no period was given or if both its year and quarter
                ' match. A call with only one of them set still needs both to match. For example,
                ' l_anno 0 with l_quarto 2 keeps only remittances whose year field is 0.
                If (l_anno = 0 And l_quarto = 0) Or (l_anno = l_riga_rimessa.anno And l_quarto = l_riga_rimessa.quarto) Then
                    ' condizione veridica in assenza di dati di pertinenza (selezione ricalcolato dell''area documenti o su selezione vuota di rimesse da confrontare)
                    ' o quando vi siano dati di rimesse corrispondenti al periodo che è stato precedentemente selezionato

                    l_dato_trovato = True

                    ' The stored number is the remittance's position in m_rimesse_solutorie, not
                    ' the grid row index, because the header row or rows come before the data
                    ' rows.
                    l_indici_rimesse.Add(l_rimesse_solutorie.IndexOf(l_riga_rimessa))

                    ' Long is a value type, so these locals are independent copies and converting
                    ' them leaves the remittance's own pagato and assorbito unchanged.
                    l_saldo_disponibile_pagamento = l_riga_rimessa.pagato
                    l_saldo_disponibile_assorbimento = l_riga_rimessa.assorbito

                    ' For lire the stored movement is cloned and the clone is converted. The
                    ' shared movimento_originario is never passed to the conversion.
                    If (l_tipo_valuta = VALUTA_LIRE) Then
                        l_riga_movimenti = l_riga_rimessa.movimento_originario.Clone()
                        riga_movimenti.Converti_Euro2Lira(l_riga_movimenti)
                        riga_movimenti.Converti_Euro2Lira(l_saldo_disponibile_pagamento)
                        riga_movimenti.Converti_Euro2Lira(l_saldo_disponibile_assorbimento)
                    Else
                        l_riga_movimenti = l_riga_rimessa.movimento_originario
                    End If

                    Aggiungi_riga()

                    Scrivi_cella(l_riga_movimenti.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(l_riga_movimenti.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(l_riga_movimenti.data_disponibilità, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)

                    Scrivi_cella(l_riga_movimenti.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(l_riga_movimenti.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    ' The description field is turned into display text by
                    ' riga_movimenti.descrizione2stringa and is not written directly.
                    Scrivi_cella(riga_movimenti.descrizione2stringa(l_riga_movimenti.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(l_riga_movimenti.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    ' The count column adds payments and absorptions. For example, 3 payments and
                    ' 1 absorption show as 4.
                    Scrivi_cella((l_riga_rimessa.pagamenti.Count + l_riga_rimessa.assorbimenti.Count).ToString, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    ' A zero amount paid writes an empty cell so that the absorbed amount still
                    ' lands in the tenth column. The tenth cell is written only when absorbed is
                    ' non-zero.
                    If (l_saldo_disponibile_pagamento <> 0) Then Scrivi_cella(l_saldo_disponibile_pagamento, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) Else Scrivi_cella("", tipo_formato.testo)
                    If (l_saldo_disponibile_assorbimento <> 0) Then Scrivi_cella(l_saldo_disponibile_assorbimento, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                    ' Totals add the values that were displayed, already converted when lire is
                    ' selected, so the totals row matches the column sums in the chosen currency.
                    l_num_pagamenti += (l_riga_rimessa.pagamenti.Count + l_riga_rimessa.assorbimenti.Count)
                    l_sum_pagamenti += l_saldo_disponibile_pagamento
                    l_sum_assorbimenti += l_saldo_disponibile_assorbimento

                    l_riga_movimenti = Nothing
                End If
            Next
        End If


        ' No row matched. The ten data columns are disposed and removed from last to first, so
        ' removing one never shifts the index of a column still to be visited, and five plain
        ' columns replace them.
        If (l_dato_trovato = False) Then
            For col_ind As Integer = m_DataGrid.Columns.Count - 1 To 0 Step -1
                m_DataGrid.Columns(col_ind).Dispose()
                m_DataGrid.Columns.RemoveAt(col_ind)
            Next

            For col_ind As Integer = 1 To 5
                Dim col As New DataGridViewTextBoxColumn
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                col.SortMode = DataGridViewColumnSortMode.NotSortable
                m_DataGrid.Columns.Add(col)
                col = Nothing
            Next

            ' Resets the write position of the helpers so the message is placed from the start of
            ' the rebuilt grid.
            m_row_index = -1
            m_col_index = 0

            ' When a period was requested, it is labelled as "TRIMESTRE" followed by quarter and
            ' year joined by a dash. For example, quarter 3 gives "TRIMESTRE 3-" and then the
            ' year.
            If l_quarto > 0 Or l_anno > 0 Then
                l_stringa = "TRIMESTRE "

                l_stringa &= l_quarto.ToString & "-" & l_anno.ToString
                Scrivi_cella(l_stringa, tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            End If

            ' Two blank cells push the message into the middle column of the five.
            Aggiungi_riga()
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Else
            ' Six blank cells plus the "Totali" label fill columns 1 to 7, so the count and the
            ' two sums fall under columns 8, 9 and 10 of the data rows. The last sum is omitted
            ' when it is zero.
            Aggiungi_riga()
            m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_stile
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("Totali", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(l_num_pagamenti.ToString, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            If (l_sum_pagamenti <> 0) Then Scrivi_cella(l_sum_pagamenti, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) Else Scrivi_cella("", tipo_formato.testo)
            If (l_sum_assorbimenti <> 0) Then Scrivi_cella(l_sum_assorbimenti, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        End If
    End Sub

    ''' <summary>
    ''' Shows one remittance, picked by its position l_indice in m_rimesse_solutorie, in five parts:
    ''' a title, the remittance row, four bold balance rows, a titled list of its payments, and a
    ''' totals row. The totals are then checked against the paid amount stored on the remittance.
    ''' </summary>
    Sub Aggiorna_Griglia_Dettagli_Rimesse(ByVal l_DataGrid As DataGridView, ByVal l_tipo_valuta As Byte, ByVal l_indice As Integer)
        ' With no grid the method returns before changing m_DataGrid or m_tipo_valuta.
        If (IsNothing(l_DataGrid)) Then Exit Sub

        Dim l_rimesse_solutorie As List(Of rimessa_solutoria) = m_rimesse_solutorie
        Dim l_saldo_euro As Long
        Dim l_saldo_disponibile_pagamento As Long
        Dim l_saldo_disponibile_assorbimento As Long
        Dim l_riga_movimenti As riga_movimenti
        Dim l_riga_rimessa As rimessa_solutoria

        m_DataGrid = l_DataGrid
        m_tipo_valuta = l_tipo_valuta

        Dim l_stile As New DataGridViewCellStyle
        l_stile.Font = New Font(m_DataGrid.Font, FontStyle.Bold)

        ' The grid setup and the ten-column layout below match Aggiorna_Griglia_Rimesse_Solutorie,
        ' so rows from either view line up with the same headers.
        Pulisci_Griglia(l_DataGrid)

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
            .ShowCellToolTips = variabili_globali.ABILITA_TOOLTIP_INSERIMENTO
            .DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
        End With

        Dim l_num_colonne As Integer = 10
        For l_col_ind As Integer = 1 To l_num_colonne
            Dim col As New DataGridViewTextBoxColumn
            col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            col.SortMode = DataGridViewColumnSortMode.NotSortable

            If l_col_ind = 1 Or l_col_ind = 2 Or l_col_ind = 3 Then
                col.Width = 80
                col.MinimumWidth = 80
            ElseIf l_col_ind = 4 Or l_col_ind = 5 Or l_col_ind = 9 Or l_col_ind = 10 Then
                col.Width = 80
                col.MinimumWidth = 80
            ElseIf l_col_ind = 6 Then
                col.Width = 170
                col.MinimumWidth = 170
            ElseIf l_col_ind = 7 Then
                col.Width = 250
                col.MinimumWidth = 250
            ElseIf l_col_ind = 8 Then
                col.Width = 60
                col.MinimumWidth = 60
            End If

            m_DataGrid.Columns.Add(col)
            col = Nothing
        Next

        Dim l_dato_trovato As Boolean = False
        If Not IsNothing(l_rimesse_solutorie) AndAlso l_rimesse_solutorie.Count <> 0 Then
            ' An index outside 0 to Count-1, including -1, skips the whole detail and leads to the
            ' fallback message below.
            If l_indice >= 0 AndAlso l_indice <= l_rimesse_solutorie.Count - 1 Then
                Aggiungi_riga()
                ' The section title row is given double height to set it apart from the header
                ' written next.
                With m_DataGrid.Rows(m_row_index)
                    .Height = .Height * 2
                End With
                Scrivi_cella("DATI RIMESSA", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                Scrivi_intestazione_rimessa()

                l_riga_rimessa = l_rimesse_solutorie(l_indice)

                l_dato_trovato = True

                l_saldo_disponibile_pagamento = l_riga_rimessa.pagato
                l_saldo_disponibile_assorbimento = l_riga_rimessa.assorbito

                ' As in the summary view, conversion to lire is applied to a clone and to local
                ' Long copies, never to the stored remittance.
                If (l_tipo_valuta = VALUTA_LIRE) Then
                    l_riga_movimenti = l_riga_rimessa.movimento_originario.Clone()
                    riga_movimenti.Converti_Euro2Lira(l_riga_movimenti)
                    riga_movimenti.Converti_Euro2Lira(l_saldo_disponibile_pagamento)
                    riga_movimenti.Converti_Euro2Lira(l_saldo_disponibile_assorbimento)
                Else
                    l_riga_movimenti = l_riga_rimessa.movimento_originario
                End If

                ' The remittance's own row is bold, to set it apart from the payment rows listed
                ' later.
                Aggiungi_riga()
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_stile

                Scrivi_cella(l_riga_movimenti.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_riga_movimenti.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_riga_movimenti.data_disponibilità, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_riga_movimenti.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_riga_movimenti.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(riga_movimenti.descrizione2stringa(l_riga_movimenti.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_riga_movimenti.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella((l_riga_rimessa.pagamenti.Count + l_riga_rimessa.assorbimenti.Count).ToString, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                If (l_saldo_disponibile_pagamento <> 0) Then Scrivi_cella(l_saldo_disponibile_pagamento, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) Else Scrivi_cella("", tipo_formato.testo)
                If (l_saldo_disponibile_assorbimento <> 0) Then Scrivi_cella(l_saldo_disponibile_assorbimento, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                l_riga_movimenti = Nothing

                ' Bank available balance: the label sits in column 3. A non-negative value goes in
                ' column 5 (avere). A negative value is negated and goes in column 4 (dare). For
                ' example, -1500 is shown as 1500 under dare.
                Aggiungi_riga()
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_stile
                Scrivi_cella("", tipo_formato.testo)
                Scrivi_cella("", tipo_formato.testo)
                Scrivi_cella("Saldo disp. banca", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                l_saldo_euro = l_riga_rimessa.saldo_disponibile_banca
                ' These balance values are converted with
                ' riga_valori_competenza.Converti_Euro2Lira, not with the riga_movimenti version
                ' used for the movement amounts.
                If l_tipo_valuta = VALUTA_LIRE Then riga_valori_competenza.Converti_Euro2Lira(l_saldo_euro)
                If (l_saldo_euro >= 0) Then
                    Scrivi_cella("", tipo_formato.testo)
                    Scrivi_cella(l_saldo_euro, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella((0 - l_saldo_euro), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If

                Aggiungi_riga()
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_stile
                Scrivi_cella("", tipo_formato.testo)
                Scrivi_cella("", tipo_formato.testo)
                ' Only the label depends on m_parametri.utilizza_saldo. The value shown is
                ' saldo_disponibile_rettificato in either case, and it uses the same
                ' sign-to-column rule as the bank balance.
                If m_parametri.utilizza_saldo = tipo_utilizza_saldo.successivo Then
                    Scrivi_cella("Saldo disp. succ. ricalcolo", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella("Saldo disp. rettif.", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                End If
                l_saldo_euro = l_riga_rimessa.saldo_disponibile_rettificato
                If l_tipo_valuta = VALUTA_LIRE Then riga_valori_competenza.Converti_Euro2Lira(l_saldo_euro)
                If (l_saldo_euro >= 0) Then
                    Scrivi_cella("", tipo_formato.testo)
                    Scrivi_cella(l_saldo_euro, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella((0 - l_saldo_euro), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If

                Aggiungi_riga()
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_stile
                Scrivi_cella("", tipo_formato.testo)
                Scrivi_cella("", tipo_formato.testo)
                Scrivi_cella("Fido riscontrato", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ' Unlike the two balances above, the credit line and the extra legitimate capital
                ' paid always go in column 4, whatever their sign.
                l_saldo_euro = l_riga_rimessa.fido_corrente
                If l_tipo_valuta = VALUTA_LIRE Then riga_valori_competenza.Converti_Euro2Lira(l_saldo_euro)
                Scrivi_cella(l_saldo_euro, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                Aggiungi_riga()
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_stile
                Scrivi_cella("", tipo_formato.testo)
                Scrivi_cella("", tipo_formato.testo)
                Scrivi_cella("Cap. leg. extra pagato", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                l_saldo_euro = l_riga_rimessa.capitale_legittimo_extra_pagato
                If l_tipo_valuta = VALUTA_LIRE Then riga_valori_competenza.Converti_Euro2Lira(l_saldo_euro)
                Scrivi_cella(l_saldo_euro, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                ' The first new row is left empty as a separator. The second becomes the
                ' double-height "LISTA PAGAMENTI" title.
                Aggiungi_riga()
                Aggiungi_riga()
                With m_DataGrid.Rows(m_row_index)
                    .Height = .Height * 2
                End With
                Scrivi_cella("LISTA PAGAMENTI", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                Scrivi_intestazione_rimessa()

                Dim l_trovati_pagamenti As Boolean = False
                Dim l_pagamento As rimessa_solutoria.dati_competenza_rimessa
                Dim l_num_pagamenti As Integer = 0
                Dim l_sum_pagamenti As Long = 0
                Dim l_sum_assorbimenti As Long = 0
                ' A missing payments list is treated like an empty one and leads to the "Nessun
                ' dato" row.
                If Not IsNothing(l_riga_rimessa.pagamenti) Then
                    For Each l_pagamento In l_riga_rimessa.pagamenti
                        l_trovati_pagamenti = True

                        ' Each payment contributes only its importo. The absorbed amount is fixed
                        ' at zero, so the tenth column is never written for payment rows and
                        ' l_sum_assorbimenti only ever adds those fixed values.
                        l_saldo_disponibile_pagamento = l_pagamento.importo
                        l_saldo_disponibile_assorbimento = 0
                        If (l_tipo_valuta = VALUTA_LIRE) Then
                            l_riga_movimenti = l_pagamento.movimento.Clone()
                            riga_movimenti.Converti_Euro2Lira(l_riga_movimenti)
                            riga_movimenti.Converti_Euro2Lira(l_saldo_disponibile_pagamento)
                            riga_movimenti.Converti_Euro2Lira(l_saldo_disponibile_assorbimento)
                        Else
                            l_riga_movimenti = l_pagamento.movimento
                        End If

                        Aggiungi_riga()

                        Scrivi_cella(l_riga_movimenti.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                        Scrivi_cella(l_riga_movimenti.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                        Scrivi_cella(l_riga_movimenti.data_disponibilità, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)

                        Scrivi_cella(l_riga_movimenti.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                        Scrivi_cella(l_riga_movimenti.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                        Scrivi_cella(riga_movimenti.descrizione2stringa(l_riga_movimenti.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                        Scrivi_cella(l_riga_movimenti.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                        ' The count column stays blank for individual payments. The totals row
                        ' shows how many payments were listed.
                        Scrivi_cella("", tipo_formato.testo)
                        If (l_saldo_disponibile_pagamento <> 0) Then Scrivi_cella(l_saldo_disponibile_pagamento, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) Else Scrivi_cella("", tipo_formato.testo)
                        If (l_saldo_disponibile_assorbimento <> 0) Then Scrivi_cella(l_saldo_disponibile_assorbimento, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                        l_num_pagamenti += 1
                        l_sum_pagamenti += l_saldo_disponibile_pagamento
                        l_sum_assorbimenti += l_saldo_disponibile_assorbimento

                        l_riga_movimenti = Nothing
                    Next
                End If

                ' With no payments the method ends here, after the "Nessun dato" row, so neither
                ' the totals row nor the consistency check runs.
                If Not l_trovati_pagamenti Then
                    Aggiungi_riga()
                    m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_stile
                    Scrivi_cella("", tipo_formato.testo)
                    Scrivi_cella("", tipo_formato.testo)
                    Scrivi_cella("", tipo_formato.testo)
                    Scrivi_cella("", tipo_formato.testo)
                    Scrivi_cella("", tipo_formato.testo)
                    Scrivi_cella("", tipo_formato.testo)
                    Scrivi_cella("", tipo_formato.testo)
                    Scrivi_cella("", tipo_formato.testo)
                    Scrivi_cella("Nessun dato", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

                    Exit Sub
                End If

                ' This totals row uses the same layout as the summary view's totals, so the count
                ' and sums fall in columns 8 to 10.
                Aggiungi_riga()
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_stile
                Scrivi_cella("", tipo_formato.testo)
                Scrivi_cella("", tipo_formato.testo)
                Scrivi_cella("", tipo_formato.testo)
                Scrivi_cella("", tipo_formato.testo)
                Scrivi_cella("", tipo_formato.testo)
                Scrivi_cella("", tipo_formato.testo)
                Scrivi_cella("Totali", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_num_pagamenti.ToString, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                If (l_sum_pagamenti <> 0) Then Scrivi_cella(l_sum_pagamenti, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight) Else Scrivi_cella("", tipo_formato.testo)
                If (l_sum_assorbimenti <> 0) Then Scrivi_cella(l_sum_assorbimenti, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                ' The stored paid amount is converted the same way as the displayed payments, so
                ' both sides of the comparison are in the chosen currency.
                Dim l_imponibile As Long = l_riga_rimessa.pagato
                If (l_tipo_valuta = VALUTA_LIRE) Then riga_movimenti.Converti_Euro2Lira(l_imponibile)
                ' A mismatch is flagged when the absorbed total, or the gap between listed
                ' payments and the stored paid amount, exceeds the tolerance for the currency. For
                ' example, in euro with pagato 10000 and listed payments summing to 9990, the gap
                ' of 10 is flagged only if it is greater than TOLLERANZA_EURO.
                If (l_tipo_valuta = VALUTA_LIRE AndAlso (Abs(l_sum_assorbimenti) > TOLLERANZA_LIRE Or Abs(l_sum_pagamenti - l_imponibile) > TOLLERANZA_LIRE)) OrElse (l_tipo_valuta = VALUTA_EURO AndAlso (Abs(l_sum_assorbimenti) > TOLLERANZA_EURO Or Abs(l_sum_pagamenti - l_imponibile) > TOLLERANZA_EURO)) Then
                    ' In silent mode the mismatch is still detected but no message box is shown.
                    If Not m_silent_mode Then
                        MsgBox("Rilevata discrepanza tra il totale pagamenti riportato in tabella e quello memorizzato durante il ricalcolo", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
                    End If
                End If
            End If
        End If

        ' Unlike the summary view, this fallback never adds a period label. It inserts an empty
        ' row before the message row.
        If (l_dato_trovato = False) Then
            For col_ind As Integer = m_DataGrid.Columns.Count - 1 To 0 Step -1
                m_DataGrid.Columns(col_ind).Dispose()
                m_DataGrid.Columns.RemoveAt(col_ind)
            Next

            For col_ind As Integer = 1 To 5
                Dim col As New DataGridViewTextBoxColumn
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                col.SortMode = DataGridViewColumnSortMode.NotSortable
                m_DataGrid.Columns.Add(col)
                col = Nothing
            Next

            m_row_index = -1
            m_col_index = 0

            Aggiungi_riga()
            Aggiungi_riga()
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        End If
    End Sub

End Class
