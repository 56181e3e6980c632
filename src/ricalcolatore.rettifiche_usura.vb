Option Explicit On
Option Strict On

Imports System.Math

Partial Public Class ricalcolatore
    Implements IDisposable

#Region "Variabili private"
#End Region

#Region "Costanti pubbliche"
    ''' <summary>
    ''' Labels passed to rimessa_solutoria.Aggiorna_Nota to mark how a row was changed by the
    ''' allocation functions below; the first one is used instead as the description of the movement
    ''' built by Paga_Residuo_Rettifica.
    ''' </summary>
    Private Const STRINGA_MOVIMENTO_RETTIFICA_IN_CONTO As String = "Rettif. da comp. neg."
    Private Const STRINGA_COMPETENZA_RETTIFICATA_IN_CONTO As String = "Subito in conto"
    Private Const STRINGA_COMPETENZA_RETTIFICATA_RIDOTTA As String = "Subito ridotto"
    Private Const STRINGA_COMPETENZA_PAGATA As String = "Pag. da rimessa"
    Private Const STRINGA_COMPETENZA_ASSORBITA As String = "Ass. in rimessa"
    Private Const STRINGA_COMPETENZA_RICALCOLO_RIDOTTA_PAGATA As String = "Rid. (pag. banca)"
    Private Const STRINGA_COMPETENZA_RICALCOLO_RIDOTTA_ASSORBITA As String = "Rid. (ass. banca)"
    Private Const STRINGA_RIMESSA_INCREMENTATA As String = "Incr. da comp. neg."
#End Region

#Region "Metodi privati"
    ''' <summary>
    ''' Rebuilds l_scalare_periodo from scratch: one row per run of equal movement dates carrying
    ''' the balance after that day, then days and numbers for each row. Only consecutive equal dates
    ''' are merged, so movements must arrive sorted by date. valore_MS returns the largest negative
    ''' balance as a positive amount with its date in data_MS, and l_saldi_CMS picks whether that
    ''' peak is sampled on closing day balances or after every single movement.
    ''' </summary>
    Private Sub Crea_scalare_periodo_operazione(ByRef l_scalare_periodo As List(Of riga_scalare), _
                                                ByVal l_sub_movimenti_periodo As List(Of riga_movimenti), _
                                                ByVal l_saldo_scalare_iniziale As Int64, _
                                                ByVal l_data_iniziale As Date, _
                                                ByVal l_data_finale As Date, _
                                                Optional ByRef valore_MS As Int64 = 0, _
                                                Optional ByRef data_MS As Date = Nothing, _
                                                Optional ByVal l_saldi_CMS As tipo_saldi_CMS = tipo_saldi_CMS.valuta_scalare)
        Dim giorni_del_saldo As Integer
        Dim data_finale_saldo As Date
        Dim riga_scalare_attuale As riga_scalare

        ' Only valore_MS is reset; data_MS keeps whatever the caller passed when no negative
        ' balance qualifies.
        valore_MS = 0

        Dim saldo_scalare_attuale As Int64
        Dim movimento As riga_movimenti

        l_scalare_periodo = New List(Of riga_scalare)
        'Aggiungo il saldo iniziale
        If l_sub_movimenti_periodo.Count = 0 OrElse l_sub_movimenti_periodo(0).data > l_data_iniziale Then
            riga_scalare_attuale = New riga_scalare
            riga_scalare_attuale.SetEditableData(l_data_iniziale, l_saldo_scalare_iniziale, "")
            l_scalare_periodo.Add(riga_scalare_attuale)
            ' This peak check runs in both modes; the strict date test keeps a balance that starts
            ' on the final date, and so lasts zero days, from counting.
            If l_saldo_scalare_iniziale < 0 AndAlso (-l_saldo_scalare_iniziale) > valore_MS AndAlso l_data_iniziale < l_data_finale Then
                valore_MS = -l_saldo_scalare_iniziale
                data_MS = l_data_iniziale
            End If
            riga_scalare_attuale = Nothing
        End If

        If l_sub_movimenti_periodo.Count > 0 Then
            ' data_finale_saldo holds the date of the day being accumulated; a row is written only
            ' when the date changes, so each stored balance already includes every movement of its
            ' day.
            data_finale_saldo = l_sub_movimenti_periodo(0).data
            saldo_scalare_attuale = l_saldo_scalare_iniziale
            For Each movimento In l_sub_movimenti_periodo
                'Se il giorno è uguale all'ultimo, aggiungo al saldo complessivo del giorno, senno'
                'apro un nuovo saldo
                If data_finale_saldo = movimento.data Then
                    ' The net effect of a movement is avere minus dare plus rettifica_ricalcolo;
                    ' e.g. avere 0, dare 300 and rettifica 50 lower the balance by 250.
                    saldo_scalare_attuale += movimento.avere - movimento.dare + movimento.rettifica_ricalcolo
                Else
                    riga_scalare_attuale = New riga_scalare
                    riga_scalare_attuale.SetEditableData(data_finale_saldo, saldo_scalare_attuale, "")
                    l_scalare_periodo.Add(riga_scalare_attuale)
                    riga_scalare_attuale = Nothing

                    ' In valuta_scalare mode the peak is sampled only on the closing balance just
                    ' written, so a dip that recovers within the same day is ignored.
                    If l_saldi_CMS = tipo_saldi_CMS.valuta_scalare AndAlso saldo_scalare_attuale < 0 AndAlso (-saldo_scalare_attuale) > valore_MS AndAlso data_finale_saldo < l_data_finale Then
                        valore_MS = -saldo_scalare_attuale
                        data_MS = data_finale_saldo
                    End If

                    data_finale_saldo = movimento.data
                    saldo_scalare_attuale += movimento.avere - movimento.dare + movimento.rettifica_ricalcolo
                End If
                ' In any other mode the balance is checked after every movement, so intraday dips
                ' count: from 0, a -500 then a +400 on one day records 500 here but only 100 in
                ' valuta_scalare mode.
                If l_saldi_CMS <> tipo_saldi_CMS.valuta_scalare AndAlso saldo_scalare_attuale < 0 AndAlso (-saldo_scalare_attuale) > valore_MS AndAlso movimento.data < l_data_finale Then
                    valore_MS = -saldo_scalare_attuale
                    data_MS = movimento.data
                End If
            Next
            'Aggiungo l'ultimo saldo
            riga_scalare_attuale = New riga_scalare
            riga_scalare_attuale.SetEditableData(data_finale_saldo, saldo_scalare_attuale, "")
            l_scalare_periodo.Add(riga_scalare_attuale)
            riga_scalare_attuale = Nothing
            If l_saldi_CMS = tipo_saldi_CMS.valuta_scalare AndAlso saldo_scalare_attuale < 0 AndAlso (-saldo_scalare_attuale) > valore_MS AndAlso data_finale_saldo < l_data_finale Then
                valore_MS = -saldo_scalare_attuale
                data_MS = data_finale_saldo
            End If
        End If
        'Modifico la data finale dell'ultimo saldo a quella finale
        data_finale_saldo = l_data_finale
        ' Walks rows from last to first so each row's days run up to the next row's date and the
        ' last row's up to l_data_finale. E.g. rows on day 1 at -100 and day 11 at 50 with final
        ' day 31: the last row gets 20 days and 1000 in the third argument, the first gets 10 days
        ' and 1000 in the second.
        For i As Integer = (l_scalare_periodo.Count - 1) To 0 Step -1

            'calcolo le giornate
            giorni_del_saldo = -l_scalare_periodo(i).valuta.Subtract(data_finale_saldo).Days

            ' Non-negative balances put their product in the third argument and zero in the
            ' second; negative ones put (-days) times the balance, a positive figure, in the
            ' second, so both columns stay non-negative.
            If l_scalare_periodo(i).saldi >= 0 Then
                l_scalare_periodo(i).SetNonEditableData(giorni_del_saldo, CLng(0), giorni_del_saldo * l_scalare_periodo(i).saldi)
            Else
                l_scalare_periodo(i).SetNonEditableData(giorni_del_saldo, (-giorni_del_saldo) * l_scalare_periodo(i).saldi, CLng(0))
            End If
            data_finale_saldo = l_scalare_periodo(i).valuta
        Next
    End Sub

    ''' <summary>
    ''' Stores one correction movement in m_parametri.lista_storni. l_valuta states the currency of
    ''' the movement's amounts; the movement is converted to the configured currency only when the
    ''' two differ.
    ''' </summary>
    Private Sub Aggiungi_movimento_rettifica_usura(ByVal l_movimento As riga_movimenti, ByVal l_valuta As Byte)
        If IsNothing(l_movimento) Then
            Exit Sub
        End If

        If m_parametri.tipo_valuta = tipo_valuta.lira And l_valuta = tipo_valuta.euro Then
            riga_movimenti.Converti_Euro2Lira(l_movimento)
        ElseIf m_parametri.tipo_valuta = tipo_valuta.euro And l_valuta = tipo_valuta.lira Then
            riga_movimenti.Converti_Lira2Euro(l_movimento)
        End If

        ' A new correction invalidates both the saved file and the last calculation, so both flags
        ' are cleared before the list changes.
        Form_principale.FILE_SAVED = False
        Me.IsCalcolato = False

        ' The availability date is derived from date, value date and description before storing,
        ' so the stored row carries it.
        l_movimento.SetNonEditableData(riga_movimenti.CalcolaDataDisponibilità(l_movimento.data, l_movimento.valuta, l_movimento.descrizione))
        ' A clone is stored rather than the caller's instance, and the list is re-sorted by
        ' operation date and value date after each insert, so insertion order does not matter.
        m_parametri.lista_storni.Add(l_movimento.Clone)
        m_parametri.lista_storni.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)


    End Sub
#End Region

    ''' <summary>
    ''' Removes correction movements from lista_storni: all of them when l_data is Nothing,
    ''' otherwise only those dated l_data. Rows whose IsRettificaUsura is False are never touched.
    ''' </summary>
    Public Sub Rimuovi_movimenti_rettifica_usura(Optional ByVal l_data As Date = Nothing)
        'Mi muovo tra i movimenti dei vari trimestri
        Dim movimento_da_togliere As riga_movimenti
        Dim indice_movimento As Integer
        Dim modificato As Boolean
        Dim eliminato_qualcosa As Boolean

        eliminato_qualcosa = False
        modificato = True

        ' RemoveAt shifts later items and the For bound was fixed on entry, so each removal leaves
        ' the For and rescans from index 0 until a full pass removes nothing; cost grows with
        ' matches times list length.
        Do While modificato
            modificato = False
            For indice_movimento = 0 To m_parametri.lista_storni.Count - 1
                movimento_da_togliere = m_parametri.lista_storni(indice_movimento)

                If movimento_da_togliere.IsRettificaUsura Then
                    If l_data = Nothing OrElse l_data = movimento_da_togliere.data Then
                        m_parametri.lista_storni.RemoveAt(indice_movimento)
                        modificato = True
                        eliminato_qualcosa = True
                        Exit For
                    End If
                End If

            Next
        Loop
        ' Flags and sorting are touched only when at least one row was removed, so a call that
        ' finds nothing leaves both flags as they were.
        If eliminato_qualcosa Then
            Form_principale.FILE_SAVED = False
            Me.IsCalcolato = False
            m_parametri.lista_storni.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)
        End If
    End Sub

    ''' <summary>
    ''' Cancels a quarter's interest, CMS and expense charges by creating opposite storno movements
    ''' dated at the quarter's solar end, reporting the cancelled euro amounts through the ByRef
    ''' outputs. With compute_only True nothing is stored and only the outputs are filled, which is
    ''' how Calcola_rettifiche_competenze_usura uses it. l_altre_spese_tabella is compared directly
    ''' with the euro-converted other expenses, so it must be in the same unit.
    ''' </summary>
    Public Sub Calcola_annullamento_competenze_usura(ByRef l_trimestre As dati_trimestre, _
                                                     ByVal l_altre_spese_tabella As Int64, _
                                                     Optional ByVal compute_only As Boolean = False, _
                                                     Optional ByRef interessi_addebitati As Int64 = 0, _
                                                     Optional ByRef CMS_addebitate As Int64 = 0, _
                                                     Optional ByRef spese_addebitate As Int64 = 0)
        If IsNothing(l_trimestre) Then
            Exit Sub
        End If

        Dim valore As Int64
        Dim movimento_storno As riga_movimenti
        Dim movimento_competenza As riga_movimenti
        Dim tipo_operazione_storno As tipo_operazione
        Dim movimento_singolo_storno As riga_movimenti


        'Per adesso annullo le competenze legali e le competenze pagate e assorbite dalle banche
        'Le competenze pagate e assorbite dalla banca vengono annullate girandogliele in conto e quindi
        'facendo in modo che non coprano più la competenza

        'Controllo che il trimestre corrente abbia delle rimesse che vanno a fornire la copertura
        If Not IsNothing(m_rimesse_solutorie) Then
            For Each rimessa_corrente As rimessa_solutoria In m_rimesse_solutorie
                If Not IsNothing(rimessa_corrente.pagamenti) Then
                    For Each pagamento_corrente As rimessa_solutoria.dati_competenza_rimessa In rimessa_corrente.pagamenti
                        ' A quarter counts as covered when any payment of any remittance has a
                        ' movement on the quarter's solar end; the exit happens before the outputs
                        ' are reset, so they keep the caller's values and nothing is added.
                        If pagamento_corrente.movimento.data = dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto) Then
                            'Se c'è, esco senza annullare nulla, in quanto la competenza ha una copertura
                            Exit Sub
                        End If
                    Next
                End If
            Next
        End If

        'Annullo l'interesse periodale
        interessi_addebitati = 0
        ' Each charge is read from dati_usura_ricalcolo, converted to euro if that data is in
        ' lire, and cancelled only when positive; a zero or negative amount leaves its output at 0
        ' and creates no row.
        valore = CLng(l_trimestre.dati_usura_ricalcolo.interessi_debitori)

        If l_trimestre.dati_usura_ricalcolo.tipo_valuta = tipo_valuta.lira Then
            riga_valori_competenza.Converti_Lira2Euro(valore)
        End If
        If valore > 0 Then
            interessi_addebitati = valore
            If Not compute_only Then
                movimento_storno = New riga_movimenti
                ' The cancelled amount goes in the fourth position with storno_avere and
                ' tipo_rimessa.mai; the CMS and expense rows below use the same layout and differ
                ' only in the flag set afterwards.
                movimento_storno.SetEditableData(dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto), _
                                                 dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto), _
                                                 0, _
                                                 valore, tipo_operazione.storno_avere, tipo_rimessa.mai, 0, 0, "annullam.")
                movimento_storno.IsRettificaUsuraInteressi = True

                'Aggiungo il movimento di storno la lista
                Aggiungi_movimento_rettifica_usura(movimento_storno, tipo_valuta.euro)
                movimento_storno = Nothing
            End If
        End If

        'Annullo il CMS
        CMS_addebitate = 0
        valore = CLng(l_trimestre.dati_usura_ricalcolo.CMS)
        If l_trimestre.dati_usura_ricalcolo.tipo_valuta = tipo_valuta.lira Then
            riga_valori_competenza.Converti_Lira2Euro(valore)
        End If
        If valore > 0 Then
            CMS_addebitate = valore
            If Not compute_only Then
                movimento_storno = New riga_movimenti
                movimento_storno.SetEditableData(dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto), _
                                                 dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto), _
                                                 0, _
                                                 valore, tipo_operazione.storno_avere, tipo_rimessa.mai, 0, 0, "annullam.")
                movimento_storno.IsRettificaUsuraCMS = True
                Aggiungi_movimento_rettifica_usura(movimento_storno, tipo_valuta.euro)
                movimento_storno = Nothing
            End If
        End If

        'Annullo le spese per la chiusura del fido (qualora ci siano)
        spese_addebitate = 0
        ' spese_addebitate is reset here and not again below, so the other-expense amounts that
        ' follow are added on top of these expenses.
        valore = CLng(l_trimestre.dati_usura_ricalcolo.spese)
        If l_trimestre.dati_usura_ricalcolo.tipo_valuta = tipo_valuta.lira Then
            riga_valori_competenza.Converti_Lira2Euro(valore)
        End If
        If valore > 0 Then
            spese_addebitate = valore
            If Not compute_only Then
                movimento_storno = New riga_movimenti
                movimento_storno.SetEditableData(dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto), _
                                                 dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto), 0, _
                                                 valore, tipo_operazione.storno_avere, tipo_rimessa.mai, 0, 0, "annullam.")
                movimento_storno.IsRettificaUsuraSpese = True
                Aggiungi_movimento_rettifica_usura(movimento_storno, tipo_valuta.euro)
                movimento_storno = Nothing
            End If
        End If

        'Annullo le altre spese
        valore = CLng(l_trimestre.dati_usura_ricalcolo.altre_spese)
        If l_trimestre.dati_usura_ricalcolo.tipo_valuta = tipo_valuta.lira Then
            riga_valori_competenza.Converti_Lira2Euro(valore)
        End If
        If valore > 0 Then
            For Each movimento_corrente As riga_movimenti In l_trimestre.lista_movimenti
                If riga_movimenti.Is_spese_usura(movimento_corrente.descrizione) Then
                    movimento_singolo_storno = New riga_movimenti
                    Dim dare_sm As Int64 = movimento_corrente.dare
                    ' A movement's charge is dare minus avere minus rettifica_banca, converted
                    ' using the quarter's own tipo_valuta rather than that of
                    ' dati_usura_ricalcolo; e.g. dare 80, avere 0, rettifica_banca 20 adds 60 to
                    ' spese_addebitate.
                    Dim avere_sm As Int64 = movimento_corrente.avere + movimento_corrente.rettifica_banca
                    If l_trimestre.tipo_valuta = tipo_valuta.lira Then
                        'Devo convertire il movimento in euro
                        riga_valori_competenza.Converti_Lira2Euro(dare_sm)
                        riga_valori_competenza.Converti_Lira2Euro(avere_sm)
                    End If
                    spese_addebitate += (dare_sm - avere_sm)
                    If Not compute_only Then
                        ' The type follows the net sign: a net credit is reversed with
                        ' storno_dare, a net debit or zero with storno_avere.
                        If avere_sm > dare_sm Then
                            tipo_operazione_storno = tipo_operazione.storno_dare
                        Else
                            tipo_operazione_storno = tipo_operazione.storno_avere
                        End If
                        ' avere_sm is passed third and dare_sm fourth, so a pure debit such as
                        ' dare 60 lands in the same fourth position that the single-amount stornos
                        ' above use for a cancelled charge.
                        movimento_singolo_storno.SetEditableData(movimento_corrente.data, _
                                                                 movimento_corrente.valuta, _
                                                                 avere_sm, _
                                                                 dare_sm, _
                                                                 tipo_operazione_storno, _
                                                                 tipo_rimessa.mai, 0, 0, "annull. altre")
                        'Inserisco il movimento singolo di storno nella lista
                        movimento_singolo_storno.IsRettificaUsuraSpese = True
                        Aggiungi_movimento_rettifica_usura(movimento_singolo_storno, tipo_valuta.euro)
                    End If
                    movimento_singolo_storno = Nothing

                End If
            Next
        Else
            ' A non-positive total is treated as 0, so the residual check below compares against
            ' nothing recorded.
            valore = 0
        End If

        'Va tenuto conto del residuo delle spese all'incirca (qualora esistano)
        If l_altre_spese_tabella > valore Then
            ' Covers the part of the table total not explained by recorded other expenses: table
            ' 50 against recorded 30 adds a storno of 20 and 20 to spese_addebitate; when the
            ' table total is not larger, nothing is added.
            spese_addebitate += (l_altre_spese_tabella - valore)
            If Not compute_only Then
                movimento_competenza = New riga_movimenti
                movimento_competenza.SetEditableData(dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto), _
                                                      dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto), 0, _
                                                      (l_altre_spese_tabella - valore), tipo_operazione.storno_avere, tipo_rimessa.mai, 0, 0, "annull. addeb.")
                movimento_competenza.IsRettificaUsuraSpese = True
                Aggiungi_movimento_rettifica_usura(movimento_competenza, tipo_valuta.euro)
                movimento_competenza = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves a quarter's charges to a threshold: closing expenses and CMS are cancelled in full,
    ''' and the recalculated interest is replaced by soglia times the debit numbers over the year's
    ''' day base. Amounts come from a compute_only call to Calcola_annullamento_competenze_usura, so
    ''' that call stores nothing and only this method adds rows.
    ''' </summary>
    Public Sub Calcola_rettifiche_competenze_usura(ByRef l_trimestre As dati_trimestre, _
                                                                ByVal l_altre_spese_tabella As Int64, _
                                                                ByVal soglia As Double)
        If IsNothing(l_trimestre) Then
            Exit Sub
        End If

        'Mi calcolo il ricalcolo nella maniera legale
        Dim giorni As Integer
        Dim valore As Int64
        Dim competenza_legale As Int64 = 0
        Dim competenza_msgs As Int64 = 0
        Dim spese_msgs As Int64 = 0
        Dim competenza_soglia As Int64
        Dim movimento_storno As riga_movimenti
        Dim tipo_competenza As tipo_operazione

        'Controllo che il trimestre corrente abbia delle rimesse che vanno a fornire la copertura
        If Not IsNothing(m_rimesse_solutorie) Then
            For Each rimessa_corrente As rimessa_solutoria In m_rimesse_solutorie
                If Not IsNothing(rimessa_corrente.pagamenti) Then
                    For Each pagamento_corrente As rimessa_solutoria.dati_competenza_rimessa In rimessa_corrente.pagamenti
                        If pagamento_corrente.movimento.data = dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto) Then
                            'Se c'è, esco senza ricalcolare nulla, in quanto la competenza ha una copertura
                            Exit Sub
                        End If
                    Next
                End If
            Next
        End If

        ' The divisor depends on whether the quarter's year is a leap year.
        giorni = BASE_CALCOLO_INTERESSI
        If System.DateTime.IsLeapYear(l_trimestre.anno) Then
            giorni = BASE_CALCOLO_INTERESSI_BISESTILE
        End If

        ' Matched by position: competenza_legale receives the interest, competenza_msgs the CMS
        ' and spese_msgs the expenses, all in euro. The coverage check repeated inside has already
        ' passed here.
        Calcola_annullamento_competenze_usura(l_trimestre, _
                                              l_altre_spese_tabella, _
                                              True, _
                                              competenza_legale, _
                                              competenza_msgs, _
                                              spese_msgs)

        valore = l_trimestre.dati_usura_ricalcolo.numeri_debitori
        If l_trimestre.dati_usura_ricalcolo.tipo_valuta = tipo_valuta.lira Then
            riga_scalare.Converti_Lira2Euro(valore)
        End If
        ' The threshold charge is soglia times the debit numbers over the day base, rounded by
        ' CLng to the nearest integer with ties to even; e.g. soglia 0.1 and numeri 730000 give
        ' 73000 divided by giorni.
        competenza_soglia = CLng(soglia * valore / giorni)
        'Mi confronto con la competenza legale calcolata diverse volte
        'Questa parte è per annullare le competenze msgs e rimodularmele in modo da avere il competenza_soglia malgrado il cms

        movimento_storno = New riga_movimenti
        ' The expense and CMS stornos are added even when their amount is 0, unlike in the
        ' cancellation method, which skips non-positive charges.
        movimento_storno.SetEditableData(dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto), _
                                         dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto), 0, _
                                         spese_msgs, tipo_operazione.storno_avere, tipo_rimessa.mai, 0, 0, "ricond.")
        movimento_storno.IsRettificaUsuraSpese = True
        Aggiungi_movimento_rettifica_usura(movimento_storno, tipo_valuta.euro)
        movimento_storno = Nothing

        movimento_storno = New riga_movimenti
        movimento_storno.SetEditableData(dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto), _
                                         dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto), 0, _
                                         competenza_msgs, tipo_operazione.storno_avere, tipo_rimessa.mai, 0, 0, "ricond.")
        movimento_storno.IsRettificaUsuraCMS = True

        Aggiungi_movimento_rettifica_usura(movimento_storno, tipo_valuta.euro)
        movimento_storno = Nothing

        'Aggiungo la competenza per arrivare a competenza_soglia
        movimento_storno = New riga_movimenti
        ' The interest row carries competenza_soglia third and competenza_legale fourth; its type
        ' is storno_dare only when the threshold is higher, so a threshold of 1000 against 1200
        ' recalculated gives storno_avere.
        If competenza_soglia > competenza_legale Then
            tipo_competenza = tipo_operazione.storno_dare
        Else
            tipo_competenza = tipo_operazione.storno_avere
        End If
        movimento_storno.SetEditableData(dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto), _
                                         dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto), competenza_soglia, _
                                         competenza_legale, tipo_competenza, tipo_rimessa.mai, 0, 0, "ricond.")
        movimento_storno.IsRettificaUsuraInteressi = True
        Aggiungi_movimento_rettifica_usura(movimento_storno, tipo_valuta.euro)
        movimento_storno = Nothing
    End Sub

    ''' <summary>
    ''' Advances index_periodo past every period that ends before trimestre_corrente, giving each
    ''' skipped period a final balance chained from the previous one; on return index_periodo points
    ''' at the first period ending in or after the quarter. The list must contain such a period,
    ''' since the loop indexes it with no bound check.
    ''' </summary>
    Private Sub allinea_primo_periodo_utile(ByRef index_periodo As Integer, _
                                            ByRef lista_periodi_corrente As List(Of dati_periodo), _
                                            ByVal trimestre_corrente As dati_trimestre)
        Dim indice_periodo_iniziale As Integer = index_periodo

        Do While trimestre_corrente.anno > lista_periodi_corrente(index_periodo).anno_finale OrElse _
                 (trimestre_corrente.anno = lista_periodi_corrente(index_periodo).anno_finale And _
                  trimestre_corrente.quarto > lista_periodi_corrente(index_periodo).quarto_finale)
            ' Only the first period of the list has no previous balance to chain from, so it
            ' gets a zero balance.
            If index_periodo = 0 Then
                lista_periodi_corrente(index_periodo).saldo_scalare_finale = 0
            Else
                ' The previous period's final balance plus the net of movements whose value date
                ' lies within this period's accounting range.
                lista_periodi_corrente(index_periodo).saldo_scalare_finale = lista_periodi_corrente(index_periodo - 1).saldo_scalare_finale
                ' comparatore.data_confronto is shared state read by the predicates, so it is
                ' reassigned right before each FindLastIndex that depends on it; reordering these
                ' lines would compare against the wrong date.
                comparatore.data_confronto = dati_trimestre.data_fine_solare(lista_periodi_corrente(index_periodo).anno_finale, lista_periodi_corrente(index_periodo).quarto_finale)
                Dim indice_inizio As Integer
                ' FindLastIndex gives -1 when nothing qualifies, which makes GetRange take zero
                ' items; taking a prefix this way relies on m_movimenti_complessivi being ordered
                ' by operation date.
                Dim indice_fine As Integer = m_movimenti_complessivi.FindLastIndex(AddressOf comparatore.OperazioneMovimentiNonSuccessiva)
                Dim movimenti_periodo As List(Of riga_movimenti) = New List(Of riga_movimenti)
                movimenti_periodo.AddRange(m_movimenti_complessivi.GetRange(0, indice_fine + 1))
                ' Re-sorted by value date so the two searches below bound a contiguous run of
                ' value dates.
                movimenti_periodo.Sort(AddressOf comparatore.ComparaMovimentiByDataValuta)
                comparatore.data_confronto = dati_trimestre.data_fine_contabile(lista_periodi_corrente(index_periodo).anno_finale, lista_periodi_corrente(index_periodo).quarto_finale)
                indice_fine = movimenti_periodo.FindLastIndex(AddressOf comparatore.ValutaMovimentiNonSuccessiva)
                comparatore.data_confronto = dati_trimestre.data_inizio_contabile(lista_periodi_corrente(index_periodo).anno_iniziale, lista_periodi_corrente(index_periodo).quarto_iniziale)
                ' The +1 turns the last movement before the start into the first one inside, so
                ' indice_inizio is at least 0; when it exceeds indice_fine the loop body does not
                ' run.
                indice_inizio = movimenti_periodo.FindLastIndex(AddressOf comparatore.ValutaMovimentiPrecedente) + 1
                If indice_inizio >= 0 AndAlso indice_fine >= 0 Then
                    For indice_movimento As Integer = indice_inizio To indice_fine
                        lista_periodi_corrente(index_periodo).saldo_scalare_finale += (movimenti_periodo(indice_movimento).avere - movimenti_periodo(indice_movimento).dare + movimenti_periodo(indice_movimento).rettifica_ricalcolo)
                    Next
                End If
                If movimenti_periodo.Count > 0 Then
                    movimenti_periodo.Clear()
                End If
                movimenti_periodo = Nothing
            End If
            index_periodo += 1
        Loop
    End Sub

    ''' <summary>
    ''' Sums dare minus avere of competenza(anno, trimestre, Q) from (0,0) forward, four quarters
    ''' per year, stopping at the first pair ComparaPeriodi does not rank before (currI, currJ);
    ''' empty slots add nothing. Returns 0 when competenza is Nothing. E.g. currI 1 and currJ 2
    ''' visit (0,0) to (0,3), then (1,0) and (1,1).
    ''' </summary>
    Private Function Calcola_Residuo_Rettifica(ByVal competenza As riga_movimenti(,,), _
                                               ByVal currI As Integer, _
                                               ByVal currJ As Byte, _
                                               ByVal Q As Integer) As Int64
        Dim indice_anno As Integer = 0
        Dim indice_trimestre As Byte = 0
        Dim residuo As Int64 = 0

        ' The Nothing test cannot change inside the loop; once entered, the loop ends only through
        ' the ComparaPeriodi exit.
        Do While Not IsNothing(competenza)
            If comparatore.ComparaPeriodi(indice_anno, indice_trimestre, currI, currJ) >= 0 Then
                Exit Do
            End If
            If Not IsNothing(competenza(indice_anno, indice_trimestre, Q)) Then
                residuo = residuo + competenza(indice_anno, indice_trimestre, Q).dare - competenza(indice_anno, indice_trimestre, Q).avere
            End If
            indice_trimestre += CByte(1)
            If indice_trimestre > 3 Then
                indice_anno += 1
                indice_trimestre = 0
            End If
        Loop
        Return residuo
    End Function

    ''' <summary>
    ''' Builds a storno_avere movement of avere_in_conto dated at the capitalisation end for year I
    ''' + ANNO_OFFSET and quarter J + 1, so J is zero-based, and lowers the paid charge, and
    ''' optionally the reduced one, by the amounts given. The new movement is only returned; the
    ''' caller must store it.
    ''' </summary>
    Private Function Paga_Residuo_Rettifica(ByRef competenza_pagata As riga_movimenti, _
                                            ByVal avere_in_conto As Int64, _
                                            ByVal I As Integer, _
                                            ByVal J As Byte, _
                                            Optional ByRef competenza_ridotta As riga_movimenti = Nothing, _
                                            Optional ByVal avere_in_riduzione As Int64 = 0) As riga_movimenti
        Dim movimento_rettifica As riga_movimenti = New riga_movimenti
        Dim data_rettifica As Date = calcolatore_banca.data_fine_capitalizzazione(I + ANNO_OFFSET, CByte(J + 1))

        movimento_rettifica.SetAllData(data_rettifica, data_rettifica, 0, avere_in_conto, tipo_operazione.storno_avere, tipo_rimessa.mai, 0, 0, _
                                       riga_movimenti.CalcolaDataDisponibilità(data_rettifica, data_rettifica, tipo_operazione.storno_avere), _
                                       STRINGA_MOVIMENTO_RETTIFICA_IN_CONTO, "")

        ' The row is collapsed to its net on the avere side, then lowered by the amount moved into
        ' the account; e.g. dare 0 and avere 500 with avere_in_conto 200 leave avere 300 and dare
        ' 0.
        competenza_pagata.avere = competenza_pagata.avere - competenza_pagata.dare - avere_in_conto
        competenza_pagata.dare = 0
        rimessa_solutoria.Aggiorna_Nota(competenza_pagata, STRINGA_COMPETENZA_RETTIFICATA_IN_CONTO)

        If Not IsNothing(competenza_ridotta) Then
            competenza_ridotta.avere = competenza_ridotta.avere - competenza_ridotta.dare - avere_in_riduzione
            competenza_ridotta.dare = 0
            rimessa_solutoria.Aggiorna_Nota(competenza_ridotta, STRINGA_COMPETENZA_RETTIFICATA_RIDOTTA)
        End If

        Return movimento_rettifica
    End Function

    ''' <summary>
    ''' Uses a remittance to settle a bank-charged competence and mirrors the effect on the
    ''' recalculated one. A positive bank charge is paid up to both the remittance's net and
    ''' pagabile; a negative one is absorbed and adds to the remittance. Returns what is left of the
    ''' remittance; pagabile is reduced only by payments.
    ''' </summary>
    Private Function GestisciSolutoriaBanca_1(ByRef rimessa As rimessa_solutoria, _
                                              ByRef movimento As riga_movimenti, _
                                              ByRef banca As riga_movimenti, _
                                              ByRef ricalcolo As riga_movimenti, _
                                              ByRef pagabile As Int64) As Int64
        Dim competenza_banca As Int64 = 0
        Dim competenza_ricalcolo As Int64 = 0
        Dim importo_rimessa As Int64 = movimento.avere - movimento.dare + movimento.rettifica_ricalcolo

        ' Nothing changes when there is no bank row, its net is zero, the remittance is not
        ' positive or no budget remains; the unchanged net is returned.
        If IsNothing(banca) OrElse (banca.dare - banca.avere) = 0 OrElse importo_rimessa <= 0 OrElse pagabile <= 0 Then
            Return importo_rimessa
        End If

        competenza_banca = banca.dare - banca.avere
        If Not IsNothing(ricalcolo) Then
            competenza_ricalcolo = ricalcolo.dare - ricalcolo.avere
        End If

        ' The charge covers the whole remittance; e.g. remittance 400, charge 1000 and pagabile
        ' 300 pay 300, leaving dare 700 on the bank row, 100 on the remittance and pagabile 0.
        If competenza_banca >= importo_rimessa Then
            Dim importo_pagato As Int64 = Math.Min(importo_rimessa, pagabile)
            rimessa.Aggiungi_Pagamento(banca, importo_pagato, True)
            banca.dare = competenza_banca - importo_pagato
            banca.avere = 0
            rimessa_solutoria.Aggiorna_Nota(banca, STRINGA_COMPETENZA_PAGATA)
            ' The remittance is rewritten as a pure avere amount with rettifica_ricalcolo folded
            ' in, so a later call computes the same net.
            movimento.avere = importo_rimessa - importo_pagato
            movimento.dare = 0
            movimento.rettifica_ricalcolo = 0
            ' A positive recalculated charge drops by at most the amount just paid, never below
            ' zero.
            If competenza_ricalcolo > 0 Then
                Dim importo_ridotto As Int64 = Math.Min(competenza_ricalcolo, importo_pagato)
                rimessa.Aggiungi_Riduzione_Pagato(ricalcolo, importo_ridotto, False)
                ricalcolo.dare = competenza_ricalcolo - importo_ridotto
                ricalcolo.avere = 0
                rimessa_solutoria.Aggiorna_Nota(ricalcolo, STRINGA_COMPETENZA_RICALCOLO_RIDOTTA_PAGATA)
            End If
            pagabile -= importo_pagato
            Return movimento.avere
        End If

        ' The remittance exceeds the charge: remittance 1000, charge 300 and pagabile 800 pay 300,
        ' leaving 700 on the remittance and 500 of budget; a recalculated charge of 250 falls to
        ' 0.
        If competenza_banca > 0 And importo_rimessa > competenza_banca Then
            Dim importo_pagato As Int64 = Math.Min(competenza_banca, pagabile)
            rimessa.Aggiungi_Pagamento(banca, importo_pagato, True)
            banca.dare = competenza_banca - importo_pagato
            banca.avere = 0
            rimessa_solutoria.Aggiorna_Nota(banca, STRINGA_COMPETENZA_PAGATA)
            movimento.avere = importo_rimessa - importo_pagato
            movimento.dare = 0
            movimento.rettifica_ricalcolo = 0
            If competenza_ricalcolo > 0 Then
                Dim importo_ridotto As Int64 = Math.Min(competenza_ricalcolo, importo_pagato)
                rimessa.Aggiungi_Riduzione_Pagato(ricalcolo, importo_ridotto, False)
                ricalcolo.dare = competenza_ricalcolo - importo_ridotto
                ricalcolo.avere = 0
                rimessa_solutoria.Aggiorna_Nota(ricalcolo, STRINGA_COMPETENZA_RICALCOLO_RIDOTTA_PAGATA)
            End If
            pagabile -= importo_pagato
            Return movimento.avere
        End If

        ' A negative bank net is a credit: it is cleared and added to the remittance, e.g.
        ' remittance 100 and bank net -40 give 140. Absorption does not consume pagabile, and a
        ' negative recalculated net shrinks by at most the absorbed amount, so -60 becomes avere
        ' 20.
        If competenza_banca < 0 Then
            rimessa.Aggiungi_Assorbimento(banca, -competenza_banca, True)
            banca.dare = 0
            banca.avere = 0
            rimessa_solutoria.Aggiorna_Nota(banca, STRINGA_COMPETENZA_ASSORBITA)
            movimento.avere = importo_rimessa - competenza_banca
            movimento.dare = 0
            movimento.rettifica_ricalcolo = 0
            rimessa_solutoria.Aggiorna_Nota(movimento, STRINGA_RIMESSA_INCREMENTATA)
            If competenza_ricalcolo < 0 Then
                Dim importo_ridotto As Int64 = Math.Min(-competenza_ricalcolo, -competenza_banca)
                rimessa.Aggiungi_Riduzione_Assorbito(ricalcolo, importo_ridotto, False)
                ricalcolo.avere = -competenza_ricalcolo - importo_ridotto
                ricalcolo.dare = 0
                rimessa_solutoria.Aggiorna_Nota(ricalcolo, STRINGA_COMPETENZA_RICALCOLO_RIDOTTA_ASSORBITA)
            End If
            Return movimento.avere
        End If

        Return importo_rimessa
    End Function

    ''' <summary>
    ''' Variant of the bank settlement where only the part of the charge above Ac can be paid; when
    ''' that part is not positive nothing changes. With Ac non-negative the payment is capped at
    ''' that part, leaving Ac on the bank row; with Ac negative it is capped by the charge itself.
    ''' No recalculated row is touched and a negative bank net is never absorbed.
    ''' </summary>
    Private Function GestisciSolutoriaBanca_2(ByRef rimessa As rimessa_solutoria, _
                                              ByRef movimento As riga_movimenti, _
                                              ByRef banca As riga_movimenti, _
                                              ByVal Ac As Int64, _
                                              ByRef pagabile As Int64) As Int64
        Dim competenza_banca As Int64 = 0
        Dim importo_rimessa As Int64 = movimento.avere - movimento.dare + movimento.rettifica_ricalcolo

        If IsNothing(banca) OrElse (banca.dare - banca.avere) = 0 OrElse importo_rimessa <= 0 OrElse pagabile <= 0 Then
            Return importo_rimessa
        End If

        competenza_banca = banca.dare - banca.avere
        If competenza_banca - Ac <= 0 Then
            Return importo_rimessa
        End If

        ' With Ac 200, a charge of 1000 leaves 800 payable, so a remittance of 500 with pagabile
        ' 500 pays 500 and leaves dare 500 on the bank row.
        If competenza_banca - Ac >= importo_rimessa Then
            If Ac >= 0 Then
                Dim importo_pagato As Int64 = Math.Min(importo_rimessa, pagabile)
                rimessa.Aggiungi_Pagamento(banca, importo_pagato, True)
                banca.dare = competenza_banca - importo_pagato
                banca.avere = 0
                rimessa_solutoria.Aggiorna_Nota(banca, STRINGA_COMPETENZA_PAGATA)
                movimento.avere = importo_rimessa - importo_pagato
                movimento.dare = 0
                movimento.rettifica_ricalcolo = 0
                pagabile -= importo_pagato
                Return movimento.avere
            End If
            ' Ac is negative here, so the payable part exceeds the charge; payment is capped by
            ' the charge, e.g. charge 300, Ac -200 and remittance 400 pay at most 300 and leave
            ' 100 on the remittance.
            If competenza_banca >= importo_rimessa Then
                Dim importo_pagato As Int64 = Math.Min(importo_rimessa, pagabile)
                rimessa.Aggiungi_Pagamento(banca, importo_pagato, True)
                banca.dare = competenza_banca - importo_pagato
                banca.avere = 0
                rimessa_solutoria.Aggiorna_Nota(banca, STRINGA_COMPETENZA_PAGATA)
                movimento.avere = importo_rimessa - importo_pagato
                movimento.dare = 0
                movimento.rettifica_ricalcolo = 0
                pagabile -= importo_pagato
                Return movimento.avere
            End If
            If competenza_banca > 0 Then
                Dim importo_pagato As Int64 = Math.Min(competenza_banca, pagabile)
                rimessa.Aggiungi_Pagamento(banca, importo_pagato, True)
                banca.dare = competenza_banca - importo_pagato
                banca.avere = 0
                rimessa_solutoria.Aggiorna_Nota(banca, STRINGA_COMPETENZA_PAGATA)
                movimento.avere = importo_rimessa - importo_pagato
                movimento.dare = 0
                movimento.rettifica_ricalcolo = 0
                pagabile -= importo_pagato
                Return movimento.avere
            End If
            Return importo_rimessa
        End If

        ' Payable part smaller than the remittance: charge 500, Ac 200, remittance 1000 and
        ' pagabile 1000 pay 300, leaving dare 200 on the bank row and 700 on the remittance.
        If importo_rimessa > competenza_banca - Ac And competenza_banca - Ac > 0 Then
            If Ac >= 0 Then
                Dim importo_pagato As Int64 = Math.Min(competenza_banca - Ac, pagabile)
                rimessa.Aggiungi_Pagamento(banca, importo_pagato, True)
                banca.dare = competenza_banca - importo_pagato
                banca.avere = 0
                rimessa_solutoria.Aggiorna_Nota(banca, STRINGA_COMPETENZA_PAGATA)
                movimento.avere = importo_rimessa - importo_pagato
                movimento.dare = 0
                movimento.rettifica_ricalcolo = 0
                pagabile -= importo_pagato
                Return movimento.avere
            End If
            ' With Ac negative the payable part exceeds the charge, and here the remittance
            ' exceeds that part, so this test cannot pass; payment falls to the next branch,
            ' capped by the charge.
            If competenza_banca >= importo_rimessa Then
                Dim importo_pagato As Int64 = Math.Min(importo_rimessa, pagabile)
                rimessa.Aggiungi_Pagamento(banca, importo_pagato, True)
                banca.dare = competenza_banca - importo_pagato
                banca.avere = 0
                rimessa_solutoria.Aggiorna_Nota(banca, STRINGA_COMPETENZA_PAGATA)
                movimento.avere = importo_rimessa - importo_pagato
                movimento.dare = 0
                movimento.rettifica_ricalcolo = 0
                pagabile -= importo_pagato
                Return movimento.avere
            End If
            If competenza_banca > 0 Then
                Dim importo_pagato As Int64 = Math.Min(competenza_banca, pagabile)
                rimessa.Aggiungi_Pagamento(banca, importo_pagato, True)
                banca.dare = competenza_banca - importo_pagato
                banca.avere = 0
                rimessa_solutoria.Aggiorna_Nota(banca, STRINGA_COMPETENZA_PAGATA)
                movimento.avere = importo_rimessa - importo_pagato
                movimento.dare = 0
                movimento.rettifica_ricalcolo = 0
                pagabile -= importo_pagato
                Return movimento.avere
            End If
            Return importo_rimessa
        End If

        Return importo_rimessa
    End Function

    ''' <summary>
    ''' Same settlement as the bank case for the recalculated charge alone: a positive net is paid
    ''' up to the remittance and pagabile, a negative one is absorbed into the remittance without
    ''' using pagabile. Aggiungi_Pagamento and Aggiungi_Assorbimento receive False as last argument,
    ''' where the bank versions pass True.
    ''' </summary>
    Private Function GestisciSolutoriaRicalcolo(ByRef rimessa As rimessa_solutoria, _
                                                ByRef movimento As riga_movimenti, _
                                                ByRef ricalcolo As riga_movimenti, _
                                                ByRef pagabile As Int64) As Int64
        Dim competenza_ricalcolo As Int64 = 0
        Dim importo_rimessa As Int64 = movimento.avere - movimento.dare + movimento.rettifica_ricalcolo

        If IsNothing(ricalcolo) OrElse (ricalcolo.dare - ricalcolo.avere) = 0 OrElse importo_rimessa <= 0 OrElse pagabile <= 0 Then
            Return importo_rimessa
        End If

        competenza_ricalcolo = ricalcolo.dare - ricalcolo.avere

        If competenza_ricalcolo >= importo_rimessa Then
            Dim importo_pagato As Int64 = Math.Min(importo_rimessa, pagabile)
            rimessa.Aggiungi_Pagamento(ricalcolo, importo_pagato, False)
            ricalcolo.dare = competenza_ricalcolo - importo_pagato
            ricalcolo.avere = 0
            rimessa_solutoria.Aggiorna_Nota(ricalcolo, STRINGA_COMPETENZA_PAGATA)
            movimento.avere = importo_rimessa - importo_pagato
            movimento.dare = 0
            movimento.rettifica_ricalcolo = 0
            pagabile -= importo_pagato
            Return movimento.avere
        End If

        If competenza_ricalcolo > 0 And importo_rimessa > competenza_ricalcolo Then
            Dim importo_pagato As Int64 = Math.Min(competenza_ricalcolo, pagabile)
            rimessa.Aggiungi_Pagamento(ricalcolo, importo_pagato, False)
            ricalcolo.dare = competenza_ricalcolo - importo_pagato
            ricalcolo.avere = 0
            rimessa_solutoria.Aggiorna_Nota(ricalcolo, STRINGA_COMPETENZA_PAGATA)
            movimento.avere = importo_rimessa - importo_pagato
            movimento.dare = 0
            movimento.rettifica_ricalcolo = 0
            pagabile -= importo_pagato
            Return movimento.avere
        End If

        ' E.g. a recalculated net of -70 on a remittance of 200 clears the row and raises the
        ' remittance to 270.
        If competenza_ricalcolo < 0 Then
            rimessa.Aggiungi_Assorbimento(ricalcolo, -competenza_ricalcolo, False)
            ricalcolo.dare = 0
            ricalcolo.avere = 0
            rimessa_solutoria.Aggiorna_Nota(ricalcolo, STRINGA_COMPETENZA_ASSORBITA)
            movimento.avere = importo_rimessa - competenza_ricalcolo
            movimento.dare = 0
            movimento.rettifica_ricalcolo = 0
            rimessa_solutoria.Aggiorna_Nota(movimento, STRINGA_RIMESSA_INCREMENTATA)
            Return movimento.avere
        End If

        Return importo_rimessa
    End Function

End Class
