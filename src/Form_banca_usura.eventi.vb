' Handles the events of the usury-analysis form, where each of eight tab pages holds a grid
' (usura1int through usura7) driven by its own m_gestore_usura object. Changing tabs sets whether
' the print button shows and refreshes the grid on the new page, and printing sends that grid to
' PrintDataGrid with a subtitle naming its criterion. The four setting combo boxes follow one path
' on SelectionChangeCommitted. The pick is compared with m_stato_usura_corrente and the user is
' asked to confirm; on Cancel the stored value is put back, otherwise the value is pushed to all
' eight gestori, the index is set, the list is pruned and RefreshAllGrids runs. The two loading
' handlers may first run the bank calculation or the recalculation with the TabControl hidden. The
' SelectedIndexChanged handlers keep m_stato_usura_corrente current, and on Mono they defer this
' to DropDownClosed so the committed handlers still see the old state.
Partial Public Class Form_banca_usura
    Inherits System.Windows.Forms.Form

#Region " eventi "

    ''' <summary>
    ''' Uses two separate If chains over the same eight pages: the first sets whether stampa_Button
    ''' is visible, the second refreshes the grid on the page just selected.
    ''' </summary>
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As Object, _
                                                ByVal e As System.EventArgs) _
                                                Handles TabControl.SelectedIndexChanged

        ' Pages are found by their Name key in TabPages, so a renamed page would match no branch
        ' and fall to the Else, hiding the print button for it.
        If TabControl.SelectedTab Is TabControl.TabPages("usura1int_TabPage") Then

            stampa_Button.Visible = True

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura1one_TabPage") Then

            stampa_Button.Visible = True

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura2_TabPage") Then

            stampa_Button.Visible = True

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura3_TabPage") Then

            stampa_Button.Visible = True

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura4_TabPage") Then

            stampa_Button.Visible = True

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura5_TabPage") Then

            stampa_Button.Visible = True

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura6_TabPage") Then

            stampa_Button.Visible = True

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura7_TabPage") Then

            stampa_Button.Visible = True

        Else

            ' Any page outside the eight usura pages has no grid to print, so the button is hidden
            ' while it is selected.
            stampa_Button.Visible = False

        End If

        ' Only the grid of the newly selected page is refreshed here, and pages outside the eight
        ' get no refresh at all; RefreshAllGrids is left to the setting handlers.
        If TabControl.SelectedTab Is TabControl.TabPages("usura1int_TabPage") Then

            RefreshDatagrids(usura1int_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura1one_TabPage") Then

            RefreshDatagrids(usura1one_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura2_TabPage") Then

            RefreshDatagrids(usura2_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura3_TabPage") Then

            RefreshDatagrids(usura3_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura4_TabPage") Then

            RefreshDatagrids(usura4_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura5_TabPage") Then

            RefreshDatagrids(usura5_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura6_TabPage") Then

            RefreshDatagrids(usura6_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura7_TabPage") Then

            RefreshDatagrids(usura7_DataGrid, False)

        End If

    End Sub

    ''' <summary>
    ''' Prints the grid of the selected page. The title is the same for all eight pages, and the
    ''' subtitle names the criterion that grid applies. The button is shown only on these eight
    ''' pages, and if no branch matches nothing is printed.
    ''' </summary>
    Private Sub stampa_Button_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles stampa_Button.Click

        If TabControl.SelectedTab Is TabControl.TabPages("usura1int_TabPage") Then

            ' The two 2002 grids differ only in whether CMS is counted with interest (usura1int)
            ' or with charges (usura1one), as their subtitles state.
            PrintDataGrid(usura1int_DataGrid, "Analisi usura", "Normativa Banca Italia 2002 (CMS assimilate agli Interessi)", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura1one_TabPage") Then

            PrintDataGrid(usura1one_DataGrid, "Analisi usura", "Normativa Banca Italia 2002 (CMS assimilate agli Oneri)", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura2_TabPage") Then

            PrintDataGrid(usura2_DataGrid, "Analisi usura", "Normativa Circolare 12/2005", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura3_TabPage") Then

            PrintDataGrid(usura3_DataGrid, "Analisi usura", "Normativa Banca Italia 2009", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura4_TabPage") Then

            PrintDataGrid(usura4_DataGrid, "Analisi usura", "Criterio di controllo TAEG", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura5_TabPage") Then

            PrintDataGrid(usura5_DataGrid, "Analisi usura", "Criterio di controllo Banca Italia 2016", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura6_TabPage") Then

            PrintDataGrid(usura6_DataGrid, "Analisi usura", "Criterio di controllo Banca Italia per tempo vigente", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura7_TabPage") Then

            PrintDataGrid(usura7_DataGrid, "Analisi usura", "Criterio di controllo Banca Italia per tempo vigente + Cass. SU 16303/18", m_conto, True)

        End If

    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted is raised by a user pick and not by setting SelectedIndex in code,
    ''' so the index resets made below do not re-enter this handler.
    ''' </summary>
    Private Sub conto_usura_ComboBox_SelectionChangeCommitted(ByVal sender As System.Object, _
                                                              ByVal e As System.EventArgs) _
                                                              Handles conto_usura_ComboBox.SelectionChangeCommitted

        Dim nuovo_tipo_conto_usura As tipo_conto_usura

        ' The enum value is found from the selected item rather than from its index, because the
        ' list can hold extra items beyond the plain enum positions.
        nuovo_tipo_conto_usura = gestore_usura_datagrid.tipo_conto_associa_indice(conto_usura_ComboBox.SelectedItem)

        ' Picking the value already in force returns at once, without a prompt or any grid update.
        If nuovo_tipo_conto_usura = m_stato_usura_corrente.conto_usura Then Return

        ' Confirming applies the new account type to every grid at once; there is no per-quarter
        ' choice at this point.
        If MsgBox("Vuoi utilizzare questa impostazione per tutti i trimestri visibili?", _
                  MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, _
                  stringhe_messaggi.MSG0x0000) _
                  = MsgBoxResult.Cancel Then

            ' Restores the previous display: enum values 0 to 2 are the list indices themselves,
            ' and any higher value is shown by the last item. For example, a stored value of 3 in
            ' a four-item list selects index 3.
            If m_stato_usura_corrente.conto_usura > 2 Then

                conto_usura_ComboBox.SelectedIndex = conto_usura_ComboBox.Items.Count - 1

            Else

                conto_usura_ComboBox.SelectedIndex = CType(m_stato_usura_corrente.conto_usura, Integer)

            End If

            Return

        End If

        ' Every gestore gets the new type before the index is set. Setting the index raises
        ' SelectedIndexChanged and so Aggiorna_stato_usura, which therefore records the new state
        ' only after all eight grids hold it.
        m_gestore_usura1int.Aggiorna_Griglia_Conto(nuovo_tipo_conto_usura)
        m_gestore_usura1one.Aggiorna_Griglia_Conto(nuovo_tipo_conto_usura)
        m_gestore_usura2.Aggiorna_Griglia_Conto(nuovo_tipo_conto_usura)
        m_gestore_usura3.Aggiorna_Griglia_Conto(nuovo_tipo_conto_usura)
        m_gestore_usura4.Aggiorna_Griglia_Conto(nuovo_tipo_conto_usura)
        m_gestore_usura5.Aggiorna_Griglia_Conto(nuovo_tipo_conto_usura)
        m_gestore_usura6.Aggiorna_Griglia_Conto(nuovo_tipo_conto_usura)
        m_gestore_usura7.Aggiorna_Griglia_Conto(nuovo_tipo_conto_usura)
        ' The index is set from the enum value, so the list shows the plain entry for that value
        ' even if the pick was another item that maps to it.
        conto_usura_ComboBox.SelectedIndex = CType(nuovo_tipo_conto_usura, Integer)

        ' The list is pruned only after the new index is in place.
        Call gestore_usura_datagrid.tipo_conto_rimuovi_item_manuali(conto_usura_ComboBox)

        ' All grids are refreshed here, because the change reaches pages that are not shown.
        Call RefreshAllGrids()

    End Sub

    Private Sub conto_usura_ComboBox_SelectedIndexChanged(ByVal sender As System.Object, _
                                                          ByVal e As System.EventArgs) _
                                                          Handles conto_usura_ComboBox.SelectedIndexChanged

        ' Mono raises this for an item picked from the open list before SelectionChangeCommitted,
        ' whose handler compares the pick with the stored state: there the state is stored when
        ' the list closes (Lista_DropDownClosed), after that handler, as on .NET.
        If Not (SU_MONO AndAlso conto_usura_ComboBox.DroppedDown) Then Call Aggiorna_stato_usura()

    End Sub

    ''' <summary>
    ''' Shared by the four combo boxes that have a committed-change handler.
    ''' formula_rettifiche_ComboBox is not listed, because it stores state at once on every change.
    ''' </summary>
    Private Sub Lista_DropDownClosed(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles conto_usura_ComboBox.DropDownClosed, caricamento_numeri_ComboBox.DropDownClosed, _
                                     caricamento_competenze_ComboBox.DropDownClosed, rettifica_competenze_ComboBox.DropDownClosed

        ' Mono: the state that the SelectedIndexChanged handlers left while the list was open.
        If SU_MONO Then Call Aggiorna_stato_usura()

    End Sub

    ''' <summary>
    ''' Changes the source the quarterly numeri come from. If the data for that source is not yet
    ''' valid, the matching calculation is run and both numeri and competenze are loaded from it. If
    ''' it is valid, the bank calculation may be rerun silently so its enucleated or plain mode
    ''' matches. The stored numeri for the source are then pushed to the eight gestori.
    ''' </summary>
    Private Sub caricamento_numeri_ComboBox_SelectionChangeCommitted(ByVal sender As System.Object, _
                                                                     ByVal e As System.EventArgs) _
                                                                     Handles caricamento_numeri_ComboBox.SelectionChangeCommitted

        Dim owner_form As Form_principale
        Dim m_caricamento_competenze_corrente As tipo_caricamento_competenze_usura
        Dim m_caricamento_numeri_corrente As tipo_caricamento_numeri_usura

        m_caricamento_numeri_corrente = gestore_usura_datagrid.tipo_caricamento_numeri_associa_indice(caricamento_numeri_ComboBox.SelectedItem)
        ' The competenze source is read as well, because it decides below whether the bank
        ' calculation may be rerun in a different mode.
        m_caricamento_competenze_corrente = gestore_usura_datagrid.tipo_caricamento_competenze_associa_indice(caricamento_competenze_ComboBox.SelectedItem)

        ' Nothing happens when the committed pick equals the stored state.
        If m_caricamento_numeri_corrente = m_stato_usura_corrente.caricamento_numeri Then Return

        If MsgBox("Vuoi utilizzare questa impostazione per il caricamento dei dati in tutti i trimestri visibili?", _
                  MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, _
                  stringhe_messaggi.MSG0x0000) _
                  = MsgBoxResult.Cancel Then

            ' Same mapping as for the account type: values 0 to 2 are indices, and anything higher
            ' is shown by the last item.
            If m_stato_usura_corrente.caricamento_numeri > 2 Then

                caricamento_numeri_ComboBox.SelectedIndex = caricamento_numeri_ComboBox.Items.Count - 1

            Else

                caricamento_numeri_ComboBox.SelectedIndex = CType(m_stato_usura_corrente.caricamento_numeri, Integer)

            End If

            Return

        End If

        ' The license type comes from the owning main form.
        owner_form = TryCast(Owner, Form_principale)

        ' Only license types 3 and 4 may choose the recalculation as a source. Any other source
        ' skips this check.
        If m_caricamento_numeri_corrente = tipo_caricamento_numeri_usura.ricalcolo AndAlso Not (owner_form.tipo_licenza = 3 Or owner_form.tipo_licenza = 4) Then

            MsgBox("Il ricalcolo non è disponibile con questa licenza del software.", _
                   MsgBoxStyle.Critical, _
                   stringhe_messaggi.MSG0x0000)

            ' A refused pick is undone the same way as a cancelled one, and the TabControl has not
            ' been hidden yet.
            If m_stato_usura_corrente.caricamento_numeri > 2 Then

                caricamento_numeri_ComboBox.SelectedIndex = caricamento_numeri_ComboBox.Items.Count - 1

            Else

                caricamento_numeri_ComboBox.SelectedIndex = CType(m_stato_usura_corrente.caricamento_numeri, Integer)

            End If

            Return

        End If

        ' The TabControl stays hidden while data is computed and loaded. Every way out after this
        ' point shows it again: the three failure returns do, and so does the end of the method.
        TabControl.Hide()

        ' Data for this source is not loaded yet. Each branch closes the relevant forms, runs the
        ' calculation, and on success loads numeri and competenze from the same source so the two
        ' sets come from one run.
        If Not m_numeri_trimestrali_validi(m_caricamento_numeri_corrente) Then

            If m_caricamento_numeri_corrente = tipo_caricamento_numeri_usura.ricalcolo Then

                ' Not binds tighter than Or, so the bank form is also closed when
                ' ricalcolo_ex_sentenza is set and either the credit lines are not calculated or
                ' the bank result is the enucleated one.
                If m_ricalcolatore.parametri.ricalcolo_ex_sentenza AndAlso (Not m_calcolatore_banca.IsFidiCalcolati Or m_calcolatore_banca.IsCalcolatoEnucleato) Then

                    Chiudi_form_banca()

                End If

                ' The recalculation form is closed in every case before the recalculation is
                ' rerun.
                Chiudi_form_ricalcolo()

                ' The wait cursor and progress label are set just for the calculation, and both
                ' are reset before its result is checked, so the failure path below leaves the
                ' form usable.
                Abilita_cursore_attesa()
                Label_rettifica.Visible = True
                Label_rettifica.Text = "Aggiornamento dati del ricalcolo..."

                m_ricalcolatore.ricalcolo(True)

                Label_rettifica.Visible = False
                Ripristina_cursore()

                ' If the recalculation did not complete, the previous source is shown again and
                ' the grids keep their data.
                If Not m_ricalcolatore.IsCalcolato Then

                    TabControl.Show()

                    If m_stato_usura_corrente.caricamento_numeri > 2 Then

                        caricamento_numeri_ComboBox.SelectedIndex = caricamento_numeri_ComboBox.Items.Count - 1

                    Else

                        caricamento_numeri_ComboBox.SelectedIndex = CType(m_stato_usura_corrente.caricamento_numeri, Integer)

                    End If

                    Return

                End If

                ' The competenze are loaded from the recalculation as well, whatever the
                ' competenze combo shows.
                carica_numeri_trimestrali(m_caricamento_numeri_corrente)
                carica_competenze_trimestrali(tipo_caricamento_competenze_usura.ricalcolo)

            ElseIf m_caricamento_numeri_corrente = tipo_caricamento_numeri_usura.banca_enucleato Then

                ' The enucleated bank calculation passes True as the second argument, while the
                ' plain bank branch below passes False.
                Chiudi_form_banca()

                Abilita_cursore_attesa()
                Label_rettifica.Visible = True
                Label_rettifica.Text = "Aggiornamento dati del calcolo banca..."

                m_calcolatore_banca.calcolo_bancario(True, True, Nothing)

                Label_rettifica.Visible = False
                Ripristina_cursore()

                ' If the bank calculation fails, the previous selection is restored and nothing is
                ' loaded, as in the recalculation branch.
                If Not m_calcolatore_banca.IsCalcolato Then

                    TabControl.Show()

                    If m_stato_usura_corrente.caricamento_numeri > 2 Then

                        caricamento_numeri_ComboBox.SelectedIndex = caricamento_numeri_ComboBox.Items.Count - 1

                    Else

                        caricamento_numeri_ComboBox.SelectedIndex = CType(m_stato_usura_corrente.caricamento_numeri, Integer)

                    End If

                    Return

                End If

                carica_numeri_trimestrali(m_caricamento_numeri_corrente)
                carica_competenze_trimestrali(tipo_caricamento_competenze_usura.banca_enucleato)

            Else

                ' Covers every other source, which runs the plain bank calculation.
                Chiudi_form_banca()

                Abilita_cursore_attesa()
                Label_rettifica.Visible = True
                Label_rettifica.Text = "Aggiornamento dati del calcolo banca..."

                m_calcolatore_banca.calcolo_bancario(True, False, Nothing)

                Label_rettifica.Visible = False
                Ripristina_cursore()

                If Not m_calcolatore_banca.IsCalcolato Then

                    TabControl.Show()

                    If m_stato_usura_corrente.caricamento_numeri > 2 Then

                        caricamento_numeri_ComboBox.SelectedIndex = caricamento_numeri_ComboBox.Items.Count - 1

                    Else

                        caricamento_numeri_ComboBox.SelectedIndex = CType(m_stato_usura_corrente.caricamento_numeri, Integer)

                    End If

                    Return

                End If

                carica_numeri_trimestrali(m_caricamento_numeri_corrente)
                carica_competenze_trimestrali(tipo_caricamento_competenze_usura.banca)

            End If

        ElseIf m_caricamento_numeri_corrente <> tipo_caricamento_numeri_usura.ricalcolo Then

            ' Data is already valid, but the bank calculator holds only one mode at a time.
            ' Choosing banca_enucleato while it holds the plain result reruns it enucleated,
            ' unless the competenze are on banca. In that case nothing is rerun and the stored
            ' numeri are used as they are.
            If m_caricamento_numeri_corrente = tipo_caricamento_numeri_usura.banca_enucleato AndAlso Not m_calcolatore_banca.IsCalcolatoEnucleato AndAlso _
                                                                                               m_caricamento_competenze_corrente <> tipo_caricamento_competenze_usura.banca Then

                Chiudi_form_banca()

                Abilita_cursore_attesa()
                Label_rettifica.Visible = True
                Label_rettifica.Text = "Aggiornamento dati del calcolo banca..."

                ' esegui_silente is raised only around this call. Unlike the branches above,
                ' IsCalcolato is not checked afterwards.
                m_calcolatore_banca.esegui_silente = True
                m_calcolatore_banca.calcolo_bancario(True, True, Nothing)
                m_calcolatore_banca.esegui_silente = False

                Label_rettifica.Visible = False
                Ripristina_cursore()

            ElseIf m_caricamento_numeri_corrente = tipo_caricamento_numeri_usura.banca AndAlso m_calcolatore_banca.IsCalcolatoEnucleato AndAlso _
                                                                                               m_caricamento_competenze_corrente <> tipo_caricamento_competenze_usura.banca_enucleato Then

                Chiudi_form_banca()

                Abilita_cursore_attesa()
                Label_rettifica.Visible = True
                Label_rettifica.Text = "Aggiornamento dati del calcolo banca..."

                m_calcolatore_banca.esegui_silente = True
                m_calcolatore_banca.calcolo_bancario(True, False, Nothing)
                m_calcolatore_banca.esegui_silente = False

                Label_rettifica.Visible = False
                Ripristina_cursore()

            End If

        End If

        ' Each gestore receives the stored numeri for the chosen source. That entry must be filled
        ' by now, either by the load above or from an earlier load.
        m_gestore_usura1int.Aggiorna_Griglia_Numeri(m_numeri_trimestrali(m_caricamento_numeri_corrente))
        m_gestore_usura1one.Aggiorna_Griglia_Numeri(m_numeri_trimestrali(m_caricamento_numeri_corrente))
        m_gestore_usura2.Aggiorna_Griglia_Numeri(m_numeri_trimestrali(m_caricamento_numeri_corrente))
        m_gestore_usura3.Aggiorna_Griglia_Numeri(m_numeri_trimestrali(m_caricamento_numeri_corrente))
        m_gestore_usura4.Aggiorna_Griglia_Numeri(m_numeri_trimestrali(m_caricamento_numeri_corrente))
        m_gestore_usura5.Aggiorna_Griglia_Numeri(m_numeri_trimestrali(m_caricamento_numeri_corrente))
        m_gestore_usura6.Aggiorna_Griglia_Numeri(m_numeri_trimestrali(m_caricamento_numeri_corrente))
        m_gestore_usura7.Aggiorna_Griglia_Numeri(m_numeri_trimestrali(m_caricamento_numeri_corrente))
        TabControl.Show()
        ' Setting the index raises SelectedIndexChanged, which stores the new state and updates
        ' the loading differences.
        caricamento_numeri_ComboBox.SelectedIndex = CType(m_caricamento_numeri_corrente, Integer)

        Call gestore_usura_datagrid.tipo_caricamento_numeri_rimuovi_item_manuali(caricamento_numeri_ComboBox)

        Call RefreshAllGrids()

    End Sub

    ''' <summary>
    ''' Aggiorna_differenze_caricamento runs on every index change, on Mono too and even while the
    ''' list is open, because only the state update is deferred.
    ''' </summary>
    Private Sub caricamento_numeri_ComboBox_SelectedIndexChanged(ByVal sender As System.Object, _
                                                                 ByVal e As System.EventArgs) _
                                                                 Handles caricamento_numeri_ComboBox.SelectedIndexChanged

        ' Mono: as in conto_usura_ComboBox_SelectedIndexChanged.
        If Not (SU_MONO AndAlso caricamento_numeri_ComboBox.DroppedDown) Then Call Aggiorna_stato_usura()
        Call Aggiorna_differenze_caricamento()

    End Sub

    ''' <summary>
    ''' Mirrors the numeri handler with the roles swapped. After a fresh calculation, the numeri are
    ''' also reloaded from the same source as the new competenze.
    ''' </summary>
    Private Sub caricamento_competenze_ComboBox_SelectionChangeCommitted(ByVal sender As System.Object, _
                                                                         ByVal e As System.EventArgs) _
                                                                         Handles caricamento_competenze_ComboBox.SelectionChangeCommitted

        Dim owner_form As Form_principale
        Dim m_caricamento_competenze_corrente As tipo_caricamento_competenze_usura
        Dim m_caricamento_numeri_corrente As tipo_caricamento_numeri_usura

        m_caricamento_numeri_corrente = gestore_usura_datagrid.tipo_caricamento_numeri_associa_indice(caricamento_numeri_ComboBox.SelectedItem)
        ' The numeri source is read because it decides below whether the bank calculation may
        ' switch mode.
        m_caricamento_competenze_corrente = gestore_usura_datagrid.tipo_caricamento_competenze_associa_indice(caricamento_competenze_ComboBox.SelectedItem)

        ' Nothing happens when the committed pick equals the stored state.
        If m_caricamento_competenze_corrente = m_stato_usura_corrente.caricamento_competenze Then Return

        If MsgBox("Vuoi utilizzare questa impostazione per il caricamento dei dati in tutti i trimestri visibili?", _
                  MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, _
                  stringhe_messaggi.MSG0x0000) _
                  = MsgBoxResult.Cancel Then

            ' Values 0 to 2 are list indices, and higher values are shown by the last item.
            If m_stato_usura_corrente.caricamento_competenze > 2 Then

                caricamento_competenze_ComboBox.SelectedIndex = caricamento_competenze_ComboBox.Items.Count - 1

            Else

                caricamento_competenze_ComboBox.SelectedIndex = CType(m_stato_usura_corrente.caricamento_competenze, Integer)

            End If

            Return

        End If

        ' The license check is the same as for numeri: only types 3 and 4 may choose the
        ' recalculation.
        owner_form = TryCast(Owner, Form_principale)

        If m_caricamento_competenze_corrente = tipo_caricamento_competenze_usura.ricalcolo AndAlso Not (owner_form.tipo_licenza = 3 Or owner_form.tipo_licenza = 4) Then

            MsgBox("Il ricalcolo non è disponibile con questa licenza del software.", _
                   MsgBoxStyle.Critical, _
                   stringhe_messaggi.MSG0x0000)

            If m_stato_usura_corrente.caricamento_competenze > 2 Then

                caricamento_competenze_ComboBox.SelectedIndex = caricamento_competenze_ComboBox.Items.Count - 1

            Else

                caricamento_competenze_ComboBox.SelectedIndex = CType(m_stato_usura_corrente.caricamento_competenze, Integer)

            End If

            Return

        End If

        ' The TabControl is hidden while data loads, and every exit below shows it again.
        TabControl.Hide()

        ' Competenze for this source are missing, so the matching calculation runs and competenze
        ' and then numeri are loaded from it.
        If Not m_competenze_trimestrali_validi(m_caricamento_competenze_corrente) Then

            If m_caricamento_competenze_corrente = tipo_caricamento_competenze_usura.ricalcolo Then

                ' The bank form is closed under the same condition as in the numeri handler.
                If m_ricalcolatore.parametri.ricalcolo_ex_sentenza AndAlso (Not m_calcolatore_banca.IsFidiCalcolati Or m_calcolatore_banca.IsCalcolatoEnucleato) Then

                    Chiudi_form_banca()

                End If

                Chiudi_form_ricalcolo()

                Abilita_cursore_attesa()
                Label_rettifica.Visible = True
                Label_rettifica.Text = "Aggiornamento dati del ricalcolo..."

                m_ricalcolatore.ricalcolo(True)

                Label_rettifica.Visible = False
                Ripristina_cursore()

                ' If the recalculation failed, the previous competenze source is restored and the
                ' grids are left unchanged.
                If Not m_ricalcolatore.IsCalcolato Then

                    TabControl.Show()

                    If m_stato_usura_corrente.caricamento_competenze > 2 Then

                        caricamento_competenze_ComboBox.SelectedIndex = caricamento_competenze_ComboBox.Items.Count - 1

                    Else

                        caricamento_competenze_ComboBox.SelectedIndex = CType(m_stato_usura_corrente.caricamento_competenze, Integer)

                    End If

                    Return

                End If

                ' The competenze are loaded first and the numeri second, the reverse of the numeri
                ' handler.
                carica_competenze_trimestrali(m_caricamento_competenze_corrente)
                carica_numeri_trimestrali(tipo_caricamento_numeri_usura.ricalcolo)

            ElseIf m_caricamento_competenze_corrente = tipo_caricamento_competenze_usura.banca_enucleato Then

                Chiudi_form_banca()

                Abilita_cursore_attesa()
                Label_rettifica.Visible = True
                Label_rettifica.Text = "Aggiornamento dati del calcolo banca..."

                m_calcolatore_banca.calcolo_bancario(True, True, Nothing)

                Label_rettifica.Visible = False
                Ripristina_cursore()

                ' If the bank calculation failed, the previous selection is restored and nothing
                ' is loaded.
                If Not m_calcolatore_banca.IsCalcolato Then

                    TabControl.Show()

                    If m_stato_usura_corrente.caricamento_competenze > 2 Then

                        caricamento_competenze_ComboBox.SelectedIndex = caricamento_competenze_ComboBox.Items.Count - 1

                    Else

                        caricamento_competenze_ComboBox.SelectedIndex = CType(m_stato_usura_corrente.caricamento_competenze, Integer)

                    End If

                    Return

                End If

                carica_competenze_trimestrali(m_caricamento_competenze_corrente)
                carica_numeri_trimestrali(tipo_caricamento_numeri_usura.banca_enucleato)

            Else

                ' Covers every other competenze source, which uses the plain bank calculation.
                Chiudi_form_banca()

                Abilita_cursore_attesa()
                Label_rettifica.Visible = True
                Label_rettifica.Text = "Aggiornamento dati del calcolo banca..."

                m_calcolatore_banca.calcolo_bancario(True, False, Nothing)

                Label_rettifica.Visible = False
                Ripristina_cursore()

                If Not m_calcolatore_banca.IsCalcolato Then

                    TabControl.Show()

                    If m_stato_usura_corrente.caricamento_competenze > 2 Then

                        caricamento_competenze_ComboBox.SelectedIndex = caricamento_competenze_ComboBox.Items.Count - 1

                    Else

                        caricamento_competenze_ComboBox.SelectedIndex = CType(m_stato_usura_corrente.caricamento_competenze, Integer)

                    End If

                    Return

                End If

                carica_competenze_trimestrali(m_caricamento_competenze_corrente)
                carica_numeri_trimestrali(tipo_caricamento_numeri_usura.banca)

            End If

        ElseIf m_caricamento_competenze_corrente <> tipo_caricamento_competenze_usura.ricalcolo Then

            ' A silent rerun in enucleated mode happens only when the calculator holds the plain
            ' result and the numeri are not on plain banca.
            If m_caricamento_competenze_corrente = tipo_caricamento_competenze_usura.banca_enucleato AndAlso Not m_calcolatore_banca.IsCalcolatoEnucleato AndAlso _
                                                                                                      m_caricamento_numeri_corrente <> tipo_caricamento_numeri_usura.banca Then

                Chiudi_form_banca()

                Abilita_cursore_attesa()
                Label_rettifica.Visible = True
                Label_rettifica.Text = "Aggiornamento dati del calcolo banca..."

                m_calcolatore_banca.esegui_silente = True
                m_calcolatore_banca.calcolo_bancario(True, True, Nothing)
                m_calcolatore_banca.esegui_silente = False

                Label_rettifica.Visible = False
                Ripristina_cursore()

            ElseIf m_caricamento_competenze_corrente = tipo_caricamento_competenze_usura.banca AndAlso m_calcolatore_banca.IsCalcolatoEnucleato AndAlso _
                                                                                                      m_caricamento_numeri_corrente <> tipo_caricamento_numeri_usura.banca_enucleato Then

                Chiudi_form_banca()

                Abilita_cursore_attesa()
                Label_rettifica.Visible = True
                Label_rettifica.Text = "Aggiornamento dati del calcolo banca..."

                m_calcolatore_banca.esegui_silente = True
                m_calcolatore_banca.calcolo_bancario(True, False, Nothing)
                m_calcolatore_banca.esegui_silente = False

                Label_rettifica.Visible = False
                Ripristina_cursore()

            End If

        End If

        ' Each gestore receives the stored competenze for the chosen source, always with False as
        ' the second argument from this handler.
        m_gestore_usura1int.Aggiorna_Griglia_Competenze(m_competenze_trimestrali(m_caricamento_competenze_corrente), False)
        m_gestore_usura1one.Aggiorna_Griglia_Competenze(m_competenze_trimestrali(m_caricamento_competenze_corrente), False)
        m_gestore_usura2.Aggiorna_Griglia_Competenze(m_competenze_trimestrali(m_caricamento_competenze_corrente), False)
        m_gestore_usura3.Aggiorna_Griglia_Competenze(m_competenze_trimestrali(m_caricamento_competenze_corrente), False)
        m_gestore_usura4.Aggiorna_Griglia_Competenze(m_competenze_trimestrali(m_caricamento_competenze_corrente), False)
        m_gestore_usura5.Aggiorna_Griglia_Competenze(m_competenze_trimestrali(m_caricamento_competenze_corrente), False)
        m_gestore_usura6.Aggiorna_Griglia_Competenze(m_competenze_trimestrali(m_caricamento_competenze_corrente), False)
        m_gestore_usura7.Aggiorna_Griglia_Competenze(m_competenze_trimestrali(m_caricamento_competenze_corrente), False)
        TabControl.Show()
        ' Setting the index raises SelectedIndexChanged, which records the new competenze source
        ' in the stored state.
        caricamento_competenze_ComboBox.SelectedIndex = CType(m_caricamento_competenze_corrente, Integer)

        Call gestore_usura_datagrid.tipo_caricamento_competenze_rimuovi_item_manuali(caricamento_competenze_ComboBox)

        Call RefreshAllGrids()

    End Sub

    ''' <summary>
    ''' As with numeri, the loading differences are updated on every change, while only the state
    ''' update is deferred on Mono.
    ''' </summary>
    Private Sub caricamento_competenze_ComboBox_SelectedIndexChanged(ByVal sender As System.Object, _
                                                                     ByVal e As System.EventArgs) _
                                                                     Handles caricamento_competenze_ComboBox.SelectedIndexChanged

        ' Mono: as in conto_usura_ComboBox_SelectedIndexChanged.
        If Not (SU_MONO AndAlso caricamento_competenze_ComboBox.DroppedDown) Then Call Aggiorna_stato_usura()
        Call Aggiorna_differenze_caricamento()

    End Sub

    ''' <summary>
    ''' State is stored at once on every change. Index 0 disables rettifica_ricalcolo_Button, and
    ''' any other index enables it.
    ''' </summary>
    Private Sub formula_rettifiche_ComboBox_SelectedIndexChanged(ByVal sender As System.Object, _
                                                                 ByVal e As System.EventArgs) _
                                                                 Handles formula_rettifiche_ComboBox.SelectedIndexChanged

        Call Aggiorna_stato_usura()

        If formula_rettifiche_ComboBox.SelectedIndex = 0 Then

            rettifica_ricalcolo_Button.Enabled = False

        Else

            rettifica_ricalcolo_Button.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Follows the account-type pattern, but only the enum values 0 and 1 map straight to list
    ''' indices.
    ''' </summary>
    Private Sub rettifica_competenze_ComboBox_SelectionChangeCommitted(ByVal sender As System.Object, _
                                                                       ByVal e As System.EventArgs) _
                                                                       Handles rettifica_competenze_ComboBox.SelectionChangeCommitted

        Dim nuovo_tipo_rettifica_competenze_usura As tipo_rettifica_competenze_usura

        nuovo_tipo_rettifica_competenze_usura = gestore_usura_datagrid.tipo_rettifica_competenze_usura_associa_indice(rettifica_competenze_ComboBox.SelectedItem)

        ' Nothing happens when the committed pick equals the stored state.
        If nuovo_tipo_rettifica_competenze_usura = m_stato_usura_corrente.rettifica_competenze Then Return

        If MsgBox("Vuoi utilizzare questa impostazione per tutti i trimestri visibili?", _
                  MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, _
                  stringhe_messaggi.MSG0x0000) _
                  = MsgBoxResult.Cancel Then

            ' A stored value above 1 is shown by the last item. For example, value 2 in a
            ' three-item list selects index 2.
            If m_stato_usura_corrente.rettifica_competenze > 1 Then

                rettifica_competenze_ComboBox.SelectedIndex = rettifica_competenze_ComboBox.Items.Count - 1

            Else

                rettifica_competenze_ComboBox.SelectedIndex = CType(m_stato_usura_corrente.rettifica_competenze, Integer)

            End If

            Return

        End If

        ' All eight gestori get the new adjustment type before the index is set, so the state
        ' stored by SelectedIndexChanged follows them.
        m_gestore_usura1int.Aggiorna_Griglia_Rettifica_competenze(nuovo_tipo_rettifica_competenze_usura)
        m_gestore_usura1one.Aggiorna_Griglia_Rettifica_competenze(nuovo_tipo_rettifica_competenze_usura)
        m_gestore_usura2.Aggiorna_Griglia_Rettifica_competenze(nuovo_tipo_rettifica_competenze_usura)
        m_gestore_usura3.Aggiorna_Griglia_Rettifica_competenze(nuovo_tipo_rettifica_competenze_usura)
        m_gestore_usura4.Aggiorna_Griglia_Rettifica_competenze(nuovo_tipo_rettifica_competenze_usura)
        m_gestore_usura5.Aggiorna_Griglia_Rettifica_competenze(nuovo_tipo_rettifica_competenze_usura)
        m_gestore_usura6.Aggiorna_Griglia_Rettifica_competenze(nuovo_tipo_rettifica_competenze_usura)
        m_gestore_usura7.Aggiorna_Griglia_Rettifica_competenze(nuovo_tipo_rettifica_competenze_usura)
        rettifica_competenze_ComboBox.SelectedIndex = CType(nuovo_tipo_rettifica_competenze_usura, Integer)

        ' The list is pruned only after the new index is in place, and then all grids are
        ' refreshed.
        Call gestore_usura_datagrid.tipo_rettifica_competenze_usura_rimuovi_item_manuali(rettifica_competenze_ComboBox)

        Call RefreshAllGrids()

    End Sub

    Private Sub rettifica_competenze_ComboBox_SelectedIndexChanged(ByVal sender As System.Object, _
                                                                   ByVal e As System.EventArgs) _
                                                                   Handles rettifica_competenze_ComboBox.SelectedIndexChanged

        ' Mono: as in conto_usura_ComboBox_SelectedIndexChanged.
        If Not (SU_MONO AndAlso rettifica_competenze_ComboBox.DroppedDown) Then Call Aggiorna_stato_usura()

    End Sub

    ''' <summary>
    ''' Each toggle is written to the stored state at once.
    ''' </summary>
    Private Sub rettifiche_coerenti_CheckBox_CheckedChanged(ByVal sender As System.Object, _
                                                            ByVal e As System.EventArgs) _
                                                            Handles rettifiche_coerenti_CheckBox.CheckedChanged

        Call Aggiorna_stato_usura()

    End Sub

    ''' <summary>
    ''' Reachable only while formula_rettifiche_ComboBox is not at index 0, because that handler
    ''' disables the button otherwise.
    ''' </summary>
    Private Sub rettifica_ricalcolo_Button_Click(ByVal sender As System.Object, _
                                                 ByVal e As System.EventArgs) _
                                                 Handles rettifica_ricalcolo_Button.Click

        Rettifica_ricalcolo_usura()

    End Sub

    Private Sub rettifica_diretta_Button_Click(ByVal sender As System.Object, _
                                               ByVal e As System.EventArgs) _
                                               Handles rettifica_diretta_Button.Click

        Rettifica_diretta_usura()

    End Sub

    Private Sub rettifica_reset_Button_Click(ByVal sender As System.Object, _
                                             ByVal e As System.EventArgs) _
                                             Handles rettifica_reset_Button.Click

        Reset_rettifiche_usura()

    End Sub

#End Region

End Class
