' The constructor, Load, FormClosing and button handlers of a form that shows usury figures for
' one account in eight tabbed grids, each driven by its own gestore_usura_datagrid built for a
' different tipo_calcolo_usura. The constructor links every manager to the other seven as sisters
' and hands all of them the same option combo boxes and check boxes. Load then fills slots of
' m_numeri_trimestrali and m_competenze_trimestrali, binds each manager to its grid and populates
' all eight with the same selections. FormClosing reports changes in the bank calculator's state,
' clears the shared data and asks the owner form to reset. Save writes only the grid on the
' selected tab.
Imports CGLibrary


Partial Public Class Form_banca_usura
    Inherits Form

    ''' <summary>
    ''' Only stores arguments and builds the managers; nothing is loaded into the grids until
    ''' Form_conto_Load. The constructor also fills the option combo boxes, sizes the three-slot
    ''' arrays and attaches the controls to each manager.
    ''' </summary>
    Public Sub New(ByVal l_conto As dati_conto, _
                   ByVal l_ricalcolatore As ricalcolatore, _
                   ByVal l_calcolatore_banca As calcolatore_banca, _
                   ByVal l_old_banca_calcolato As Boolean, _
                   ByVal l_old_enucleato_banca As Boolean)

        m_conto = l_conto
        m_calcolatore_banca = l_calcolatore_banca
        m_ricalcolatore = l_ricalcolatore
        ' These two flags are snapshots of the bank calculator's state taken by the caller before
        ' the form opened. FormClosing compares them with m_calcolatore_banca's current
        ' IsCalcolato and IsCalcolatoEnucleato to decide which message to show.
        m_old_banca_calcolato = l_old_banca_calcolato
        m_old_enucleato_banca = l_old_enucleato_banca
        ' The single list obtained here is passed to all eight managers below, so clearing it in
        ' FormClosing empties the list object every manager was given.
        m_lista_fidi = l_ricalcolatore.parametri.lista_fidi_COPIA_EURO

        ' The eight managers differ only in their tipo_calcolo_usura. All receive the same
        ' m_conto(1997, 2) value and the same fidi list. Adding a calculation type means a new
        ' manager here plus sister links in both directions, Add_Controls, Use,
        ' Popola_Aggiorna_Griglia and a Save branch.
        m_gestore_usura1int = New gestore_usura_datagrid(tipo_calcolo_usura.BdI_2002_interessi, m_conto(1997, 2), _
                                                           m_lista_fidi)
        m_gestore_usura1one = New gestore_usura_datagrid(tipo_calcolo_usura.BdI_2002_oneri, m_conto(1997, 2), _
                                                          m_lista_fidi)
        m_gestore_usura2 = New gestore_usura_datagrid(tipo_calcolo_usura.Circ_2005, m_conto(1997, 2), _
                                                      m_lista_fidi)
        m_gestore_usura3 = New gestore_usura_datagrid(tipo_calcolo_usura.BdI_2009, m_conto(1997, 2), _
                                                     m_lista_fidi)
        m_gestore_usura4 = New gestore_usura_datagrid(tipo_calcolo_usura.TAEG, m_conto(1997, 2), _
                                                     m_lista_fidi)
        m_gestore_usura5 = New gestore_usura_datagrid(tipo_calcolo_usura.BdI_2016, m_conto(1997, 2),
                                                      m_lista_fidi)
        m_gestore_usura6 = New gestore_usura_datagrid(tipo_calcolo_usura.BdI_vigente, m_conto(1997, 2),
                                                      m_lista_fidi)
        m_gestore_usura7 = New gestore_usura_datagrid(tipo_calcolo_usura.BdI_vig_cass_18, m_conto(1997, 2),
                                                      m_lista_fidi)


        ' Sister links form a full mesh: each manager is registered with the other seven and never
        ' with itself, giving 8 × 7 = 56 calls. A new manager must be added to every existing
        ' block and get its own block of seven.
        m_gestore_usura1int.Add_Sister(m_gestore_usura1one)
        m_gestore_usura1int.Add_Sister(m_gestore_usura2)
        m_gestore_usura1int.Add_Sister(m_gestore_usura3)
        m_gestore_usura1int.Add_Sister(m_gestore_usura4)
        m_gestore_usura1int.Add_Sister(m_gestore_usura5)
        m_gestore_usura1int.Add_Sister(m_gestore_usura6)
        m_gestore_usura1int.Add_Sister(m_gestore_usura7)

        m_gestore_usura1one.Add_Sister(m_gestore_usura1int)
        m_gestore_usura1one.Add_Sister(m_gestore_usura2)
        m_gestore_usura1one.Add_Sister(m_gestore_usura3)
        m_gestore_usura1one.Add_Sister(m_gestore_usura4)
        m_gestore_usura1one.Add_Sister(m_gestore_usura5)
        m_gestore_usura1one.Add_Sister(m_gestore_usura6)
        m_gestore_usura1one.Add_Sister(m_gestore_usura7)

        m_gestore_usura2.Add_Sister(m_gestore_usura1int)
        m_gestore_usura2.Add_Sister(m_gestore_usura1one)
        m_gestore_usura2.Add_Sister(m_gestore_usura3)
        m_gestore_usura2.Add_Sister(m_gestore_usura4)
        m_gestore_usura2.Add_Sister(m_gestore_usura5)
        m_gestore_usura2.Add_Sister(m_gestore_usura6)
        m_gestore_usura2.Add_Sister(m_gestore_usura7)

        m_gestore_usura3.Add_Sister(m_gestore_usura1int)
        m_gestore_usura3.Add_Sister(m_gestore_usura1one)
        m_gestore_usura3.Add_Sister(m_gestore_usura2)
        m_gestore_usura3.Add_Sister(m_gestore_usura4)
        m_gestore_usura3.Add_Sister(m_gestore_usura5)
        m_gestore_usura3.Add_Sister(m_gestore_usura6)
        m_gestore_usura3.Add_Sister(m_gestore_usura7)

        m_gestore_usura4.Add_Sister(m_gestore_usura1int)
        m_gestore_usura4.Add_Sister(m_gestore_usura1one)
        m_gestore_usura4.Add_Sister(m_gestore_usura2)
        m_gestore_usura4.Add_Sister(m_gestore_usura3)
        m_gestore_usura4.Add_Sister(m_gestore_usura5)
        m_gestore_usura4.Add_Sister(m_gestore_usura6)
        m_gestore_usura4.Add_Sister(m_gestore_usura7)

        m_gestore_usura5.Add_Sister(m_gestore_usura1int)
        m_gestore_usura5.Add_Sister(m_gestore_usura1one)
        m_gestore_usura5.Add_Sister(m_gestore_usura2)
        m_gestore_usura5.Add_Sister(m_gestore_usura3)
        m_gestore_usura5.Add_Sister(m_gestore_usura4)
        m_gestore_usura5.Add_Sister(m_gestore_usura6)
        m_gestore_usura5.Add_Sister(m_gestore_usura7)

        m_gestore_usura6.Add_Sister(m_gestore_usura1int)
        m_gestore_usura6.Add_Sister(m_gestore_usura1one)
        m_gestore_usura6.Add_Sister(m_gestore_usura2)
        m_gestore_usura6.Add_Sister(m_gestore_usura3)
        m_gestore_usura6.Add_Sister(m_gestore_usura4)
        m_gestore_usura6.Add_Sister(m_gestore_usura5)
        m_gestore_usura6.Add_Sister(m_gestore_usura7)

        m_gestore_usura7.Add_Sister(m_gestore_usura1int)
        m_gestore_usura7.Add_Sister(m_gestore_usura1one)
        m_gestore_usura7.Add_Sister(m_gestore_usura2)
        m_gestore_usura7.Add_Sister(m_gestore_usura3)
        m_gestore_usura7.Add_Sister(m_gestore_usura4)
        m_gestore_usura7.Add_Sister(m_gestore_usura5)
        m_gestore_usura7.Add_Sister(m_gestore_usura6)

        ' La chiamata è richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Dim ia As Integer = 0
        ' This runs after InitializeComponent because the combo boxes do not exist before it. The
        ' counter stops the loop once ia passes the UPBOUND constant, so indices 0 to UPBOUND are
        ' added. For example, an UPBOUND of 3 adds four items even if the list returned is longer.
        For Each itempo As Object In gestore_usura_datagrid.elenco_tipo_conto()
            If ia > gestore_usura_datagrid.UPBOUND_tipo_conto_usura Then Exit For
            conto_usura_ComboBox.Items.Add(itempo)
            ia += 1
        Next itempo
        ia = 0
        For Each itempo As Object In gestore_usura_datagrid.elenco_tipo_caricamento_numeri_usura()
            If ia > gestore_usura_datagrid.UPBOUND_tipo_caricamento_numeri_usura Then Exit For
            caricamento_numeri_ComboBox.Items.Add(itempo)
            ia += 1
        Next itempo
        ia = 0
        For Each itempo As Object In gestore_usura_datagrid.elenco_tipo_caricamento_competenze_usura()
            If ia > gestore_usura_datagrid.UPBOUND_tipo_caricamento_competenze_usura Then Exit For
            caricamento_competenze_ComboBox.Items.Add(itempo)
            ia += 1
        Next itempo
        ' Unlike the other four combo boxes, this one receives every item the list returns, with
        ' no UPBOUND limit.
        For Each itempo As Object In gestore_usura_datagrid.elenco_tipo_formula_rettifiche_usura()
            formula_rettifiche_ComboBox.Items.Add(itempo)
        Next itempo
        ia = 0
        For Each itempo As Object In gestore_usura_datagrid.elenco_tipo_rettifica_competenze_usura()
            If ia > gestore_usura_datagrid.UPBOUND_tipo_rettifica_competenze_usura Then Exit For
            rettifica_competenze_ComboBox.Items.Add(itempo)
            ia += 1
        Next itempo
        ' ReDim(2) gives three slots, indices 0 to 2, and their validity flags start False.
        ' Form_conto_Load indexes these arrays with the enum values chosen in the caricamento
        ' combo boxes, so those values must stay within 0..2. Otherwise the indexing throws
        ' IndexOutOfRangeException.
        ReDim m_numeri_trimestrali(2)
        ReDim m_numeri_trimestrali_validi(2)
        For ib As Integer = 0 To 2
            m_numeri_trimestrali_validi(ib) = False
        Next ib
        ReDim m_competenze_trimestrali(2)
        ReDim m_competenze_trimestrali_validi(2)
        For ic As Integer = 0 To 2
            m_competenze_trimestrali_validi(ic) = False
        Next ic


        ' All eight managers receive the same form and the same set of combo boxes and check
        ' boxes. A setting changed in one of these controls therefore applies to every calculation
        ' type, not just the visible tab.
        m_gestore_usura1int.Add_Controls(Me, conto_usura_ComboBox, _
                                         caricamento_numeri_ComboBox, caricamento_competenze_ComboBox, _
                                         formula_rettifiche_ComboBox, rettifica_competenze_ComboBox, _
                                         rettifiche_coerenti_CheckBox, soglie_modificate_CheckBox)
        m_gestore_usura1one.Add_Controls(Me, conto_usura_ComboBox, _
                                        caricamento_numeri_ComboBox, caricamento_competenze_ComboBox, _
                                        formula_rettifiche_ComboBox, rettifica_competenze_ComboBox, _
                                        rettifiche_coerenti_CheckBox, soglie_modificate_CheckBox)
        m_gestore_usura2.Add_Controls(Me, conto_usura_ComboBox, _
                                        caricamento_numeri_ComboBox, caricamento_competenze_ComboBox, _
                                        formula_rettifiche_ComboBox, rettifica_competenze_ComboBox, _
                                        rettifiche_coerenti_CheckBox, soglie_modificate_CheckBox)
        m_gestore_usura3.Add_Controls(Me, conto_usura_ComboBox, _
                                        caricamento_numeri_ComboBox, caricamento_competenze_ComboBox, _
                                        formula_rettifiche_ComboBox, rettifica_competenze_ComboBox, _
                                        rettifiche_coerenti_CheckBox, soglie_modificate_CheckBox)
        m_gestore_usura4.Add_Controls(Me, conto_usura_ComboBox, _
                                        caricamento_numeri_ComboBox, caricamento_competenze_ComboBox, _
                                        formula_rettifiche_ComboBox, rettifica_competenze_ComboBox, _
                                        rettifiche_coerenti_CheckBox, soglie_modificate_CheckBox)
        m_gestore_usura5.Add_Controls(Me, conto_usura_ComboBox, _
                                       caricamento_numeri_ComboBox, caricamento_competenze_ComboBox, _
                                       formula_rettifiche_ComboBox, rettifica_competenze_ComboBox, _
                                       rettifiche_coerenti_CheckBox, soglie_modificate_CheckBox)
        m_gestore_usura6.Add_Controls(Me, conto_usura_ComboBox, _
                                       caricamento_numeri_ComboBox, caricamento_competenze_ComboBox, _
                                       formula_rettifiche_ComboBox, rettifica_competenze_ComboBox, _
                                       rettifiche_coerenti_CheckBox, soglie_modificate_CheckBox)
        m_gestore_usura7.Add_Controls(Me, conto_usura_ComboBox, _
                                      caricamento_numeri_ComboBox, caricamento_competenze_ComboBox, _
                                      formula_rettifiche_ComboBox, rettifica_competenze_ComboBox, _
                                      rettifiche_coerenti_CheckBox, soglie_modificate_CheckBox)
    End Sub


    ''' <summary>
    ''' The order of steps matters. Combo indices are set before their SelectedItem values are read,
    ''' slot 0 is loaded before the status updates, and each manager is bound to its grid with Use
    ''' before Popola_Aggiorna_Griglia fills it.
    ''' </summary>
    Private Sub Form_conto_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Text = "Visualizzazione dati usura" & funzioni_generali.CalcolaNomeIntestazione(True)
        SetNotaTooltip(NomeConto_Label)
        NomeConto_Label.Text = m_conto.nome
        data_conto_Label.Text = m_conto.data_creazione.ToString(DTFI.ShortDatePattern)
        IDconto_Label.Text = m_conto.IDstringa
        ' Setting SelectedIndex to 0 requires each combo box to hold at least one item from the
        ' constructor's loops. An empty combo box would throw ArgumentOutOfRangeException here.
        conto_usura_ComboBox.SelectedIndex = 0
        caricamento_numeri_ComboBox.SelectedIndex = 0
        caricamento_competenze_ComboBox.SelectedIndex = 0
        formula_rettifiche_ComboBox.SelectedIndex = 0
        rettifica_competenze_ComboBox.SelectedIndex = 0
        ' The form always starts with rettifiche_coerenti unchecked and the recalculation button
        ' disabled, whatever state was used last time.
        rettifiche_coerenti_CheckBox.Checked = False
        rettifica_ricalcolo_Button.Enabled = False
        ' Slot 0 is filled before Aggiorna_stato_usura and Aggiorna_differenze_caricamento run.
        ' Slot 2 is filled only when m_ricalcolatore.IsCalcolato is true; otherwise it stays as
        ' the constructor left it.
        carica_numeri_trimestrali(0)
        carica_competenze_trimestrali(0)
        Aggiorna_stato_usura()
        Aggiorna_differenze_caricamento()
        If m_ricalcolatore.IsCalcolato Then
            carica_numeri_trimestrali(2)
            carica_competenze_trimestrali(2)
        End If

        m_gestore_usura1int.Use(usura1int_DataGrid)
        m_gestore_usura1one.Use(usura1one_DataGrid)
        m_gestore_usura2.Use(usura2_DataGrid)
        m_gestore_usura3.Use(usura3_DataGrid)
        m_gestore_usura4.Use(usura4_DataGrid)
        m_gestore_usura5.Use(usura5_DataGrid)
        m_gestore_usura6.Use(usura6_DataGrid)
        m_gestore_usura7.Use(usura7_DataGrid)


        ' carica/aggiorna i datagrid
        TabControl.Hide()
        ' The four combo selections are turned into enum values through the associa_indice
        ' helpers. The numeri and competenze values then pick which slot of the three-slot arrays
        ' each grid receives.
        Dim l_tipoconto As tipo_conto_usura = gestore_usura_datagrid.tipo_conto_associa_indice(conto_usura_ComboBox.SelectedItem)
        Dim l_rettifiche_usura As tipo_rettifica_competenze_usura = gestore_usura_datagrid.tipo_rettifica_competenze_usura_associa_indice(rettifica_competenze_ComboBox.SelectedItem)
        Dim l_caricamento_numeri As tipo_caricamento_numeri_usura = gestore_usura_datagrid.tipo_caricamento_numeri_associa_indice(caricamento_numeri_ComboBox.SelectedItem)
        Dim l_caricamento_competenze As tipo_caricamento_competenze_usura = gestore_usura_datagrid.tipo_caricamento_competenze_associa_indice(caricamento_competenze_ComboBox.SelectedItem)

        ' Every manager gets the same account type, rectification type and the same array slots,
        ' and each call passes False as its last argument. The grids therefore differ only by the
        ' calculation type fixed in the constructor. TabControl stays hidden during these eight
        ' calls.
        m_gestore_usura1int.Popola_Aggiorna_Griglia(l_tipoconto, l_rettifiche_usura, _
                                                    m_numeri_trimestrali(l_caricamento_numeri), _
                                                    m_competenze_trimestrali(l_caricamento_competenze), _
                                                      False)
        m_gestore_usura1one.Popola_Aggiorna_Griglia(l_tipoconto, l_rettifiche_usura, _
                                            m_numeri_trimestrali(l_caricamento_numeri), _
                                            m_competenze_trimestrali(l_caricamento_competenze), _
                                              False)
        m_gestore_usura2.Popola_Aggiorna_Griglia(l_tipoconto, l_rettifiche_usura, _
                                            m_numeri_trimestrali(l_caricamento_numeri), _
                                            m_competenze_trimestrali(l_caricamento_competenze), _
                                              False)
        m_gestore_usura3.Popola_Aggiorna_Griglia(l_tipoconto, l_rettifiche_usura, _
                                            m_numeri_trimestrali(l_caricamento_numeri), _
                                            m_competenze_trimestrali(l_caricamento_competenze), _
                                              False)
        m_gestore_usura4.Popola_Aggiorna_Griglia(l_tipoconto, l_rettifiche_usura, _
                                            m_numeri_trimestrali(l_caricamento_numeri), _
                                            m_competenze_trimestrali(l_caricamento_competenze), _
                                              False)
        m_gestore_usura5.Popola_Aggiorna_Griglia(l_tipoconto, l_rettifiche_usura, _
                                            m_numeri_trimestrali(l_caricamento_numeri), _
                                            m_competenze_trimestrali(l_caricamento_competenze), _
                                              False)
        m_gestore_usura6.Popola_Aggiorna_Griglia(l_tipoconto, l_rettifiche_usura, _
                                            m_numeri_trimestrali(l_caricamento_numeri), _
                                            m_competenze_trimestrali(l_caricamento_competenze), _
                                              False)
        m_gestore_usura7.Popola_Aggiorna_Griglia(l_tipoconto, l_rettifiche_usura, _
                                              m_numeri_trimestrali(l_caricamento_numeri), _
                                              m_competenze_trimestrali(l_caricamento_competenze), _
                                                False)
        ' soglie_modificate_CheckBox is checked only after all eight grids have been populated,
        ' and the TabControl is shown again right after.
        soglie_modificate_CheckBox.Checked = True
        TabControl.Show()

        ' After every grid is refreshed, the first tab is selected, then RefreshDatagrids runs
        ' with True as the final step.
        RefreshAllGrids()
        TabControl.SelectedTab = TabControl.TabPages("usura1int_TabPage")
        ' ALLA FINE SI TORNA AL NORMALE
        RefreshDatagrids(Me, True)
        ' seleziona un bottone invisibile per limitare possibili inputs sbagliati da parte dell'utente.
        dummy_Button.Select()

    End Sub
    ''' <summary>
    ''' There are two cases that show a message. In the first, the bank data was calculated before
    ''' and still is, but the enucleation flag changed. For example, old enucleato True and current
    ''' False picks the first message. In the second, the bank data was not calculated before but is
    ''' now, and the current enucleation flag picks the message. Any other combination, such as
    ''' calculated before but not now, shows nothing. Messages appear only when
    ''' ABILITA_NOTIFICHE_SECONDARIE is true.
    ''' </summary>
    Private Sub Form_conto_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If m_old_banca_calcolato AndAlso m_calcolatore_banca.IsCalcolato AndAlso m_old_enucleato_banca <> _
        m_calcolatore_banca.IsCalcolatoEnucleato Then
            If m_old_enucleato_banca And ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono cambiati, in quanto precedentemente calcolati" & _
                    " CON enucleazione delle competenze a debito calcolate dalla banca mentre adesso no.", MsgBoxStyle.Information, MSG0x0000)
            ElseIf ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono cambiati, in quanto precedentemente calcolati" & _
                    " SENZA enucleazione delle competenze a debito calcolate dalla banca mentre adesso si.", MsgBoxStyle.Information, MSG0x0000)
            Else
                ' silenzio
            End If

        ElseIf Not m_old_banca_calcolato AndAlso m_calcolatore_banca.IsCalcolato Then
            ' This branch is reached only when the bank calculator became calculated while the
            ' form was open, so the text reflects the current enucleation state rather than a
            ' change.
            If m_calcolatore_banca.IsCalcolatoEnucleato And ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono ora validi e calcolati" & _
                " CON enucleazione delle competenze a debito calcolate dalla banca.", MsgBoxStyle.Information, MSG0x0000)
            ElseIf ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono ora validi e calcolati" & _
                " SENZA enucleazione delle competenze a debito calcolate dalla banca.", MsgBoxStyle.Information, MSG0x0000)
            Else
                ' silenzio
            End If

        End If
        ' Cleanup runs on every close path, including Button_OK, the window close box and closing
        ' by the owner. The shared slots are reset with -1 and the bank origin goes back to
        ' entrambi_uguali.
        resetta_numeri_trimestrali(-1)
        resetta_competenze_trimestrali(-1)
        origine_banca_numeri_competenze = tipo_origine_banca_numeri_competenze.entrambi_uguali
        ' The fidi list is emptied before the reference is dropped. Because the managers hold the
        ' same list object, they see it empty from now on.
        If Not IsNothing(m_lista_fidi) Then
            If m_lista_fidi.Count > 0 Then m_lista_fidi.Clear()
            m_lista_fidi = Nothing
        End If

        ' TryCast yields Nothing when Owner is not a Form_principale or when no owner was set, and
        ' the call then throws NullReferenceException. The form must therefore be shown with a
        ' Form_principale owner.
        TryCast(Me.Owner, Form_principale).reset_banca_usura(False)
    End Sub

