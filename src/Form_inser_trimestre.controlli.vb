' Handles user actions on the quarter editing form: moving between quarters and years, resetting a
' quarter, rebuilding initial balances, converting the currency and the entry type, and tracking
' edits. Each action that leaves or changes the current quarter first checks modified_controls. If
' there are pending edits, it writes them into m_trimestre through committ_data and marks the main
' file as unsaved. aggiorna_trimestre fetches or creates the quarter chosen by the spinners and
' binds the grids, and Aggiorna_controlli copies the quarter's stored fields back into the
' controls, swaps the first tab between scalar and movements entry, and clears the edit flag. The
' now_allocated flag marks a quarter created only for display, so navigation disposes it again if
' nothing was entered.
Partial Public Class Form_inser_trimestre
    Inherits Form

    ''' <summary>
    ''' Recomputes the initial balance of each quarter from the overall account history after the
    ''' user confirms. Pending edits are committed first so the recalculation sees them. Each
    ''' failure shows an error and calls Aggiorna_controlli, which reloads the controls from the
    ''' stored quarter and so drops what the form showed.
    ''' </summary>
    Private Sub Saldi_Iniziali_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Saldi_Iniziali_Button.Click

        If MsgBox("E' stato richiesto l'aggiornamento automatico del saldo iniziale di ciascun trimestre utilizzando le informazioni contenute nel conto storico complessivo." & vbNewLine & vbNewLine & _
                    "I valori inseriti manualmente nelle caselle di controllo di ciascun trimestre saranno sovrscritti e potrebbe essere necessario procedere prima con l'aggiornamento del conto storico complessivo." & vbNewLine & vbNewLine & _
                    "Vuoi continuare?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
            Return
        End If

        ' Committing with the current combo indexes stores the edits under the entry type and
        ' currency the quarter is already shown in.
        If modified_controls() Then

            If Not committ_data(tipo_inserimento_ComboBox.SelectedIndex, Valuta_ComboBox.SelectedIndex) Then
                ' Index 0 of the entry type is the movements account, so the message names the
                ' kind of account whose commit failed.
                If tipo_inserimento_ComboBox.SelectedIndex = 0 Then
                    MsgBox("L'aggiornamento preventivo dei dati modificati nel presente conto movimenti non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
                Else
                    MsgBox("L'aggiornamento preventivo dei dati modificati nel presente conto scalare non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
                End If
                Aggiorna_controlli()
                Return
            End If
        End If

        ' Set before the recalculation, so the file counts as unsaved even if a later step fails.
        Form_principale.FILE_SAVED = False

        ' With AndAlso, AggiornaConto runs only when the history is reported not consistent; a
        ' consistent history goes straight to the balance update.
        If Not m_conto.IsConsistente() AndAlso Not m_conto.AggiornaConto(True) Then
            'visualizza messaggio di errore
            MsgBox("L'aggiornamento preventivo del conto storico complessivo non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
            Aggiorna_controlli()
            Return
        End If

        If Not m_conto.Aggiorna_saldi_iniziali Then

            'visualizza messaggio di errore
            MsgBox("L'aggiornamento automatico dei saldi iniziali non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
            Aggiorna_controlli()
            Return
        End If

        ' The quarter now holds computed data, so clearing now_allocated keeps navigation from
        ' disposing it as an empty placeholder.
        now_allocated = False
        Aggiorna_controlli()

    End Sub

    ''' <summary>
    ''' Deletes all data of the shown quarter after confirmation. It then reloads the same year and
    ''' quarter through aggiorna_trimestre, which allocates a new quarter if the account no longer
    ''' returns one.
    ''' </summary>
    Private Sub Button_Reset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_Reset.Click

        If MsgBox("Continuando verranno eliminati tutti i dati del trimestre e persi quelli non salvati, vuoi veramente procedere?", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Cancel Then
            Return
        End If

        Form_principale.FILE_SAVED = False

        m_conto.dispose_trimestre(m_trimestre.anno, m_trimestre.quarto)
        aggiorna_trimestre()

    End Sub

    ''' <summary>
    ''' Moves to the quarter chosen in the spinner and carries the year when the click leaves the
    ''' quarter at an end. m_quarto still holds the quarter shown before the click, so an unchanged
    ''' value means the spinner was already at its limit.
    ''' </summary>
    Private Sub trimestre_NumericUpDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles trimestre_NumericUpDown.Click

        'evita una doppia chiamata
        If (trimestre_NumericUpDown.Value = m_quarto) And ((anno_NumericUpDown.Value >= anno_NumericUpDown.Maximum) Or (anno_NumericUpDown.Value <= anno_NumericUpDown.Minimum)) Then
            Return
        End If

        ' Example: when quarter 1 is shown and a click leaves the value at 1, the year drops by
        ' one and the quarter becomes 4. From quarter 4 the year rises by one and the quarter
        ' becomes 1.
        If (trimestre_NumericUpDown.Value = m_quarto) And (trimestre_NumericUpDown.Value = 1) Then
            'imposta i controlli nella nuova sitauzione
            anno_NumericUpDown.Value = anno_NumericUpDown.Value - 1
            trimestre_NumericUpDown.Value = 4
        ElseIf (trimestre_NumericUpDown.Value = m_quarto) And (trimestre_NumericUpDown.Value = 4) Then
            'imposta i controlli nella nuova sitauzione
            anno_NumericUpDown.Value = anno_NumericUpDown.Value + 1
            trimestre_NumericUpDown.Value = 1
        End If

        ' Pending edits go to the quarter still held in m_trimestre, the one being left, before
        ' the new one is loaded. A failure is reported, but navigation goes on.
        If modified_controls() Then

            If Not committ_data(tipo_inserimento_ComboBox.SelectedIndex, Valuta_ComboBox.SelectedIndex) Then
                'visualizza messaggio di errore
                MsgBox("L'aggiornamento dei dati inseriti non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
            End If

        End If

        ' A quarter created only for display and left without edits is disposed by its own year
        ' and quarter before aggiorna_trimestre replaces m_trimestre. modified_controls is read
        ' again after the commit, and committ_data leaves m_modified_controls as it was, so a
        ' quarter whose form fields were edited is kept.
        If Not IsNothing(m_trimestre) AndAlso (Not (modified_controls()) And now_allocated) Then m_conto.dispose_trimestre(m_trimestre.anno, m_trimestre.quarto)
        aggiorna_trimestre()

    End Sub

    ''' <summary>
    ''' Compares the year with m_anno, the year shown before the click. A later year opens at
    ''' quarter 1 and an earlier year at quarter 4. An unchanged year returns without reloading.
    ''' After that comes the same commit-and-dispose sequence as the quarter spinner.
    ''' </summary>
    Private Sub anno_NumericUpDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles anno_NumericUpDown.Click

        If anno_NumericUpDown.Value > m_anno Then
            trimestre_NumericUpDown.Value = 1

        ElseIf anno_NumericUpDown.Value < m_anno Then
            trimestre_NumericUpDown.Value = 4

        Else
            Return

        End If

        If modified_controls() Then

            If Not committ_data(tipo_inserimento_ComboBox.SelectedIndex, Valuta_ComboBox.SelectedIndex) Then
                'visualizza messaggio di errore
                MsgBox("L'aggiornamento dei dati inseriti non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
            End If

        End If

        If Not IsNothing(m_trimestre) AndAlso (Not (modified_controls()) And now_allocated) Then m_conto.dispose_trimestre(m_trimestre.anno, m_trimestre.quarto)
        aggiorna_trimestre()

    End Sub

    Private Sub saldo_finale_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles saldo_finale_Button.Click

        ' Shows a summary of totals computed by the movements grid, starting from the value in the
        ' initial balance box, with 0 as the second argument.
        MsgBox(m_movimenti_datagrid.messaggio_totali(m_iniziale_TextBox.value, 0), MsgBoxStyle.Information, MSG0x0000)

    End Sub

    ''' <summary>
    ''' Reports whether anything on the form differs from the stored quarter. It takes the form's
    ''' own flag, raised by the radio buttons and the date picker, and ORs in the flag of each
    ''' editor that exists. VB's Or evaluates every operand, and an editor that is still Nothing is
    ''' skipped instead of counted.
    ''' </summary>
    Private Function modified_controls() As Boolean

        modified_controls = m_modified_controls

        If Not IsNothing(m_movimenti_datagrid) Then modified_controls = modified_controls Or m_movimenti_datagrid.modified_controls
        If Not IsNothing(m_scalare_datagrid) Then modified_controls = modified_controls Or m_scalare_datagrid.modified_controls
        If Not IsNothing(m_tassi_debito_datagrid) Then modified_controls = modified_controls Or m_tassi_debito_datagrid.modified_controls
        If Not IsNothing(m_tassi_credito_datagrid) Then modified_controls = modified_controls Or m_tassi_credito_datagrid.modified_controls
        If Not IsNothing(m_CMS_datagrid) Then modified_controls = modified_controls Or m_CMS_datagrid.modified_controls
        If Not IsNothing(m_cartacee_datagrid) Then modified_controls = modified_controls Or m_cartacee_datagrid.modified_controls
        If Not IsNothing(m_iniziale_TextBox) Then modified_controls = modified_controls Or m_iniziale_TextBox.modified_controls
        If Not IsNothing(m_postergati_TextBox) Then modified_controls = modified_controls Or m_postergati_TextBox.modified_controls
        If Not IsNothing(m_speseNoRicalc_TextBox) Then modified_controls = modified_controls Or m_speseNoRicalc_TextBox.modified_controls
        If Not IsNothing(m_speseUsura_TextBox) Then modified_controls = modified_controls Or m_speseUsura_TextBox.modified_controls
        If Not IsNothing(m_aliquota_TextBox) Then modified_controls = modified_controls Or m_aliquota_TextBox.modified_controls

    End Function

    ''' <summary>
    ''' Loads the quarter selected by the two spinners into the form and does nothing while the form
    ''' is hidden. m_anno and m_quarto are updated here, and the spinner Click handlers compare
    ''' against them to know what was shown before the click.
    ''' </summary>
    Private Sub aggiorna_trimestre()

        If Not Visible Then Return

        m_quarto = trimestre_NumericUpDown.Value
        m_anno = anno_NumericUpDown.Value

        NomeConto_TextBox.Text = m_conto.nome
        data_conto_Label.Text = m_conto.data_creazione.ToString(DTFI.ShortDatePattern)
        IDconto_Label.Text = m_conto.IDstringa

        'registra il trimestre attualmente aperto
        With TryCast(Owner, Form_principale)
            .last_anno = m_anno
            .last_quarto = m_quarto
        End With

        'DEVE ESISTERE L'OGGETTO m_trimestre perchè se viene invocato questo metodo, il tipo d'inserimento non può essere cambiato e non verranno chiamati i metodi che inizializzano m_trimestre 
        m_trimestre = m_conto.get_trimestre(m_anno, m_quarto)

        ' A quarter missing from the account is created with new_trimestre, which receives the
        ' quarter shown before. now_allocated marks the new quarter so that leaving it unedited
        ' disposes it.
        If IsNothing(m_trimestre) Then
            m_trimestre = m_conto.new_trimestre(m_anno, m_quarto, m_last_trimestre)
            now_allocated = True
        Else
            now_allocated = False
        End If

        ' Every grid is bound to the same quarter together with the account's consistency state at
        ' the time of binding.
        m_movimenti_datagrid.Bind(m_trimestre, False, m_conto.IsConsistente())
        m_scalare_datagrid.Bind(m_trimestre, False, m_conto.IsConsistente())
        m_tassi_debito_datagrid.Bind(m_trimestre, False, m_conto.IsConsistente())
        m_tassi_credito_datagrid.Bind(m_trimestre, False, m_conto.IsConsistente())
        m_CMS_datagrid.Bind(m_trimestre, False, m_conto.IsConsistente())
        m_cartacee_datagrid.Bind(m_trimestre, False, m_conto.IsConsistente())

        ' m_last_trimestre is set only after the controls are filled, so the next new_trimestre
        ' call receives this quarter.
        Aggiorna_controlli()

        'è l'ultimo trimestre aggiunto
        m_last_trimestre = m_trimestre

    End Sub

    ''' <summary>
    ''' Copies every stored field of m_trimestre into the controls and rebuilds the layout for the
    ''' entry type. Setting combo indexes from code does not raise SelectionChangeCommitted, so the
    ''' conversion handlers stay quiet. Setting radio buttons does raise CheckedChanged, which is
    ''' why m_modified_controls is cleared only near the end. Callers use this both to show a
    ''' quarter and to throw away control values after a failed operation.
    ''' </summary>
    Private Sub Aggiorna_controlli()

        'compatibilità temporanea
        tipo_inserimento_ComboBox.SelectedIndex = m_trimestre.tipo_inserimento
        Valuta_ComboBox.SelectedIndex = m_trimestre.tipo_valuta

        debitori_liquidazione_ComboBox.SelectedIndex = m_trimestre.liquidazione_debitori
        creditori_liquidazione_ComboBox.SelectedIndex = m_trimestre.liquidazione_creditori
        CMS_liquidazione_ComboBox.SelectedIndex = m_trimestre.liquidazione_CMS
        saldi_CMS_ComboBox.SelectedIndex = m_trimestre.saldi_CMS

        ' The global remittance combo always returns to its default with its button hidden, and
        ' m_rimessa_globale_index keeps the index it started from.
        tipo_rimessa_globale_ComboBox.SelectedIndex = DEFAULT_RIMESSA_MOVIMENTI

        m_rimessa_globale_index = tipo_rimessa_globale_ComboBox.SelectedIndex 'registra l'indice

        rimessa_globale_Button.Hide()

        m_aliquota_TextBox.Bind(False)
        m_aliquota_TextBox.value = m_trimestre.aliquota_fiscale
        m_speseNoRicalc_TextBox.Bind(m_trimestre.tipo_valuta, False)
        m_speseNoRicalc_TextBox.value = m_trimestre.spese_no_ricalcolo
        m_speseUsura_TextBox.Bind(m_trimestre.tipo_valuta, False)
        m_speseUsura_TextBox.value = m_trimestre.spese_usura

        m_tot_cartacee_TextBox.Bind(m_trimestre.tipo_valuta, True)
        m_tot_spese_TextBox.Bind(m_trimestre.tipo_valuta, True)

        'nasconde le form per ridurre il flikering mentre aggiorna il display
        TabControl.Hide()

        ' Index 1 is scalar entry. It shows the postponed-value field, the scalar date conventions
        ' and the scalar tab; any other index shows the movements layout with the initial balance.
        If tipo_inserimento_ComboBox.SelectedIndex = 1 Then
            postergati_Label.Text = "Valuta postergata al " & dati_trimestre.data_fine_solare(m_trimestre.anno, m_trimestre.quarto).ToString(DTFI.ShortDatePattern)
            m_postergati_TextBox.Bind(m_trimestre.tipo_valuta, False)
            m_postergati_TextBox.value = m_trimestre.postergati_scalare
            ' These panels are made visible here, but their final visibility is set again below
            ' from ABILITA_OPZIONI_AVANZATE.
            Convenzione_operazione_Label.Visible = True
            data_scalare_Panel.Visible = True
            Convenzione_disponibilità_Label.Visible = True
            disponibilità_scalare_Panel.Visible = True
            rettifiche_coincidenti_Label.Visible = True
            rettifiche_coincidenti_Panel.Visible = True

            Dim data_inizio As Date = dati_trimestre.data_inizio_solare(m_trimestre.anno, m_trimestre.quarto)
            Dim data_fine As Date = dati_trimestre.data_fine_solare(m_trimestre.anno, m_trimestre.quarto)
            DateTimePicker.Format = DateTimePickerFormat.Short

            ' A DateTimePicker rejects a MaxDate below its MinDate and the reverse, so the bounds
            ' are moved in an order that stays valid. When the new quarter ends on or after the
            ' current minimum, as for a later quarter, the maximum goes first. When it starts on
            ' or before the current maximum, as for an earlier quarter, the minimum goes first. If
            ' both hold, the second block reapplies the same bounds.
            If data_fine.Date >= DateTimePicker.MinDate Then
                DateTimePicker.MaxDate = data_fine.Date
                DateTimePicker.MinDate = data_inizio.Date
            End If

            If data_inizio.Date <= DateTimePicker.MaxDate Then
                DateTimePicker.MinDate = data_inizio.Date
                DateTimePicker.MaxDate = data_fine.Date
            End If

            ' The value is assigned only after the range is set, since it must fall inside it.
            ' m_last_datePicker_date keeps it so DateTimePicker_Leave can detect a user change.
            DateTimePicker.Value = m_trimestre.data_specifica_operazione_scalare.Date
            m_last_datePicker_date = DateTimePicker.Value  'per rilevare i cambiamenti

            tipo_rimessa_scalare_ComboBox.SelectedIndex = m_trimestre.tipo_rimessa_scalare

            If m_trimestre.tipo_data_operazione_scalare = tipo_data_scalare.inizio_trimestre Then
                inizio_trimestre_data_scalare_RadioButton.Checked = True

            ElseIf m_trimestre.tipo_data_operazione_scalare = tipo_data_scalare.centro_trimestre Then
                centro_trimestre_data_scalare_RadioButton.Checked = True

            ElseIf m_trimestre.tipo_data_operazione_scalare = tipo_data_scalare.data_specifica Then
                specifica_data_scalare_RadioButton.Checked = True

            Else
                data_valuta_RadioButton.Checked = True

            End If

            ' Availability 0 means value date and any other value means operation date, matching
            ' the 0 and 1 that committ_data writes back.
            If m_trimestre.data_disponibilità_scalare = 0 Then
                disp_valuta_scalare_RadioButton.Checked = True
            Else
                disp_operazione_scalare_RadioButton.Checked = True
            End If

            ' Any value other than the additive constant selects the incremental button, which
            ' committ_data stores as the substitutive constant.
            If m_trimestre.tipo_rettifiche_coincidenti = dati_trimestre.AGGIUNTA_RETTIFICHE_ADDIVITIVE Then
                rettifiche_additive_RadioButton.Checked = True
            Else
                rettifiche_incrementali_RadioButton.Checked = True
            End If

            m_movimenti_datagrid.Hide()

            ' If the movements tab was selected when it is removed, the scalar tab that replaces
            ' it is selected, so the user stays on the entry tab.
            Dim viewMovimentiTab As Boolean = False

            If TabControl.TabPages.Item(0) IsNot m_scalare_tab Then

                If TabControl.SelectedTab Is m_movimenti_tab Then viewMovimentiTab = True

                TabControl.TabPages.Remove(m_movimenti_tab)
                TabControl.TabPages.Insert(0, m_scalare_tab)
                ' Mono keeps the selected index, not the selected page, and leaves the page now at
                ' that index hidden: select the page moved to index 1 again, as .NET keeps it.
                TabControl.SelectedIndex = 1

            End If

            If viewMovimentiTab Then
                TabControl.SelectedTab = m_scalare_tab
            End If

            Convenzione_operazione_Label.Visible = ABILITA_OPZIONI_AVANZATE
            data_scalare_Panel.Visible = ABILITA_OPZIONI_AVANZATE
            Convenzione_disponibilità_Label.Visible = ABILITA_OPZIONI_AVANZATE
            disponibilità_scalare_Panel.Visible = ABILITA_OPZIONI_AVANZATE
            rettifiche_coincidenti_Label.Visible = ABILITA_OPZIONI_AVANZATE
            rettifiche_coincidenti_Panel.Visible = ABILITA_OPZIONI_AVANZATE

            ' With advanced options, the remittance convention label and combo sit under the
            ' postponed-value row and the splitter is 90. Without them, they move 222 pixels right
            ' on the same row and the splitter shrinks to 51.
            If ABILITA_OPZIONI_AVANZATE Then
                LabelConvenzioneRimessa.Location = New Point(postergati_Label.Location.X, postergati_Label.Location.Y + 39)
                tipo_rimessa_scalare_ComboBox.Location = New Point(postergati_TextBox.Location.X, postergati_TextBox.Location.Y + 38)
                SplitContainer7.SplitterDistance = 90
            Else
                LabelConvenzioneRimessa.Location = New Point(postergati_Label.Location.X + 222, postergati_Label.Location.Y)
                tipo_rimessa_scalare_ComboBox.Location = New Point(postergati_TextBox.Location.X + 222, postergati_TextBox.Location.Y)
                SplitContainer7.SplitterDistance = 51
            End If

            m_scalare_datagrid.Use(False)

        Else
            ' In the movements layout, the initial balance label shows the quarter's accounting
            ' start date, and the scalar-only panels stay hidden whatever ABILITA_OPZIONI_AVANZATE
            ' says.
            iniziale_Label.Text = "Saldo iniziale al " & dati_trimestre.data_inizio_contabile(m_trimestre.anno, m_trimestre.quarto).ToString(DTFI.ShortDatePattern)
            m_iniziale_TextBox.Bind(m_trimestre.tipo_valuta, False)
            m_iniziale_TextBox.value = m_trimestre.saldo_iniziale_movimenti

            usura_CheckBox.Checked = m_trimestre.aggiungi_spese_usura

            Convenzione_operazione_Label.Visible = False
            data_scalare_Panel.Visible = False
            Convenzione_disponibilità_Label.Visible = False
            disponibilità_scalare_Panel.Visible = False
            rettifiche_coincidenti_Label.Visible = False
            rettifiche_coincidenti_Panel.Visible = False
            m_scalare_datagrid.Hide()

            ' Mirrors the scalar case: a selected scalar tab is replaced on screen by the
            ' movements tab.
            Dim viewScalareTab As Boolean = False

            If TabControl.TabPages.Item(0) IsNot m_movimenti_tab Then

                If TabControl.SelectedTab Is m_scalare_tab Then viewScalareTab = True

                TabControl.TabPages.Remove(m_scalare_tab)
                TabControl.TabPages.Insert(0, m_movimenti_tab)
                ' Mono keeps the selected index, not the selected page, and leaves the page now at
                ' that index hidden: select the page moved to index 1 again, as .NET keeps it.
                TabControl.SelectedIndex = 1

            End If

            If viewScalareTab Then
                TabControl.SelectedTab = m_movimenti_tab
            End If

            m_movimenti_datagrid.Use()

        End If

        ' The rate, CMS and paper-expense grids are used in both layouts.
        m_tassi_debito_datagrid.Use(Nothing, 1)
        m_tassi_credito_datagrid.Use(Nothing, 1)
        m_CMS_datagrid.Use(Nothing, 1)
        m_cartacee_datagrid.Use()

        TabControl.Show()

        ' Cleared after all radio buttons and values are set, because their change events raised
        ' the flag while loading.
        m_modified_controls = False

        ' Only the grids on the selected tab are refreshed, and the competenze tab holds four
        ' grids.
        If TabControl.SelectedTab Is m_scalare_tab Then
            RefreshDatagrids(scalare_DataGrid, False)
        ElseIf TabControl.SelectedTab Is m_movimenti_tab Then
            RefreshDatagrids(movimenti_DataGrid, False)
        ElseIf TabControl.SelectedTab Is m_competenze_tab Then
            RefreshDatagrids(tassi_credito_DataGrid, False)
            RefreshDatagrids(tassi_debito_DataGrid, False)
            RefreshDatagrids(CMS_DataGrid, False)
            RefreshDatagrids(cartacee_DataGrid, False)
        End If

        'scrive i totali delle spese cartacee non ricalcolabili
        m_cartacee_datagrid.Aggiorna_totali()

    End Sub

    ''' <summary>
    ''' Writes the form's values into m_trimestre for the given entry type and currency and returns
    ''' the quarter's success result. Type and currency are parameters because the conversion
    ''' handlers run when the combo already shows the new choice and must commit under the old one.
    ''' The file is marked unsaved before the attempt, even if it fails.
    ''' </summary>
    Private Function committ_data(ByVal tipo_inserimento As Integer, ByVal tipo_valuta As Byte) As Boolean

        Form_principale.FILE_SAVED = False

        If tipo_inserimento = INS_SCALARE Then
            Dim m_tipo_data_operazione_scalare As tipo_data_scalare
            ' When none of the first three buttons is checked, the date convention falls back to
            ' value date, as Aggiorna_controlli does when it reads the field.
            If inizio_trimestre_data_scalare_RadioButton.Checked Then
                m_tipo_data_operazione_scalare = tipo_data_scalare.inizio_trimestre
            ElseIf centro_trimestre_data_scalare_RadioButton.Checked Then
                m_tipo_data_operazione_scalare = tipo_data_scalare.centro_trimestre
            ElseIf specifica_data_scalare_RadioButton.Checked Then
                m_tipo_data_operazione_scalare = tipo_data_scalare.data_specifica
            Else : m_tipo_data_operazione_scalare = tipo_data_scalare.data_valuta
            End If

            Dim m_data_disponibilita_scalare As Byte
            If disp_valuta_scalare_RadioButton.Checked Then
                m_data_disponibilita_scalare = 0
            Else : m_data_disponibilita_scalare = 1
            End If

            Dim m_tipo_rettifiche_coincidenti As Byte
            If rettifiche_additive_RadioButton.Checked Then
                m_tipo_rettifiche_coincidenti = dati_trimestre.AGGIUNTA_RETTIFICHE_ADDIVITIVE
            Else : m_tipo_rettifiche_coincidenti = dati_trimestre.AGGIUNTA_RETTIFICHE_SOSTITUTIVE
            End If

            committ_data = m_trimestre.CommittDaScalareInserimento(tipo_valuta, m_postergati_TextBox.value, m_tipo_data_operazione_scalare, DateTimePicker.Value, m_data_disponibilita_scalare, m_tipo_rettifiche_coincidenti, _
                                                                  m_aliquota_TextBox.value, m_speseNoRicalc_TextBox.value, m_speseUsura_TextBox.value, creditori_liquidazione_ComboBox.SelectedIndex, debitori_liquidazione_ComboBox.SelectedIndex, CMS_liquidazione_ComboBox.SelectedIndex, saldi_CMS_ComboBox.SelectedIndex, tipo_rimessa_scalare_ComboBox.SelectedIndex)


        Else
            ' Movements entry sends the initial balance and the usury checkbox in place of the
            ' scalar conventions. Both branches send the same tax rate, expense and liquidation
            ' fields.
            committ_data = m_trimestre.CommittDaMovimentiInserimento(tipo_valuta, m_iniziale_TextBox.value, m_aliquota_TextBox.value, m_speseNoRicalc_TextBox.value, m_speseUsura_TextBox.value, usura_CheckBox.Checked, _
                                            creditori_liquidazione_ComboBox.SelectedIndex, debitori_liquidazione_ComboBox.SelectedIndex, CMS_liquidazione_ComboBox.SelectedIndex, saldi_CMS_ComboBox.SelectedIndex)

        End If

    End Function

    ''' <summary>
    ''' Runs after the user picks a currency, so SelectedIndex already holds the new one: 0 for
    ''' lire, anything else for euro. Pending edits are committed under the previous currency, and
    ''' then CambiaValuta converts the quarter. Cancelling or any failure reaches the undo label,
    ''' which restores the previous index and reloads the controls.
    ''' </summary>
    Private Sub Valuta_ComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles Valuta_ComboBox.SelectionChangeCommitted

        If Valuta_ComboBox.SelectedIndex = 0 Then  'conversione in lit

            If MsgBox("E' stata richiesta una conversione di valuta da Euro a Lire, vuoi procedere?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, MSG0x0000) <> MsgBoxResult.Cancel Then

                If modified_controls() Then

                    ' Example: a switch to lire means the values on screen were entered in euro,
                    ' so they are committed with VALUTA_EURO before the conversion.
                    If Not committ_data(tipo_inserimento_ComboBox.SelectedIndex, VALUTA_EURO) Then
                        'visualizza messaggio di errore
                        MsgBox("L'aggiornamento preventivo dei dati modificati nel presente conto non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
                        GoTo undo_changes
                    End If

                End If

                Form_principale.FILE_SAVED = False
                If Not m_trimestre.CambiaValuta() Then
                    MsgBox("L'aggiornamento della valuta in Lire non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
                    GoTo undo_changes
                End If

                ' After a successful conversion the quarter holds data, so it is no longer treated
                ' as a throwaway allocation.
                now_allocated = False
                Aggiorna_controlli()
                Return

            Else

' Reached both by cancelling the prompt and by the jumps on failure; index 1 puts euro back.
undo_changes:
                'annulla le modifiche
                Valuta_ComboBox.SelectedIndex = 1
                Aggiorna_controlli()
                Return

            End If

        Else  'conversione in euro

            If MsgBox("E' stata richiesta una conversione di valuta da Lire a Euro, vuoi procedere?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, MSG0x0000) <> MsgBoxResult.Cancel Then

                If modified_controls() Then

                    If Not committ_data(tipo_inserimento_ComboBox.SelectedIndex, VALUTA_LIRE) Then
                        'visualizza messaggio di errore
                        MsgBox("L'aggiornamento preventivo dei dati modificati nel presente conto non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
                        GoTo undo_changes2
                    End If

                End If

                Form_principale.FILE_SAVED = False
                If Not m_trimestre.CambiaValuta() Then
                    MsgBox("L'aggiornamento della valuta in Euro non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
                    GoTo undo_changes2
                End If

                now_allocated = False
                Aggiorna_controlli()
                Return

            Else

undo_changes2:
                Valuta_ComboBox.SelectedIndex = 0
                Aggiorna_controlli()
                Return

            End If

        End If

    End Sub

    ''' <summary>
    ''' Converts the quarter between movements entry (index 0) and scalar entry (index 1), reading
    ''' the modified state once at the start. A prompt appears only when NecessitaAggiornamento
    ''' reports that the history needs updating or edits are pending; otherwise the conversion runs
    ''' at once. Pending edits are committed under the old type before CambiaTipoInserimento runs
    ''' with the account.
    ''' </summary>
    Private Sub tipo_inserimento_ComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles tipo_inserimento_ComboBox.SelectionChangeCommitted

        Dim modificati As Boolean = modified_controls()

        If tipo_inserimento_ComboBox.SelectedIndex = 0 Then  'conversione in movimenti

            If (dati_trimestre.NecessitaAggiornamento(m_trimestre, m_conto)) Or modificati Then

                If MsgBox("E' stata richiesta una conversione da conto scalare a conto movimenti utilizzando le informazioni contenute nel conto storico complessivo. " & _
                            "E' necessario prima procedere con l'aggiornamento di quest'ultimo, vuoi continuare?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, MSG0x0000) = MsgBoxResult.Cancel Then
                    GoTo undo_changes

                ElseIf modificati Then

                    ' A switch to movements means the data on screen is scalar, so it is committed
                    ' as INS_SCALARE.
                    If Not committ_data(INS_SCALARE, Valuta_ComboBox.SelectedIndex) Then 'metodo di utilizzo non precisato, si suppone inserimento

                        'visualizza messaggio di errore
                        MsgBox("L'aggiornamento preventivo dei dati modificati nel presente conto scalare non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
                        GoTo undo_changes

                    End If
                End If
            End If

            Form_principale.FILE_SAVED = False

            If m_trimestre.CambiaTipoInserimento(m_conto) Then

                now_allocated = False
                Aggiorna_controlli()
                Return

            Else
                'fallito
                'visualizza messaggio di errore
                MsgBox("L'aggiornamento dei dati in conto movimenti non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
                GoTo undo_changes

            End If

        Else


            If (dati_trimestre.NecessitaAggiornamento(m_trimestre, m_conto)) Or modificati Then

                If MsgBox("E' stata richiesta una conversione da conto movimenti a conto scalare utilizzando le informazioni contenute nel conto storico complessivo. " & _
                            "E' necessario prima procedere con l'aggiornamento di quest'ultimo, vuoi continuare?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, MSG0x0000) = MsgBoxResult.Cancel Then
                    GoTo undo_changes2

                ElseIf modificati Then

                    ' A switch to scalar means the data on screen is movements data, so it is
                    ' committed as INS_MOVIMENTI.
                    If Not committ_data(INS_MOVIMENTI, Valuta_ComboBox.SelectedIndex) Then

                        'visualizza messaggio di errore
                        MsgBox("L'aggiornamento preventivo dei dati modificati nel presente conto movimenti non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
                        GoTo undo_changes2

                    End If

                End If
            End If

            Form_principale.FILE_SAVED = False

            If m_trimestre.CambiaTipoInserimento(m_conto) Then

                now_allocated = False
                Aggiorna_controlli()
                Return

            Else
                'fallito
                'visualizza messaggio di errore
                MsgBox("L'aggiornamento dei dati in conto scalare non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical, MSG0x0000)
                GoTo undo_changes2

            End If

        End If

' Both undo labels restore the type shown before the user's choice and reload the controls:
' undo_changes goes back to scalar and undo_changes2 back to movements.
undo_changes:
        tipo_inserimento_ComboBox.SelectedIndex = 1
        Aggiorna_controlli()
        Return

undo_changes2:
        tipo_inserimento_ComboBox.SelectedIndex = 0
        Aggiorna_controlli()
        Return

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the button turning on and for the one turning off, so any
    ''' switch of date convention raises the edit flag. The specific-date handler enables the picker
    ''' and the other three disable it.
    ''' </summary>
    Private Sub inizio_trimestre_data_scalare_RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles inizio_trimestre_data_scalare_RadioButton.CheckedChanged

        DateTimePicker.Enabled = False
        m_modified_controls = True

    End Sub

    Private Sub centro_trimestre_data_scalare_RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles centro_trimestre_data_scalare_RadioButton.CheckedChanged

        DateTimePicker.Enabled = False
        m_modified_controls = True

    End Sub

    Private Sub data_valuta_RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles data_valuta_RadioButton.CheckedChanged

        DateTimePicker.Enabled = False
        m_modified_controls = True

    End Sub

    Private Sub specifica_data_scalare_RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles specifica_data_scalare_RadioButton.CheckedChanged

        DateTimePicker.Enabled = True
        m_modified_controls = True

    End Sub

    ''' <summary>
    ''' The availability and adjustment buttons only record that something changed; committ_data
    ''' reads their state.
    ''' </summary>
    Private Sub disp_valuta_scalare_RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles disp_valuta_scalare_RadioButton.CheckedChanged

        m_modified_controls = True

    End Sub

    Private Sub disp_operazione_scalare_RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles disp_operazione_scalare_RadioButton.CheckedChanged

        m_modified_controls = True

    End Sub

    Private Sub rettifiche_incrementali_RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rettifiche_incrementali_RadioButton.CheckedChanged

        m_modified_controls = True

    End Sub

    Private Sub rettifiche_additive_RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rettifiche_additive_RadioButton.CheckedChanged

        m_modified_controls = True

    End Sub

    ''' <summary>
    ''' A date change is detected when focus leaves the picker, by comparing with the last recorded
    ''' value. That value is then updated, so a later exit without a new change does not raise the
    ''' flag again.
    ''' </summary>
    Private Sub DateTimePicker_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles DateTimePicker.Leave

        If DateTimePicker.Value <> m_last_datePicker_date Then
            m_last_datePicker_date = DateTimePicker.Value
            m_modified_controls = True
        End If

    End Sub

End Class
