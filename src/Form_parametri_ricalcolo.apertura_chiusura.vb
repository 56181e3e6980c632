' Lets the user edit the recalculation parameters of an account and decide whether to keep them.
' The constructor stores the recalculator, bank calculator and account, then fills every combo box
' from the static lists of the data classes and bounds the date pickers. Load builds one grid
' manager per grid and binds each to m_ricalcolatore.parametri. OK, Annulla and the window's own
' close box each end the form in a different way, and the forced_closure flag tells the
' FormClosing handler which path was taken. modified_controls merges the form's own flag with the
' flags of the grid managers.
Imports System.Windows.Forms

Partial Public Class Form_parametri_ricalcolo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Form-level change flag and the starting value of modified_controls, before any grid
    ''' manager's flag is OR-ed in.
    ''' </summary>
    Private m_modified_controls As Boolean = False
    ''' <summary>
    ''' Stays True unless OK or Annulla cleared it, so FormClosing treats the close as unplanned and
    ''' warns about unsaved edits.
    ''' </summary>
    Private forced_closure As Boolean = True

    ''' <summary>
    ''' The three objects are kept in fields because Load later binds every grid to
    ''' m_ricalcolatore.parametri.
    ''' </summary>
    Public Sub New(ByVal l_ricalcolatore As ricalcolatore, ByVal l_calcolatore_banca As calcolatore_banca, ByVal l_conto As dati_conto)

        m_conto = l_conto
        m_ricalcolatore = l_ricalcolatore
        m_calcolatore_banca = l_calcolatore_banca

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' All three settlement combos get the same items in the same order, so a given index means
        ' the same type in each.
        For Each tipo_liquidazione In dati_trimestre.elenco_tipo_liquidazione_antergata()
            debitori_liquidazione_ComboBox.Items.Add(tipo_liquidazione)
            creditori_liquidazione_ComboBox.Items.Add(tipo_liquidazione)
            CMS_liquidazione_ComboBox.Items.Add(tipo_liquidazione)
        Next
        For Each tipo_saldo_CMS In dati_trimestre.elenco_tipo_saldi_CMS()
            saldi_CMS_ComboBox.Items.Add(tipo_saldo_CMS)
        Next
        ' The eight ante and post capitalisation combos share one list, so their indices match
        ' each other.
        For Each tipo_capitalizzazione In dati_ricalcolo.elenco_tipo_capitalizzazione()
            ante_debitori_ComboBox.Items.Add(tipo_capitalizzazione)
            ante_creditori_ComboBox.Items.Add(tipo_capitalizzazione)
            ante_CMS_ComboBox.Items.Add(tipo_capitalizzazione)
            ante_spese_ComboBox.Items.Add(tipo_capitalizzazione)

            post_debitori_ComboBox.Items.Add(tipo_capitalizzazione)
            post_creditori_ComboBox.Items.Add(tipo_capitalizzazione)
            post_CMS_ComboBox.Items.Add(tipo_capitalizzazione)
            post_spese_ComboBox.Items.Add(tipo_capitalizzazione)
        Next
        For Each tipo_ordinamento_data In dati_ricalcolo.elenco_tipo_ordinamento_data()
            ordinamento_data_ComboBox.Items.Add(tipo_ordinamento_data)
        Next
        For Each tipo_ordinamento_disponibili In dati_ricalcolo.elenco_tipo_saldi_disponibili()
            ordinamento_disponibili_ComboBox.Items.Add(tipo_ordinamento_disponibili)
        Next
        For Each tipo_calcolo_creditori In dati_ricalcolo.elenco_calcolo_creditori()
            calcolo_creditori_ComboBox.Items.Add(tipo_calcolo_creditori)
        Next
        For Each tipo_rimesse In riga_movimenti.elenco_tipo_rimesse()
            tipo_rimessa_cred_ComboBox.Items.Add(tipo_rimesse)
        Next
        For Each tipo_rimessa_pagata_prescritta In dati_ricalcolo.elenco_rimessa_pagata_prescritta()
            rimessa_prescritto_ComboBox.Items.Add(tipo_rimessa_pagata_prescritta)
        Next
        For Each tipo_rimessa_pagata_decennio In dati_ricalcolo.elenco_rimessa_pagata_decennio()
            rimessa_decennio_ComboBox.Items.Add(tipo_rimessa_pagata_decennio)
        Next
        For Each tipo_scansione In dati_ricalcolo.elenco_tipo_scansione_competenze()
            scansione_competenze_ComboBox.Items.Add(tipo_scansione)
        Next
        For Each tipo_pos_extra_rettificato In dati_ricalcolo.elenco_tipo_posizione_extra_rettificato()
            pos_extrafido_ComboBox.Items.Add(tipo_pos_extra_rettificato)
        Next

        ' Every date picker is limited to 1900–2100, and WinForms rejects any Value assigned
        ' outside MinDate and MaxDate.
        soglia_debitori_DateTimePicker.MinDate = New Date(1900, 1, 1)
        soglia_creditori_DateTimePicker.MinDate = New Date(1900, 1, 1)
        soglia_CMS_DateTimePicker.MinDate = New Date(1900, 1, 1)
        soglia_spese_DateTimePicker.MinDate = New Date(1900, 1, 1)
        soglia_debitori_DateTimePicker.MaxDate = New Date(2100, 12, 31)
        soglia_creditori_DateTimePicker.MaxDate = New Date(2100, 12, 31)
        soglia_CMS_DateTimePicker.MaxDate = New Date(2100, 12, 31)
        soglia_spese_DateTimePicker.MaxDate = New Date(2100, 12, 31)
        data_prescrizione_Date_TimePicker.MinDate = New Date(1900, 1, 1)
        data_prescrizione_Date_TimePicker.MaxDate = New Date(2100, 12, 31)

        ' Looks the page up by its key; if no page has that key, the indexer returns Nothing.
        condizioni_Tab = TabControl.TabPages("condizioni_TabPage")

    End Sub

    Private Sub Form_trimestre_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = "Parametri di ricalcolo" & funzioni_generali.CalcolaNomeIntestazione(True)

        ' Reset on each load, so any close not started by OK or Annulla counts as unplanned.
        forced_closure = True
        ' The managers are created here and set to Nothing in FormClosing, which is why
        ' modified_controls checks each one for Nothing.
        m_storni_datagrid = New gestore_storni_datagrid(storni_DataGrid)
        ' One manager class serves the debit-rate, credit-rate and CMS grids, told apart by the
        ' tipo_competenza argument.
        m_tassi_debito_datagrid = New gestore_competenze_ricalcolo_datagrid(tassi_debito_DataGrid, tipo_competenza.tasso_debito)
        m_tassi_credito_datagrid = New gestore_competenze_ricalcolo_datagrid(tassi_credito_DataGrid, tipo_competenza.tasso_credito)
        m_CMS_datagrid = New gestore_competenze_ricalcolo_datagrid(CMS_DataGrid, tipo_competenza.CMS)
        m_fidi_datagrid = New gestore_fidi_datagrid(fidi_DataGrid, tipo_competenza.CMS)
        Me.m_storni_datagrid.Bind(m_ricalcolatore.parametri, False)
        Me.m_tassi_debito_datagrid.Bind(m_ricalcolatore.parametri, False)
        Me.m_tassi_credito_datagrid.Bind(m_ricalcolatore.parametri, False)
        Me.m_CMS_datagrid.Bind(m_ricalcolatore.parametri, False)

        Me.m_fidi_datagrid.Bind(m_ricalcolatore.parametri, False)

        ' Controls are updated only after all five grids are bound, then the grids are refreshed.
        Me.Aggiorna_controlli()

        funzioni_generali.RefreshDatagrids(Me, True)

        ' Focus ends on dummy_Button, the last one selected.
        Me.Button_OK.Select()
        Me.dummy_Button.Select()

    End Sub

    Private Sub Form_trimestre_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Form.Close called from code also reports UserClosing, so the flag is what separates the
        ' close box from the buttons. For example, closing with the X after editing a grid gives
        ' UserClosing, forced_closure True and modified True, so the warning appears. OK and
        ' Annulla set the flag False, so they skip it.
        If ((e.CloseReason = CloseReason.UserClosing) And (forced_closure)) AndAlso modified_controls() Then

            MsgBox("Le ultime modifche inserite sono andate perse.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
            m_ricalcolatore.parametri.FlushStorniBindingList()
            m_ricalcolatore.parametri.FlushCostiBindingLists()
            m_ricalcolatore.parametri.FlushFidiBindingList()

        End If
        ' Cleared only after the check above, because modified_controls reads these managers.
        m_storni_datagrid = Nothing
        m_tassi_debito_datagrid = Nothing
        m_tassi_credito_datagrid = Nothing
        m_CMS_datagrid = Nothing
        m_fidi_datagrid = Nothing
    End Sub

    Private Sub Button_Annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Annulla.Click
        If modified_controls() Then
            ' Choosing Cancel leaves the form open with its edits in place.
            If MsgBox("Continuando tutte le modifiche inserite saranno perse. Vuoi procedere?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Ok Then

                m_ricalcolatore.parametri.FlushStorniBindingList()
                m_ricalcolatore.parametri.FlushCostiBindingLists()
                m_ricalcolatore.parametri.FlushFidiBindingList()
                Me.forced_closure = False
                Me.Close()
            End If
        Else
            Me.forced_closure = False
            Me.Close()
        End If
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        ' On Mono the form stays open when Fine_modifica returns False.
        If SU_MONO AndAlso Not riga_nuova_Mono.Fine_modifica(Me) Then Exit Sub
        If modified_controls() Then
            If Not committ_data(CByte(Me.Valuta_ComboBox.SelectedIndex)) Then
                ' On failure the message is shown, and the form still closes below without a
                ' second warning.
                MsgBox("L'aggiornamento dei dati inseriti non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
            End If
        End If
        Me.forced_closure = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' ORs the form flag with each manager that still exists. For example, a form flag of False and
    ''' a fidi grid flag of True give True. Once FormClosing has cleared the managers, only
    ''' m_modified_controls counts.
    ''' </summary>
    Private Function modified_controls() As Boolean
        modified_controls = m_modified_controls
        If Not IsNothing(Me.m_storni_datagrid) Then
            modified_controls = modified_controls Or Me.m_storni_datagrid.modified_controls
        End If
        If Not IsNothing(Me.m_tassi_debito_datagrid) Then
            modified_controls = modified_controls Or Me.m_tassi_debito_datagrid.modified_controls
        End If
        If Not IsNothing(Me.m_tassi_credito_datagrid) Then
            modified_controls = modified_controls Or Me.m_tassi_credito_datagrid.modified_controls
        End If
        If Not IsNothing(Me.m_CMS_datagrid) Then
            modified_controls = modified_controls Or Me.m_CMS_datagrid.modified_controls
        End If
        If Not IsNothing(Me.m_fidi_datagrid) Then
            modified_controls = modified_controls Or Me.m_fidi_datagrid.modified_controls
        End If

    End Function

    ' Mono: the activation and the close box, as riga_nuova_Mono.Messaggio_della_finestra says.
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Every window message is routed through Messaggio_della_finestra, which is handed the
        ' base WndProc as a delegate.
        riga_nuova_Mono.Messaggio_della_finestra(Me, m, AddressOf MyBase.WndProc)
    End Sub

End Class