#Region "controlli"

    ''' <summary>
    ''' Only closes the form; all resetting and notification happens in Form_conto_FormClosing.
    ''' </summary>
    Private Sub Button_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_OK.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Each tab is tested in turn by its page name, so only the manager whose tab is selected
    ''' saves. A failed save shows a message and stops. If a TabPage is renamed, TabPages(name)
    ''' returns Nothing, the comparison never matches and the button silently saves nothing.
    ''' </summary>
    Private Sub Salva_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Salva_Button.Click
        If TabControl.SelectedTab Is TabControl.TabPages("usura1int_TabPage") Then
            ' Save returns a Boolean that is checked for failure. Every branch passes the shared
            ' SaveFileDialog and the same -1 converted to DialogResult.
            If Not m_gestore_usura1int.Save(SaveFileDialog, CType(-1, DialogResult)) Then
                MsgBox("Il salvataggio dei dati relativi all'usura non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
                Exit Sub
            End If
        End If
        If TabControl.SelectedTab Is TabControl.TabPages("usura1one_TabPage") Then
            If Not m_gestore_usura1one.Save(SaveFileDialog, CType(-1, DialogResult)) Then
                MsgBox("Il salvataggio dei dati relativi all'usura non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
                Exit Sub
            End If
        End If
        If TabControl.SelectedTab Is TabControl.TabPages("usura2_TabPage") Then
            If Not m_gestore_usura2.Save(SaveFileDialog, CType(-1, DialogResult)) Then
                MsgBox("Il salvataggio dei dati relativi all'usura non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
                Exit Sub
            End If
        End If
        If TabControl.SelectedTab Is TabControl.TabPages("usura3_TabPage") Then
            If Not m_gestore_usura3.Save(SaveFileDialog, CType(-1, DialogResult)) Then
                MsgBox("Il salvataggio dei dati relativi all'usura non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
                Exit Sub
            End If
        End If
        If TabControl.SelectedTab Is TabControl.TabPages("usura4_TabPage") Then
            If Not m_gestore_usura4.Save(SaveFileDialog, CType(-1, DialogResult)) Then
                MsgBox("Il salvataggio dei dati relativi all'usura non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
                Exit Sub
            End If
        End If
        If TabControl.SelectedTab Is TabControl.TabPages("usura5_TabPage") Then
            If Not m_gestore_usura5.Save(SaveFileDialog, CType(-1, DialogResult)) Then
                MsgBox("Il salvataggio dei dati relativi all'usura non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
                Exit Sub
            End If
        End If
        If TabControl.SelectedTab Is TabControl.TabPages("usura6_TabPage") Then
            If Not m_gestore_usura6.Save(SaveFileDialog, CType(-1, DialogResult)) Then
                MsgBox("Il salvataggio dei dati relativi all'usura non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
                Exit Sub
            End If
        End If
        ' Checked last; tabs other than the eight named pages leave the handler without saving or
        ' showing any message.
        If TabControl.SelectedTab Is TabControl.TabPages("usura7_TabPage") Then
            If Not m_gestore_usura7.Save(SaveFileDialog, CType(-1, DialogResult)) Then
                MsgBox("Il salvataggio dei dati relativi all'usura non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
                Exit Sub
            End If
        End If
    End Sub

#End Region

End Class
