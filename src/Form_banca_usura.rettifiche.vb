' Applies usury-threshold corrections to quarterly competences and keeps the correction grids in
' step with the recalculation held by m_ricalcolatore. Rettifica_ricalcolo_usura clears earlier
' correction movements and restores the recalculation through Ripristina_ricalcolo. It then walks
' the quarters, applying the chosen formula's manager to each one, and restores again at the end.
' Rettifica_diretta_usura and Reset_rettifiche_usura run Rettifica_diretta on all eight managers
' in a fixed order, selecting each one's tab first. Ripristina_ricalcolo reloads the slot arrays
' m_numeri_trimestrali and m_competenze_trimestrali, indexed by load type with matching validity
' flags, and pushes them to every grid; disaster_recovery falls back to bank-calculation slots
' when that fails. Work is bracketed by Abilita_cursore_attesa and Ripristina_cursore, and helpers
' that show a message turn the wait cursor back on before returning.
Partial Public Class Form_banca_usura
    Inherits System.Windows.Forms.Form

    ' Ricalcolo esterno rettificato dell'usura prevista dalla Legge 108/1996
    Private Sub Rettifica_ricalcolo_usura()
        ' Becomes False only when a restore fails while a grid shows recalculation data. Once
        ' False, it stops the quarter loop, and its final value is shown in
        ' rettifiche_coerenti_CheckBox.
        Dim success As Boolean = True

        ' Both load types are read before anything runs, because Ripristina_ricalcolo and
        ' disaster_recovery may change the combo selections. The later failure checks must use the
        ' user's original choice.
        Dim tipo_caricamento_numeri_currval As tipo_caricamento_numeri_usura = gestore_usura_datagrid.tipo_caricamento_numeri_associa_indice(caricamento_numeri_ComboBox.SelectedItem)
        Dim tipo_caricamento_compentenze_currval As tipo_caricamento_competenze_usura = gestore_usura_datagrid.tipo_caricamento_competenze_associa_indice(caricamento_competenze_ComboBox.SelectedItem)

        ' The combo's SelectedIndex is cast straight to the enum, so the order of the combo items
        ' must match the enum values.
        Dim tipo_rettifica_currval As tipo_formula_rettifiche_usura = formula_rettifiche_ComboBox.SelectedIndex

        ' With no formula selected the method returns before the confirmation dialog and before
        ' the wait cursor is set.
        If (tipo_rettifica_currval = tipo_formula_rettifiche_usura.nessuna) Then
            Return
        End If

        If (MsgBox("Vuoi procedere al calcolo dei movimenti di storno per la rettifica nel ricalcolo?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Cancel) Then
            Return
        End If

        ' The wait cursor set here is restored by Ripristina_cursore near the end of the method.
        Abilita_cursore_attesa()

        Label_rettifica.Visible = True
        Label_rettifica.Text = "Aggiornamento dati del ricalcolo..."

        ' Earlier storno movements are removed before the recalculation is restored, so the
        ' restore and the quarter loop work on figures without them.
        m_ricalcolatore.Rimuovi_movimenti_rettifica_usura(Date.MinValue)

        ' Silent mode covers this restore and the quarter loop, and is switched off before the
        ' final restore. Passing True also moves any ricalcolo_modificato combo selection back to
        ' ricalcolo.
        m_ricalcolatore.esegui_silente = True
        If Not Ripristina_ricalcolo(True) Then
            ' A failed restore only needs recovery when at least one grid shows recalculation
            ' data. If both combos show bank data, success stays True and the loop runs anyway.
            If tipo_caricamento_compentenze_currval = tipo_caricamento_competenze_usura.ricalcolo OrElse _
                tipo_caricamento_compentenze_currval = tipo_caricamento_competenze_usura.ricalcolo_modificato OrElse _
                tipo_caricamento_numeri_currval = tipo_caricamento_numeri_usura.ricalcolo OrElse _
                tipo_caricamento_numeri_currval = tipo_caricamento_numeri_usura.ricalcolo_modificato Then
                ' The True argument makes disaster_recovery also replace ricalcolo_modificato
                ' selections with bank data.
                disaster_recovery(True)
                success = False
            End If
        End If

        RefreshAllGrids()

        ' Iterates the dati_trimestre items returned by m_conto(1997, 2), the same sequence
        ' carica_competenze_trimestrali uses to build its lists.
        For Each dato As dati_trimestre In m_conto(1997, 2)
            ' After a failed restore no quarter is corrected; the loop exits on its first pass.
            If Not success Then Exit For
            ' The progress label shows the solar end date of the quarter being corrected.
            Label_rettifica.Text = "Rettifica in ricalcolo del trimestre " & dati_trimestre.data_fine_solare( _
                dato.anno, dato.quarto).ToShortDateString & " in corso..."

            Dim rettifica_operata As Boolean = False

            ' Each branch follows the same steps. The formula's manager picks the reduction type
            ' from the quarter's end date, then corrects that quarter's competences through
            ' m_ricalcolatore. Finally its tab is selected so the user sees the grid being worked.
            Select Case tipo_rettifica_currval
                Case tipo_formula_rettifiche_usura.BdI_2002_CMS_Int
                    Dim tipo_rettifica As tipo_rettifica_competenze_usura = _
                        m_gestore_usura1int.tipo_riduzione_ricalcolo(dati_trimestre.data_fine_solare(dato.anno, dato.quarto))
                    m_gestore_usura1int.Rettifica_competenze_ricalcolo( _
                            tipo_rettifica, _
                            dato, _
                            m_ricalcolatore)
                    TabControl.SelectedTab = TabControl.TabPages.Item("usura1int_TabPage")
                Case tipo_formula_rettifiche_usura.BdI_2002_CMS_One
                    Dim tipo_rettifica As tipo_rettifica_competenze_usura = _
                        m_gestore_usura1one.tipo_riduzione_ricalcolo(dati_trimestre.data_fine_solare(dato.anno, dato.quarto))
                    rettifica_operata = m_gestore_usura1one.Rettifica_competenze_ricalcolo( _
                            tipo_rettifica, _
                            dato, _
                            m_ricalcolatore)
                    TabControl.SelectedTab = TabControl.TabPages.Item("usura1one_TabPage")
                Case tipo_formula_rettifiche_usura.Circ_2005
                    Dim tipo_rettifica As tipo_rettifica_competenze_usura = _
                        m_gestore_usura2.tipo_riduzione_ricalcolo(dati_trimestre.data_fine_solare(dato.anno, dato.quarto))
                    rettifica_operata = m_gestore_usura2.Rettifica_competenze_ricalcolo( _
                            tipo_rettifica, _
                            dato, _
                            m_ricalcolatore)
                    TabControl.SelectedTab = TabControl.TabPages.Item("usura2_TabPage")
                Case tipo_formula_rettifiche_usura.BdI_2009
                    Dim tipo_rettifica As tipo_rettifica_competenze_usura = _
                        m_gestore_usura3.tipo_riduzione_ricalcolo(dati_trimestre.data_fine_solare(dato.anno, dato.quarto))
                    rettifica_operata = m_gestore_usura3.Rettifica_competenze_ricalcolo( _
                            tipo_rettifica, _
                            dato, _
                            m_ricalcolatore)
                    TabControl.SelectedTab = TabControl.TabPages.Item("usura3_TabPage")
                Case tipo_formula_rettifiche_usura.TAEG
                    Dim tipo_rettifica As tipo_rettifica_competenze_usura = _
                        m_gestore_usura4.tipo_riduzione_ricalcolo(dati_trimestre.data_fine_solare(dato.anno, dato.quarto))
                    rettifica_operata = m_gestore_usura4.Rettifica_competenze_ricalcolo( _
                            tipo_rettifica, _
                            dato, _
                            m_ricalcolatore)
                    TabControl.SelectedTab = TabControl.TabPages.Item("usura4_TabPage")
                Case tipo_formula_rettifiche_usura.BdI_2016
                    Dim tipo_rettifica As tipo_rettifica_competenze_usura = _
                        m_gestore_usura5.tipo_riduzione_ricalcolo(dati_trimestre.data_fine_solare(dato.anno, dato.quarto))
                    rettifica_operata = m_gestore_usura5.Rettifica_competenze_ricalcolo( _
                            tipo_rettifica, _
                            dato, _
                            m_ricalcolatore)
                    TabControl.SelectedTab = TabControl.TabPages.Item("usura5_TabPage")
                Case tipo_formula_rettifiche_usura.Tempo_vigente
                    Dim tipo_rettifica As tipo_rettifica_competenze_usura = _
                        m_gestore_usura6.tipo_riduzione_ricalcolo(dati_trimestre.data_fine_solare(dato.anno, dato.quarto))
                    rettifica_operata = m_gestore_usura6.Rettifica_competenze_ricalcolo( _
                            tipo_rettifica, _
                            dato, _
                            m_ricalcolatore)
                    TabControl.SelectedTab = TabControl.TabPages.Item("usura6_TabPage")
                Case tipo_formula_rettifiche_usura.Tempo_vigente_Cass_18
                    Dim tipo_rettifica As tipo_rettifica_competenze_usura = _
                        m_gestore_usura7.tipo_riduzione_ricalcolo(dati_trimestre.data_fine_solare(dato.anno, dato.quarto))
                    rettifica_operata = m_gestore_usura7.Rettifica_competenze_ricalcolo( _
                            tipo_rettifica, _
                            dato, _
                            m_ricalcolatore)
                    TabControl.SelectedTab = TabControl.TabPages.Item("usura7_TabPage")
                ' Any enum value not listed, including one cast from an unexpected combo index,
                ' raises NotSupportedException.
                Case Else
                    Throw New NotSupportedException("Form_banca_usura.Rettifica_ricalcolo_usura(): Unknown tipo_formula_rettifiche_usura.")
            End Select

        Next

        Label_rettifica.Visible = False

        ' Silent mode is switched off before this final restore. Without the forcing flag, grids
        ' left on ricalcolo_modificato keep their manual data instead of being reloaded.
        m_ricalcolatore.esegui_silente = False
        If Not Ripristina_ricalcolo() Then
            If tipo_caricamento_compentenze_currval = tipo_caricamento_competenze_usura.ricalcolo OrElse _
                tipo_caricamento_compentenze_currval = tipo_caricamento_competenze_usura.ricalcolo_modificato OrElse _
                tipo_caricamento_numeri_currval = tipo_caricamento_numeri_usura.ricalcolo OrElse _
                tipo_caricamento_numeri_currval = tipo_caricamento_numeri_usura.ricalcolo_modificato Then
                disaster_recovery(True)
                success = False
            End If
        End If

        RefreshAllGrids()

        Ripristina_cursore()

        ' The checkbox is ticked only when neither restore needed recovery.
        rettifiche_coerenti_CheckBox.Checked = success

    End Sub

    ' Riconduzione diretta a rettifiche rispetto dei limiti della legge dell'usura
    Private Sub Rettifica_diretta_usura()
        ' Starts as No, so any dialog result other than Cancel or Yes leaves existing corrections
        ' in place.
        Dim res As MsgBoxResult = MsgBoxResult.No

        Dim clear_rettifiche_esistenti As Boolean = False

        ' Only Cancel aborts and only Yes sets the clear flag. Every other result goes on with the
        ' check while keeping existing non-zero corrections.
        res = MsgBox("Vuoi porre preliminarmente a 0 tutte le rettifiche non nulle prima di procedere alla verifica e all'eventuale riconduzione a soglia?" & vbCrLf & vbCrLf & _
                     "ATTENZIONE: in caso contrario, le rettifiche non nulle già presenti resteranno inalterate qualora esse consentano la riconduzione a soglia.", MsgBoxStyle.OkCancel Or _
                     MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000)

        If res = MsgBoxResult.Cancel Then
            Return
        ElseIf res = MsgBoxResult.Yes Then
            clear_rettifiche_esistenti = True
        End If

        Abilita_cursore_attesa()

        Label_rettifica.Visible = True

        ' The eight managers run in a fixed order: 1int, 1one, then 2 to 7. Each tab is selected
        ' before its manager runs, and the shared label is passed for progress text. False as the
        ' second argument separates this threshold pass from the reset in Reset_rettifiche_usura.
        TabControl.SelectedTab = TabControl.TabPages.Item("usura1int_TabPage")
        m_gestore_usura1int.Rettifica_diretta(Label_rettifica, False, clear_rettifiche_esistenti)

        TabControl.SelectedTab = TabControl.TabPages.Item("usura1one_TabPage")
        m_gestore_usura1one.Rettifica_diretta(Label_rettifica, False, clear_rettifiche_esistenti)

        TabControl.SelectedTab = TabControl.TabPages.Item("usura2_TabPage")
        m_gestore_usura2.Rettifica_diretta(Label_rettifica, False, clear_rettifiche_esistenti)

        TabControl.SelectedTab = TabControl.TabPages.Item("usura3_TabPage")
        m_gestore_usura3.Rettifica_diretta(Label_rettifica, False, clear_rettifiche_esistenti)

        TabControl.SelectedTab = TabControl.TabPages.Item("usura4_TabPage")
        m_gestore_usura4.Rettifica_diretta(Label_rettifica, False, clear_rettifiche_esistenti)

        TabControl.SelectedTab = TabControl.TabPages.Item("usura5_TabPage")
        m_gestore_usura5.Rettifica_diretta(Label_rettifica, False, clear_rettifiche_esistenti)

        TabControl.SelectedTab = TabControl.TabPages.Item("usura6_TabPage")
        m_gestore_usura6.Rettifica_diretta(Label_rettifica, False, clear_rettifiche_esistenti)

        TabControl.SelectedTab = TabControl.TabPages.Item("usura7_TabPage")
        m_gestore_usura7.Rettifica_diretta(Label_rettifica, False, clear_rettifiche_esistenti)

        ' The label is hidden and the cursor restored before the grids are refreshed.
        Label_rettifica.Visible = False

        Ripristina_cursore()

        RefreshAllGrids()

    End Sub

    ' Riconduzione diretta rettifiche delle competenze al minimo previsto nella griglia della usura
    Private Sub Reset_rettifiche_usura()

        ' Cancel leaves all corrections and storno movements untouched.
        If (MsgBox("Vuoi procedere all'annullamento di tutte le rettifiche delle competenze?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Cancel) Then
            Return
        End If

        Abilita_cursore_attesa()

        Label_rettifica.Visible = True

        TabControl.SelectedTab = TabControl.TabPages.Item("usura1int_TabPage")
        ' True as the second argument selects the reset behaviour of Rettifica_diretta, and the
        ' clear flag is always False here.
        m_gestore_usura1int.Rettifica_diretta(Label_rettifica, True, False)

        TabControl.SelectedTab = TabControl.TabPages.Item("usura1one_TabPage")
        m_gestore_usura1one.Rettifica_diretta(Label_rettifica, True, False)

        TabControl.SelectedTab = TabControl.TabPages.Item("usura2_TabPage")
        m_gestore_usura2.Rettifica_diretta(Label_rettifica, True, False)

        TabControl.SelectedTab = TabControl.TabPages.Item("usura3_TabPage")
        m_gestore_usura3.Rettifica_diretta(Label_rettifica, True, False)

        TabControl.SelectedTab = TabControl.TabPages.Item("usura4_TabPage")
        m_gestore_usura4.Rettifica_diretta(Label_rettifica, True, False)

        TabControl.SelectedTab = TabControl.TabPages.Item("usura5_TabPage")
        m_gestore_usura5.Rettifica_diretta(Label_rettifica, True, False)

        TabControl.SelectedTab = TabControl.TabPages.Item("usura6_TabPage")
        m_gestore_usura6.Rettifica_diretta(Label_rettifica, True, False)

        TabControl.SelectedTab = TabControl.TabPages.Item("usura7_TabPage")
        m_gestore_usura7.Rettifica_diretta(Label_rettifica, True, False)

        Label_rettifica.Visible = False

        Ripristina_cursore()

        ' This second, separate step removes the storno movements from the recalculation only on
        ' Yes. The competence reset above stays in effect either way.
        If (MsgBox("Vuoi procedere anche all'annullamento dei movimenti di storno calcolati per la rettifica nel ricalcolo?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Yes) Then

            Abilita_cursore_attesa()
            ' Silent mode is set for the restore below and switched off after it.
            m_ricalcolatore.esegui_silente = True
            Label_rettifica.Visible = True
            Label_rettifica.Text = "Aggiornamento dati del ricalcolo..."
            ' Date.MinValue is passed as the date argument, as in Rettifica_ricalcolo_usura.
            m_ricalcolatore.Rimuovi_movimenti_rettifica_usura(Date.MinValue)
            ' No forcing flag here, so ricalcolo_modificato selections are not reloaded.
            If Not Ripristina_ricalcolo() Then
                ' Reading the combos after a failed restore still gives the user's choice, because
                ' Ripristina_ricalcolo only changes them after its success checks have passed.
                Dim tipo_caricamento_numeri_currval As tipo_caricamento_numeri_usura = gestore_usura_datagrid.tipo_caricamento_numeri_associa_indice( _
                        caricamento_numeri_ComboBox.SelectedItem)
                Dim tipo_caricamento_compentenze_currval As tipo_caricamento_competenze_usura = gestore_usura_datagrid.tipo_caricamento_competenze_associa_indice( _
                        caricamento_competenze_ComboBox.SelectedItem)
                ' Unlike Rettifica_ricalcolo_usura, only plain ricalcolo selections trigger
                ' recovery, and disaster_recovery runs without forcing. Grids showing
                ' ricalcolo_modificato therefore keep their data.
                If tipo_caricamento_compentenze_currval = tipo_caricamento_competenze_usura.ricalcolo Or _
                    tipo_caricamento_numeri_currval = tipo_caricamento_numeri_usura.ricalcolo Then
                    disaster_recovery()
                End If
            End If
            Label_rettifica.Visible = False
            m_ricalcolatore.esegui_silente = False
            Ripristina_cursore()

        End If

        ' The grids are refreshed whether or not the storno step ran.
        RefreshAllGrids()

    End Sub

    ''' <summary>
    ''' Returns True once recalculation data is available, either already computed or computed here,
    ''' and the ricalcolo grids have been reloaded. Returns False when the licence forbids
    ''' recalculation or the recalculation does not complete. With forza_ricalcolo_modificato, a
    ''' ricalcolo_modificato selection is switched to ricalcolo and its manual items are removed
    ''' before reloading.
    ''' </summary>
    Private Function Ripristina_ricalcolo(Optional ByVal forza_ricalcolo_modificato As Boolean = False) As Boolean
        Dim tipo_caricamento_competenze_currval As tipo_caricamento_competenze_usura
        Dim tipo_caricamento_numeri_currval As tipo_caricamento_numeri_usura

        tipo_caricamento_numeri_currval = gestore_usura_datagrid.tipo_caricamento_numeri_associa_indice(caricamento_numeri_ComboBox.SelectedItem)
        tipo_caricamento_competenze_currval = gestore_usura_datagrid.tipo_caricamento_competenze_associa_indice(caricamento_competenze_ComboBox.SelectedItem)

        ' When no recalculation exists, the ricalcolo slots are cleared first, so no stale list
        ' stays marked valid if this method returns False.
        If Not m_ricalcolatore.IsCalcolato Then
            resetta_numeri_trimestrali(tipo_caricamento_numeri_usura.ricalcolo)
            resetta_competenze_trimestrali(tipo_caricamento_competenze_usura.ricalcolo)
            Dim parent As Form_principale = TryCast(Owner, Form_principale)
            ' Only licence types 3 and 4 allow recalculation. The cursor is restored for the
            ' message and the wait cursor turned back on, because callers expect it active on
            ' return.
            If Not (parent.tipo_licenza = 3 Or parent.tipo_licenza = 4) Then
                Ripristina_cursore()
                MsgBox("Il ricalcolo non è disponibile con questa licenza del software.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
                Abilita_cursore_attesa()
                Return False
            End If
            ' When the recalculation parameters have ricalcolo_ex_sentenza and the bank's fidi are
            ' not calculated, or its calculation is enucleated, the bank form is closed before
            ' recalculating. The recalculation form is closed in every case.
            If m_ricalcolatore.parametri.ricalcolo_ex_sentenza AndAlso (Not m_calcolatore_banca.IsFidiCalcolati Or m_calcolatore_banca.IsCalcolatoEnucleato) Then
                Chiudi_form_banca()
            End If
            Chiudi_form_ricalcolo()
            ' The caller's silent setting is saved and put back, so forcing silence for this run
            ' does not change it.
            Dim salvataggio_modo_silente As Boolean = m_ricalcolatore.esegui_silente
            m_ricalcolatore.esegui_silente = True
            m_ricalcolatore.ricalcolo(True)
            m_ricalcolatore.esegui_silente = salvataggio_modo_silente
            ' A recalculation that ran but did not complete returns False before the TabControl is
            ' hidden, so the control is never left hidden on failure.
            If Not m_ricalcolatore.IsCalcolato Then
                Return False
            End If
        End If

        ' The TabControl stays hidden while all sixteen grid updates run and is shown again before
        ' returning True.
        TabControl.Hide()

        ' The ricalcolo slots are reloaded here on every successful path, whatever the combos
        ' show.
        carica_numeri_trimestrali(tipo_caricamento_numeri_usura.ricalcolo)
        carica_competenze_trimestrali(tipo_caricamento_competenze_usura.ricalcolo)

        ' Example: competences set to ricalcolo_modificato with forza False leaves every
        ' competence grid untouched. With forza True, the combo is set to ricalcolo, its manual
        ' items are removed, and all eight grids get the recalculated list.
        If tipo_caricamento_competenze_currval = tipo_caricamento_competenze_usura.ricalcolo OrElse _
            (forza_ricalcolo_modificato AndAlso tipo_caricamento_competenze_currval = tipo_caricamento_competenze_usura.ricalcolo_modificato) Then
            If tipo_caricamento_competenze_currval = tipo_caricamento_competenze_usura.ricalcolo_modificato Then
                tipo_caricamento_competenze_currval = tipo_caricamento_competenze_usura.ricalcolo
                ' CInt of the enum is used as the combo index, relying on the combo item order
                ' matching the enum.
                caricamento_competenze_ComboBox.SelectedIndex = CInt(tipo_caricamento_competenze_currval)
                gestore_usura_datagrid.tipo_caricamento_competenze_rimuovi_item_manuali(caricamento_competenze_ComboBox)
            End If
            ' All eight managers receive the same competence list for the selected load type.
            m_gestore_usura1int.Aggiorna_Griglia_Competenze( _
                m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                  False)
            m_gestore_usura1one.Aggiorna_Griglia_Competenze( _
                m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                  False)
            m_gestore_usura2.Aggiorna_Griglia_Competenze( _
                m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                  False)
            m_gestore_usura3.Aggiorna_Griglia_Competenze( _
                m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                  False)
            m_gestore_usura4.Aggiorna_Griglia_Competenze( _
                m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                  False)
            m_gestore_usura5.Aggiorna_Griglia_Competenze( _
                m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                  False)
            m_gestore_usura6.Aggiorna_Griglia_Competenze( _
                m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                  False)
            m_gestore_usura7.Aggiorna_Griglia_Competenze( _
                m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                  False)
        End If

        ' Numbers follow the same rule as competences, with the same forcing behaviour for
        ' ricalcolo_modificato.
        If tipo_caricamento_numeri_currval = tipo_caricamento_numeri_usura.ricalcolo OrElse _
            (forza_ricalcolo_modificato AndAlso tipo_caricamento_numeri_currval = tipo_caricamento_numeri_usura.ricalcolo_modificato) Then
            If tipo_caricamento_numeri_currval = tipo_caricamento_numeri_usura.ricalcolo_modificato Then
                tipo_caricamento_numeri_currval = tipo_caricamento_numeri_usura.ricalcolo
                caricamento_numeri_ComboBox.SelectedIndex = CInt(tipo_caricamento_numeri_currval)
                gestore_usura_datagrid.tipo_caricamento_numeri_rimuovi_item_manuali(caricamento_numeri_ComboBox)
            End If
            m_gestore_usura1int.Aggiorna_Griglia_Numeri( _
                m_numeri_trimestrali(tipo_caricamento_numeri_currval))
            m_gestore_usura1one.Aggiorna_Griglia_Numeri( _
                m_numeri_trimestrali(tipo_caricamento_numeri_currval))
            m_gestore_usura2.Aggiorna_Griglia_Numeri( _
                m_numeri_trimestrali(tipo_caricamento_numeri_currval))
            m_gestore_usura3.Aggiorna_Griglia_Numeri( _
                m_numeri_trimestrali(tipo_caricamento_numeri_currval))
            m_gestore_usura4.Aggiorna_Griglia_Numeri( _
                m_numeri_trimestrali(tipo_caricamento_numeri_currval))
            m_gestore_usura5.Aggiorna_Griglia_Numeri( _
                m_numeri_trimestrali(tipo_caricamento_numeri_currval))
            m_gestore_usura6.Aggiorna_Griglia_Numeri( _
                m_numeri_trimestrali(tipo_caricamento_numeri_currval))
            m_gestore_usura7.Aggiorna_Griglia_Numeri( _
                m_numeri_trimestrali(tipo_caricamento_numeri_currval))
        End If

        TabControl.Show()

        Return True

    End Function

    ' Il ricalcolo ha dato esito negativo, qui faccio quel che posso.
    Private Sub disaster_recovery(Optional ByVal forza_ricalcolo_modificato As Boolean = False)
        ' Runs after a failed recalculation restore. Every grid that shows recalculation data, and
        ' ricalcolo_modificato data when forced, is switched to the bank-calculation slot. If no
        ' valid bank data exists, the user is told and the application exits.
        Dim tipo_caricamento_competenze_currval As tipo_caricamento_competenze_usura
        Dim tipo_caricamento_numeri_currval As tipo_caricamento_numeri_usura
        tipo_caricamento_numeri_currval = gestore_usura_datagrid.tipo_caricamento_numeri_associa_indice(caricamento_numeri_ComboBox.SelectedItem)
        tipo_caricamento_competenze_currval = gestore_usura_datagrid.tipo_caricamento_competenze_associa_indice(caricamento_competenze_ComboBox.SelectedItem)

        Try
            If tipo_caricamento_competenze_currval = tipo_caricamento_competenze_usura.ricalcolo OrElse _
                (forza_ricalcolo_modificato AndAlso tipo_caricamento_competenze_currval = tipo_caricamento_competenze_usura.ricalcolo_modificato) Then
                ' The plain bank slot is preferred, then the enucleated one. With neither valid,
                ' the thrown exception is caught below and ends the application.
                If m_competenze_trimestrali_validi(tipo_caricamento_competenze_usura.banca) Then
                    tipo_caricamento_competenze_currval = tipo_caricamento_competenze_usura.banca
                ElseIf m_competenze_trimestrali_validi(tipo_caricamento_competenze_usura.banca_enucleato) Then
                    tipo_caricamento_competenze_currval = tipo_caricamento_competenze_usura.banca_enucleato
                Else
                    Throw New Exception("Dati del calcolo bancario non validi!")
                End If
                ' The TabControl is hidden during the grid updates and shown before the combo
                ' changes.
                TabControl.Hide()
                m_gestore_usura1int.Aggiorna_Griglia_Competenze( _
                            m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                              False)
                m_gestore_usura1one.Aggiorna_Griglia_Competenze( _
                            m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                              False)
                m_gestore_usura2.Aggiorna_Griglia_Competenze( _
                    m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                      False)
                m_gestore_usura3.Aggiorna_Griglia_Competenze( _
                    m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                      False)
                m_gestore_usura4.Aggiorna_Griglia_Competenze( _
                    m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                      False)
                m_gestore_usura5.Aggiorna_Griglia_Competenze( _
                    m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                      False)
                m_gestore_usura6.Aggiorna_Griglia_Competenze( _
                    m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                      False)
                m_gestore_usura7.Aggiorna_Griglia_Competenze( _
                    m_competenze_trimestrali(tipo_caricamento_competenze_currval), _
                      False)
                TabControl.Show()
                ' The combo is set to the fallback type after the grids are filled, and manual
                ' items are removed because their data no longer matches.
                caricamento_competenze_ComboBox.SelectedIndex = CInt(tipo_caricamento_competenze_currval)
                gestore_usura_datagrid.tipo_caricamento_competenze_rimuovi_item_manuali(caricamento_competenze_ComboBox)
            End If

            ' Numbers get the same fallback order and failure handling as competences.
            If tipo_caricamento_numeri_currval = tipo_caricamento_numeri_usura.ricalcolo OrElse _
                (forza_ricalcolo_modificato AndAlso tipo_caricamento_numeri_currval = tipo_caricamento_numeri_usura.ricalcolo_modificato) Then
                If m_numeri_trimestrali_validi(tipo_caricamento_numeri_usura.banca) Then
                    tipo_caricamento_numeri_currval = tipo_caricamento_numeri_usura.banca
                ElseIf m_numeri_trimestrali_validi(tipo_caricamento_numeri_usura.banca_enucleato) Then
                    tipo_caricamento_numeri_currval = tipo_caricamento_numeri_usura.banca_enucleato
                Else
                    Throw New Exception("Dati del calcolo bancario non validi!")
                End If
                TabControl.Hide()
                m_gestore_usura1int.Aggiorna_Griglia_Numeri( _
                                m_numeri_trimestrali(tipo_caricamento_numeri_currval))
                m_gestore_usura1one.Aggiorna_Griglia_Numeri( _
                                m_numeri_trimestrali(tipo_caricamento_numeri_currval))
                m_gestore_usura2.Aggiorna_Griglia_Numeri( _
                    m_numeri_trimestrali(tipo_caricamento_numeri_currval))
                m_gestore_usura3.Aggiorna_Griglia_Numeri( _
                    m_numeri_trimestrali(tipo_caricamento_numeri_currval))
                m_gestore_usura4.Aggiorna_Griglia_Numeri( _
                    m_numeri_trimestrali(tipo_caricamento_numeri_currval))
                m_gestore_usura5.Aggiorna_Griglia_Numeri( _
                    m_numeri_trimestrali(tipo_caricamento_numeri_currval))
                m_gestore_usura6.Aggiorna_Griglia_Numeri( _
                    m_numeri_trimestrali(tipo_caricamento_numeri_currval))
                m_gestore_usura7.Aggiorna_Griglia_Numeri( _
                    m_numeri_trimestrali(tipo_caricamento_numeri_currval))
                TabControl.Show()
                caricamento_numeri_ComboBox.SelectedIndex = CInt(tipo_caricamento_numeri_currval)
                gestore_usura_datagrid.tipo_caricamento_numeri_rimuovi_item_manuali(caricamento_numeri_ComboBox)
            End If

            ' The cursor is restored for the warning and the wait cursor re-enabled afterwards,
            ' because the caller keeps working and restores it itself.
            Ripristina_cursore()

            MsgBox("ATTENZIONE: il ricalcolo, necessario per l'aggiornamento dei dati visualizzati, non è andato a buon fine. Pertanto sono stati recuperati i dati ottenuti precedentemente per il calcolo bancario.", _
                    MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)

            Abilita_cursore_attesa()

        Catch ex As Exception
            ' Any exception, including the two raised above for invalid bank data, leads to a
            ' message followed by Application.Exit.
            Ripristina_cursore()
            MsgBox("ATTENZIONE: il ricalcolo, necessario per l'aggiornamento dei dati visualizzati, non è andato a buon fine. Si è quindi tentato di recuperare i dati ottenuti precedentemente per il calcolo bancario ma si è verificato il seguente errore, pertanto l'applicazione verrà terminata:" & vbCrLf & vbCrLf & _
                   ex.Message, _
                    MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
            Application.Exit()
        End Try

    End Sub

    ''' <summary>
    ''' The default of -1 clears all three slots, 0 to 2. A value from 0 to 2 clears one slot, and
    ''' any value above 2 does nothing. Each cleared list is emptied, then released, and its
    ''' validity flag is set False even if the slot was already Nothing.
    ''' </summary>
    Private Sub resetta_competenze_trimestrali(Optional ByVal val_competenze As Integer = -1)

        If val_competenze < 0 Then
            For cont As Integer = 0 To 2
                If Not IsNothing(m_competenze_trimestrali(cont)) Then
                    If m_competenze_trimestrali(cont).Count > 0 Then m_competenze_trimestrali(cont).Clear()
                    m_competenze_trimestrali(cont) = Nothing
                End If
                m_competenze_trimestrali_validi(cont) = False
            Next
        ElseIf val_competenze <= 2 Then
            If Not IsNothing(m_competenze_trimestrali(val_competenze)) Then
                If m_competenze_trimestrali(val_competenze).Count > 0 Then m_competenze_trimestrali(val_competenze).Clear()
                m_competenze_trimestrali(val_competenze) = Nothing
            End If
            m_competenze_trimestrali_validi(val_competenze) = False
        End If

    End Sub

    ''' <summary>
    ''' Same slot rules as resetta_competenze_trimestrali, applied to m_numeri_trimestrali and its
    ''' validity flags.
    ''' </summary>
    Private Sub resetta_numeri_trimestrali(Optional ByVal val_numeri As Integer = -1)

        If val_numeri < 0 Then
            For cont As Integer = 0 To 2
                If Not IsNothing(m_numeri_trimestrali(cont)) Then
                    If m_numeri_trimestrali(cont).Count > 0 Then m_numeri_trimestrali(cont).Clear()
                    m_numeri_trimestrali(cont) = Nothing
                End If
                m_numeri_trimestrali_validi(cont) = False
            Next
        ElseIf val_numeri <= 2 Then
            If Not IsNothing(m_numeri_trimestrali(val_numeri)) Then
                If m_numeri_trimestrali(val_numeri).Count > 0 Then m_numeri_trimestrali(val_numeri).Clear()
                m_numeri_trimestrali(val_numeri) = Nothing
            End If
            m_numeri_trimestrali_validi(val_numeri) = False
        End If

    End Sub

    ''' <summary>
    ''' Each branch resets its slot first. When the source calculation is not available, the slot
    ''' stays Nothing and invalid, which disaster_recovery relies on when it checks validity. Load
    ''' types other than banca, banca_enucleato and ricalcolo leave the slots unchanged.
    ''' </summary>
    Private Sub carica_competenze_trimestrali(ByVal val_competenze As Integer)
        If val_competenze = tipo_caricamento_competenze_usura.banca Then
            resetta_competenze_trimestrali(val_competenze)
            ' The plain bank slot is filled only when the bank calculation is done and not
            ' enucleated. The enucleated slot needs both conditions, so at most one bank slot is
            ' valid after loading both.
            If (m_calcolatore_banca.IsCalcolato And Not m_calcolatore_banca.IsCalcolatoEnucleato) Then
                m_competenze_trimestrali(val_competenze) = New List(Of dati_usura)
                For Each dato As dati_trimestre In m_conto(1997, 2)
                    m_competenze_trimestrali(val_competenze).Add( _
                        dato.dati_usura_calcolo_banca)
                Next
                m_competenze_trimestrali_validi(val_competenze) = True
            End If
        ElseIf val_competenze = tipo_caricamento_competenze_usura.banca_enucleato Then
            resetta_competenze_trimestrali(val_competenze)
            If (m_calcolatore_banca.IsCalcolato And m_calcolatore_banca.IsCalcolatoEnucleato) Then
                m_competenze_trimestrali(val_competenze) = New List(Of dati_usura)
                ' Both bank slots read dati_usura_calcolo_banca; which slot receives it depends
                ' only on the enucleated flag.
                For Each dato As dati_trimestre In m_conto(1997, 2)
                    m_competenze_trimestrali(val_competenze).Add( _
                        dato.dati_usura_calcolo_banca)
                Next
                m_competenze_trimestrali_validi(val_competenze) = True
            End If
        ElseIf val_competenze = tipo_caricamento_competenze_usura.ricalcolo Then
            resetta_competenze_trimestrali(val_competenze)
            If (m_ricalcolatore.IsCalcolato) Then
                m_competenze_trimestrali(val_competenze) = New List(Of dati_usura)
                ' The ricalcolo slot is built from dati_usura_ricalcolo of each quarter, in the
                ' same quarter order as the bank slots.
                For Each dato As dati_trimestre In m_conto(1997, 2)
                    m_competenze_trimestrali(val_competenze).Add( _
                        dato.dati_usura_ricalcolo)
                Next
                m_competenze_trimestrali_validi(val_competenze) = True
            End If
        End If
    End Sub

End Class
