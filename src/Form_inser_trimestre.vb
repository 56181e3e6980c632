' Edits one quarter (year and quarter number) of an account. The constructor stores the account,
' year and quarter, detaches two tab pages and fills the choice lists, and Load then wraps each
' grid and text box in a gestore_* helper before calling aggiorna_trimestre. OK, Salva and Carica
' all commit edits through committ_data when controls are modified; Salva and Carica act only on
' the selected tab. The forced_closure and now_allocated flags, set by the buttons, tell the
' FormClosing handler whether to discard unsaved edits with a warning and whether to dispose a
' quarter that was never changed.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO

Partial Public Class Form_inser_trimestre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents here; Load wraps it in a gestore_valuta_TextBox that uses the same
    ''' speseToolTip as speseUsura_TextBox.
    ''' </summary>
    Private WithEvents speseNoRicalc_TextBox As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Shared, so this single value is common to every open instance of the form rather than held
    ''' per window.
    ''' </summary>
    Private Shared m_last_trimestre As dati_trimestre = Nothing

    ''' <summary>
    ''' The three arguments are only stored here; Load later reads m_anno and m_quarto to set the
    ''' year and quarter up-down controls.
    ''' </summary>
    Public Sub New(ByVal lconto As dati_conto, ByVal lanno As Integer, ByVal lquarto As Byte)

        Me.m_modified_controls = False
        ' Starts true so that any close before OK or Annulla runs is treated by FormClosing as a
        ' user close that may discard edits.
        Me.forced_closure = True

        m_conto = lconto
        m_anno = lanno
        m_quarto = lquarto

        InitializeComponent()

        ' The pages are fetched by key and kept in fields before two of them are removed, so Salva
        ' and Carica can still compare SelectedTab against these references.
        m_movimenti_tab = TabControl.TabPages("movimenti_TabPage")
        m_scalare_tab = TabControl.TabPages("scalare_TabPage")
        m_competenze_tab = TabControl.TabPages("competenze_TabPage")

        TabControl.TabPages.Remove(m_movimenti_tab)
        TabControl.TabPages.Remove(m_scalare_tab)

        Dim val As Integer
        Dim lmax As Integer

        ' lmax caps the index of the last settlement type offered. With lmax = 1 the loop below
        ' adds entries 0 and 1 and then stops, so two entries; 999 in practice means the whole
        ' list.
        If ABILITA_OPZIONI_AVANZATE Then
            lmax = 999
        Else
            lmax = 1
            'in modalità normale si mostrano solo i primi tipi di liquidazione,
            'a meno che un trimestre già allocato ne usi altri
            For Each elem In m_conto.get_trimestri_allocati
                ' If any allocated quarter already uses a settlement type above 1 on any of its
                ' three sides, the full list is offered so that existing value can still be shown
                ' and chosen.
                If CInt(elem.liquidazione_debitori) > lmax _
                                OrElse CInt(elem.liquidazione_creditori) > lmax _
                                OrElse CInt(elem.liquidazione_CMS) > lmax Then
                    lmax = 999
                    ' Leaves the loop at the first quarter that needs the full list; checking the
                    ' rest would not change lmax.
                    GoTo OK
                End If
            Next
