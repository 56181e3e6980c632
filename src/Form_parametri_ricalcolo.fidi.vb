' Handlers on this parameter form fill the credit-line (fidi) grid in two ways: by importing rows
' from the stored account for one competence type (CMS or debit rate), or by copying the rows of
' the debit-rate or CMS grid on the form. An import needs a consistent account, so the account is
' updated first when it is not, and the user can cancel before anything changes. Each handler that
' changes the fidi data marks the file unsaved or marks the controls unmodified, and clears the
' IsCalcolato and IsFidiCalcolati flags of the shared calculators. A check handler builds debit,
' credit and CMS rate series against the fidi rows and shows them in a modal analysis form. Every
' handler ends by refreshing only the grids on the selected tab.
Partial Public Class Form_parametri_ricalcolo
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Replaces the competence data with fidi imported from the account for the CMS type, after
    ''' asking the user to confirm.
    ''' </summary>
    Private Sub importa_fidi_CMS_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles importa_fidi_CMS_Button.Click

        ' An account that is not consistent gets an extra step: the user is asked to allow an
        ' update, and the import runs only after that update.
        If m_conto.IsConsistente = False Then
            If MsgBox("Prima di eliminare i dati di competenza presenti e importare quelli del conto storico è necessario procedere all'aggiornamento di quest'ultimo, vuoi continuare?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                ' If the update returns False, the handler stops before FILE_SAVED, the parameters
                ' or the calculated flags are touched.
                If m_conto.AggiornaConto(True) = False Then Exit Sub
            End If
        Else
            ' When the account is already consistent, only a plain confirmation is asked, and
            ' Cancel leaves everything as it was.
            If MsgBox("Vuoi eliminare i dati di competenza presenti e importare quelli del conto storico (aggiornato)?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        ' Set before the import, so the file counts as unsaved from this point on.
        Form_principale.FILE_SAVED = False

        ' The competence type passed here is the only difference from the debit-rate import
        ' handler below.
        m_ricalcolatore.parametri.Importa_fidi_da_conto(tipo_competenza.CMS)

        m_fidi_datagrid.Use(Nothing, 1)

        ' Both flags are cleared so that results computed from the previous fidi are not taken as
        ' current.
        m_ricalcolatore.IsCalcolato = False
        m_calcolatore_banca.IsFidiCalcolati = False


        ' Only the grids of the selected tab are refreshed; with any other tab selected, none of
        ' them is refreshed here.
        If TabControl.SelectedTab Is TabControl.TabPages("periodi_TabPage") Then

            RefreshDatagrids(periodicità_DataGridView, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("costi_TabPage") Then

            RefreshDatagrids(tassi_credito_DataGrid, False)
            RefreshDatagrids(tassi_debito_DataGrid, False)
            RefreshDatagrids(CMS_DataGrid, False)
            RefreshDatagrids(fidi_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("storni_TabPage") Then

            RefreshDatagrids(storni_DataGrid, False)

        End If


    End Sub

    ''' <summary>
    ''' Same flow as the CMS import handler, with the import done for the debit-rate competence
    ''' type.
    ''' </summary>
    Private Sub importa_fidi_debitori_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles importa_fidi_debitori_Button.Click

        If m_conto.IsConsistente = False Then
            If MsgBox("Prima di eliminare i dati di competenza presenti e importare quelli del conto storico è necessario procedere all'aggiornamento di quest'ultimo, vuoi continuare?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                If m_conto.AggiornaConto(True) = False Then Exit Sub
            End If
        Else
            If MsgBox("Vuoi eliminare i dati di competenza presenti e importare quelli del conto storico (aggiornato)?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        Form_principale.FILE_SAVED = False

        ' Only the competence type differs from the CMS handler.
        m_ricalcolatore.parametri.Importa_fidi_da_conto(tipo_competenza.tasso_debito)

        m_fidi_datagrid.Use(Nothing, 1)

        m_ricalcolatore.IsCalcolato = False
        m_calcolatore_banca.IsFidiCalcolati = False


        If TabControl.SelectedTab Is TabControl.TabPages("periodi_TabPage") Then

            RefreshDatagrids(periodicità_DataGridView, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("costi_TabPage") Then

            RefreshDatagrids(tassi_credito_DataGrid, False)
            RefreshDatagrids(tassi_debito_DataGrid, False)
            RefreshDatagrids(CMS_DataGrid, False)
            RefreshDatagrids(fidi_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("storni_TabPage") Then

            RefreshDatagrids(storni_DataGrid, False)

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the fidi grid from the rows of the debit-rate grid, keeping one row for each run of
    ''' equal decorrenza, then commits the form data.
    ''' </summary>
    Private Sub importa_fidi_griglia_debitori_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles importa_fidi_griglia_debitori_Button.Click

        Dim temp_param_credito_lista As New List(Of riga_condizioni_competenza)
        Dim index As Integer
        Dim temp_param_deb_lista As MyBindingList(Of riga_condizioni_competenza)
        Dim cond_riga, temp_cond_riga As riga_condizioni_competenza


        ' The rows are gathered into a separate list, so removing duplicates does not touch the
        ' debit grid's bound list.
        For Each cond_riga In CType(tassi_debito_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))
            temp_param_credito_lista.Add(cond_riga)
        Next

        ' The loop runs backward, so RemoveAt never shifts an index that has yet to be visited.
        ' Each row is compared only with the row just before it, so only adjacent rows with equal
        ' decorrenza collapse, and the first row of each run is kept. Example: decorrenza A, A, B,
        ' A becomes A, B, A. With zero or one row the loop does not run.
        For index = temp_param_credito_lista.Count - 1 To 1 Step -1

            If temp_param_credito_lista(index).decorrenza = temp_param_credito_lista(index - 1).decorrenza Then
                temp_param_credito_lista.RemoveAt(index)
            End If
        Next


        ' The fidi grid's own bound list is cleared and refilled in place, so the grid keeps its
        ' data source.
        temp_param_deb_lista = CType(fidi_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))
        temp_param_deb_lista.Clear()

        For Each temp_cond_riga In temp_param_credito_lista
            temp_param_deb_lista.Add(temp_cond_riga)
        Next

        ' CByte needs SelectedIndex in 0–255; with no selection (-1) it raises an
        ' OverflowException.
        If committ_data(CByte(Valuta_ComboBox.SelectedIndex)) = False Then
            ' A failed commit only shows this message; the control refresh, the flag resets and
            ' the grid refresh still follow.
            MsgBox("L'aggiornamento dei dati inseriti non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
        End If

        Aggiorna_controlli()

        ' Cleared after the commit, whether the commit worked or not.
        m_modified_controls = False

        m_ricalcolatore.IsCalcolato = False
        m_calcolatore_banca.IsFidiCalcolati = False


        If temp_param_credito_lista.Count > 0 Then temp_param_credito_lista.Clear()
        temp_param_credito_lista = Nothing


        If TabControl.SelectedTab Is TabControl.TabPages("periodi_TabPage") Then

            RefreshDatagrids(periodicità_DataGridView, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("costi_TabPage") Then

            RefreshDatagrids(tassi_credito_DataGrid, False)
            RefreshDatagrids(tassi_debito_DataGrid, False)
            RefreshDatagrids(CMS_DataGrid, False)
            RefreshDatagrids(fidi_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("storni_TabPage") Then

            RefreshDatagrids(storni_DataGrid, False)

        End If

    End Sub

    ''' <summary>
    ''' Same flow as the debit-grid copy above, with the CMS grid's rows as the source.
    ''' </summary>
    Private Sub importa_fidi_griglia_CMS_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles importa_fidi_griglia_CMS_Button.Click

        Dim temp_param_CMS_lista As New List(Of riga_condizioni_competenza)
        Dim index As Integer
        Dim temp_param_deb_lista As MyBindingList(Of riga_condizioni_competenza)
        Dim cond_riga, temp_cond_riga As riga_condizioni_competenza

        For Each cond_riga In CType(CMS_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))
            temp_param_CMS_lista.Add(cond_riga)
        Next

        ' Backward walk keeping the first row of each run of equal adjacent decorrenza, as in the
        ' debit-grid copy.
        For index = temp_param_CMS_lista.Count - 1 To 1 Step -1

            If temp_param_CMS_lista(index).decorrenza = temp_param_CMS_lista(index - 1).decorrenza Then
                temp_param_CMS_lista.RemoveAt(index)
            End If
        Next

        temp_param_deb_lista = CType(fidi_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))
        temp_param_deb_lista.Clear()

        For Each temp_cond_riga In temp_param_CMS_lista
            temp_param_deb_lista.Add(temp_cond_riga)
        Next

        If committ_data(CByte(Valuta_ComboBox.SelectedIndex)) = False Then
            MsgBox("L'aggiornamento dei dati inseriti non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
        End If

        Aggiorna_controlli()

        m_modified_controls = False

        m_ricalcolatore.IsCalcolato = False
        m_calcolatore_banca.IsFidiCalcolati = False


        If temp_param_CMS_lista.Count > 0 Then temp_param_CMS_lista.Clear()
        temp_param_CMS_lista = Nothing


        If TabControl.SelectedTab Is TabControl.TabPages("periodi_TabPage") Then

            RefreshDatagrids(periodicità_DataGridView, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("costi_TabPage") Then

            RefreshDatagrids(tassi_credito_DataGrid, False)
            RefreshDatagrids(tassi_debito_DataGrid, False)
            RefreshDatagrids(CMS_DataGrid, False)
            RefreshDatagrids(fidi_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("storni_TabPage") Then

            RefreshDatagrids(storni_DataGrid, False)

        End If

    End Sub

    ''' <summary>
    ''' Builds rate series from the debit, credit and CMS grids, each against the current fidi rows,
    ''' and shows them with the raw fidi rows in a modal analysis form. No parameter or flag is
    ''' changed.
    ''' </summary>
    Private Sub controlla_fidi_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles controlla_fidi_Button.Click

        ' Because New sits on a Dim with several names, each of these four variables gets its own
        ' new list.
        Dim lista_loc_raw_debiti, lista_loc_raw_CMS, lista_loc_raw_crediti, temp_param_lista As New MyBindingList(Of riga_condizioni_competenza)
        Dim lista_loc_deb, lista_loc_cre, lista_loc_CMS As List(Of riga_condizioni_competenza)
        Dim lista_fidi As New List(Of riga_condizioni_competenza)
        ' The list starts as Nothing. The loops after each Genera_master_tassi call iterate it, so
        ' the call must assign it.
        Dim lista_loc_cond As List(Of riga_valori_competenza) = Nothing
        Dim cond_riga As riga_condizioni_competenza
        Dim val_riga As riga_valori_competenza
        Dim analisi_frm As Form_analisi_tassi


        ' The fidi rows go both to lista_fidi, which is passed to every generation, and to the raw
        ' list that the analysis form gets as its last argument.
        For Each cond_riga In CType(fidi_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))
            lista_fidi.Add(cond_riga)
            lista_loc_raw_debiti.Add(cond_riga)
        Next

        lista_loc_deb = New List(Of riga_condizioni_competenza)

        For Each cond_riga In CType(tassi_debito_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))
            lista_loc_deb.Add(cond_riga)
        Next

        ' The debit series produced here becomes the analysis form's first list argument.
        calcolatore_banca.Genera_master_tassi(lista_loc_cond, lista_loc_deb, False, lista_fidi)

        For Each val_riga In lista_loc_cond
            temp_param_lista.Add(val_riga)
        Next

        If lista_loc_deb.Count > 0 Then lista_loc_deb.Clear()
        lista_loc_deb = Nothing

        If lista_loc_cond.Count > 0 Then lista_loc_cond.Clear()
        ' Set back to Nothing so the next generation call starts from the same state as the first.
        lista_loc_cond = Nothing
        '----------------------------------------------------------------------------------
        lista_loc_cre = New List(Of riga_condizioni_competenza)

        For Each cond_riga In CType(tassi_credito_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))
            lista_loc_cre.Add(cond_riga)
        Next

        ' Same call for the credit grid, whose series is kept in lista_loc_raw_crediti.
        calcolatore_banca.Genera_master_tassi(lista_loc_cond, lista_loc_cre, False, lista_fidi)

        For Each val_riga In lista_loc_cond
            lista_loc_raw_crediti.Add(val_riga)
        Next

        If lista_loc_cre.Count > 0 Then lista_loc_cre.Clear()
        lista_loc_cre = Nothing

        If lista_loc_cond.Count > 0 Then lista_loc_cond.Clear()
        lista_loc_cond = Nothing
        '----------------------------------------------------------------------------------
        lista_loc_CMS = New List(Of riga_condizioni_competenza)

        For Each cond_riga In CType(CMS_DataGrid.DataSource, MyBindingList(Of riga_condizioni_competenza))
            lista_loc_CMS.Add(cond_riga)
        Next

        ' Same call for the CMS grid, whose series is kept in lista_loc_raw_CMS.
        calcolatore_banca.Genera_master_tassi(lista_loc_cond, lista_loc_CMS, False, lista_fidi)

        For Each val_riga In lista_loc_cond
            lista_loc_raw_CMS.Add(val_riga)
        Next

        If lista_loc_CMS.Count > 0 Then lista_loc_CMS.Clear()
        lista_loc_CMS = Nothing

        If lista_loc_cond.Count > 0 Then lista_loc_cond.Clear()
        lista_loc_cond = Nothing


        ' The arguments, in order: currency type, debit series, credit series, CMS series, then
        ' the raw fidi rows.
        analisi_frm = New Form_analisi_tassi(m_ricalcolatore.parametri.tipo_valuta, temp_param_lista, lista_loc_raw_crediti, lista_loc_raw_CMS, lista_loc_raw_debiti)

        ' ShowDialog blocks until the form closes. A form shown this way is not disposed when it
        ' closes, so Dispose is called here.
        analisi_frm.ShowDialog()
        analisi_frm.Dispose()


        If lista_fidi.Count > 0 Then lista_fidi.Clear()
        lista_fidi = Nothing

        If temp_param_lista.Count > 0 Then temp_param_lista.Clear()
        temp_param_lista = Nothing

        If lista_loc_raw_crediti.Count > 0 Then lista_loc_raw_crediti.Clear()
        lista_loc_raw_crediti = Nothing

        If lista_loc_raw_CMS.Count > 0 Then lista_loc_raw_CMS.Clear()
        lista_loc_raw_CMS = Nothing

        If lista_loc_raw_debiti.Count > 0 Then lista_loc_raw_debiti.Clear()
        lista_loc_raw_debiti = Nothing


        ' The grids are refreshed even though this handler changes no data.
        If TabControl.SelectedTab Is TabControl.TabPages("periodi_TabPage") Then

            RefreshDatagrids(periodicità_DataGridView, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("costi_TabPage") Then

            RefreshDatagrids(tassi_credito_DataGrid, False)
            RefreshDatagrids(tassi_debito_DataGrid, False)
            RefreshDatagrids(CMS_DataGrid, False)
            RefreshDatagrids(fidi_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("storni_TabPage") Then

            RefreshDatagrids(storni_DataGrid, False)

        End If

    End Sub

    ''' <summary>
    ''' Empties a grid completely: every row is disposed and removed first, then every column. A
    ''' grid with no rows or columns is left as it is.
    ''' </summary>
    Private Sub pulisci_griglia(ByVal l_DataGrid As DataGridView)

        Dim r_row As DataGridViewRow
        Dim colx As DataGridViewColumn

        If l_DataGrid.Rows.Count > 0 Then
            For Each r_row In l_DataGrid.Rows
                r_row.Dispose()
            Next
            ' Rows.Clear runs after the loop, so the loop never iterates a collection that is
            ' being emptied.
            l_DataGrid.Rows.Clear()
        End If

        If l_DataGrid.Columns.Count > 0 Then
            For Each colx In l_DataGrid.Columns
                colx.Dispose()
            Next
            ' Columns are removed only after the rows are gone.
            l_DataGrid.Columns.Clear()
        End If

    End Sub


End Class
