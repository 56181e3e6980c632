' Event handlers for a form that edits recalculation parameters: dates, capitalisation choices,
' rate imports and which tabs are shown. Almost every handler sets m_modified_controls. Edits that
' feed the period layout also call inner_PulisciGriglia, which empties the periodicity grid and
' shows griglia_Label. Clicking that label runs inner_AggiornaGriglia, which rebuilds the periods
' from the current control values. Cached copies of earlier values (the m_*_datePicker_date fields
' and the m_*_creditori_index fields) let handlers skip unchanged values and undo rejected
' choices. The import buttons replace imported data from the historical account and then refresh
' only the grids on the selected tab.
Imports System.Windows.Forms
Imports CG_gestione_errori
Imports System.ComponentModel
Imports System.Math


Partial Public Class Form_parametri_ricalcolo
    Inherits System.Windows.Forms.Form

#Region "Gestori controlli"

    ''' <summary>
    ''' Replaces the debt rates with imported data of type BOT_debito. If m_conto is not consistent,
    ''' the user must first agree to update it, and AggiornaConto(True) must succeed. If the user
    ''' cancels or the update returns False, the handler exits before anything is changed. If
    ''' m_conto is already consistent, a plain confirmation is asked instead.
    ''' </summary>
    Private Sub importa_debito_BOT_Button_Click(sender As System.Object, e As System.EventArgs) Handles importa_debito_BOT_Button.Click
        If Not m_conto.IsConsistente Then
            Select Case MsgBox("Prima di eliminare i dati di competenza presenti e importare quelli del conto storico è necessario procedere all'aggiornamento di quest'ultimo, vuoi continuare?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, stringhe_messaggi.MSG0x0000)
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
            ' A False result stops here, so the import never runs on an account that failed to
            ' update.
            If Not m_conto.AggiornaConto(True) Then Exit Sub
        Else
            Select Case MsgBox("Vuoi eliminare i dati di competenza presenti e importare quelli del conto storico (aggiornato)?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, stringhe_messaggi.MSG0x0000)
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If
        ' Reached only after confirmation. The file is marked unsaved and IsCalcolato is reset
        ' because any earlier result no longer matches the replaced rates.
        Form_principale.FILE_SAVED = False
        m_tassi_debito_datagrid.Use()
        m_ricalcolatore.IsCalcolato = False
        ' The only line that differs from importa_debito_Legali_Button_Click is the rate type
        ' passed here.
        m_tassi_debito_datagrid.Inserisci_competenze_da_BOT_Legali(m_conto, gestore_competenze_ricalcolo_datagrid.tipo_tasso.BOT_debito)
        ' Refreshes only the grids on the visible tab. Grids on other tabs are refreshed by
        ' TabControl_SelectedIndexChanged when their tab is selected.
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
    ''' Same confirmation, update and refresh steps as the BOT handler above, but imports rates of
    ''' type Legale into the same debt-rate grid manager.
    ''' </summary>
    Private Sub importa_debito_Legali_Button_Click(sender As System.Object, e As System.EventArgs) Handles importa_debito_Legali_Button.Click
        If Not m_conto.IsConsistente Then
            Select Case MsgBox("Prima di eliminare i dati di competenza presenti e importare quelli del conto storico è necessario procedere all'aggiornamento di quest'ultimo, vuoi continuare?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, stringhe_messaggi.MSG0x0000)
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
            If Not m_conto.AggiornaConto(True) Then Exit Sub
        Else
            Select Case MsgBox("Vuoi eliminare i dati di competenza presenti e importare quelli del conto storico (aggiornato)?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, stringhe_messaggi.MSG0x0000)
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If
        Form_principale.FILE_SAVED = False
        m_tassi_debito_datagrid.Use()
        m_ricalcolatore.IsCalcolato = False
        m_tassi_debito_datagrid.Inserisci_competenze_da_BOT_Legali(m_conto, gestore_competenze_ricalcolo_datagrid.tipo_tasso.Legale)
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
    ''' Same confirmation path as the rate imports, but the data goes through
    ''' m_ricalcolatore.parametri with tipo_competenza.CMS. Here Use is called on the CMS grid
    ''' manager after the import, while the debt handlers call Use before inserting.
    ''' </summary>
    Private Sub importa_CMS_Button_Click(sender As System.Object, e As System.EventArgs) Handles importa_CMS_Button.Click
        If Not m_conto.IsConsistente Then
            Select Case MsgBox("Prima di eliminare i dati di competenza presenti e importare quelli del conto storico è necessario procedere all'aggiornamento di quest'ultimo, vuoi continuare?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, stringhe_messaggi.MSG0x0000)
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
            If Not m_conto.AggiornaConto(True) Then Exit Sub
        Else
            Select Case MsgBox("Vuoi eliminare i dati di competenza presenti e importare quelli del conto storico (aggiornato)?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, stringhe_messaggi.MSG0x0000)
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If
        Form_principale.FILE_SAVED = False
        m_ricalcolatore.parametri.Importa_competenze_da_conto(tipo_competenza.CMS)
        m_CMS_datagrid.Use()
        m_ricalcolatore.IsCalcolato = False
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
    ''' Runs when focus leaves the creditor threshold picker. Two date rules apply in order: first
    ''' the date is moved to a quarter end, then, if it falls before soglia_passaggio_creditori, to
    ''' a year end. Quarterly post-threshold capitalisation is also blocked for such dates.
    ''' </summary>
    Private Sub soglia_creditori_DateTimePicker_Leave(sender As System.Object, e As System.EventArgs) Handles soglia_creditori_DateTimePicker.Leave
        Dim anno As Integer, quart As Byte
        ' An unchanged value (compared with the cached date) exits at once, so leaving the picker
        ' without editing shows no messages and keeps the grid.
        If DateTime.Compare(soglia_creditori_DateTimePicker.Value, m_creditori_datePicker_date) = 0 Then Exit Sub
        ' trova_trimestre_solare fills anno and quart for the chosen date. Any date that differs
        ' from data_fine_solare for that quarter is replaced by it, and the user is told the new
        ' date.
        dati_trimestre.trova_trimestre_solare(soglia_creditori_DateTimePicker.Value, anno, quart)
        If DateTime.Compare(soglia_creditori_DateTimePicker.Value, dati_trimestre.data_fine_solare(anno, quart)) <> 0 Then
            soglia_creditori_DateTimePicker.Value = dati_trimestre.data_fine_solare(anno, quart)
            MsgBox("Non coincidendo con la data di fine trimestre, la data di passaggio è stata spostata al " & soglia_creditori_DateTimePicker.Value.ToString(DTFI.ShortDatePattern), MsgBoxStyle.Exclamation, MSG0x0000)
        End If
        If DateTime.Compare(soglia_creditori_DateTimePicker.Value, m_calcolatore_banca.parametri.soglia_passaggio_creditori) < 0 Then
            ' Or (not OrElse) evaluates both tests, and the branch is taken unless the date is
            ' exactly 31 December. For example, 30/06/2005 below the threshold becomes 31/12/2005.
            If Not (soglia_creditori_DateTimePicker.Value.Month = 12) Or Not (soglia_creditori_DateTimePicker.Value.Day = 31) Then
                soglia_creditori_DateTimePicker.Value = New DateTime(soglia_creditori_DateTimePicker.Value.Year, 12, 31)
                MsgBox("Non coincidendo con la data di fine anno, necessaria in questo periodo, la data di passaggio è stata spostata al " & soglia_creditori_DateTimePicker.Value.ToString(DTFI.ShortDatePattern), MsgBoxStyle.Exclamation, MSG0x0000)
            End If
        End If
        ' Post-creditor index 1 (quarterly, per the message) is not allowed below the threshold,
        ' so it is forced to index 2. The cached index is updated too, so
        ' post_creditori_ComboBox_Validating sees no pending change and later reverts to 2 rather
        ' than to an older value.
        If DateTime.Compare(soglia_creditori_DateTimePicker.Value, m_calcolatore_banca.parametri.soglia_passaggio_creditori) < 0 AndAlso post_creditori_ComboBox.SelectedIndex = 1 Then
            MsgBox("E' stata rilevata una capitalizzazione post creditori trimestrale ma questo non è possibile, quindi è stata cambiata in capitalizzazione annuale. Spostare eventualmente la soglia di capitalizzazione dopo il " & m_calcolatore_banca.parametri.soglia_passaggio_creditori.ToString(DTFI.ShortDatePattern), MsgBoxStyle.Exclamation, MSG0x0000)
            post_creditori_ComboBox.SelectedIndex = 2
            m_post_creditori_index = post_creditori_ComboBox.SelectedIndex
        End If
        ' The cache stores the adjusted date, so the next Leave compares against what the picker
        ' now shows.
        m_creditori_datePicker_date = soglia_creditori_DateTimePicker.Value
        inner_PulisciGriglia()
        m_modified_controls = True
    End Sub

    ''' <summary>
    ''' Same quarter-end snapping as the creditor picker, without the year-end and combo rules.
    ''' </summary>
    Private Sub soglia_CMS_DateTimePicker_Leave(sender As System.Object, e As System.EventArgs) Handles soglia_CMS_DateTimePicker.Leave
        If DateTime.Compare(soglia_CMS_DateTimePicker.Value, m_CMS_datePicker_date) = 0 Then Exit Sub
        Dim anno As Integer, quart As Byte
        dati_trimestre.trova_trimestre_solare(soglia_CMS_DateTimePicker.Value, anno, quart)
        If DateTime.Compare(soglia_CMS_DateTimePicker.Value, dati_trimestre.data_fine_solare(anno, quart)) <> 0 Then
            soglia_CMS_DateTimePicker.Value = dati_trimestre.data_fine_solare(anno, quart)
            MsgBox("Non coincidendo con la data di fine trimestre, la data di passaggio è stata spostata al " & soglia_CMS_DateTimePicker.Value.ToString(DTFI.ShortDatePattern), MsgBoxStyle.Exclamation, MSG0x0000)
        End If
        m_CMS_datePicker_date = soglia_CMS_DateTimePicker.Value
        inner_PulisciGriglia()
        m_modified_controls = True
    End Sub

    ''' <summary>
    ''' Debtor threshold: only quarter-end snapping. The cache is updated after the adjustment.
    ''' </summary>
    Private Sub soglia_debitori_DateTimePicker_Leave(sender As System.Object, e As System.EventArgs) Handles soglia_debitori_DateTimePicker.Leave
        If DateTime.Compare(soglia_debitori_DateTimePicker.Value, m_debitori_datePicker_date) = 0 Then Exit Sub
        Dim anno As Integer, quart As Byte
        dati_trimestre.trova_trimestre_solare(soglia_debitori_DateTimePicker.Value, anno, quart)
        If DateTime.Compare(soglia_debitori_DateTimePicker.Value, dati_trimestre.data_fine_solare(anno, quart)) <> 0 Then
            soglia_debitori_DateTimePicker.Value = dati_trimestre.data_fine_solare(anno, quart)
            MsgBox("Non coincidendo con la data di fine trimestre, la data di passaggio è stata spostata al " & soglia_debitori_DateTimePicker.Value.ToString(DTFI.ShortDatePattern), MsgBoxStyle.Exclamation, MSG0x0000)
        End If
        m_debitori_datePicker_date = soglia_debitori_DateTimePicker.Value
        inner_PulisciGriglia()
        m_modified_controls = True
    End Sub

    ''' <summary>
    ''' Expenses threshold: only quarter-end snapping, the same as for CMS and debtors.
    ''' </summary>
    Private Sub soglia_spese_DateTimePicker_Leave(sender As System.Object, e As System.EventArgs) Handles soglia_spese_DateTimePicker.Leave
        If DateTime.Compare(soglia_spese_DateTimePicker.Value, m_spese_datePicker_date) = 0 Then Exit Sub
        Dim anno As Integer, quart As Byte
        dati_trimestre.trova_trimestre_solare(soglia_spese_DateTimePicker.Value, anno, quart)
        If DateTime.Compare(soglia_spese_DateTimePicker.Value, dati_trimestre.data_fine_solare(anno, quart)) <> 0 Then
            soglia_spese_DateTimePicker.Value = dati_trimestre.data_fine_solare(anno, quart)
            MsgBox("Non coincidendo con la data di fine trimestre, la data di passaggio è stata spostata al " & soglia_spese_DateTimePicker.Value.ToString(DTFI.ShortDatePattern), MsgBoxStyle.Exclamation, MSG0x0000)
        End If
        m_spese_datePicker_date = soglia_spese_DateTimePicker.Value
        inner_PulisciGriglia()
        m_modified_controls = True
    End Sub

    ''' <summary>
    ''' Moving focus to the other combo and back makes this combo lose focus, which raises its
    ''' Validating event. The check and the recording of the choice happen there, not here.
    ''' </summary>
    Private Sub ante_creditori_ComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ante_creditori_ComboBox.SelectionChangeCommitted
        post_creditori_ComboBox.Select()
        ante_creditori_ComboBox.Select()
    End Sub

    ''' <summary>
    ''' Index 1 is always rejected for ante-creditor capitalisation and reverted to the cached
    ''' index. e.Cancel is never set, so focus still moves on. Only a different, accepted index
    ''' clears the grid.
    ''' </summary>
    Private Sub ante_creditori_ComboBox_Validating(sender As Object, e As CancelEventArgs) Handles ante_creditori_ComboBox.Validating
        If ante_creditori_ComboBox.SelectedIndex = 1 Then
            MsgBox("E' stata scelta una capitalizzazione ante creditori trimestrale ma questo non è possibile, quindi non è stata modificata.", MsgBoxStyle.Exclamation, MSG0x0000)
            ante_creditori_ComboBox.SelectedIndex = m_ante_creditori_index
        ElseIf m_ante_creditori_index <> ante_creditori_ComboBox.SelectedIndex Then
            m_ante_creditori_index = ante_creditori_ComboBox.SelectedIndex
            inner_PulisciGriglia()
            m_modified_controls = True
        End If
    End Sub

    ''' <summary>
    ''' Same focus round-trip as the ante combo, so post_creditori_ComboBox_Validating runs right
    ''' after a committed choice.
    ''' </summary>
    Private Sub post_creditori_ComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles post_creditori_ComboBox.SelectionChangeCommitted
        ante_creditori_ComboBox.Select()
        post_creditori_ComboBox.Select()
    End Sub

    ''' <summary>
    ''' Index 1 is rejected only while the cached creditor threshold (the value last committed by
    ''' the picker's Leave handler) is earlier than soglia_passaggio_creditori. From that threshold
    ''' on, quarterly is accepted.
    ''' </summary>
    Private Sub post_creditori_ComboBox_Validating(sender As Object, e As CancelEventArgs) Handles post_creditori_ComboBox.Validating
        If post_creditori_ComboBox.SelectedIndex = 1 AndAlso DateTime.Compare(m_creditori_datePicker_date, m_calcolatore_banca.parametri.soglia_passaggio_creditori) < 0 Then
            MsgBox("E' stata scelta una capitalizzazione post creditori trimestrale ma questo non è possibile, quindi non è stata modificata. Spostare eventualmente la soglia di capitalizzazione dopo il " & m_calcolatore_banca.parametri.soglia_passaggio_creditori.ToString(DTFI.ShortDatePattern), MsgBoxStyle.Exclamation, MSG0x0000)
            post_creditori_ComboBox.SelectedIndex = m_post_creditori_index
        ElseIf m_post_creditori_index <> post_creditori_ComboBox.SelectedIndex Then
            m_post_creditori_index = post_creditori_ComboBox.SelectedIndex
            inner_PulisciGriglia()
            m_modified_controls = True
        End If
    End Sub

    ''' <summary>
    ''' The debtor combos have no validation or index cache: a committed choice clears the grid at
    ''' once. The focus round-trip matches the other combos.
    ''' </summary>
    Private Sub ante_debitori_ComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ante_debitori_ComboBox.SelectionChangeCommitted
        inner_PulisciGriglia()
        m_modified_controls = True
        post_debitori_ComboBox.Select()
        ante_debitori_ComboBox.Select()
    End Sub

    Private Sub post_debitori_ComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles post_debitori_ComboBox.SelectionChangeCommitted
        inner_PulisciGriglia()
        m_modified_controls = True
        ante_debitori_ComboBox.Select()
        post_debitori_ComboBox.Select()

    End Sub

    ''' <summary>
    ''' CMS choice index 1 forces quarterly capitalisation by checking the quarterly radio button
    ''' and disabling the annual one. Other indexes only re-enable the annual button and leave the
    ''' current check as it is. Changing Checked also raises the radio CheckedChanged handlers,
    ''' which clear the grid as well.
    ''' </summary>
    Private Sub ante_CMS_ComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ante_CMS_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
        If ante_CMS_ComboBox.SelectedIndex = 1 Then
            ante_trimestrale_RadioButton.Checked = True
            ante_annuale_RadioButton.Checked = False
            ante_annuale_RadioButton.Enabled = False
        Else
            ante_annuale_RadioButton.Enabled = True
        End If
        inner_PulisciGriglia()
        post_CMS_ComboBox.Select()
        ante_CMS_ComboBox.Select()
    End Sub

    ''' <summary>
    ''' Same rule as ante_CMS_ComboBox for the post-threshold radio pair.
    ''' </summary>
    Private Sub post_CMS_ComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles post_CMS_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
        If post_CMS_ComboBox.SelectedIndex = 1 Then
            post_trimestrale_RadioButton.Checked = True
            post_annuale_RadioButton.Checked = False
            post_annuale_RadioButton.Enabled = False
        Else
            post_annuale_RadioButton.Enabled = True
        End If
        inner_PulisciGriglia()
        ante_CMS_ComboBox.Select()
        post_CMS_ComboBox.Select()
    End Sub

    ''' <summary>
    ''' Expenses combos, like the debtor ones, apply a committed choice directly with no rejected
    ''' values.
    ''' </summary>
    Private Sub ante_spese_ComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ante_spese_ComboBox.SelectionChangeCommitted
        inner_PulisciGriglia()
        m_modified_controls = True
        post_spese_ComboBox.Select()
        ante_spese_ComboBox.Select()
    End Sub

    Private Sub post_spese_ComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles post_spese_ComboBox.SelectionChangeCommitted
        inner_PulisciGriglia()
        m_modified_controls = True
        ante_spese_ComboBox.Select()
        post_spese_ComboBox.Select()
    End Sub

    ''' <summary>
    ''' The four capitalisation radio buttons decide ante_tipo and post_tipo in
    ''' inner_AggiornaGriglia, so any change invalidates the period grid. CheckedChanged fires for
    ''' both the button being checked and the one being unchecked.
    ''' </summary>
    Private Sub ante_trimestrale_RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ante_trimestrale_RadioButton.CheckedChanged
        inner_PulisciGriglia()
        m_modified_controls = True
    End Sub

    Private Sub ante_annuale_RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ante_annuale_RadioButton.CheckedChanged
        inner_PulisciGriglia()
        m_modified_controls = True
    End Sub

    Private Sub post_trimestrale_RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles post_trimestrale_RadioButton.CheckedChanged
        inner_PulisciGriglia()
        m_modified_controls = True
    End Sub

    Private Sub post_annuale_RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles post_annuale_RadioButton.CheckedChanged
        inner_PulisciGriglia()
        m_modified_controls = True
    End Sub

    ''' <summary>
    ''' The four ricalc_capital_var checkboxes are passed to Definisci_periodi, so toggling any of
    ''' them clears the grid.
    ''' </summary>
    Private Sub ricalc_capital_var_CMS_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ricalc_capital_var_CMS_CheckBox.CheckedChanged
        inner_PulisciGriglia()
        m_modified_controls = True
    End Sub

    Private Sub ricalc_capital_var_creditori_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ricalc_capital_var_creditori_CheckBox.CheckedChanged
        inner_PulisciGriglia()
        m_modified_controls = True
    End Sub

    Private Sub ricalc_capital_var_spese_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ricalc_capital_var_spese_CheckBox.CheckedChanged
        inner_PulisciGriglia()
        m_modified_controls = True
    End Sub

    Private Sub ricalc_capital_var_debitori_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ricalc_capital_var_debitori_CheckBox.CheckedChanged
        inner_PulisciGriglia()
        m_modified_controls = True
    End Sub

    ''' <summary>
    ''' The ricalc_paga checkboxes and applica_rettifiche are not inputs to Definisci_periodi. They
    ''' only mark the form as modified and leave the grid as it is.
    ''' </summary>
    Private Sub ricalc_paga_deb_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ricalc_paga_deb_CheckBox.CheckedChanged
        m_modified_controls = True
    End Sub

    Private Sub ricalc_paga_CMS_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ricalc_paga_CMS_CheckBox.CheckedChanged
        m_modified_controls = True
    End Sub

    Private Sub ricalc_paga_spese_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ricalc_paga_spese_CheckBox.CheckedChanged
        m_modified_controls = True
    End Sub

    Private Sub applica_rettifiche_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles applica_rettifiche_CheckBox.CheckedChanged
        m_modified_controls = True
    End Sub

    ''' <summary>
    ''' Index 2 hides and disables the remittance-type combo, shows vedi_inserimento_Label, and
    ''' unchecks and disables the quarterly-rate checkbox. Other indexes restore visibility and
    ''' enabling but do not re-check that box.
    ''' </summary>
    Private Sub calcolo_creditori_ComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles calcolo_creditori_ComboBox.SelectionChangeCommitted
        If calcolo_creditori_ComboBox.SelectedIndex = 2 Then
            tipo_rimessa_cred_ComboBox.Enabled = False
            tipo_rimessa_cred_ComboBox.Visible = False
            vedi_inserimento_Label.Visible = True
            aliquota_cred_trimestre_CheckBox.Checked = False
            aliquota_cred_trimestre_CheckBox.Enabled = False
        Else
            tipo_rimessa_cred_ComboBox.Visible = True
            tipo_rimessa_cred_ComboBox.Enabled = True
            vedi_inserimento_Label.Visible = False
            aliquota_cred_trimestre_CheckBox.Enabled = True
        End If
        m_modified_controls = True
    End Sub

    Private Sub tipo_rimessa_cred_ComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles tipo_rimessa_cred_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
    End Sub

    Private Sub rimessa_prescritto_ComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles rimessa_prescritto_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
    End Sub

    Private Sub rimessa_decennio_ComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles rimessa_decennio_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
    End Sub

    ''' <summary>
    ''' Both the 2013 simple-capitalisation box and the TUB annual box feed Definisci_periodi, so
    ''' they clear the grid.
    ''' </summary>
    Private Sub cap_semplice_2013_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles cap_semplice_2013_CheckBox.CheckedChanged
        inner_PulisciGriglia()
        m_modified_controls = True
    End Sub

    Private Sub cap_annuale_TUB_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles cap_annuale_TUB_CheckBox.CheckedChanged
        inner_PulisciGriglia()
        m_modified_controls = True
    End Sub

    ''' <summary>
    ''' Adds or removes condizioni_Tab to match the checkbox. The helpers below guard against adding
    ''' or removing it twice.
    ''' </summary>
    Private Sub ricalc_ex_sentenza_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ricalc_ex_sentenza_CheckBox.CheckedChanged
        If ricalc_ex_sentenza_CheckBox.Checked = False Then
            inner_Hide()
        Else
            inner_Show()
        End If
        m_modified_controls = True
    End Sub

    Private Sub aliquota_cred_trimestre_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles aliquota_cred_trimestre_CheckBox.CheckedChanged
        m_modified_controls = True
    End Sub

    Private Sub ridetermina_fido_inferiore_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ridetermina_fido_inferiore_CheckBox.CheckedChanged
        m_modified_controls = True
    End Sub

    Private Sub abilita_rettifiche_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles abilita_rettifiche_CheckBox.CheckedChanged
        m_modified_controls = True
    End Sub

    Private Sub saldo_disp_rettif_RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles saldo_disp_rettif_RadioButton.CheckedChanged
        m_modified_controls = True
    End Sub

    Private Sub saldo_disp_banca_RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles saldo_disp_banca_RadioButton.CheckedChanged
        m_modified_controls = True
    End Sub

    Private Sub saldo_disp_success_RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles saldo_disp_success_RadioButton.CheckedChanged
        m_modified_controls = True
    End Sub

    ''' <summary>
    ''' The extrafido combo and its label are visible only for scanning mode index 1.
    ''' </summary>
    Private Sub scansione_competenze_ComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles scansione_competenze_ComboBox.SelectionChangeCommitted
        If scansione_competenze_ComboBox.SelectedIndex = 1 Then
            pos_extrafido_ComboBox.Visible = True
            pos_extrafido_Label.Visible = True
        Else
            pos_extrafido_ComboBox.Visible = False
            pos_extrafido_Label.Visible = False
        End If
        m_modified_controls = True
    End Sub

    Private Sub pos_extrafido_ComboBox_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles pos_extrafido_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
    End Sub

    ''' <summary>
    ''' Only the cache and the modified flag are updated. inner_AggiornaGriglia reads
    ''' m_conto.ultima_data_possibile, not this picker, so this date does not clear the grid.
    ''' </summary>
    Private Sub data_prescrizione_Date_TimePicker_Leave(sender As System.Object, e As System.EventArgs) Handles data_prescrizione_Date_TimePicker.Leave
        If DateTime.Compare(data_prescrizione_Date_TimePicker.Value, m_prescrizione_datePicker_date) = 0 Then Exit Sub
        m_prescrizione_datePicker_date = data_prescrizione_Date_TimePicker.Value

        m_modified_controls = True
    End Sub

    ''' <summary>
    ''' Refreshes the grids of the tab just selected. The import handlers and inner_AggiornaGriglia
    ''' repeat this same branch list.
    ''' </summary>
    Private Sub TabControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl.SelectedIndexChanged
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
#End Region

#Region "Funzioni interne"

    ''' <summary>
    ''' A page count above 3 is taken to mean condizioni_Tab is present, so removal happens at most
    ''' once. Show uses the opposite test, and the re-added page goes to the end of the tab list.
    ''' </summary>
    Private Sub inner_Hide()
        If TabControl.TabPages.Count > 3 Then TabControl.TabPages.Remove(condizioni_Tab)
    End Sub

    Private Sub inner_Show()
        If TabControl.TabPages.Count <= 3 Then TabControl.TabPages.Add(condizioni_Tab)
    End Sub

    ''' <summary>
    ''' Invalidates the period layout: the grid is emptied and griglia_Label is shown so the user
    ''' can click it to rebuild.
    ''' </summary>
    Private Sub inner_PulisciGriglia()
        dati_ricalcolo.Pulisci_Griglia(periodicità_DataGridView)
        griglia_Label.Show()
    End Sub

    ''' <summary>
    ''' Rebuilds the period grid from the current control values. It finds the first quarter to
    ''' recalculate and the capitalisation quarter of the last possible date. Definisci_periodi
    ''' builds four period lists (CMS, credit, debit, expenses), and AggiornaGrigliaPeriodicità
    ''' writes them into the grid.
    ''' </summary>
    Private Sub inner_AggiornaGriglia()
        Dim scalare_periodi_ricalc_var_credito As List(Of dati_periodo) = Nothing
        Dim scalare_periodi_ricalc_var_debito As List(Of dati_periodo) = Nothing
        Dim scalare_periodi_ricalc_var_CMS As List(Of dati_periodo) = Nothing
        Dim scalare_periodi_ricalc_var_spese As List(Of dati_periodo) = Nothing
        Dim anno_soglia As Integer, quarto_soglia As Byte, ante_tipo, post_tipo As tipo_capitalizzazione
        ' The label is hidden first, since the grid is about to match the controls again.
        griglia_Label.Hide()
        ' Checked quarterly radio buttons map to tipo_capitalizzazione.trimestrale; anything else
        ' means annual.
        If ante_trimestrale_RadioButton.Checked Then ante_tipo = tipo_capitalizzazione.trimestrale Else ante_tipo = tipo_capitalizzazione.annuale
        If post_trimestrale_RadioButton.Checked Then post_tipo = tipo_capitalizzazione.trimestrale Else post_tipo = tipo_capitalizzazione.annuale
        ' Start quarter used when m_conto is Nothing or has no allocated quarters: 1995, quarter
        ' 1.
        Dim anno_ricalcolo As Integer = 1995
        Dim quarto_ricalcolo As Byte = 1
        If Not IsNothing(m_conto) Then
            Dim lista_trimestri As List(Of dati_trimestre) = m_conto.get_trimestri_allocati()
            If Not IsNothing(lista_trimestri) AndAlso lista_trimestri.Count > 0 Then
                ' The start is the first allocated quarter. If the account is consistent and its
                ' first scalare entry has an earlier valuta, the start moves back to the quarter
                ' that trova_trimestre_solare returns for that valuta. For example, a first
                ' quarter of 2001/1 with a first valuta in 2000 gives a start in 2000.
                anno_ricalcolo = lista_trimestri(0).anno
                quarto_ricalcolo = lista_trimestri(0).quarto
                If m_conto.IsConsistente AndAlso Not IsNothing(m_conto.lista_scalare) AndAlso m_conto.lista_scalare.Count > 0 Then
                    If DateTime.Compare(m_conto.lista_scalare(0).valuta, dati_trimestre.data_inizio_solare(anno_ricalcolo, quarto_ricalcolo)) < 0 Then dati_trimestre.trova_trimestre_solare(m_conto.lista_scalare(0).valuta, anno_ricalcolo, quarto_ricalcolo)
                End If
            End If
            lista_trimestri = Nothing
        End If
        ' The end of the layout comes from the account's last possible date. anno_soglia and
        ' quarto_soglia receive the capitalisation quarter that contains it.
        Dim data_prescrizione As Date = m_conto.ultima_data_possibile
        calcolatore_banca.trova_trimestre_capitalizzazione(data_prescrizione, anno_soglia, quarto_soglia)

        ' The four lists start as Nothing, and AggiornaGrigliaPeriodicità reads them as they stand
        ' after this call. The ante, threshold and post groups are each ordered creditor, debtor,
        ' CMS, expenses, while the lists are ordered CMS, credit, debit, expenses. Keep both
        ' orders if you edit the arguments.
        dati_ricalcolo.Definisci_periodi(data_prescrizione, scalare_periodi_ricalc_var_CMS, scalare_periodi_ricalc_var_credito, scalare_periodi_ricalc_var_debito, _
                                         scalare_periodi_ricalc_var_spese, m_calcolatore_banca.parametri.soglia_passaggio_creditori, m_calcolatore_banca.parametri.capital_variazione_creditori, _
                                         ante_creditori_ComboBox.SelectedIndex, ante_debitori_ComboBox.SelectedIndex, ante_CMS_ComboBox.SelectedIndex, ante_spese_ComboBox.SelectedIndex, _
                                         soglia_creditori_DateTimePicker.Value, soglia_debitori_DateTimePicker.Value, soglia_CMS_DateTimePicker.Value, soglia_spese_DateTimePicker.Value, _
                                         post_creditori_ComboBox.SelectedIndex, post_debitori_ComboBox.SelectedIndex, post_CMS_ComboBox.SelectedIndex, post_spese_ComboBox.SelectedIndex, _
                                         ante_tipo, post_tipo, _
                                         ricalc_capital_var_creditori_CheckBox.Checked, ricalc_capital_var_debitori_CheckBox.Checked, _
                                         ricalc_capital_var_CMS_CheckBox.Checked, ricalc_capital_var_spese_CheckBox.Checked, _
                                         cap_semplice_2013_CheckBox.Checked, cap_annuale_TUB_CheckBox.Checked)
        dati_ricalcolo.AggiornaGrigliaPeriodicità(periodicità_DataGridView, scalare_periodi_ricalc_var_CMS, scalare_periodi_ricalc_var_credito, _
                                                  scalare_periodi_ricalc_var_debito, scalare_periodi_ricalc_var_spese, anno_ricalcolo, quarto_ricalcolo, anno_soglia, quarto_soglia)
        ' Lets pending window messages, such as repainting the refilled grid, be handled before
        ' the visible tab's grids are refreshed.
        Application.DoEvents()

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
        If Not IsNothing(scalare_periodi_ricalc_var_credito) Then
            If scalare_periodi_ricalc_var_credito.Count > 0 Then scalare_periodi_ricalc_var_credito.Clear()
            scalare_periodi_ricalc_var_credito = Nothing
        End If
        scalare_periodi_ricalc_var_credito = New List(Of dati_periodo)
        If Not IsNothing(scalare_periodi_ricalc_var_debito) Then
            If scalare_periodi_ricalc_var_debito.Count > 0 Then scalare_periodi_ricalc_var_debito.Clear()
            scalare_periodi_ricalc_var_debito = Nothing
        End If
        scalare_periodi_ricalc_var_debito = New List(Of dati_periodo)
        If Not IsNothing(scalare_periodi_ricalc_var_spese) Then
            If scalare_periodi_ricalc_var_spese.Count > 0 Then scalare_periodi_ricalc_var_spese.Clear()
            scalare_periodi_ricalc_var_spese = Nothing
        End If
        scalare_periodi_ricalc_var_spese = New List(Of dati_periodo)
        If Not IsNothing(scalare_periodi_ricalc_var_CMS) Then
            If scalare_periodi_ricalc_var_CMS.Count > 0 Then scalare_periodi_ricalc_var_CMS.Clear()
            scalare_periodi_ricalc_var_CMS = Nothing
        End If
        scalare_periodi_ricalc_var_CMS = New List(Of dati_periodo)

    End Sub
#End Region

    ''' <summary>
    ''' The label shown by inner_PulisciGriglia serves as the rebuild button for the period grid.
    ''' </summary>
    Private Sub griglia_Label_Click(sender As Object, e As EventArgs) Handles griglia_Label.Click
        inner_AggiornaGriglia()
    End Sub
End Class
