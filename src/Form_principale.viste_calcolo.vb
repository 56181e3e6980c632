Partial Public Class Form_principale

    Inherits System.Windows.Forms.Form

    'metodi pubblici per procedere al calcolo delle competenze da calcolo bancario
    'e visualizzarle per uno specifico trimestre
    Private Sub visualizzazione_banca_trimestre_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles visualizzazione_banca_trimestre_Button.Click
        ' The allocated quarters drive the search further down for the first quarter that has no
        ' open bank view yet.
        Dim trimestri_conto As List(Of dati_trimestre) = m_conto_banca.get_trimestri_allocati
        Dim form_banca As Form_banca_trimestre = Nothing
        Dim trimestre_gia_aperto As Boolean = True
        Dim vista_trimestre As Form_banca_trimestre
        Dim trimestre As dati_trimestre

        'verifica Calcolo bancario e Conto Storico Complessivo
        If Not m_conto_banca.IsConsistente Then
            ' Cancel leaves before any view is closed or any panel is disabled, so nothing needs
            ' restoring. Otherwise the history is rebuilt and then the bank calculation is run on
            ' it.
            If MsgBox("Prima di visualizzare le competenze da calcolo bancario è necessario procedere all'aggiornamento del conto storico complessivo e poi al calcolo bancario, vuoi continuare?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Cancel Then Exit Sub
            dispose_all_visuals()
            Me.Disable_panels()
            ' The bank calculation runs only after AggiornaConto reports success. Either failure
            ' re-enables the panels before leaving, so the window is never left disabled.
            If Not m_conto_banca.AggiornaConto(True) Then
                Me.Enable_panels()
                Exit Sub
            End If
            ' The second argument follows the MenuItemBancaEnucleato check mark. The prompts
            ' further down show that True gives the calculation WITH enucleation of the bank's
            ' debit charges and False gives it WITHOUT.
            If Not m_calcolatore_banca.calcolo_bancario(True, Me.MenuItemBancaEnucleato.Checked, Nothing) Then
                Me.Enable_panels()
                Exit Sub
            End If
        ElseIf m_conto_banca.NecessitaAggiornamento Then
            ' Here the history is consistent, but quarters not yet considered exist. Answering No
            ' skips both the update and the calculation and continues with the results already
            ' present.
            If MsgBox("Il conto storico complessivo è aggiornato ma ci sono nuovi trimestri che non sono" _
                      & " stati precedentemente considerati. Vuoi prima aggiornare il conto storico " _
                      & "complessivo, per tenere conto di questi nuovi trimestri, e poi effettuare il " _
                      & "calcolo bancario e vederne le competenze?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Yes Then
                dispose_all_visuals()
                Me.Disable_panels()
                If Not m_conto_banca.AggiornaConto(True) Then
                    Me.Enable_panels()
                    Exit Sub
                End If
                If Not m_calcolatore_banca.calcolo_bancario(True, Me.MenuItemBancaEnucleato.Checked, Nothing) Then
                    Me.Enable_panels()
                    Exit Sub
                End If
            End If
        End If

        ' This check is also reached after the update path above has run. Enable_panels on Cancel
        ' restores the panels in case that path disabled them, and Yes runs the calculation with
        ' the menu's enucleation setting.
        If Not m_calcolatore_banca.IsCalcolato Then
            If MsgBox("Prima di visualizzare le competenze da calcolo bancario è necessario procedere al relativo calcolo, vuoi continuare?",
                      MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Cancel Then
                Me.Enable_panels()
                Exit Sub
            Else
                dispose_all_visuals()
                Me.Disable_panels()
                If Not m_calcolatore_banca.calcolo_bancario(True, Me.MenuItemBancaEnucleato.Checked, Nothing) Then
                    Me.Enable_panels()
                    Exit Sub
                End If
            End If
        ElseIf Form_banca_usura.origine_banca_numeri_competenze = tipo_origine_banca_numeri_competenze.numeri_banca_competenze_enucleato OrElse Form_banca_usura.origine_banca_numeri_competenze = tipo_origine_banca_numeri_competenze.numeri_enucleato_competenze_banca Then
            If m_calcolatore_banca.IsCalcolatoEnucleato Then
                If MsgBox("ATTENZIONE: nell'analisi dell'usura è utilizzata un'origine diversa per i numeri/max scoperto e per le competenze (interessi/CMS/spese), facendo riferimento sia al calcolo bancario CON enucleazione sia calcolo bancario SENZA enucleazione delle competenze a debito calcolate dalla banca." & vbCrLf & vbCrLf &
                          "I dati del calcolo bancario sono attualmente calcolati CON enucleazione delle competenze a debito calcolate dalla banca." & vbCrLf & vbCrLf &
                          "Vuoi invece esaminare i dati SENZA enucleazione delle competenze a debito calcolate dalla banca?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Yes Then
                    ' This recomputes WITHOUT enucleation. On failure the views are disposed and
                    ' the panels end up enabled before leaving; on success the open views are not
                    ' disposed here.
                    If Not m_calcolatore_banca.calcolo_bancario(True, False, Nothing) Then
                        dispose_all_visuals()
                        Me.Disable_panels()
                        Me.Enable_panels()
                        Exit Sub
                    End If
                End If
            Else
                If MsgBox("ATTENZIONE: nell'analisi dell'usura è utilizzata un'origine diversa per i numeri/max scoperto e per le competenze (interessi/CMS/spese), facendo riferimento sia al calcolo bancario CON enucleazione sia calcolo bancario SENZA enucleazione delle competenze a debito calcolate dalla banca." & vbCrLf & vbCrLf &
                          "I dati del calcolo bancario sono attualmente calcolati SENZA enucleazione delle competenze a debito calcolate dalla banca." & vbCrLf & vbCrLf &
                          "Vuoi invece esaminare i dati CON enucleazione delle competenze a debito calcolate dalla banca?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Yes Then
                    ' This mirrors the branch above with the flag reversed: it recomputes WITH
                    ' enucleation and handles a failure the same way.
                    If Not m_calcolatore_banca.calcolo_bancario(True, True, Nothing) Then
                        dispose_all_visuals()
                        Me.Disable_panels()
                        Me.Enable_panels()
                        Exit Sub
                    End If
                End If
            End If

        End If

        'look for a frame matching the trimester
        For Each trimestre In trimestri_conto
            ' trimestre_gia_aperto is reset for each quarter and ends True only when an open view matches
            ' that quarter. So after the loop it is True when every allocated quarter is already
            ' shown, and also when get_trimestri_allocati returned an empty list.
            trimestre_gia_aperto = False
            ' A view matches only when both its year and its quarter are equal. The inner Exit For
            ' stops at the first match, because one match is enough to mark the quarter as shown.
            For Each vista_trimestre In m_lista_form_banca_trimestre
                If trimestre.anno = vista_trimestre.anno And trimestre.quarto = vista_trimestre.quarto Then
                    trimestre_gia_aperto = True
                    Exit For
                End If
            Next
            ' The first quarter with no view gets a new form, and the search stops. Example:
            ' quarters 1, 2 and 3 are allocated and views are open for 1 and 3; quarter 1 matches,
            ' quarter 2 does not, so a view for quarter 2 is built and quarter 3 is never checked.
            If (trimestre_gia_aperto = False) Then
                form_banca = New Form_banca_trimestre(m_calcolatore_banca, m_conto_banca, trimestre.anno, trimestre.quarto)
                Exit For
            End If
        Next

        ' The shared cursor advances only when no unshown allocated quarter was found and at least
        ' one view is listed, so the fallback view moves on to a new quarter. With no allocated
        ' quarters and no views, the cursor is used unchanged.
        If trimestre_gia_aperto And m_lista_form_banca_trimestre.Count > 0 Then
            'increment the date to the next quarter if possible (usefull only if all the form was loaded before).
            'Try and increment to the next value in the sequence 
            If last_quarto < 4 Then
                'next quarta in this year
                last_quarto = last_quarto + 1
            Else
                ' Example: quarter 2 becomes quarter 3 above, and quarter 4 of year N becomes
                ' quarter 1 of year N+1 here. At year 2100 with quarter 4, neither field changes,
                ' so the same quarter is opened again.
                If last_anno < 2100 Then
                    'next year
                    last_quarto = 1
                    last_anno = last_anno + 1
                End If
            End If
        End If

        ' form_banca is still Nothing when every allocated quarter already has a view, or when
        ' none is allocated. The view then uses last_anno/last_quarto, the cursor that the
        ' recalculation quarter handler also reads and advances.
        If IsNothing(form_banca) Then
            form_banca = New Form_banca_trimestre(m_calcolatore_banca, m_conto_banca, last_anno, last_quarto)
        End If
        ' Every view shown is added to the list, including cursor-based ones. Later clicks
        ' therefore skip its quarter whenever that quarter is allocated.
        m_lista_form_banca_trimestre.Add(form_banca)
        Me.Enable_panels()
        ' Showing it with Me as owner keeps it non-modal and above the main window, so several
        ' quarter views can be open together.
        form_banca.Show(Me)
    End Sub
    ''' <summary>
    ''' This repeats the checks of the bank quarter handler step for step, with the same prompts,
    ''' order and failure handling, and then opens a single view for the whole account instead of a
    ''' quarter view.
    ''' </summary>
    Private Sub visualizza_banca_conto_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles visualizza_banca_conto_Button.Click
        'verifica Calcolo bancario e Conto Storico Complessivo
        If Not m_conto_banca.IsConsistente Then
            If MsgBox("Prima di visualizzare le competenze da calcolo bancario è necessario procedere all'aggiornamento del conto storico complessivo e poi al calcolo bancario, vuoi continuare?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Cancel Then Exit Sub
            dispose_all_visuals()
            Me.Disable_panels()
            If Not m_conto_banca.AggiornaConto(True) Then
                Me.Enable_panels()
                Exit Sub
            End If
            If Not m_calcolatore_banca.calcolo_bancario(True, Me.MenuItemBancaEnucleato.Checked, Nothing) Then
                Me.Enable_panels()
                Exit Sub
            End If
        ElseIf m_conto_banca.NecessitaAggiornamento Then
            If MsgBox("Il conto storico complessivo è aggiornato ma ci sono nuovi trimestri che non sono" _
                      & " stati precedentemente considerati. Vuoi prima aggiornare il conto storico " _
                      & "complessivo, per tenere conto di questi nuovi trimestri, e poi effettuare il " _
                      & "calcolo bancario e vederne le competenze?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Yes Then
                dispose_all_visuals()
                Me.Disable_panels()
                If Not m_conto_banca.AggiornaConto(True) Then
                    Me.Enable_panels()
                    Exit Sub
                End If
                If Not m_calcolatore_banca.calcolo_bancario(True, Me.MenuItemBancaEnucleato.Checked, Nothing) Then
                    Me.Enable_panels()
                    Exit Sub
                End If
            End If
        End If

        ' As in the quarter handler, Enable_panels on Cancel covers the case where the update path
        ' above has already disabled the panels.
        If Not m_calcolatore_banca.IsCalcolato Then
            If MsgBox("Prima di visualizzare le competenze da calcolo bancario è necessario procedere al relativo calcolo, vuoi continuare?", _
                      MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Cancel Then
                Me.Enable_panels()
                Exit Sub
            Else
                dispose_all_visuals()
                Me.Disable_panels()
                If Not m_calcolatore_banca.calcolo_bancario(True, Me.MenuItemBancaEnucleato.Checked, Nothing) Then
                    Me.Enable_panels()
                    Exit Sub
                End If
            End If
        ElseIf Form_banca_usura.origine_banca_numeri_competenze = tipo_origine_banca_numeri_competenze.numeri_banca_competenze_enucleato OrElse Form_banca_usura.origine_banca_numeri_competenze = tipo_origine_banca_numeri_competenze.numeri_enucleato_competenze_banca Then
            If m_calcolatore_banca.IsCalcolatoEnucleato Then
                If MsgBox("ATTENZIONE: nell'analisi dell'usura è utilizzata un'origine diversa per i numeri/max scoperto e per le competenze (interessi/CMS/spese), facendo riferimento sia al calcolo bancario CON enucleazione sia calcolo bancario SENZA enucleazione delle competenze a debito calcolate dalla banca." & vbCrLf & vbCrLf &
                          "I dati del calcolo bancario sono attualmente calcolati CON enucleazione delle competenze a debito calcolate dalla banca." & vbCrLf & vbCrLf &
                          "Vuoi invece esaminare i dati SENZA enucleazione delle competenze a debito calcolate dalla banca?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Yes Then
                    If Not m_calcolatore_banca.calcolo_bancario(True, False, Nothing) Then
                        dispose_all_visuals()
                        Me.Disable_panels()
                        Me.Enable_panels()
                        Exit Sub
                    End If
                End If
            Else
                If MsgBox("ATTENZIONE: nell'analisi dell'usura è utilizzata un'origine diversa per i numeri/max scoperto e per le competenze (interessi/CMS/spese), facendo riferimento sia al calcolo bancario CON enucleazione sia calcolo bancario SENZA enucleazione delle competenze a debito calcolate dalla banca." & vbCrLf & vbCrLf &
                          "I dati del calcolo bancario sono attualmente calcolati SENZA enucleazione delle competenze a debito calcolate dalla banca." & vbCrLf & vbCrLf &
                          "Vuoi invece esaminare i dati CON enucleazione delle competenze a debito calcolate dalla banca?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Yes Then
                    If Not m_calcolatore_banca.calcolo_bancario(True, True, Nothing) Then
                        dispose_all_visuals()
                        Me.Disable_panels()
                        Me.Enable_panels()
                        Exit Sub
                    End If
                End If
            End If
        End If

        Me.Enable_panels()
        ' The button stays disabled while m_form_banca holds the view. reset_banca_conto clears
        ' the field and enables the button again, so this button opens at most one account view at
        ' a time.
        Me.visualizza_banca_conto_Button.Enabled = False
        m_form_banca = New Form_banca_conto(m_calcolatore_banca, m_conto_banca)
        m_form_banca.Show(Me)
    End Sub
    ''' <summary>
    ''' This undoes the state set when the account view opens: it drops the reference held in
    ''' m_form_banca and re-enables the button that opened it.
    ''' </summary>
    Public Sub reset_banca_conto()
        m_form_banca = Nothing
        Me.visualizza_banca_conto_Button.Enabled = True
    End Sub
    'metodi pubblici per procedere all ricalcoolo delle competenze e visualizzarle  per uno specifico trimestre
    Private Sub ricalcolo_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ricalcolo_Button.Click
        ' The bank calculation state is captured before anything runs, so the notices at the end
        ' can tell whether the update and recalculation changed it.
        Dim in_origin_condition As Boolean = m_calcolatore_banca.IsCalcolato
        Dim in_origin_condition_enucleated As Boolean = m_calcolatore_banca.IsCalcolatoEnucleato
        If Not m_conto_banca.IsConsistente Then
            ' Cancel leaves before anything is disabled. Only the history is updated in these
            ' branches; the recalculation runs once below, on every path that has not returned.
            If MsgBox("Prima di effettuare il ricalcolo è necessario procedere all'aggiornamento del conto storico complessivo, vuoi continuare?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Cancel Then Exit Sub
            dispose_all_visuals()
            Me.Disable_panels()
            If Not m_conto_banca.AggiornaConto(True) Then
                Me.Enable_panels()
                Exit Sub
            End If
        ElseIf m_conto_banca.NecessitaAggiornamento Then
            ' Answering No skips the history update but still recalculates on the current history.
            If MsgBox("Il conto storico complessivo è aggiornato ma ci sono nuovi trimestri che non sono" & _
                      " stati precedentemente considerati. Vuoi prima aggiornare il conto storico " & _
                      "complessivo, per tenere conto di questi nuovi trimestri, e poi effettuare il " & _
                      "ricalcolo?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Yes Then
                dispose_all_visuals()
                Me.Disable_panels()
                If Not m_conto_banca.AggiornaConto(True) Then
                    Me.Enable_panels()
                    Exit Sub
                End If
            End If
        Else
            ' With the history consistent and no new quarters, the user only confirms the
            ' recalculation itself.
            If MsgBox("Vuoi procedere al ricalcolo delle competenze?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Cancel Then Exit Sub
        End If

        dispose_all_visuals()
        Disable_panels()
        ' The views are closed and the panels disabled again here because the last two paths above
        ' reach this point without having done so.
        m_ricalcolatore.ricalcolo(True)

        'nothing should affect the calcolatore_banca

        'recheck calcolatore_banca state properties to see if they have changed
        If in_origin_condition AndAlso m_calcolatore_banca.IsCalcolato AndAlso in_origin_condition_enucleated <> m_calcolatore_banca.IsCalcolatoEnucleato Then
            ' This case is reached when the bank calculation was valid both before and after but
            ' its enucleation flag changed. The notice names the previous variant. Example:
            ' calculated WITH before and WITHOUT after gives the first message. Both notices need
            ' ABILITA_NOTIFICHE_SECONDARIE.
            If in_origin_condition_enucleated And variabili_globali.ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono cambiati, in quanto precedentemente calcolati CON enucleazione delle competenze a debito calcolate dalla banca mentre adesso no.", MsgBoxStyle.Information, stringhe_messaggi.MSG0x0000)
            ElseIf variabili_globali.ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono cambiati, in quanto precedentemente calcolati SENZA enucleazione delle competenze a debito calcolate dalla banca mentre adesso si.", MsgBoxStyle.Information, stringhe_messaggi.MSG0x0000)
            End If
        ElseIf Not in_origin_condition AndAlso m_calcolatore_banca.IsCalcolato Then
            ' This case is reached when the bank calculation was not valid before these steps and
            ' is now; the notice names the variant now calculated. A calculation that was valid
            ' before and is no longer valid gets no notice.
            If m_calcolatore_banca.IsCalcolatoEnucleato And variabili_globali.ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono ora validi e calcolati CON enucleazione delle competenze a debito calcolate dalla banca.", MsgBoxStyle.Information, stringhe_messaggi.MSG0x0000)
            ElseIf variabili_globali.ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono ora validi e calcolati SENZA enucleazione delle competenze a debito calcolate dalla banca.", MsgBoxStyle.Information, stringhe_messaggi.MSG0x0000)
            End If
        End If

        Me.Enable_panels()
    End Sub
    Private Sub ricalcolo_parametri_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ricalcolo_parametri_Button.Click
        ' Open views are closed before the modal parameters dialog, which receives the
        ' recalculator, the bank calculator and the account.
        dispose_all_visuals()
        Dim form_parametri As Form_parametri_ricalcolo = New Form_parametri_ricalcolo(m_ricalcolatore, m_calcolatore_banca, m_conto_banca)
        form_parametri.ShowDialog(Me)
        ' Forms shown with ShowDialog are not disposed when closed, so the dialog is disposed
        ' explicitly.
        form_parametri.Dispose()
        form_parametri = Nothing
    End Sub
    Private Sub visualizzazione_ricalcolo_trimestre_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles visualizzazione_ricalcolo_trimestre_Button.Click
        Dim trimestri_conto As List(Of dati_trimestre) = m_conto_banca.get_trimestri_allocati
        Dim trimestre_gia_aperto As Boolean = True
        Dim form_ricalcolo As Form_ricalcolo_trimestre = Nothing
        Dim trimestre As dati_trimestre
        Dim vista_trimestre As Form_ricalcolo_trimestre
        Dim eventual_calcolo_bancario_is_calcolato As Boolean
        Dim eventual_calcolo_bancario_is_calcolato_enucleato As Boolean

        ' The bank calculation state is captured before the recalculation steps. The comparison
        ' after the view is built reports whether those steps changed it.
        eventual_calcolo_bancario_is_calcolato = m_calcolatore_banca.IsCalcolato
        eventual_calcolo_bancario_is_calcolato_enucleato = m_calcolatore_banca.IsCalcolatoEnucleato
        'verifica ricalcolo e Conto Storico Complessivo
        If Not m_conto_banca.IsConsistente Then
            ' The order is the same as for the bank views: history update first, then the
            ' recalculation. Each failure re-enables the panels before leaving.
            If MsgBox("Prima di visualizzare le competenze da ricalcolo è necessario procedere all'aggiornamento del conto storico complessivo e poi al ricalcolo, vuoi continuare?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Cancel Then Exit Sub
            dispose_all_visuals()
            Disable_panels()
            If Not m_conto_banca.AggiornaConto(True) Then
                Enable_panels()
                Exit Sub
            End If
            If Not m_ricalcolatore.ricalcolo(True) Then
                Enable_panels()
                Exit Sub
            End If
        ElseIf m_conto_banca.NecessitaAggiornamento Then
            If MsgBox("Il conto storico complessivo è aggiornato ma ci sono nuovi trimestri che non sono" & _
                      " stati precedentemente considerati. Vuoi prima aggiornare il conto storico " & _
                      "complessivo, per tenere conto di questi nuovi trimestri, e poi effettuare il " & _
                      "ricalcolo e vederne le competenze?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Yes Then
                dispose_all_visuals()
                Disable_panels()
                If Not m_conto_banca.AggiornaConto(True) Then
                    Enable_panels()
                    Exit Sub
                End If
                If Not m_ricalcolatore.ricalcolo(True) Then
                    Enable_panels()
                    Exit Sub
                End If
            End If
        End If

        ' The recalculator's state is checked here, not the bank calculator's. The
        ' enucleation-switch prompt of the bank views has no counterpart in this handler.
        If Not m_ricalcolatore.IsCalcolato Then
            If MsgBox("Prima di visualizzare le competenze da ricalcolo è necessario procedere al relativo calcolo, vuoi continuare?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Cancel Then
                Me.Enable_panels()
                Exit Sub
            Else
                dispose_all_visuals()
                Disable_panels()
                If Not m_ricalcolatore.ricalcolo(True) Then
                    Enable_panels()
                    Exit Sub
                End If
            End If
        End If

        'look for a frame matching the trimester
        For Each trimestre In trimestri_conto
            ' This uses the same search as the bank views, but over the open recalculation views.
            ' trimestre_gia_aperto is True when every allocated quarter already has one.
            trimestre_gia_aperto = False
            For Each vista_trimestre In m_lista_form_ricalcolo_trimestre
                If trimestre.anno = vista_trimestre.anno And trimestre.quarto = vista_trimestre.quarto Then
                    trimestre_gia_aperto = True
                    Exit For
                End If
            Next
            If (trimestre_gia_aperto = False) Then
                form_ricalcolo = New Form_ricalcolo_trimestre(m_ricalcolatore, m_conto_banca, trimestre.anno, trimestre.quarto)
                Exit For
            End If
        Next
        ' This advances the same last_anno/last_quarto cursor as the bank quarter handler, so
        ' clicks on either button move one shared position.
        If trimestre_gia_aperto And m_lista_form_ricalcolo_trimestre.Count > 0 Then
            'increment the date to the next quarter if possible(usefull only if all the form was loaded before)
            If last_quarto < 4 Then
                last_quarto = last_quarto + 1
            Else
                If last_anno < 2100 Then
                    'next year
                    last_quarto = 1
                    last_anno = last_anno + 1
                End If
            End If
        End If
        ' The fallback view uses the cursor, as in the bank handler, when every allocated quarter
        ' is already shown or none is allocated.
        If IsNothing(form_ricalcolo) Then
            form_ricalcolo = New Form_ricalcolo_trimestre(m_ricalcolatore, m_conto_banca, last_anno, last_quarto)
        End If

        ' The notices use the same cases as ricalcolo_Button_Click. They run after the view is
        ' built and before it is shown.
        If eventual_calcolo_bancario_is_calcolato AndAlso m_calcolatore_banca.IsCalcolato AndAlso eventual_calcolo_bancario_is_calcolato_enucleato <> m_calcolatore_banca.IsCalcolatoEnucleato Then
            If eventual_calcolo_bancario_is_calcolato_enucleato And variabili_globali.ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono cambiati, in quanto precedentemente calcolati CON enucleazione delle competenze a debito calcolate dalla banca mentre adesso no.", MsgBoxStyle.Information, stringhe_messaggi.MSG0x0000)
            ElseIf variabili_globali.ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono cambiati, in quanto precedentemente calcolati SENZA enucleazione delle competenze a debito calcolate dalla banca mentre adesso si.", MsgBoxStyle.Information, stringhe_messaggi.MSG0x0000)
            End If
        ElseIf Not eventual_calcolo_bancario_is_calcolato AndAlso m_calcolatore_banca.IsCalcolato Then
            If m_calcolatore_banca.IsCalcolatoEnucleato And variabili_globali.ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono ora validi e calcolati CON enucleazione delle competenze a debito calcolate dalla banca.", MsgBoxStyle.Information, stringhe_messaggi.MSG0x0000)
            ElseIf variabili_globali.ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono ora validi e calcolati SENZA enucleazione delle competenze a debito calcolate dalla banca.", MsgBoxStyle.Information, stringhe_messaggi.MSG0x0000)
            End If
        End If

        ' The view is listed so that later clicks treat its quarter as already open.
        m_lista_form_ricalcolo_trimestre.Add(form_ricalcolo)
        Me.Enable_panels()
        form_ricalcolo.Show(Me)
    End Sub
    Private Sub visualizza_ricalcolo_conto_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles visualizza_ricalcolo_conto_Button.Click
        ' The bank calculation state is captured first, so the notices below can detect a change
        ' made by the update and recalculation steps.
        Dim in_origin_condition As Boolean = m_calcolatore_banca.IsCalcolato
        Dim in_origin_condition_enucleated As Boolean = m_calcolatore_banca.IsCalcolatoEnucleato
        'verifica ricalcolo e Conto Storico Complessivo
        If Not m_conto_banca.IsConsistente Then
            If MsgBox("Prima di visualizzare le competenze da ricalcolo è necessario procedere all'aggiornamento del conto storico complessivo e poi al ricalcolo, vuoi continuare?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Cancel Then Exit Sub
            dispose_all_visuals()
            Disable_panels()
            If Not m_conto_banca.AggiornaConto(True) Then
                Enable_panels()
                Exit Sub
            End If
            If Not m_ricalcolatore.ricalcolo(True) Then
                Enable_panels()
                Exit Sub
            End If
        ElseIf m_conto_banca.NecessitaAggiornamento Then
            If MsgBox("Il conto storico complessivo è aggiornato ma ci sono nuovi trimestri che non sono" & _
                      " stati precedentemente considerati. Vuoi prima aggiornare il conto storico " & _
                      "complessivo, per tenere conto di questi nuovi trimestri, e poi effettuare il " & _
                      "ricalcolo e vederne le competenze?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Yes Then
                dispose_all_visuals()
                Disable_panels()
                If Not m_conto_banca.AggiornaConto(True) Then
                    Enable_panels()
                    Exit Sub
                End If
                If Not m_ricalcolatore.ricalcolo(True) Then
                    Enable_panels()
                    Exit Sub
                End If
            End If
        End If

        ' Enable_panels on Cancel restores the panels if the update path above disabled them.
        If Not m_ricalcolatore.IsCalcolato Then
            If MsgBox("Prima di visualizzare le competenze da ricalcolo è necessario procedere al relativo calcolo, vuoi continuare?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Cancel Then
                Me.Enable_panels()
                Exit Sub
            Else
                dispose_all_visuals()
                Disable_panels()
                If Not m_ricalcolatore.ricalcolo(True) Then
                    Enable_panels()
                    Exit Sub
                End If
            End If
        End If

        'recheck calcolatore_banca state properties to see if they have changed
        If in_origin_condition AndAlso m_calcolatore_banca.IsCalcolato AndAlso in_origin_condition_enucleated <> m_calcolatore_banca.IsCalcolatoEnucleato Then
            If in_origin_condition_enucleated And variabili_globali.ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono cambiati, in quanto precedentemente calcolati CON enucleazione delle competenze a debito calcolate dalla banca mentre adesso no.", MsgBoxStyle.Information, stringhe_messaggi.MSG0x0000)
            ElseIf variabili_globali.ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono cambiati, in quanto precedentemente calcolati SENZA enucleazione delle competenze a debito calcolate dalla banca mentre adesso si.", MsgBoxStyle.Information, stringhe_messaggi.MSG0x0000)
            End If
        ElseIf Not in_origin_condition AndAlso m_calcolatore_banca.IsCalcolato Then
            If m_calcolatore_banca.IsCalcolatoEnucleato And variabili_globali.ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono ora validi e calcolati CON enucleazione delle competenze a debito calcolate dalla banca.", MsgBoxStyle.Information, stringhe_messaggi.MSG0x0000)
            ElseIf variabili_globali.ABILITA_NOTIFICHE_SECONDARIE Then
                MsgBox("ATTENZIONE: i dati del calcolo bancario sono ora validi e calcolati SENZA enucleazione delle competenze a debito calcolate dalla banca.", MsgBoxStyle.Information, stringhe_messaggi.MSG0x0000)
            End If
        End If

        Me.Enable_panels()
        Me.visualizza_ricalcolo_conto_Button.Enabled = False
        ' Unlike the bank account view, this view is also given the main form, and its button
        ' stays disabled until reset_ricalcolo_conto runs.
        m_form_ricalcolo = New Form_ricalcolo_conto(m_ricalcolatore, m_calcolatore_banca, m_conto_banca, Me)
        m_form_ricalcolo.Show(Me)
    End Sub
    ''' <summary>
    ''' This drops the recalculation account view held in m_form_ricalcolo and re-enables its
    ''' button, reversing what visualizza_ricalcolo_conto_Button_Click sets up.
    ''' </summary>
    Public Sub reset_ricalcolo_conto()
        m_form_ricalcolo = Nothing
        Me.visualizza_ricalcolo_conto_Button.Enabled = True
    End Sub
    Private Sub InformazioniToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InformazioniToolStripMenuItem.Click
        ' The default instance from My.Forms is shown modally, so the main window waits until it
        ' closes.
        My.Forms.Form_about.ShowDialog()
    End Sub
    Private Sub EsciToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EsciToolStripMenuItem.Click
        ' The exit goes ahead only when inner_exit returns True. FILE_SAVED is then set, so checks
        ' of that flag while the application closes find it True.
        If inner_exit() Then
            FILE_SAVED = True
            System.Windows.Forms.Application.Exit()
        End If
    End Sub
    Private Sub NuovoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuovoToolStripMenuItem.Click
        ' The save prompt appears only when the project has allocated quarters and unsaved
        ' changes; otherwise the reset runs straight away.
        If m_conto_banca.get_trimestri_allocati.Count > 0 AndAlso Form_principale.FILE_SAVED = False Then
            Dim risposta As MsgBoxResult
            risposta = MsgBox("Salvare le modifiche al progetto corrente (" & CalcolaNomeIntestazione(False) & ")?" & _
                   vbCrLf & vbCrLf & _
                   "Premere 'Si' per salvare il progetto corrente prima di procedere al reset totale. " & _
                   "Premere 'No' per procedere al reset totale senza salvare il progetto corrente. " & _
                   "Premere 'Annulla' per interrompere l'operazione di reset totale e rimanere sul progetto corrente.", MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000)
            ' Cancel, or a Yes whose save does not complete, keeps the current project. Any other
            ' answer leads to inner_reset.
            If risposta = MsgBoxResult.Cancel Then Exit Sub
            If risposta = MsgBoxResult.Yes Then
                ' Whether inner_save succeeded is judged only by FILE_SAVED. If the flag is still
                ' False afterwards, the reset is abandoned and the current project stays loaded.
                inner_save()
                If Not Form_principale.FILE_SAVED Then Exit Sub
            End If
        End If
        inner_reset()
    End Sub
    Private Sub ApriToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApriToolStripMenuItem.Click
        inner_open("")
    End Sub
    Private Sub SalvaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalvaToolStripMenuItem.Click
        inner_save()
    End Sub
    Private Sub VersioneLocalePDFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The guide's path is built from the application's startup folder plus a Help subfolder.
        Visualizza_file(System.Windows.Forms.Application.StartupPath & "\Help\AlvaVik_Guida.pdf", False)
    End Sub
    Private Sub VersioneAggiornataOnLineToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        ' The web address is read from the application configuration under the key
        ' AlvaVikWebAddress.
        Visualizza_file(System.Configuration.ConfigurationManager.AppSettings.Item("AlvaVikWebAddress"), False)
    End Sub

    Private Sub ModificaOpzioniToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModificaOpzioniToolStripMenuItem.Click
        ' The options dialog works on the shared account object. It is disposed explicitly because
        ' ShowDialog does not dispose a form when it closes.
        Dim form_data As Form_data_disponibile = New Form_data_disponibile(m_conto_banca)
        form_data.ShowDialog()
        form_data.Dispose()
        form_data = Nothing
    End Sub
End Class
