''' <summary>
''' visualizzazione di un trimestre ( e quindi di tutti i dati salvati per quel trimestre )
''' </summary>
Partial Public Class Form_visual_trimestre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' anno a cui è riferita questa schermata
    ''' </summary>
    Public ReadOnly Property anno() As Int32
        Get
            ' Returns m_anno, which aggiorna_trimestre overwrites on every navigation, so after
            ' the user moves with the spin boxes this is the year currently shown rather than the
            ' one passed to the constructor.
            anno = m_anno
        End Get
    End Property

    ''' <summary>
    ''' codice del quarto di anno a cui è riferita questa schermata
    ''' </summary>
    Public ReadOnly Property quarto() As Byte
        Get
            ' Like anno, this follows m_quarto as aggiorna_trimestre rewrites it, so it reports
            ' the quarter currently on screen.
            quarto = m_quarto
        End Get
    End Property

    ''' <summary>
    ''' inizializza il form
    ''' </summary>
    Public Sub New(ByVal lconto As dati_conto, ByVal lanno As Int32, ByVal lquarto As Byte)
        MyBase.New()

        ' The account and the requested year/quarter are only stored here; nothing is read from
        ' the account until the Load handler calls aggiorna_trimestre.
        m_conto = lconto

        m_anno = lanno
        m_quarto = lquarto

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' carica tutti i dati contenuti nel trimestre richiesto
    ''' </summary>
    Private Sub Form_trimestre_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The window title is the fixed text followed by whatever
        ' funzioni_generali.CalcolaNomeIntestazione(True) returns.
        Me.Text = "Visualizzazione dati trimestre" + funzioni_generali.CalcolaNomeIntestazione(True)

        ' Each grid and text box gets its own handler object, and later steps reach the controls
        ' only through these fields, so they must exist before aggiorna_trimestre runs.
        m_movimenti_datagrid = New gestore_movimenti_datagrid(movimenti_DataGrid)
        m_scalare_datagrid = New gestore_scalare_datagrid(scalare_DataGrid)
        m_residui_datagrid = New gestore_scalare_datagrid(residui_DataGrid)
        m_tassi_debito_datagrid = New gestore_competenze_datagrid(tassi_debito_DataGrid, tipo_competenza.tasso_debito)
        m_tassi_credito_datagrid = New gestore_competenze_datagrid(tassi_credito_DataGrid, tipo_competenza.tasso_credito)
        m_CMS_datagrid = New gestore_competenze_datagrid(CMS_DataGrid, tipo_competenza.CMS)

        ' The two total boxes are built before m_cartacee_datagrid because its constructor
        ' receives them. Aggiorna_totali on that grid is what later fills them.
        m_tot_cartacee_TextBox = New gestore_valuta_TextBox(tot_cartacee_TextBox, tot_cartacee_ToolTip)
        m_tot_spese_TextBox = New gestore_valuta_TextBox(tot_spese_TextBox, tot_spese_ToolTip)

        m_cartacee_datagrid = New gestore_competenze_cartacee_datagrid(cartacee_DataGrid, m_tot_cartacee_TextBox, m_tot_spese_TextBox)

        m_iniziale_TextBox = New gestore_valuta_TextBox(iniziale_TextBox, inizialeToolTip)
        m_finale_TextBox = New gestore_valuta_TextBox(finale_TextBox, inizialeToolTip)
        m_postergati_TextBox = New gestore_valuta_TextBox(postergati_TextBox, postergatiToolTip)
        m_aliquota_TextBox = New gestore_aliquota_TextBox(aliquota_TextBox, aliquotaToolTip)
        m_speseNoRicalc_TextBox = New gestore_valuta_TextBox(speseNoRicalc_TextBox, speseToolTip)
        m_speseUsura_TextBox = New gestore_valuta_TextBox(speseUsura_TextBox, speseToolTip)

        ' The spin boxes are loaded with the constructor values before aggiorna_trimestre, because
        ' that method reads year and quarter back from these controls, not from the fields.
        trimestre_NumericUpDown.Value = m_quarto

        ' Minimum and Maximum are set before Value because a NumericUpDown rejects a Value outside
        ' its current range. The same limits also drive the boundary check in
        ' trimestre_NumericUpDown_Click.
        anno_NumericUpDown.Minimum = 1900
        anno_NumericUpDown.Maximum = 2100
        anno_NumericUpDown.Value = m_anno

        Call funzioni_generali.SetNotaTooltip(NomeConto_Label)

        ' Loads and binds the chosen quarter. If no data exists for it, the tabs stay hidden and
        ' the N/D state is shown.
        Call aggiorna_trimestre()

        ' The form switches to the scalare page first and then to movimenti. Unless scalare was
        ' already selected, the second assignment is a real change, so SelectedIndexChanged runs
        ' and sets the button captions and grid refresh for the movimenti page it ends on.
        TabControl.SelectedTab = TabControl.TabPages("scalare_TabPage")
        TabControl.SelectedTab = TabControl.TabPages("movimenti_TabPage")

        ' Passes the whole form, with True, as the final refresh after binding and tab selection.
        Call funzioni_generali.RefreshDatagrids(Me, True)

        ' Initial focus goes to dummy_Button instead of one of the data controls.
        dummy_Button.Select()

    End Sub

    ''' <summary>
    ''' On close the owner's dispose_visual_trimestri receives this form, and then every handler
    ''' reference is released. The owner is obtained with TryCast, so it is Nothing when the owner
    ''' is not a Form_principale.
    ''' </summary>
    Private Sub Form_trimestre_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Dim parent As Form_principale

        ' The Owner set when the form was shown is expected to be the main form;
        ' aggiorna_trimestre relies on the same assumption through CType.
        parent = TryCast(Owner, Form_principale)
        Call parent.dispose_visual_trimestri(Me)

        m_movimenti_datagrid = Nothing
        m_scalare_datagrid = Nothing
        m_residui_datagrid = Nothing
        m_tassi_debito_datagrid = Nothing
        m_tassi_credito_datagrid = Nothing
        m_CMS_datagrid = Nothing
        m_cartacee_datagrid = Nothing

        m_iniziale_TextBox = Nothing
        m_finale_TextBox = Nothing
        m_postergati_TextBox = Nothing
        m_aliquota_TextBox = Nothing
        m_speseNoRicalc_TextBox = Nothing
        m_speseUsura_TextBox = Nothing
        m_tot_cartacee_TextBox = Nothing
        m_tot_spese_TextBox = Nothing

    End Sub

    Private Sub Button_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_OK.Click

        ' Closing goes through FormClosing, which notifies the owner and drops the handlers.
        Me.Close()

    End Sub

    ''' <summary>
    ''' visualizza il trimestre richiesto
    ''' </summary>
    Private Sub trimestre_NumericUpDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles trimestre_NumericUpDown.Click

        ' The click handler wraps across year boundaries. The spin box value is compared with
        ' m_quarto, the quarter last loaded. An unchanged value means the click hit the lower or
        ' upper limit without moving. At the year limits (1900 or 2100) an unchanged click does
        ' nothing. Any other case, including an unchanged value of 2 or 3, falls through and
        ' reloads.
        If trimestre_NumericUpDown.Value = m_quarto And (anno_NumericUpDown.Value >= anno_NumericUpDown.Maximum Or anno_NumericUpDown.Value <= anno_NumericUpDown.Minimum) Then
            Exit Sub
        ElseIf trimestre_NumericUpDown.Value = m_quarto And trimestre_NumericUpDown.Value = 1 Then
            anno_NumericUpDown.Value -= 1
            trimestre_NumericUpDown.Value = 4
        ElseIf trimestre_NumericUpDown.Value = m_quarto And trimestre_NumericUpDown.Value = 4 Then
            anno_NumericUpDown.Value += 1
            trimestre_NumericUpDown.Value = 1
        End If

        ' aggiorna_trimestre copies both spin box values into m_quarto and m_anno, so the next
        ' click compares against the new quarter.
        Call aggiorna_trimestre()

    End Sub

    Private Sub anno_NumericUpDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles anno_NumericUpDown.Click

        ' Changing the year jumps to the nearest quarter of the new year. Going forward selects
        ' quarter 1 and going back selects quarter 4; for example, 2005 Q3 with the year raised to
        ' 2006 gives 2006 Q1. A click that leaves the year equal to m_anno reloads nothing.
        If anno_NumericUpDown.Value > m_anno Then
            trimestre_NumericUpDown.Value = 1
        ElseIf anno_NumericUpDown.Value < m_anno Then
            trimestre_NumericUpDown.Value = 4
        Else
            Exit Sub
        End If

        Call aggiorna_trimestre()

    End Sub

    Private Sub Salva_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Salva_Button.Click

        ' The user must confirm first, because only the selected tab of this quarter is written to
        ' a separate file. Answering No leaves without saving anything.
        If MsgBox("ATTENZIONE: con questa operazione vengono salvati su file separato unicamente i dati visualizzati in questa scheda (" + TabControl.SelectedTab.Text + ") relativi al trimestre corrente." + ControlChars.NewLine + "Per il salvataggio di tutti i dati di progetto, " + _
                    "relativi all’intero periodo caricato, è necessario cliccare su OK (per tornare alla schermata principale) e quindi su SALVA PROGETTO." + ControlChars.NewLine + ControlChars.NewLine + "Vuoi proseguire?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000) = MsgBoxResult.No Then
            Exit Sub
        End If

        ' Only one of the three tab checks can match. Any other tab passes through all of them and
        ' nothing is saved.
        If TabControl.SelectedTab Is TabControl.TabPages.Item("scalare_TabPage") Then

            If Not m_scalare_datagrid.Save(SaveFileDialog) Then
                MsgBox("Il salvataggio dei dati del conto scalare non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
                Exit Sub
            End If

        End If

        If TabControl.SelectedTab Is TabControl.TabPages.Item("movimenti_TabPage") Then

            If Not m_movimenti_datagrid.Save(SaveFileDialog) Then
                MsgBox("Il salvataggio dei dati del conto movimenti non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
                Exit Sub
            End If

        End If

        If TabControl.SelectedTab Is TabControl.TabPages.Item("costi_TabPage") Then

            Dim tmp_str As String
            tmp_str = vbNullString

            ' The four costs grids are written in sequence into one output. Only the first call
            ' receives the SaveFileDialog; the rest receive Nothing and True. All four share
            ' tmp_str, and each section is enclosed by its own INIZIO_/FINE_ marker pair.
            If m_tassi_credito_datagrid.Save(SaveFileDialog, tmp_str, "INIZIO_INTERESSI_CREDITORI", "FINE_INTERESSI_CREDITORI", False) Then

                If m_tassi_debito_datagrid.Save(Nothing, tmp_str, "INIZIO_INTERESSI_DEBITORI", "FINE_INTERESSI_DEBITORI", True) Then

                    If m_CMS_datagrid.Save(Nothing, tmp_str, "INIZIO_CMS", "FINE_CMS", True) Then

                        If m_cartacee_datagrid.Save(Nothing, tmp_str, "INIZIO_COMPETENZE_CARTACEE", "FINE_COMPETENZE_CARTACEE", True) Then
                            ' Reaching this point means all four saves returned True, so the
                            ' method leaves before the error message. A False from any call skips
                            ' the later ones and falls to the message below.
                            Exit Sub
                        End If

                    End If

                End If

            End If

            MsgBox("Il salvataggio dei dati delle competenze non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)

        End If

    End Sub

    Private Sub stampa_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles stampa_Button.Click

        ' Printing follows the selected tab. The True/False last argument to PrintDataGrid
        ' separates the first printed grid of a job from the additional ones.
        If TabControl.SelectedTab Is TabControl.TabPages.Item("scalare_TabPage") Then

            Call funzioni_generali.PrintDataGrid(scalare_DataGrid, "Riepilogo inserimento dati", "Conto scalare trimestrale", m_conto, True)

            ' The residual grid is printed as a second page only when the current quarter has
            ' residual rows.
            If Not main_scalare_SplitContainer.Panel1Collapsed AndAlso residui_DataGrid.Rows.Count > 0 Then
                Call funzioni_generali.PrintDataGrid(residui_DataGrid, "Riepilogo inserimento dati", "Conto scalare trimestrale (ripresa saldi antergati)", m_conto, False)
            End If

        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("movimenti_TabPage") Then

            Call funzioni_generali.PrintDataGrid(movimenti_DataGrid, "Riepilogo inserimento dati", "Movimenti trimestrali", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("costi_TabPage") Then

            ' The four costs grids are copied into one temporary DataGridView, tassi a credito
            ' first, each under its own title, so they print as a single document. Only the first
            ' AppendDatagrid call passes True as its last argument.
            Dim tmp_dgr As DataGridView
            tmp_dgr = New DataGridView()

            Call funzioni_generali.AppendDatagrid(tmp_dgr, tassi_credito_DataGrid, True, "Tassi a credito", True)

            Call funzioni_generali.AppendDatagrid(tmp_dgr, tassi_debito_DataGrid, True, "Tassi a debito", False)

            Call funzioni_generali.AppendDatagrid(tmp_dgr, CMS_DataGrid, True, "Commissioni massimo scoperto", False)

            Call funzioni_generali.AppendDatagrid(tmp_dgr, cartacee_DataGrid, True, "Riassunto competenze", False)

            Call funzioni_generali.PrintDataGrid(tmp_dgr, "Riepilogo inserimento dati", "Elementi competenze", m_conto, True)

            ' The temporary grid is never shown and is only used for this print.
            tmp_dgr = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Changing tabs relabels the save and print buttons for the selected page and hides both on
    ''' pages they do not support. Only that page's grids are then refreshed.
    ''' </summary>
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl.SelectedIndexChanged

        If TabControl.SelectedTab Is TabControl.TabPages.Item("scalare_TabPage") Then

            Salva_Button.Visible = True
            Salva_Button.Text = "Salva scalare"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa scalare"

        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("movimenti_TabPage") Then

            Salva_Button.Visible = True
            Salva_Button.Text = "Salva movimenti"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa movimenti"

        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("costi_TabPage") Then

            Salva_Button.Visible = True
            Salva_Button.Text = "Salva competenze"
            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa competenze"

        Else

            Salva_Button.Visible = False
            stampa_Button.Visible = False

        End If

        If TabControl.SelectedTab Is TabControl.TabPages.Item("scalare_TabPage") Then
            Call funzioni_generali.RefreshDatagrids(scalare_DataGrid, False)
            ' The residui grid is refreshed only when it has rows, matching the collapsed splitter
            ' state set in aggiorna_trimestre.
            If residui_DataGrid.Rows.Count > 0 Then
                Call funzioni_generali.RefreshDatagrids(residui_DataGrid, False)
            End If
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("movimenti_TabPage") Then
            Call funzioni_generali.RefreshDatagrids(movimenti_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("costi_TabPage") Then
            Call funzioni_generali.RefreshDatagrids(tassi_credito_DataGrid, False)
            Call funzioni_generali.RefreshDatagrids(tassi_debito_DataGrid, False)
            Call funzioni_generali.RefreshDatagrids(CMS_DataGrid, False)
            Call funzioni_generali.RefreshDatagrids(cartacee_DataGrid, False)
        End If

    End Sub

    ''' <summary>
    ''' aggiorna tutti i dati quando lo stato deve essere modificato 
    ''' </summary>
    Private Sub aggiorna_trimestre()

        ' Does nothing while the form is not visible, so a call made before the form is displayed
        ' loads nothing.
        If Not Me.Visible Then
            Exit Sub
        End If

        ' The spin boxes are the source of truth for what to load. The fields are rewritten from
        ' them here, and the navigation handlers use these fields to detect unchanged clicks.
        m_quarto = CByte(trimestre_NumericUpDown.Value)
        m_anno = CInt(anno_NumericUpDown.Value)

        ' Copies the quarter now shown to the owner's last_anno and last_quarto. CType requires
        ' Owner to be a Form_principale.
        CType(Owner, Form_principale).last_anno = m_anno
        CType(Owner, Form_principale).last_quarto = m_quarto

        NomeConto_Label.Text = m_conto.nome
        data_conto_Label.Text = m_conto.data_creazione.ToString(variabili_globali.DTFI.ShortDatePattern)
        IDconto_Label.Text = m_conto.IDstringa

        ' get_trimestre returns Nothing when the account has no data for this year and quarter,
        ' which selects the N/D branch below.
        m_trimestre = m_conto.get_trimestre(m_anno, m_quarto)

        If IsNothing(m_trimestre) Then

            ' With no quarter, the tab pages are hidden, the save and print buttons are disabled,
            ' and nothingLabel replaces the inconsistency warning.
            TabControl.Hide()

            Label_valuta.Text = "N/D"

            Label_inserimento.Text = "N/D"
            stampa_Button.Enabled = False
            Salva_Button.Enabled = False

            inconsistenteLabel.Hide()
            nothingLabel.Show()
        Else

            ' Every grid handler is bound to the same quarter. The last argument,
            ' m_conto.IsConsistente(), is evaluated again for each call.
            Call m_movimenti_datagrid.Bind(m_trimestre, True, m_conto.IsConsistente())

            ' The residual section is expanded and bound only when residui_scalare exists and has
            ' at least one element. Otherwise both split panels are collapsed. Printing and
            ' Aggiorna_controlli later test main_scalare_SplitContainer.Panel1Collapsed to decide
            ' whether to use the residui grid.
            If Not IsNothing(m_trimestre.residui_scalare) AndAlso m_trimestre.residui_scalare.Count > 0 Then
                main_scalare_SplitContainer.Panel1Collapsed = False
                sub_scalare_SplitContainer.Panel1Collapsed = False
                m_residui_datagrid.Bind(m_trimestre, True, m_conto.IsConsistente())
            Else
                main_scalare_SplitContainer.Panel1Collapsed = True
                sub_scalare_SplitContainer.Panel1Collapsed = True
            End If

            Call m_scalare_datagrid.Bind(m_trimestre, True, m_conto.IsConsistente())

            Call m_tassi_debito_datagrid.Bind(m_trimestre, True, m_conto.IsConsistente())
            Call m_tassi_credito_datagrid.Bind(m_trimestre, True, m_conto.IsConsistente())
            Call m_CMS_datagrid.Bind(m_trimestre, True, m_conto.IsConsistente())
            Call m_cartacee_datagrid.Bind(m_trimestre, True, m_conto.IsConsistente())

            stampa_Button.Enabled = True
            Salva_Button.Enabled = True

            nothingLabel.Hide()

            ' Aggiorna_controlli reads m_trimestre directly, so it is only reached on this
            ' non-Nothing branch.
            Call Aggiorna_controlli()

        End If

    End Sub

    ''' <summary>
    ''' aggiorna i contenuti del form una volta eseguito il binding
    ''' </summary>
    Private Sub Aggiorna_controlli()

        ' Any insertion type other than INS_SCALARE is labelled as movimenti, and any currency
        ' other than lira as Euro.
        If m_trimestre.tipo_inserimento = INS_SCALARE Then
            Label_inserimento.Text = "Conto scalare"
        Else
            Label_inserimento.Text = "Conto movimenti"
        End If

        If m_trimestre.tipo_valuta = tipo_valuta.lira Then
            Label_valuta.Text = "Lira"
        Else
            Label_valuta.Text = "Euro"
        End If

        creditori_liquidazione_TextBox.Text = dati_trimestre.liquidazione2stringa(m_trimestre.liquidazione_creditori)
        debitori_liquidazione_TextBox.Text = dati_trimestre.liquidazione2stringa(m_trimestre.liquidazione_debitori)
        CMS_liquidazione_TextBox.Text = dati_trimestre.liquidazione2stringa(m_trimestre.liquidazione_CMS)
        saldi_CMS_TextBox.Text = dati_trimestre.saldiCMS2stringa(m_trimestre.saldi_CMS)

        ' The tab control stays hidden while its contents are rebuilt and is shown again near the
        ' end of this method.
        TabControl.Hide()

        postergati_Label.Text = "Valuta postergata al " + dati_trimestre.data_fine_solare(m_trimestre.anno, m_trimestre.quarto).ToString(variabili_globali.DTFI.ShortDatePattern)
        ' Each currency text box is bound to the quarter's currency before its value is assigned.
        m_postergati_TextBox.Bind(m_trimestre.tipo_valuta, True)

        m_postergati_TextBox.value = m_trimestre.postergati_scalare

        Dim tempo_inizio, tempo_fine As Date
        tempo_inizio = dati_trimestre.data_inizio_solare(m_trimestre.anno, m_trimestre.quarto)
        tempo_fine = dati_trimestre.data_fine_solare(m_trimestre.anno, m_trimestre.quarto)
        DateTimePicker.Format = DateTimePickerFormat.Short
        ' A DateTimePicker throws when MaxDate would fall below MinDate or MinDate above MaxDate,
        ' so the assignment order depends on where the old range lies. Example: from Q1 2005 (Min
        ' 1 Jan 2005) to Q3 2004, the new end date of 30 Sep 2004 is below the old Min, so this
        ' block is skipped. The next block then sets Min to 1 Jul 2004 first and Max to 30 Sep
        ' 2004 second.
        If tempo_fine.Date >= DateTimePicker.MinDate Then
            DateTimePicker.MaxDate = tempo_fine.Date
            DateTimePicker.MinDate = tempo_inizio.Date
        End If
        If tempo_inizio.Date <= DateTimePicker.MaxDate Then
            DateTimePicker.MinDate = tempo_inizio.Date
            DateTimePicker.MaxDate = tempo_fine.Date
        End If
        ' The specific operation date is shown even though the picker is disabled below; it has to
        ' fall within the quarter range just set.
        DateTimePicker.Value = m_trimestre.data_specifica_operazione_scalare.Date
        ' Any type not matched here selects data_valuta_RadioButton.
        If m_trimestre.tipo_data_operazione_scalare = tipo_data_scalare.inizio_trimestre Then
            inizio_trimestre_data_scalare_RadioButton.Checked = True
        ElseIf m_trimestre.tipo_data_operazione_scalare = tipo_data_scalare.centro_trimestre Then
            centro_trimestre_data_scalare_RadioButton.Checked = True
        ElseIf m_trimestre.tipo_data_operazione_scalare = tipo_data_scalare.data_specifica Then
            specifica_data_scalare_RadioButton.Checked = True
        Else
            data_valuta_RadioButton.Checked = True
        End If

        ' A value of zero selects the value date for availability; any other value selects the
        ' operation date.
        If m_trimestre.data_disponibilità_scalare = 0 Then
            disp_valuta_scalare_RadioButton.Checked = True
        Else
            disp_operazione_scalare_RadioButton.Checked = True
        End If

        If m_trimestre.tipo_rettifiche_coincidenti = dati_trimestre.AGGIUNTA_RETTIFICHE_ADDIVITIVE Then
            rettifiche_additive_RadioButton.Checked = True
        Else
            rettifiche_incrementali_RadioButton.Checked = True
        End If

        ' These panels and the picker only display the saved conventions; the view keeps them
        ' read-only.
        data_scalare_Panel.Enabled = False
        disponibilità_scalare_Panel.Enabled = False
        rettifiche_coincidenti_Panel.Enabled = False
        DateTimePicker.Enabled = False

        ' The scalare grid is used with False, while the residui grid is used with True and only
        ' when its panel is expanded.
        m_scalare_datagrid.Use(False)
        If Not main_scalare_SplitContainer.Panel1Collapsed Then
            m_residui_datagrid.Use(True)
        End If

        condizone_rimessa_scalare_Textbox.Text = riga_movimenti.rimessa2stringa(m_trimestre.tipo_rimessa_scalare)

        ' The operation-date, availability and coinciding-adjustment controls are visible only
        ' when ABILITA_OPZIONI_AVANZATE is set.
        Convenzione_operazione_Label.Visible = variabili_globali.ABILITA_OPZIONI_AVANZATE
        data_scalare_Panel.Visible = variabili_globali.ABILITA_OPZIONI_AVANZATE

        Convenzione_disponibilità_Label.Visible = variabili_globali.ABILITA_OPZIONI_AVANZATE
        disponibilità_scalare_Panel.Visible = variabili_globali.ABILITA_OPZIONI_AVANZATE

        rettifiche_coincidenti_Label.Visible = variabili_globali.ABILITA_OPZIONI_AVANZATE
        rettifiche_coincidenti_Panel.Visible = variabili_globali.ABILITA_OPZIONI_AVANZATE

        ' Placement of the rimessa controls depends on that option. With the advanced options on,
        ' they sit 39 pixels below the postergati row and the splitter moves to 90. With them off,
        ' they sit on the same row, 222 pixels to the right, with the splitter at 51.
        If variabili_globali.ABILITA_OPZIONI_AVANZATE = True Then
            LabelConvenzioneRimessa.Location = New System.Drawing.Point(postergati_Label.Location.X, postergati_Label.Location.Y + 39)
            condizone_rimessa_scalare_Textbox.Location = New System.Drawing.Point(postergati_TextBox.Location.X, postergati_TextBox.Location.Y + 39)
            SplitContainer6.SplitterDistance = 90
        Else
            LabelConvenzioneRimessa.Location = New System.Drawing.Point(postergati_Label.Location.X + 222, postergati_Label.Location.Y)
            condizone_rimessa_scalare_Textbox.Location = New System.Drawing.Point(postergati_TextBox.Location.X + 222, postergati_TextBox.Location.Y)
            SplitContainer6.SplitterDistance = 51
        End If

        ' The opening balance is dated at data_inizio_contabile, while the postergati and closing
        ' balance labels use data_fine_solare.
        iniziale_Label.Text = "Saldo iniziale al " + dati_trimestre.data_inizio_contabile(m_trimestre.anno, m_trimestre.quarto).ToString(variabili_globali.DTFI.ShortDatePattern)
        m_iniziale_TextBox.Bind(m_trimestre.tipo_valuta, True)

        m_iniziale_TextBox.value = m_trimestre.saldo_iniziale_movimenti

        usura_CheckBox.Checked = m_trimestre.aggiungi_spese_usura
        usura_CheckBox.Enabled = False

        ' The closing balance is shown only when both the account and this quarter report
        ' themselves consistent. Otherwise the closing label, its check label and the text box are
        ' hidden, and a warning is shown in their place.
        If m_conto.IsConsistente() And m_trimestre.IsConsistente Then

            inconsistenteLabel.Visible = False

            finale_Label.Visible = True
            finale_Label.Text = "Saldo finale al " + dati_trimestre.data_fine_solare(m_trimestre.anno, m_trimestre.quarto).ToString(variabili_globali.DTFI.ShortDatePattern)
            finale_controllo_Label.Visible = True

            m_finale_TextBox.Show()
            m_finale_TextBox.Bind(m_trimestre.tipo_valuta, True)
            m_finale_TextBox.value = m_trimestre.saldo_finale_movimenti

        Else

            inconsistenteLabel.Visible = True
            inconsistenteLabel.Text = "Alcuni campi non sono visibili poiché il trimestre corrente non è stato ancora aggiornato."

            finale_Label.Visible = False
            finale_controllo_Label.Visible = False
            m_finale_TextBox.Hide()

        End If

        m_movimenti_datagrid.Use()
        ' The movement count is read from the grid handler after Use, not from the quarter data.
        numMovimenti_TextBox.Text = m_movimenti_datagrid.numero_righe().ToString()

        ' The tax rate box is bound without a currency, unlike the other value boxes.
        m_aliquota_TextBox.Bind(True)

        m_aliquota_TextBox.value = m_trimestre.aliquota_fiscale

        m_speseNoRicalc_TextBox.Bind(m_trimestre.tipo_valuta, True)
        m_speseNoRicalc_TextBox.value = m_trimestre.spese_no_ricalcolo
        m_speseUsura_TextBox.Bind(m_trimestre.tipo_valuta, True)
        m_speseUsura_TextBox.value = m_trimestre.spese_usura

        ' The two total boxes receive the quarter's currency here, before Aggiorna_totali at the
        ' end writes into them through m_cartacee_datagrid.
        m_tot_cartacee_TextBox.Bind(m_trimestre.tipo_valuta, True)
        m_tot_spese_TextBox.Bind(m_trimestre.tipo_valuta, True)

        ' The three rate and commission grids are used with Nothing and 1, and the cartacee grid
        ' with no arguments.
        m_tassi_debito_datagrid.Use(Nothing, 1)
        m_tassi_credito_datagrid.Use(Nothing, 1)
        m_CMS_datagrid.Use(Nothing, 1)
        m_cartacee_datagrid.Use()

        ' The tab control is shown again, then only the selected page's grids are refreshed, the
        ' same way as in TabControl_SelectedIndexChanged.
        TabControl.Show()
        If TabControl.SelectedTab Is TabControl.TabPages.Item("scalare_TabPage") Then
            Call funzioni_generali.RefreshDatagrids(scalare_DataGrid, False)
            If residui_DataGrid.Rows.Count > 0 Then
                Call funzioni_generali.RefreshDatagrids(residui_DataGrid, False)
            End If
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("movimenti_TabPage") Then
            Call funzioni_generali.RefreshDatagrids(movimenti_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages.Item("costi_TabPage") Then
            Call funzioni_generali.RefreshDatagrids(tassi_credito_DataGrid, False)
            Call funzioni_generali.RefreshDatagrids(tassi_debito_DataGrid, False)
            Call funzioni_generali.RefreshDatagrids(CMS_DataGrid, False)
            Call funzioni_generali.RefreshDatagrids(cartacee_DataGrid, False)
        End If

        ' Totals are recomputed last, after the cartacee grid and both total boxes are bound.
        m_cartacee_datagrid.Aggiorna_totali()

    End Sub


#Region "label con tool tip"

    ''' <summary>
    ''' Double-clicking the account name opens the account's note dialog modally. The dialog is
    ''' disposed once it closes.
    ''' </summary>
    Private Sub NomeConto_Label_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NomeConto_Label.DoubleClick

        Dim tmp_form As Form_nota_conto

        tmp_form = New Form_nota_conto(m_conto)
        Call tmp_form.ShowDialog()
        Call tmp_form.Dispose()

    End Sub

#End Region

End Class
