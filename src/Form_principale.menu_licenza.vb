' Handles the main form's menu and toolbar commands: editing historical-data tables, license
' management, opening, saving and resetting the project, and the usury examination. Editing a
' historical-data file reloads the usury thresholds and recomputes m_FLAG_ABILITAZIONE_USURA from
' that reload and the license type m_TIPO_LICENZA. The usury handler brings the account and the
' bank calculation up to date, then opens a modeless usury form and locks most of the main form's
' commands. reset_banca_usura clears the form reference and restores those commands. The three
' license handlers differ only in the mode passed to Form_codice_licenza.
#Region " Imports "

Imports CGSecurity


Imports System.IO
Imports System.Configuration



#End Region

Partial Public Class Form_principale
    Inherits System.Windows.Forms.Form


#Region " Controlli "

#End Region


#Region " Private members "

    ' Form collegate


    ' Componenti fondamentali


    ' Pannelli abilitati o disabilitati


#End Region


#Region " Shared members "

#End Region


#Region " Metodi relativi al menu "

    Private Sub TEGMContiAnticipiToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TEGMContiAnticipiToolStripMenuItem.Click

        ' MESSAGGIO_DATI_STORICI is shared by both historical-data handlers, so once the warning
        ' has been shown by either one, neither shows it again while the flag stays True.
        If Not MESSAGGIO_DATI_STORICI Then
            MsgBox("Le modifiche sui file dei dati storici sono permanenti. In caso di necessità, ELIMINARE i file modificati ed effettuare il ripristino dell'installazione per ricaricare i file originari.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
            MESSAGGIO_DATI_STORICI = True
        End If

        ' The path is built from the executable's startup folder, so the table is read from the
        ' installation directory and not from the current working directory.
        Dim location As String = Application.StartupPath + "\Dati storici\TEGM_ANTICIPI.txt"

        ' The thresholds are reloaded and the usury button recomputed only when Visualizza_file
        ' returns True; otherwise the flag and the button keep their previous state.
        If funzioni_generali.Visualizza_file(location, True) Then
            ' VB's And does not short-circuit, so Carica_soglie_usura runs for every license type.
            ' Example: license type 2 with a successful load gives True, while type 0 or 1 gives
            ' False even if the load succeeds.
            m_FLAG_ABILITAZIONE_USURA = (funzioni_tabelle.Carica_soglie_usura() And Not (m_TIPO_LICENZA = 0) And Not (m_TIPO_LICENZA = 1))
            Usura_Button.Enabled = m_FLAG_ABILITAZIONE_USURA
        End If

    End Sub

    ''' <summary>
    ''' Same flow as the advances table but for the CMS threshold file. It ends with the same
    ''' Carica_soglie_usura reload, so the usury flag is recomputed identically.
    ''' </summary>
    Private Sub SolgieUsuraCMSToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolgieUsuraCMSToolStripMenuItem.Click

        If Not MESSAGGIO_DATI_STORICI Then
            MsgBox("Le modifiche sui file dei dati storici sono permanenti. In caso di necessità, ELIMINARE i file modificati ed effettuare il ripristino dell'installazione per ricaricare i file originari.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
            MESSAGGIO_DATI_STORICI = True
        End If

        Dim location As String = Application.StartupPath + "\Dati storici\soglie_CMS.txt"

        If funzioni_generali.Visualizza_file(location, True) Then
            m_FLAG_ABILITAZIONE_USURA = (funzioni_tabelle.Carica_soglie_usura() And Not (m_TIPO_LICENZA = 0) And Not (m_TIPO_LICENZA = 1))
            Usura_Button.Enabled = m_FLAG_ABILITAZIONE_USURA
        End If

    End Sub


    ''' <summary>
    ''' Evaluated each time the drop-down opens, so the remove item always reflects the current
    ''' m_TIPO_LICENZA; it is disabled only for type 0.
    ''' </summary>
    Private Sub ToolStripMenuItem1_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.DropDownOpened
        RimuoviLicenzaToolStripMenuItem.Enabled = Not (m_TIPO_LICENZA = 0)
    End Sub

    ''' <summary>
    ''' Shows the license details that OnValidate reports: type, update count, expiry date, line
    ''' credit and optional customer warnings. Any validation failure ends in an error box instead
    ''' of the details.
    ''' </summary>
    Private Sub InformazioniToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InformazioniToolStripMenuItem1.Click

        Dim message As String = ""
        Dim type As Byte = 0
        Dim customer_info As String = ""
        Dim credito As Long = 0
        Dim aggiornamenti As Integer = 0
        ' Nothing for a DateTime is DateTime.MinValue, and that is what the message shows if
        ' OnValidate leaves scadenza unset.
        Dim scadenza As DateTime = Nothing

        ' On failure the message is checked for the deathtime error first, then the ultimate-time
        ' error, and anything else falls through to a generic box that quotes the message text.
        ' Each branch exits before any details are built.
        If Not ([Registry].OnValidate(0, 0, 0, False, credito, type, aggiornamenti, scadenza, message, customer_info)) Then

            If [Registry].IsDeathtimeValidationError(message) Then
                MsgBox("Il periodo di validità della licenza d'uso dell'applicazione è terminato, generare i nuovi codici e contattare il fornitore del software.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
                Exit Sub
            End If

            If [Registry].IsUltimatetimeValidationError(message) Then
                MsgBox(("L'applicazione non può essere utilizzata dopo il " + scadenza.ToString(variabili_globali.DTFI.ShortDatePattern)), MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
                Exit Sub
            End If

            MsgBox(("Errore nella lettura delle informazioni relative alla licenza." + vbNewLine + vbNewLine + "Messaggio di errore: " + message), MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
            Exit Sub

        End If

        ' LICENSE_NAME is indexed by the numeric license type returned by OnValidate.
        Dim infos As String = ("Tipo di licenza: " + [Registry].LICENSE_NAME(type))

        infos = (infos + (vbNewLine _
                    + ("Numero di aggiornamenti: " _
                        + (aggiornamenti.ToString _
                        + (vbNewLine _
                            + ("Scadenza della licenza: " + scadenza.ToString(variabili_globali.DTFI.ShortDatePattern)))))))

        ' Only types 3 and 4 get a credit line: type 3 prints the number (credito 500 gives
        ' "Credito di righe utilizzabili: 500"), type 4 prints "illimitato", and other types get
        ' none.
        If (type = 3) Then
            infos = (infos + (vbNewLine + "Credito di righe utilizzabili: " + credito.ToString))
        ElseIf (type = 4) Then
            infos = (infos + (vbNewLine + ("Credito di righe utilizzabili: " + "illimitato")))
        End If

        ' The warnings block, preceded by a blank line, is added only when OnValidate returned
        ' non-empty customer text.
        If Not String.IsNullOrEmpty(customer_info) Then
            infos = (infos + (vbNewLine + vbNewLine _
                        + ("Messaggi di avviso: " + (vbNewLine + customer_info))))
        End If

        MsgBox(infos, MsgBoxStyle.Information, stringhe_messaggi.MSG0x0000)

    End Sub

    Private Sub GeneraCodiceToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GeneraCodiceToolStripMenuItem.Click

        ' The current visuals are disposed before the modal license dialog opens. ShowDialog
        ' blocks until the dialog closes, so the handler finishes only afterwards.
        dispose_all_visuals()

        Dim dialog As New Form_codice_licenza(tipo_gestione_licenza.generazione)
        dialog.ShowDialog(Me)

    End Sub

    Private Sub AggiornaLicenzaToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AggiornaLicenzaToolStripMenuItem.Click

        dispose_all_visuals()

        Dim dialog As New Form_codice_licenza(tipo_gestione_licenza.aggiornamento)
        dialog.ShowDialog(Me)

    End Sub

    Private Sub RimuoviLicenzaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RimuoviLicenzaToolStripMenuItem.Click

        Dim username As String = ""
        Dim Nomefile As String = ""

        dispose_all_visuals()

        Dim dialog As New Form_codice_licenza(tipo_gestione_licenza.rimozione)
        dialog.ShowDialog(Me)

    End Sub


    Private Sub open_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles open_Button.Click
        inner_open("")
    End Sub


    Private Sub save_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles save_Button.Click
        inner_save()
    End Sub


    Private Sub reset_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles reset_Button.Click


        ' The prompt appears only when quarters exist and the project is unsaved. Cancel keeps the
        ' project, Yes saves then resets (a save that does not complete keeps the project), and No
        ' resets without saving.
        If ((m_conto_banca.get_trimestri_allocati().Count > 0) AndAlso Not FILE_SAVED) Then

            Dim res_msgbox As MsgBoxResult = MsgBox("Salvare le modifiche al progetto corrente (" + funzioni_generali.CalcolaNomeIntestazione(False) + ")?" + vbNewLine + vbNewLine + "Premere 'Si' per salvare il progetto corrente prima di procedere al reset totale. Premere 'No' per procedere al reset totale senza salvare il progetto corrente. Premere 'Annulla' per interrompere l'operazione di reset totale e rimanere sul progetto corrente.", _
                        MsgBoxStyle.YesNoCancel + _
                        MsgBoxStyle.Exclamation, _
                        stringhe_messaggi.MSG0x0000)

            If (res_msgbox = MsgBoxResult.Cancel) Then
                Exit Sub
            ElseIf (res_msgbox = MsgBoxResult.Yes) Then
                inner_save()
                If Not FILE_SAVED Then Exit Sub
            End If


        End If

        ' Reached when there are no allocated quarters, the project is already saved, the user
        ' chose No, or the Yes save completed.
        inner_reset()

    End Sub

    Private Sub Usura_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Usura_Button.Click

        ' Both calculation states are captured before any recalculation below, so Form_banca_usura
        ' receives the states as they were when the button was clicked, not as calcolo_bancario
        ' leaves them.
        Dim is_calcolato As Boolean = m_calcolatore_banca.IsCalcolato
        Dim is_calcolato_enucleato As Boolean = m_calcolatore_banca.IsCalcolatoEnucleato

        ' Se sono stati inseriti dei trimestri
        If (m_conto_banca.get_trimestri_allocati().Count = 0) Then
            MsgBox("Non ci sono trimestri inseriti (almeno nei dati di competenza) per esaminare i dati di usura.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
            Exit Sub
        End If

        ' Caricamento attuale dei dati bancari nel conto e controllo
        If Not m_conto_banca.IsConsistente() Then

            ' An inconsistent account needs both AggiornaConto and calcolo_bancario. Cancel here
            ' exits before the panels are disabled, so nothing needs restoring.
            If (MsgBox("Prima di esaminare i dati di usura è necessario procedere all'aggiornamento del conto storico complessivo e poi al calcolo bancario, vuoi continuare?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Cancel) Then
                Exit Sub
            End If

            ' Panels stay disabled during the update and the calculation, and every failure path
            ' calls Enable_panels before exiting so the form is never left locked.
            dispose_all_visuals()
            Disable_panels()

            If Not m_conto_banca.AggiornaConto(True) Then
                Enable_panels()
                Exit Sub
            End If

            If Not m_calcolatore_banca.calcolo_bancario(True, False, Nothing) Then
                Enable_panels()
                Exit Sub
            End If

        Else

            ' AndAlso means the question appears only when new quarters need an update; answering
            ' No continues with the existing account and calculation.
            If (m_conto_banca.NecessitaAggiornamento() AndAlso MsgBox("Il conto storico complessivo è aggiornato ma ci sono nuovi trimestri che non sono stati precedentemente considerati. Vuoi prima aggiornare il conto storico complessivo, per tenere conto di questi nuovi trimestri, e poi effettuare il calcolo bancario ed esaminare i dati di usura?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Yes) Then

                dispose_all_visuals()
                Disable_panels()

                If Not m_conto_banca.AggiornaConto(True) Then
                    Enable_panels()
                    Exit Sub
                End If

                If Not m_calcolatore_banca.calcolo_bancario(True, False, Nothing) Then
                    Enable_panels()
                    Exit Sub
                End If

            End If

        End If

        ' A fresh calculation is required when none exists or when the existing one is the
        ' enucleated kind. Cancel calls Enable_panels because an earlier branch may have disabled
        ' the panels.
        If Not m_calcolatore_banca.IsCalcolato OrElse m_calcolatore_banca.IsCalcolatoEnucleato Then

            If (MsgBox("Prima di esaminare i dati di usura è necessario procedere al calcolo bancario, vuoi continuare?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Cancel) Then
                Enable_panels()
                Exit Sub
            End If

            dispose_all_visuals()
            Disable_panels()

            If Not m_calcolatore_banca.calcolo_bancario(True, False, Nothing) Then
                Enable_panels()
                Exit Sub
            End If

        End If

        ' Optional review of the credit-line parameters; the modal dialog is disposed as soon as
        ' it closes, before the usury form is built.
        If (MsgBox("Vuoi verificare i dati di fido inseriti nei parametri di ricalcolo prima di esaminare i dati di usura?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Yes) Then

            Dim dialog As New Form_parametri_ricalcolo(m_ricalcolatore, m_calcolatore_banca, m_conto_banca)
            dialog.ShowDialog(Me)

            dialog.Dispose()
            dialog = Nothing

        End If

        ' Disattivazione dell'interfaccia principale
        Enable_panels()

        ' While the usury form is open, the menu, the data-entry and calculation buttons, and the
        ' other-functions group are disabled; only the view buttons are explicitly enabled.
        MenuPrincipale.Enabled = False
        Inserisci_trimestre_Button.Enabled = False
        Aggiornamento_conto_Button.Enabled = False
        calcolo_banca_Button.Enabled = False
        calcolo_banca_parametri_Button.Enabled = False
        ricalcolo_Button.Enabled = False
        ricalcolo_parametri_Button.Enabled = False

        visualizza_trimestre_Button.Enabled = True
        visualizzazione_conto_Button.Enabled = True
        visualizza_banca_conto_Button.Enabled = True
        visualizza_trimestre_Button.Enabled = True
        visualizza_ricalcolo_conto_Button.Enabled = True
        visualizzazione_ricalcolo_trimestre_Button.Enabled = True
        AltreFunzioni_GroupBox.Enabled = False

        ' DoEvents lets the pending enable/disable changes repaint before the usury form is
        ' constructed.
        Application.DoEvents()

        ' The form is modeless with this form as owner, and the reference is kept in m_form_usura.
        m_form_usura = New Form_banca_usura(m_conto_banca, m_ricalcolatore, m_calcolatore_banca, is_calcolato, is_calcolato_enucleato)
        m_form_usura.Show(Me)

    End Sub

    ''' <summary>
    ''' Re-enables the six command buttons locked by Usura_Button_Click; it does not touch
    ''' MenuPrincipale or AltreFunzioni_GroupBox. Passing True skips the panel step and leaves panel
    ''' state to the caller.
    ''' </summary>
    Public Sub reset_banca_usura(Optional ByVal skip_enable_panels As Boolean = False)

        m_form_usura = Nothing

        Inserisci_trimestre_Button.Enabled = True
        Aggiornamento_conto_Button.Enabled = True
        calcolo_banca_Button.Enabled = True
        calcolo_banca_parametri_Button.Enabled = True
        ricalcolo_Button.Enabled = True
        ricalcolo_parametri_Button.Enabled = True

        If Not skip_enable_panels Then
            m_panels_enabled = False
            Enable_panels()
        End If

        ' The usury button follows m_FLAG_ABILITAZIONE_USURA rather than being forced on, so the
        ' license type and threshold-load result still apply after the usury form closes.
        Usura_Button.Enabled = m_FLAG_ABILITAZIONE_USURA

    End Sub

#End Region


#Region " Altri metodi "

    Private Sub VisualizzaGuidaToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VisualizzaGuidaToolStripMenuItem.Click
        ' The guide location is read from the GuidaAlvaVikWebAddress key in the application
        ' settings and passed to Visualizza_file with False, unlike the historical tables, which
        ' pass True.
        Visualizza_file(ConfigurationManager.AppSettings("GuidaAlvaVikWebAddress"), False)
    End Sub

#End Region

End Class