OK:
        End If

        'valori in elenco_tipo_liquidazione_antergata() devono rispettare l'ordine dell'enum 
        'tipi_liquidazione_antergata_enum
        val = 0
        ' All three combos get the same entries in the same order, so a combo's SelectedIndex
        ' equals the enum value. The exit test comes after Add, so lmax + 1 entries are added.
        For Each elem In dati_trimestre.elenco_tipo_liquidazione_antergata
            debitori_liquidazione_ComboBox.Items.Add(elem)
            creditori_liquidazione_ComboBox.Items.Add(elem)
            CMS_liquidazione_ComboBox.Items.Add(elem)
            If val >= lmax Then Exit For
            val += 1
        Next

        'valori in elenco_tipo_saldi_CMS() devono rispettare l'ordine dell'enum 
        'tipi_saldo_CMS_enum
        For Each elem In dati_trimestre.elenco_tipo_saldi_CMS
            saldi_CMS_ComboBox.Items.Add(elem)
        Next

        ' The same list fills two separate combos, keeping their indexes aligned with each other.
        For Each elem In riga_movimenti.elenco_tipo_rimesse
            tipo_rimessa_globale_ComboBox.Items.Add(elem)
        Next
        For Each elem In riga_movimenti.elenco_tipo_rimesse
            tipo_rimessa_scalare_ComboBox.Items.Add(elem)
        Next

        'imposta il tooltip di nota
        SetNotaTooltip(NomeConto_TextBox)

    End Sub

    Private Sub Form_trimestre_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The title suffix comes from CalcolaNomeIntestazione.
        Me.Text = "Inserimento dati trimestre" & funzioni_generali.CalcolaNomeIntestazione(True)

        'inizialmente si assume di uscire in forma forzata dimodochè, in caso di errore
        'prima che si visualizzi il form, la uscita avviene senza chiedere conferma
        Me.forced_closure = True

        ' The helpers are built in Load rather than in the constructor, once the grid controls
        ' exist.
        m_movimenti_datagrid = New gestore_movimenti_datagrid(movimenti_DataGrid)
        m_scalare_datagrid = New gestore_scalare_datagrid(scalare_DataGrid)
        m_tassi_debito_datagrid = New gestore_competenze_datagrid(tassi_debito_DataGrid, tipo_competenza.tasso_debito)
        m_tassi_credito_datagrid = New gestore_competenze_datagrid(tassi_credito_DataGrid, tipo_competenza.tasso_credito)
        m_CMS_datagrid = New gestore_competenze_datagrid(CMS_DataGrid, tipo_competenza.CMS)

        ' The two totals helpers must exist before m_cartacee_datagrid, which receives both of
        ' them.
        m_tot_cartacee_TextBox = New gestore_valuta_TextBox(tot_cartacee_TextBox, tot_cartacee_ToolTip)

        ' The grey background marks the totals as read-only looking, separate from the editable
        ' fields.
        tot_cartacee_TextBox.BackColor = Color.LightGray

        m_tot_spese_TextBox = New gestore_valuta_TextBox(tot_spese_TextBox, tot_spese_ToolTip)

        tot_spese_TextBox.BackColor = Color.LightGray

        m_cartacee_datagrid = New gestore_competenze_cartacee_datagrid(cartacee_DataGrid, m_tot_cartacee_TextBox, m_tot_spese_TextBox)
        m_iniziale_TextBox = New gestore_valuta_TextBox(iniziale_TextBox, inizialeToolTip)
        m_postergati_TextBox = New gestore_valuta_TextBox(postergati_TextBox, postergatiToolTip)
        m_aliquota_TextBox = New gestore_aliquota_TextBox(aliquota_TextBox, aliquotaToolTip)
        ' Both expense boxes report through the same speseToolTip.
        m_speseNoRicalc_TextBox = New gestore_valuta_TextBox(speseNoRicalc_TextBox, speseToolTip)
        m_speseUsura_TextBox = New gestore_valuta_TextBox(speseUsura_TextBox, speseToolTip)

        trimestre_NumericUpDown.Value = CInt(m_quarto)
        ' Minimum and Maximum are set before Value because a NumericUpDown defaults to the range
        ' 0–100, and assigning a year such as 2020 first would throw ArgumentOutOfRangeException.
        anno_NumericUpDown.Minimum = 1900
        anno_NumericUpDown.Maximum = 2100
        anno_NumericUpDown.Value = m_anno

        ' Runs only after every helper above exists, since it may use any of them.
        Me.aggiorna_trimestre()

        TabControl.SelectedTab = TabControl.TabPages(0)

        'come ultima operazione, aggiorna tutti i datagrid del form
        RefreshDatagrids(Me, True)

        'seleziona un pulsante per evitare che uno dei textbox abbia lo sfondo arancio
        dummy_Button.Select()

        'Mostra eventuale elenco descrizioni
        If (EDITING_DESCRIZIONE_TEXT) Then
            ' The description list receives this form as its argument and is kept in code_frm so
            ' FormClosing can close it.
            code_frm = New Form_elenco_descrizioni(Me)
            code_frm.Show()
        Else
            code_frm = Nothing
        End If


    End Sub

    Private Sub Form_trimestre_FormClosing(ByVal sender As System.Object, _
                                           ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' forced_closure is still true only when the close did not come from OK or Annulla, for
        ' example the window's close box. Edits in the four binding lists are then flushed after
        ' the warning.
        If e.CloseReason = CloseReason.UserClosing And Me.forced_closure Then
            If Me.modified_controls Then
                MsgBox("Le ultime modifche inserite sono andate perse.", MsgBoxStyle.Exclamation, MSG0x0000)
                Me.m_trimestre.FlushMovimentiBindingList()
                Me.m_trimestre.FlushScalareBindingLists()
                Me.m_trimestre.FlushCostiBindingLists()
                Me.m_trimestre.FlushCompetenzeCartaceeBindingList()
            End If
        End If

        'Elimina i trimestri non modificati per evitare il peggioramento prestazionale
        If Not IsNothing(Me.m_trimestre) AndAlso Not Me.modified_controls And Me.now_allocated Then
            m_conto.dispose_trimestre(Me.m_trimestre.anno, Me.m_trimestre.quarto)
        End If

        ' Drops the form's references to every helper once the window is closing.
        Me.m_movimenti_datagrid = Nothing
        Me.m_scalare_datagrid = Nothing
        Me.m_tassi_debito_datagrid = Nothing
        Me.m_tassi_credito_datagrid = Nothing
        Me.m_CMS_datagrid = Nothing
        Me.m_cartacee_datagrid = Nothing
        Me.m_iniziale_TextBox = Nothing
        Me.m_postergati_TextBox = Nothing
        Me.m_speseNoRicalc_TextBox = Nothing
        Me.m_speseUsura_TextBox = Nothing
        Me.m_aliquota_TextBox = Nothing
        Me.m_tot_cartacee_TextBox = Nothing
        Me.m_tot_spese_TextBox = Nothing

        'Chiude l'elenco descrizioni
        If (EDITING_DESCRIZIONE_TEXT) Then
            ' Relies on EDITING_DESCRIZIONE_TEXT having the same value as at Load, when code_frm
            ' was created.
            Me.code_frm.Close()
            Me.code_frm.Dispose()
            Me.code_frm = Nothing
        End If

    End Sub

    Private Sub Button_Annulla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Annulla.Click

        ' With modified controls the user must confirm. Cancel leaves the form open with its
        ' edits, and OK flushes all four binding lists before closing.
        If Me.modified_controls Then
            If MsgBox("Continuando tutte le modifiche inserite saranno perse. Vuoi procedere?", _
                     MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, MSG0x0000) = MsgBoxResult.Ok Then
                Me.m_trimestre.FlushMovimentiBindingList()
                Me.m_trimestre.FlushScalareBindingLists()
                Me.m_trimestre.FlushCostiBindingLists()
                Me.m_trimestre.FlushCompetenzeCartaceeBindingList()
                ' Cleared before Close so FormClosing does not warn a second time about edits
                ' already discarded.
                Me.forced_closure = False
                Me.Close()
            End If
        Else
            Me.forced_closure = False
            Me.Close()
        End If

    End Sub

    Private Sub Button_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_OK.Click

        ' On .NET OK validates the grid being edited, which commits its cell or, refused, keeps the
        ' window open. Mono's PerformClick validates nothing, so the grids end their edit here.
        If SU_MONO Then
            ' Fine_modifica returning False keeps the window open, matching the .NET behaviour
            ' where a refused cell keeps the form open.
            If Not riga_nuova_Mono.Fine_modifica(Me) Then Exit Sub
            riga_nuova_Mono.Annulla(Me.movimenti_DataGrid)
        End If

        ' A failed commit is reported, but the form still goes on to update the name and close.
        If Me.modified_controls() Then
            If Not committ_data(tipo_inserimento_ComboBox.SelectedIndex, _
                                Valuta_ComboBox.SelectedIndex) Then
                MsgBox("L'aggiornamento dei dati inseriti non è andato a buon fine.", _
                      MsgBoxStyle.Critical, MSG0x0000)
            End If
        End If

        ' The name is compared trimmed and case-sensitively, so a change only in letter case
        ' also marks the project unsaved.
        If String.Compare(Me.m_conto.nome, Trim(Me.NomeConto_TextBox.Text), False) <> 0 Then
            ' Only a real change of the name, letter case included, clears the saved flag.
            Form_principale.FILE_SAVED = False
        End If
        Me.m_conto.nome = Trim(Me.NomeConto_TextBox.Text)

        ' Cleared so FormClosing treats this as a normal close and does not warn or flush.
        Me.forced_closure = False
        Me.Close()

    End Sub

    Private Sub Salva_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Salva_Button.Click

        ' The user is told that only the selected tab's data for this quarter goes to a separate
        ' file; No cancels before anything is committed.
        If (MsgBox("ATTENZIONE: con questa operazione vengono salvati su file separato unicamente i dati visualizzati in questa scheda (" _
                    & Me.TabControl.SelectedTab.Text _
                    & ") relativi al trimestre corrente." _
                    & vbCrLf & "Per il salvataggio di tutti i dati di progetto, relativi all’intero periodo caricato, è necessario cliccare su OK (per tornare alla schermata principale) e " _
                    & "quindi su SALVA PROGETTO." & vbCr & vbLf & vbCr & vbLf _
                    & "Vuoi proseguire?", _
                                            MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, MSG0x0000)) _
                = MsgBoxResult.No Then Exit Sub

        ' Edits are committed first so the file matches what is on screen. A failed commit stops
        ' the save.
        If Me.modified_controls() Then
            If Not committ_data(tipo_inserimento_ComboBox.SelectedIndex, _
                                Valuta_ComboBox.SelectedIndex) Then
                MsgBox("L'aggiornamento dei dati inseriti non è andato a buon fine.", _
                      MsgBoxStyle.Critical, MSG0x0000)
                Exit Sub
            End If
            ' The quarter now holds committed data, so FormClosing must not dispose it.
            Me.now_allocated = False
            Me.Aggiorna_controlli()
        End If

        ' Pages are matched by reference against the fields captured in the constructor.
        If Me.TabControl.SelectedTab Is Me.m_scalare_tab Then
            If Not Me.m_scalare_datagrid.Save(SaveFileDialog) Then

                MsgBox("Il salvataggio dei dati del conto scalare non è andato a buon fine.", _
                      MsgBoxStyle.Critical, MSG0x0000)
            End If

        ElseIf Me.TabControl.SelectedTab Is Me.m_movimenti_tab Then

            If Not Me.m_movimenti_datagrid.Save(SaveFileDialog) Then

                MsgBox("Il salvataggio dei dati del conto movimenti non è andato a buon fine.", _
                      MsgBoxStyle.Critical, MSG0x0000)
            End If

        ElseIf Me.TabControl.SelectedTab Is Me.m_competenze_tab Then
            ' Only the credit-rate grid receives the dialog; the other three receive Nothing and
            ' the same descr, and the last flag is False for the first call and True for the rest.
            ' OrElse stops at the first failure, so later grids are then not saved.
            Dim descr As String = Nothing

            If Not Me.m_tassi_credito_datagrid.Save(SaveFileDialog, _
                                                    descr, _
                                                    "INIZIO_INTERESSI_CREDITORI", _
                                                    "FINE_INTERESSI_CREDITORI", _
                                                    False) _
                OrElse Not Me.m_tassi_debito_datagrid.Save(Nothing, _
                                                           descr, _
                                                           "INIZIO_INTERESSI_DEBITORI", _
                                                           "FINE_INTERESSI_DEBITORI", _
                                                           True) _
                OrElse Not Me.m_CMS_datagrid.Save(Nothing, _
                                              descr, _
                                              "INIZIO_CMS", _
                                              "FINE_CMS", _
                                              True) _
                OrElse Not Me.m_cartacee_datagrid.Save(Nothing, _
                                                       descr, _
                                                       "INIZIO_COMPETENZE_CARTACEE", _
                                                       "FINE_COMPETENZE_CARTACEE", _
                                                       True) Then
                MsgBox("Il salvataggio dei dati delle competenze non è andato a buon fine.", _
                       MsgBoxStyle.Critical, MSG0x0000)
            End If
        End If

    End Sub

    Private Sub Carica_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Carica_Button.Click

        ' Starts as OK; it is passed to the grid Load call and checked after the tab branch to
        ' decide whether to commit.
        Dim risposta As DialogResult = DialogResult.OK

        If Me.TabControl.SelectedTab Is Me.m_scalare_tab Then
            ' A confirmation is asked only when the quarter already holds data, since loading
            ' replaces it.
            If Not Me.m_trimestre.IsEmpty Then
                If MsgBox("Continuando verranno eliminati tutti i dati del conto scalare del trimestre e persi quelli non salvati, vuoi veramente procedere?", _
                          MsgBoxStyle.Question Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, MSG0x0000) _
                    = MsgBoxResult.Cancel Then Exit Sub
            End If

            ' The project is marked unsaved before loading, so it stays marked even if the load
            ' fails or is cancelled.
            Form_principale.FILE_SAVED = False

            If Not Me.m_scalare_datagrid.Load(OpenFileDialog, risposta) Then

                MsgBox("Il caricamento dei dati del conto scalare non è andato a buon fine.", _
                       MsgBoxStyle.Critical, MSG0x0000)
                Exit Sub
            ElseIf Not Me.m_scalare_datagrid.modified_controls Then
                Exit Sub
            End If

        ElseIf Me.TabControl.SelectedTab Is Me.m_movimenti_tab Then
            If Not Me.m_trimestre.IsEmpty Then
                If MsgBox("Continuando verranno eliminati tutti i dati del conto movimenti del trimestre e persi quelli non salvati, vuoi veramente procedere?", _
                          MsgBoxStyle.Question Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, MSG0x0000) _
                    = MsgBoxResult.Cancel Then Exit Sub
            End If

            Form_principale.FILE_SAVED = False

            If Not Me.m_movimenti_datagrid.Load(OpenFileDialog, risposta) Then

                MsgBox("Il caricamento dei dati del conto movimenti non è andato a buon fine.", _
                       MsgBoxStyle.Critical, MSG0x0000)
                Exit Sub
            ElseIf Not Me.m_movimenti_datagrid.modified_controls Then
                Exit Sub
            End If

        ElseIf Me.TabControl.SelectedTab Is Me.m_competenze_tab Then
            If Not Me.m_trimestre.IsEmpty Then
                If MsgBox("Continuando verranno eliminati tutti i dati delle competenze del trimestre e persi quelli non salvati, vuoi veramente procedere?", _
                          MsgBoxStyle.Question Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, MSG0x0000) _
                    = MsgBoxResult.Cancel Then Exit Sub
            End If

            ' myTesto and the two description strings are shared by all four loads. Only the
            ' paper-statement grid also receives the quarter's year and number, and only its last
            ' flag is True.
            Dim myTesto As Boolean
            Dim my_descr As String = Nothing
            Dim my_descr2 As String = Nothing
            myTesto = False

            Form_principale.FILE_SAVED = False

            If Not Me.m_tassi_credito_datagrid.Load(OpenFileDialog, _
                                                    my_descr, _
                                                    my_descr2, _
                                                    "INIZIO_INTERESSI_CREDITORI", _
                                                    "FINE_INTERESSI_CREDITORI", _
                                                    myTesto, _
                                                    False) _
                OrElse Not Me.m_tassi_debito_datagrid.Load(Nothing, _
                                                           my_descr, _
                                                           my_descr2, _
                                                           "INIZIO_INTERESSI_DEBITORI", _
                                                           "FINE_INTERESSI_DEBITORI", _
                                                           myTesto, _
                                                           False) _
                OrElse Not Me.m_CMS_datagrid.Load(Nothing, _
                                                  my_descr, _
                                                  my_descr2, _
                                                  "INIZIO_CMS", _
                                                  "FINE_CMS", _
                                                  myTesto, _
                                                  False) _
                OrElse Not Me.m_cartacee_datagrid.Load(Nothing, _
                                                      my_descr, _
                                                      my_descr2, _
                                                      "INIZIO_COMPETENZE_CARTACEE", _
                                                      "FINE_COMPETENZE_CARTACEE", _
                                                      Me.m_trimestre.anno, _
                                                      Me.m_trimestre.quarto, _
                                                      myTesto, _
                                                      True) Then
                MsgBox("Il caricamento dei dati delle competenze non è andato a buon fine.", _
                       MsgBoxStyle.Critical, MSG0x0000)
                Exit Sub
            ElseIf Not (Me.m_tassi_debito_datagrid.modified_controls _
                Or Me.m_tassi_credito_datagrid.modified_controls _
                Or Me.m_CMS_datagrid.modified_controls _
                Or Me.m_cartacee_datagrid.modified_controls) Then
                Exit Sub
            End If
        Else
            ' Any other tab has no file load, so nothing is done.
            Exit Sub
        End If

        ' A dialog result other than OK skips the commit even though the grid reported a change.
        If risposta <> DialogResult.OK Then Exit Sub

        If Not committ_data(tipo_inserimento_ComboBox.SelectedIndex, Valuta_ComboBox.SelectedIndex) Then
            MsgBox("L'aggiornamento dei dati inseriti non è andato a buon fine.", _
                        MsgBoxStyle.Critical, MSG0x0000)
        End If
        ' Cleared after the commit attempt, whether or not it succeeded, so FormClosing keeps the
        ' quarter.
        Me.now_allocated = False
        Me.Aggiorna_controlli()

    End Sub

    ' Mono: the activation and the close box, as riga_nuova_Mono.Messaggio_della_finestra says.
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Every window message goes through the shared Mono handler, which gets the base WndProc
        ' as its callback for normal processing.
        riga_nuova_Mono.Messaggio_della_finestra(Me, m, AddressOf MyBase.WndProc)
    End Sub

End Class
