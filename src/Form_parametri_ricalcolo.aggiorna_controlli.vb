' Keeps a recalculation-settings form in step with the parameter object held by
' m_ricalcolatore.parametri. Aggiorna_controlli copies every stored setting into combo boxes,
' radio buttons, check boxes and date pickers, applying a few dependent enable and visibility
' rules, then rebinds and refreshes the grids and clears the modified flag. committ_data works the
' other way: it reads the controls back and hands them all to CommittData in one call, after
' marking the file unsaved and the recalculation stale. The currency handler commits pending edits
' before converting and reloads the form on every path. The other handlers either flag a user edit
' or import rate data into the grids after asking the user to confirm.
Imports AlvaVik.Costanti

Partial Public Class Form_parametri_ricalcolo
    Inherits Form

    ''' <summary>
    ''' Loads the form from the stored parameters. Most combo boxes take the parameter value
    ''' directly as SelectedIndex, so each combo's item order must match the values of its
    ''' parameter. Setting SelectedIndex in code does not raise SelectionChangeCommitted, so this
    ''' load does not trip the handlers that set m_modified_controls. The flag is also cleared
    ''' explicitly near the end.
    ''' </summary>
    Private Sub Aggiorna_controlli()
        Valuta_ComboBox.SelectedIndex = m_ricalcolatore.parametri.tipo_valuta
        ordinamento_data_ComboBox.SelectedIndex = m_ricalcolatore.parametri.ordinamento_data
        ordinamento_disponibili_ComboBox.SelectedIndex = m_ricalcolatore.parametri.ordinamento_disponibili
        ' This label shows the bank calculator's switch-over date for credits, formatted with
        ' DTFI's ShortDatePattern. The same date is used as the limit in the post-threshold check
        ' further down.
        creditori_Label.Text = m_calcolatore_banca.parametri.soglia_passaggio_creditori.ToString(DTFI.ShortDatePattern)
        debitori_liquidazione_ComboBox.SelectedIndex = m_ricalcolatore.parametri.liquidazione_debitori
        creditori_liquidazione_ComboBox.SelectedIndex = m_ricalcolatore.parametri.liquidazione_creditori
        CMS_liquidazione_ComboBox.SelectedIndex = m_ricalcolatore.parametri.liquidazione_cms
        saldi_CMS_ComboBox.SelectedIndex = m_ricalcolatore.parametri.saldi_cms
        ante_debitori_ComboBox.SelectedIndex = m_ricalcolatore.parametri.ante_capitalizzazione_debitori

        ' A stored quarterly ante-threshold value for credits is not displayed. Index 2 is forced
        ' instead, and the message says this means annual. The parameter itself is left unchanged
        ' here; it takes the annual value only when committ_data later reads this combo back.
        If m_ricalcolatore.parametri.ante_capitalizzazione_creditori = tipo_capitalizzazione.trimestrale Then
            ante_creditori_ComboBox.SelectedIndex = 2
            MsgBox("E' stata rilevata una capitalizzazione ante creditori trimestrale ma questo non è possibile, quindi è stata cambiata in capitalizzazione annuale.", MsgBoxStyle.Exclamation, MSG0x0000)
        Else
            ante_creditori_ComboBox.SelectedIndex = m_ricalcolatore.parametri.ante_capitalizzazione_creditori
        End If
        ' Records the index actually displayed, which is 2 after a forced change, rather than the
        ' stored parameter value.
        m_ante_creditori_index = ante_creditori_ComboBox.SelectedIndex

        ante_CMS_ComboBox.SelectedIndex = m_ricalcolatore.parametri.ante_capitalizzazione_cms
        ante_spese_ComboBox.SelectedIndex = m_ricalcolatore.parametri.ante_capitalizzazione_spese

        post_debitori_ComboBox.SelectedIndex = m_ricalcolatore.parametri.post_capitalizzazione_debitori
        ' The post-threshold quarterly value is rejected only when the credit capitalization
        ' threshold falls before the bank's switch-over date. For example, if the threshold is a
        ' year before that date and the setting is quarterly, the combo is forced to 2 and the
        ' user is told to move the threshold past that date. If the threshold is on or after that
        ' date, quarterly is kept.
        If m_ricalcolatore.parametri.post_capitalizzazione_creditori = tipo_capitalizzazione.trimestrale AndAlso m_ricalcolatore.parametri.soglia_capitalizzazione_creditori < m_calcolatore_banca.parametri.soglia_passaggio_creditori Then
            post_creditori_ComboBox.SelectedIndex = 2
            MsgBox("E' stata rilevata una capitalizzazione post creditori trimestrale ma questo non è possibile, quindi è stata cambiata in capitalizzazione annuale. Spostare eventualmente la soglia di capitalizzazione dopo il " & m_calcolatore_banca.parametri.soglia_passaggio_creditori.ToString(DTFI.ShortDatePattern), MsgBoxStyle.Exclamation, MSG0x0000)
        Else
            post_creditori_ComboBox.SelectedIndex = m_ricalcolatore.parametri.post_capitalizzazione_creditori
        End If
        ' Like the ante value above, this records the index shown after any forced change to
        ' annual.
        m_post_creditori_index = post_creditori_ComboBox.SelectedIndex
        post_CMS_ComboBox.SelectedIndex = m_ricalcolatore.parametri.post_capitalizzazione_cms
        post_spese_ComboBox.SelectedIndex = m_ricalcolatore.parametri.post_capitalizzazione_spese

        ' The radio pair follows the stored ante CMS period. Any value other than trimestrale
        ' shows annual.
        If m_ricalcolatore.parametri.ante_periodo_CMS = tipo_capitalizzazione.trimestrale Then
            ante_trimestrale_RadioButton.Checked = True
            ante_annuale_RadioButton.Checked = False
        Else
            ante_trimestrale_RadioButton.Checked = False
            ante_annuale_RadioButton.Checked = True
        End If
        ' This must run after the block above because it overrides it. When the ante CMS combo is
        ' at index 1, quarterly is forced and the annual option is disabled, whatever period was
        ' stored. Any other index enables the annual option again.
        If ante_CMS_ComboBox.SelectedIndex = 1 Then
            ante_trimestrale_RadioButton.Checked = True
            ante_annuale_RadioButton.Checked = False
            ante_annuale_RadioButton.Enabled = False
        Else
            ante_annuale_RadioButton.Enabled = True
        End If
        ' Post CMS period, set the same way as the ante pair.
        If m_ricalcolatore.parametri.post_periodo_CMS = tipo_capitalizzazione.trimestrale Then
            post_trimestrale_RadioButton.Checked = True
            post_annuale_RadioButton.Checked = False
        Else
            post_trimestrale_RadioButton.Checked = False
            post_annuale_RadioButton.Checked = True
        End If
        ' This override mirrors the ante one: post CMS index 1 locks the period to quarterly and
        ' disables the annual option.
        If post_CMS_ComboBox.SelectedIndex = 1 Then
            post_trimestrale_RadioButton.Checked = True
            post_annuale_RadioButton.Checked = False
            post_annuale_RadioButton.Enabled = False
        Else
            post_annuale_RadioButton.Enabled = True
        End If

        ' Each date picker is loaded and then its shown value is copied into a matching
        ' m_*_datePicker_date field, so the cache holds what the picker actually accepted. A
        ' stored date outside the picker's MinDate–MaxDate range makes the assignment throw
        ' ArgumentOutOfRangeException.
        soglia_debitori_DateTimePicker.Value = m_ricalcolatore.parametri.soglia_capitalizzazione_debitori
        m_debitori_datePicker_date = soglia_debitori_DateTimePicker.Value

        soglia_creditori_DateTimePicker.Value = m_ricalcolatore.parametri.soglia_capitalizzazione_creditori
        m_creditori_datePicker_date = soglia_creditori_DateTimePicker.Value

        soglia_CMS_DateTimePicker.Value = m_ricalcolatore.parametri.soglia_capitalizzazione_cms
        m_CMS_datePicker_date = soglia_CMS_DateTimePicker.Value

        soglia_spese_DateTimePicker.Value = m_ricalcolatore.parametri.soglia_capitalizzazione_spese
        m_spese_datePicker_date = soglia_spese_DateTimePicker.Value

        ricalc_capital_var_creditori_CheckBox.Checked = m_ricalcolatore.parametri.capital_variazione_creditori
        ricalc_capital_var_debitori_CheckBox.Checked = m_ricalcolatore.parametri.capital_variazione_debitori
        ricalc_capital_var_CMS_CheckBox.Checked = m_ricalcolatore.parametri.capital_variazione_cms
        ricalc_capital_var_spese_CheckBox.Checked = m_ricalcolatore.parametri.capital_variazione_spese
        ricalc_paga_deb_CheckBox.Checked = m_ricalcolatore.parametri.paga_debitori
        ricalc_paga_CMS_CheckBox.Checked = m_ricalcolatore.parametri.paga_cms
        ricalc_paga_spese_CheckBox.Checked = m_ricalcolatore.parametri.paga_spese
        applica_rettifiche_CheckBox.Checked = m_ricalcolatore.parametri.applica_rettifiche
        calcolo_creditori_ComboBox.SelectedIndex = m_ricalcolatore.parametri.calcolo_creditori
        tipo_rimessa_cred_ComboBox.SelectedIndex = m_ricalcolatore.parametri.tipo_rimessa_creditori
        rimessa_prescritto_ComboBox.SelectedIndex = m_ricalcolatore.parametri.rimessa_prescritto
        rimessa_decennio_ComboBox.SelectedIndex = m_ricalcolatore.parametri.rimessa_decennio
        ' Index 2 of the credit calculation mode hides and disables the remittance-type combo and
        ' shows the vedi_inserimento label. It also unchecks and disables the quarterly-rate check
        ' box, so the stored aliquota_creditori_trimestre is shown only for other modes.
        ' committ_data will send False for it while index 2 is selected.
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
            aliquota_cred_trimestre_CheckBox.Checked = m_ricalcolatore.parametri.aliquota_creditori_trimestre
            aliquota_cred_trimestre_CheckBox.Enabled = True
        End If
        cap_semplice_2013_CheckBox.Checked = m_ricalcolatore.parametri.cap_semplice_2013
        cap_annuale_TUB_CheckBox.Checked = m_ricalcolatore.parametri.cap_annuale_TUB
        ricalc_ex_sentenza_CheckBox.Checked = m_ricalcolatore.parametri.ricalcolo_ex_sentenza
        ' The limitation date is cached after loading, in the same way as the threshold dates
        ' above.
        data_prescrizione_Date_TimePicker.Value = m_ricalcolatore.parametri.data_prescrizione
        m_prescrizione_datePicker_date = data_prescrizione_Date_TimePicker.Value
        ridetermina_fido_inferiore_CheckBox.Checked = m_ricalcolatore.parametri.ridetermina_fido_inferiore
        abilita_rettifiche_CheckBox.Checked = m_ricalcolatore.parametri.abilita_controllo_rettifiche


        ' Exactly one of the three balance radio buttons is checked when utilizza_saldo matches
        ' one of the three values. A value matching none of them leaves the buttons as they were.
        If m_ricalcolatore.parametri.utilizza_saldo = tipo_utilizza_saldo.rettificato Then
            saldo_disp_rettif_RadioButton.Checked = True
            saldo_disp_banca_RadioButton.Checked = False
            saldo_disp_success_RadioButton.Checked = False
        ElseIf m_ricalcolatore.parametri.utilizza_saldo = tipo_utilizza_saldo.banca Then
            saldo_disp_rettif_RadioButton.Checked = False
            saldo_disp_banca_RadioButton.Checked = True
            saldo_disp_success_RadioButton.Checked = False
        ElseIf m_ricalcolatore.parametri.utilizza_saldo = tipo_utilizza_saldo.successivo Then
            saldo_disp_rettif_RadioButton.Checked = False
            saldo_disp_banca_RadioButton.Checked = False
            saldo_disp_success_RadioButton.Checked = True
        End If

        ' The extra-overdraft combo is loaded whatever the scan mode. It and its label are visible
        ' only when the competence scan combo is at index 1. committ_data sends its index even
        ' while it is hidden.
        scansione_competenze_ComboBox.SelectedIndex = m_ricalcolatore.parametri.scansione_competenze
        pos_extrafido_ComboBox.SelectedIndex = m_ricalcolatore.parametri.pos_extrafido_rettificato
        If scansione_competenze_ComboBox.SelectedIndex = 1 Then
            pos_extrafido_ComboBox.Visible = True
            pos_extrafido_Label.Visible = True
        Else
            pos_extrafido_ComboBox.Visible = False
            pos_extrafido_Label.Visible = False
        End If

        ' The tab control stays hidden while the five grid managers rebind through Use() and the
        ' ex-sentenza section is shown or hidden. It reappears only after the costi tab has been
        ' selected.
        TabControl.Hide()
        m_storni_datagrid.Use()
        m_tassi_debito_datagrid.Use()
        m_tassi_credito_datagrid.Use()
        m_CMS_datagrid.Use()
        m_fidi_datagrid.Use(Nothing, 1)

        ' inner_Hide and inner_Show are chosen from the ex-sentenza check box just loaded, not
        ' from the parameter read directly.
        If Not ricalc_ex_sentenza_CheckBox.Checked Then
            inner_Hide()
        Else
            inner_Show()
        End If
        TabControl.SelectedTab = TabControl.TabPages("costi_TabPage")
        TabControl.Show()
        ' The flag is cleared only after all controls and grids are loaded, so nothing done during
        ' the load counts as a user edit. The check boxes of the two rate grids are then refreshed
        ' from their managers.
        m_modified_controls = False
        m_tassi_debito_datagrid.Aggiorna_CheckBox()
        m_tassi_credito_datagrid.Aggiorna_CheckBox()
        ' Because the costi tab has just been selected, the costi branch is the one normally taken
        ' here. It refreshes the credit rate, debit rate, CMS and fidi grids.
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
    ''' Writes the form back to the parameters and returns CommittData's result. The file is marked
    ''' unsaved and the recalculation stale before the write, so both flags stay set even when
    ''' CommittData returns False. The currency is passed in by the caller rather than read from
    ''' Valuta_ComboBox, because the currency handler calls this after the combo has already moved
    ''' to the new currency.
    ''' </summary>
    Private Function committ_data(ByVal tipo_valuta As Byte) As Boolean
        Form_principale.FILE_SAVED = False
        m_ricalcolatore.IsCalcolato = False

        ' Only an edit in the fidi grid invalidates the bank calculator's fidi results. Edits to
        ' the other grids leave IsFidiCalcolati untouched.
        If m_fidi_datagrid.modified_controls Then
            m_calcolatore_banca.IsFidiCalcolati = False
        End If

        ' Each CMS period radio pair becomes an enum value, and annual is used whenever quarterly
        ' is not checked.
        Dim capitalizzazione_ante_periodo_CMS As tipo_capitalizzazione
        If ante_trimestrale_RadioButton.Checked Then
            capitalizzazione_ante_periodo_CMS = tipo_capitalizzazione.trimestrale
        Else
            capitalizzazione_ante_periodo_CMS = tipo_capitalizzazione.annuale
        End If

        Dim capitalizzazione_post_periodo_CMS As tipo_capitalizzazione
        If post_trimestrale_RadioButton.Checked Then
            capitalizzazione_post_periodo_CMS = tipo_capitalizzazione.trimestrale
        Else
            capitalizzazione_post_periodo_CMS = tipo_capitalizzazione.annuale
        End If

        ' The balance choice falls back to rettificato when neither the banca nor the successivo
        ' button is checked.
        Dim tipo_utilizza_saldo As tipo_utilizza_saldo
        If saldo_disp_banca_RadioButton.Checked Then
            tipo_utilizza_saldo = tipo_utilizza_saldo.banca
        ElseIf saldo_disp_success_RadioButton.Checked Then
            tipo_utilizza_saldo = tipo_utilizza_saldo.successivo
        Else
            tipo_utilizza_saldo = tipo_utilizza_saldo.rettificato
        End If

        ' The arguments must follow CommittData's parameter order exactly. Many neighbouring
        ' arguments share a type (SelectedIndex integers, Booleans, Dates), so a swapped pair
        ' would still compile. Note that liquidation and ante values go in
        ' creditori-before-debitori order here.
        Return m_ricalcolatore.parametri.CommittData(tipo_valuta, ordinamento_data_ComboBox.SelectedIndex, ordinamento_disponibili_ComboBox.SelectedIndex, creditori_liquidazione_ComboBox.SelectedIndex, debitori_liquidazione_ComboBox.SelectedIndex, CMS_liquidazione_ComboBox.SelectedIndex, saldi_CMS_ComboBox.SelectedIndex, ante_creditori_ComboBox.SelectedIndex, ante_debitori_ComboBox.SelectedIndex, ante_CMS_ComboBox.SelectedIndex, ante_spese_ComboBox.SelectedIndex, soglia_creditori_DateTimePicker.Value, soglia_debitori_DateTimePicker.Value, soglia_CMS_DateTimePicker.Value, soglia_spese_DateTimePicker.Value, post_creditori_ComboBox.SelectedIndex, post_debitori_ComboBox.SelectedIndex, post_CMS_ComboBox.SelectedIndex, post_spese_ComboBox.SelectedIndex, capitalizzazione_ante_periodo_CMS, capitalizzazione_post_periodo_CMS, ricalc_capital_var_creditori_CheckBox.Checked, ricalc_capital_var_debitori_CheckBox.Checked, ricalc_capital_var_CMS_CheckBox.Checked, ricalc_capital_var_spese_CheckBox.Checked, calcolo_creditori_ComboBox.SelectedIndex, aliquota_cred_trimestre_CheckBox.Checked, tipo_rimessa_cred_ComboBox.SelectedIndex, rimessa_prescritto_ComboBox.SelectedIndex, rimessa_decennio_ComboBox.SelectedIndex, ricalc_paga_deb_CheckBox.Checked, ricalc_paga_CMS_CheckBox.Checked, ricalc_paga_spese_CheckBox.Checked, applica_rettifiche_CheckBox.Checked, cap_semplice_2013_CheckBox.Checked, cap_annuale_TUB_CheckBox.Checked, ricalc_ex_sentenza_CheckBox.Checked, data_prescrizione_Date_TimePicker.Value, tipo_utilizza_saldo, scansione_competenze_ComboBox.SelectedIndex, ridetermina_fido_inferiore_CheckBox.Checked, abilita_rettifiche_CheckBox.Checked, pos_extrafido_ComboBox.SelectedIndex)
    End Function

    ''' <summary>
    ''' After the user confirms, every allocated quarter of m_conto has its storno charges set for
    ''' the recalculation. Per the prompt, they are set to the sum of the listed charges and
    ''' stornos, which cancels their effect. Cancel leaves every quarter untouched.
    ''' </summary>
    Private Sub AnnullamentoSpeseTrimestrali_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnnullamentoSpeseTrimestrali_Button.Click


        If MsgBox("Con questa operazione, negli elementi delle competenze di ciascun trimestre, le spese da stornare in ricalcolo saranno impostate al valore della somma di spese e storni riportati nel relativo elenco, in modo tale da annullare il loro effetto nel ricalcolo. Vuoi procedere?", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel, MSG0x0000) = Microsoft.VisualBasic.MsgBoxResult.Cancel Then
            Exit Sub
        End If

        For Each trimestre As dati_trimestre In m_conto.get_trimestri_allocati
            trimestre.Annulla_spese_trimestrali_in_ricalcolo()
        Next

    End Sub

    ''' <summary>
    ''' This reverses the cancellation above: after confirmation, each allocated quarter's storno
    ''' charges are reset to zero, so the charges count again in the recalculation.
    ''' </summary>
    Private Sub RipristinoSpeseTrimestrali_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RipristinoSpeseTrimestrali_Button.Click


        If MsgBox("Con questa operazione, negli elementi delle competenze di ciascun trimestre, le spese da stornare in ricalcolo saranno impostate a 0, in modo tale da ripristinare il loro effetto nel ricalcolo. Vuoi procedere?", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel, MSG0x0000) = Microsoft.VisualBasic.MsgBoxResult.Cancel Then
            Exit Sub
        End If

        For Each trimestre As dati_trimestre In m_conto.get_trimestri_allocati
            trimestre.Ripristina_spese_trimestrali_in_ricalcolo()
        Next

    End Sub

    ''' <summary>
    ''' The prompts show that index 0 means Lire and index 1 means Euro. Cancelling, a failed
    ''' pre-commit or a failed conversion each put the combo back to the other index and reload the
    ''' form, so the display matches whatever the parameters now hold. Success also ends with a
    ''' reload, which shows the converted values.
    ''' </summary>
    Private Sub Valuta_ComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Valuta_ComboBox.SelectionChangeCommitted
        If Valuta_ComboBox.SelectedIndex = 0 Then
            If MsgBox("E' stata richiesta una conversione di valuta da Euro a Lire, vuoi procedere?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, MSG0x0000) = Microsoft.VisualBasic.MsgBoxResult.Cancel Then
                Valuta_ComboBox.SelectedIndex = 1
                Aggiorna_controlli()
                Exit Sub
            End If
            If Me.modified_controls Then
                ' VALUTA_EURO is passed because pending edits were made before the switch, while
                ' the account was still in Euro. Saving them first keeps them from being lost or
                ' left unconverted.
                If Not Me.committ_data(VALUTA_EURO) Then
                    MsgBox("L'aggiornamento preventivo dei dati modificati nel presente conto non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
                    Valuta_ComboBox.SelectedIndex = 1
                    Aggiorna_controlli()
                    Exit Sub
                End If
            End If
            Form_principale.FILE_SAVED = False
            ' CambiaValuta is called with no target currency. Its Boolean result alone decides
            ' whether the form is rolled back.
            If Not m_ricalcolatore.parametri.CambiaValuta() Then
                MsgBox("L'aggiornamento della valuta in Lire non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
                Valuta_ComboBox.SelectedIndex = 1
                Aggiorna_controlli()
                Exit Sub
            End If
        Else
            If MsgBox("E' stata richiesta una conversione di valuta da Lire a Euro, vuoi procedere?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, MSG0x0000) = Microsoft.VisualBasic.MsgBoxResult.Cancel Then
                Valuta_ComboBox.SelectedIndex = 0
                Aggiorna_controlli()
                Exit Sub
            End If
            If Me.modified_controls Then
                ' This is the mirror of the Euro branch: edits made while in Lire are committed as
                ' VALUTA_LIRE before converting to Euro.
                If Not Me.committ_data(VALUTA_LIRE) Then
                    MsgBox("L'aggiornamento preventivo dei dati modificati nel presente conto non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
                    Valuta_ComboBox.SelectedIndex = 0
                    Aggiorna_controlli()
                    Exit Sub
                End If
            End If
            Form_principale.FILE_SAVED = False
            If Not m_ricalcolatore.parametri.CambiaValuta() Then
                MsgBox("L'aggiornamento della valuta in Euro non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
                Valuta_ComboBox.SelectedIndex = 0
                Aggiorna_controlli()
                Exit Sub
            End If
        End If
        ' This reload runs only when the conversion succeeded. The failure paths above reload and
        ' return on their own.
        Aggiorna_controlli()
    End Sub

    ''' <summary>
    ''' This and the handlers that follow only mark the form as edited. SelectionChangeCommitted is
    ''' raised by user choices, not by SelectedIndex set in code, so reloads do not trigger it.
    ''' </summary>
    Private Sub ordinamento_ComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ordinamento_data_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
    End Sub

    Private Sub ordinamento_disponibili_ComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ordinamento_disponibili_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
    End Sub

    Private Sub creditori_liquidazione_ComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles creditori_liquidazione_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
    End Sub

    Private Sub debitori_liquidazione_ComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles debitori_liquidazione_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
    End Sub

    Private Sub CMS_liquidazione_ComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS_liquidazione_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
    End Sub

    Private Sub saldi_CMS_ComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles saldi_CMS_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
    End Sub

    ''' <summary>
    ''' Importing credit rates from the account first checks that the account is consistent. If it
    ''' is not, the user may update it through AggiornaConto(True), and declining or a failed update
    ''' aborts with nothing changed. Otherwise the user confirms replacing the current rate data.
    ''' </summary>
    Private Sub importa_credito_Conto_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles importa_credito_conto_Button.Click


        If Not m_conto.IsConsistente Then
            If MsgBox("Prima di eliminare i dati di competenza presenti e importare quelli del conto storico è necessario procedere all'aggiornamento di quest'ultimo, vuoi continuare?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                If Not m_conto.AggiornaConto(True) Then
                    Exit Sub
                End If
            End If
        Else
            If MsgBox("Vuoi eliminare i dati di competenza presenti e importare quelli del conto storico (aggiornato)?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        ' The parameters import the account's credit rates before the grid manager rebinds with
        ' Use(), so the grid shows the imported rows. Reversing the order would bind the old data.
        Form_principale.FILE_SAVED = False
        m_ricalcolatore.parametri.Importa_competenze_da_conto(tipo_competenza.tasso_credito)
        m_tassi_credito_datagrid.Use()
        m_ricalcolatore.IsCalcolato = False

        ' Only the grids on the visible tab are refreshed. Grids on other tabs keep their current
        ' display until their tab is refreshed.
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
    ''' This uses the same consistency and confirmation gate as the account import. Here the grid
    ''' manager itself inserts the rows from m_conto with the BOT_credito rate type, so Use() is
    ''' called before the insert rather than after.
    ''' </summary>
    Private Sub importa_credito_BOT_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles importa_credito_BOT_Button.Click


        If Not m_conto.IsConsistente Then
            If MsgBox("Prima di eliminare i dati di competenza presenti e importare quelli del conto storico è necessario procedere all'aggiornamento di quest'ultimo, vuoi continuare?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                If Not m_conto.AggiornaConto(True) Then
                    Exit Sub
                End If
            End If
        Else
            If MsgBox("Vuoi eliminare i dati di competenza presenti e importare quelli del conto storico (aggiornato)?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        Form_principale.FILE_SAVED = False
        m_tassi_credito_datagrid.Use()
        m_ricalcolatore.IsCalcolato = False
        m_tassi_credito_datagrid.Inserisci_competenze_da_BOT_Legali(m_conto, gestore_competenze_ricalcolo_datagrid.tipo_tasso.BOT_credito)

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
    ''' This is the same sequence as the BOT import, but rows are inserted with the Legale rate type
    ''' into the credit rate grid.
    ''' </summary>
    Private Sub importa_credito_Legali_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles importa_credito_Legali_Button.Click


        If Not m_conto.IsConsistente Then
            If MsgBox("Prima di eliminare i dati di competenza presenti e importare quelli del conto storico è necessario procedere all'aggiornamento di quest'ultimo, vuoi continuare?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                If Not m_conto.AggiornaConto(True) Then
                    Exit Sub
                End If
            End If
        Else
            If MsgBox("Vuoi eliminare i dati di competenza presenti e importare quelli del conto storico (aggiornato)?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        Form_principale.FILE_SAVED = False
        m_tassi_credito_datagrid.Use()
        m_ricalcolatore.IsCalcolato = False

        m_tassi_credito_datagrid.Inserisci_competenze_da_BOT_Legali(m_conto, gestore_competenze_ricalcolo_datagrid.tipo_tasso.Legale)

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
    ''' This mirrors the credit import from the account but targets debit rates: the parameters
    ''' import tasso_debito data, then the debit grid rebinds and the visible grids are refreshed.
    ''' </summary>
    Private Sub importa_debito_Conto_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles importa_debito_Button.Click


        If Not m_conto.IsConsistente Then
            If MsgBox("Prima di eliminare i dati di competenza presenti e importare quelli del conto storico è necessario procedere all'aggiornamento di quest'ultimo, vuoi continuare?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                If Not m_conto.AggiornaConto(True) Then
                    Exit Sub
                End If
            End If
        Else
            If MsgBox("Vuoi eliminare i dati di competenza presenti e importare quelli del conto storico (aggiornato)?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        Form_principale.FILE_SAVED = False
        m_ricalcolatore.parametri.Importa_competenze_da_conto(tipo_competenza.tasso_debito)
        m_tassi_debito_datagrid.Use()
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

End Class
