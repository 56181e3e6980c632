Imports CGService.CGStore
Imports AlvaVik.comparatore
Imports AlvaVik.elaborazione_interessi
Imports AlvaVik.importazione_dati
Imports AlvaVik.stringhe_comuni

Partial Public Class calcolatore_banca
    Implements IDisposable

#Region " Metodi "
    'Crea_scalare_periodo calcola lo scalare del conto, assieme ai numeri ed al valore MS
    Private Sub Crea_scalare_periodo(ByRef l_scalare_periodo As List(Of riga_scalare),
                                    ByVal l_sub_movimenti_periodo As List(Of riga_movimenti),
                                    ByVal l_saldo_scalare_iniziale As Int64,
                                    ByVal l_data_iniziale As Date,
                                    ByVal l_data_finale As Date,
                                    Optional ByRef valore_MS As Int64 = 0,
                                    Optional ByRef data_MS As Date = Nothing,
                                    Optional ByVal l_saldi_CMS As tipo_saldi_CMS = tipo_saldi_CMS.valuta_scalare)
        ' Movements must be in ascending valuta order, because only consecutive movements with
        ' the same valuta merge into one row. Each row holds the closing balance of its
        ' valuta. valore_MS ends as the largest debit, as a positive amount, dated before
        ' l_data_finale. data_MS keeps its incoming value when no balance is negative.
        Dim temp_giorni As Integer
        Dim data_iniziale_riga As Date
        Dim saldo_riga As Int64
        Dim pr As riga_scalare
        Dim indice As Integer

        valore_MS = 0

        'lo scalare e' vuoto, per cui giorni ed interessi passivi devono tener conto solo del saldo di apertura
        l_scalare_periodo = New List(Of riga_scalare)
        ' The opening row is added only when there are no movements or the first one comes
        ' after l_data_iniziale. Otherwise the first row starts at the first valuta and
        ' already includes the opening balance.
        If (l_sub_movimenti_periodo.Count = 0) OrElse (DateTime.Compare(l_sub_movimenti_periodo(0).valuta, l_data_iniziale) > 0) Then
            'riporta il saldo precedente all'apertura, ed eventualmente il numero MS
            pr = New riga_scalare
            pr.SetEditableData(l_data_iniziale, l_saldo_scalare_iniziale, "")
            l_scalare_periodo.Add(pr)
            ' The opening balance counts for MS in every mode, but only when the period spans
            ' at least one day.
            If (l_saldo_scalare_iniziale < 0) AndAlso (((-l_saldo_scalare_iniziale) > valore_MS) AndAlso (DateTime.Compare(l_data_iniziale, l_data_finale) < 0)) Then
                valore_MS = -l_saldo_scalare_iniziale
                data_MS = l_data_iniziale
            End If
            pr = Nothing
        End If
        If l_sub_movimenti_periodo.Count > 0 Then
            data_iniziale_riga = l_sub_movimenti_periodo(0).valuta
            saldo_riga = l_saldo_scalare_iniziale
            For Each movimento_item As riga_movimenti In l_sub_movimenti_periodo
                If (DateTime.Compare(data_iniziale_riga, movimento_item.valuta) = 0) Then
                    'consolida il saldo di riga, accumulando i movimenti avanti nel tempo, senza registrazione
                    'una nuova riga di scalare
                    saldo_riga = saldo_riga + movimento_item.avere - movimento_item.dare + movimento_item.rettifica_banca
                Else
                    'registra la fine della riga precedente
                    pr = New riga_scalare
                    pr.SetEditableData(data_iniziale_riga, saldo_riga, "")
                    l_scalare_periodo.Add(pr)
                    pr = Nothing
                    'valuta se il nuovo saldo scalare è il massimo negativo
                    If (l_saldi_CMS = tipo_saldi_CMS.valuta_scalare) AndAlso saldo_riga < 0 AndAlso ((-saldo_riga) > valore_MS) AndAlso (DateTime.Compare(data_iniziale_riga, l_data_finale) < 0) Then
                        valore_MS = -saldo_riga
                        data_MS = data_iniziale_riga
                    End If

                    'consolida il saldo di riga, accumulando i movimenti avanti nel tempo
                    data_iniziale_riga = movimento_item.valuta
                    saldo_riga = saldo_riga + movimento_item.avere - movimento_item.dare + movimento_item.rettifica_banca
                End If
                'valuta se il nuovo saldo scalare contabile, all'interno della nuova riga, è il massimo negativo
                If (l_saldi_CMS <> tipo_saldi_CMS.valuta_scalare) AndAlso saldo_riga < 0 AndAlso ((-saldo_riga) > valore_MS) AndAlso (DateTime.Compare(movimento_item.valuta, l_data_finale) < 0) Then
                    valore_MS = -saldo_riga
                    data_MS = movimento_item.valuta
                End If
            Next movimento_item
            'registra l'ultima riga di scalare
            pr = New riga_scalare
            pr.SetEditableData(data_iniziale_riga, saldo_riga, "")
            l_scalare_periodo.Add(pr)
            pr = Nothing

            'l'ultima riga potrebbe contenere il CMS
            If (l_saldi_CMS = tipo_saldi_CMS.valuta_scalare) AndAlso (saldo_riga < 0) AndAlso ((-saldo_riga) > valore_MS) AndAlso (DateTime.Compare(data_iniziale_riga, l_data_finale) < 0) Then
                valore_MS = -saldo_riga
                data_MS = data_iniziale_riga
            End If
        End If
        'calcola giorni e numeri
        data_iniziale_riga = l_data_finale
        ' Days run backwards from l_data_finale: each row lasts until the next row's valuta,
        ' and the last one until l_data_finale. Example: balance -500 from day 10 with the
        ' next row on day 15 gives 5 days and 2500 debit numbers in the second value. A credit
        ' balance puts its numbers in the third.
        For indice = l_scalare_periodo.Count - 1 To 0 Step -1
            ' Subtract gives valuta minus the later date, hence the minus sign.
            temp_giorni = -l_scalare_periodo(indice).valuta.Subtract(data_iniziale_riga).Days
            If (l_scalare_periodo(indice).saldi >= 0) Then
                l_scalare_periodo(indice).SetNonEditableData(temp_giorni, 0, temp_giorni * l_scalare_periodo(indice).saldi)
            Else
                l_scalare_periodo(indice).SetNonEditableData(temp_giorni, (-temp_giorni) * l_scalare_periodo(indice).saldi, 0)
            End If
            data_iniziale_riga = l_scalare_periodo(indice).valuta
        Next indice
    End Sub

    ''' <summary>
    ''' Moves index_periodo past every period ending before trimestre_corrente, filling
    ''' saldo_scalare_finale for each. The caller resumes from the index left here. A period
    ''' ending in or after trimestre_corrente must exist, or the index runs past the list.
    ''' </summary>
    Private Sub allinea_primo_periodo_utile(ByRef index_periodo As Integer, ByRef lista_periodi_corrente As List(Of dati_periodo), ByVal trimestre_corrente As dati_trimestre)
        Dim index_periodo_iniziale As Integer
        Dim lista_movimenti_corrente As List(Of riga_movimenti)
        Dim ultima_data_valuta_periodo, prima_data_valuta_periodo As Integer

        'index_periodo rappresenta l'indice da cui cominciare a ricercare alla prossima chiamata
        index_periodo_iniziale = index_periodo
        Do While (trimestre_corrente.anno > lista_periodi_corrente(index_periodo).anno_finale) OrElse ((trimestre_corrente.anno = lista_periodi_corrente(index_periodo).anno_finale) And (trimestre_corrente.quarto > lista_periodi_corrente(index_periodo).quarto_finale))
            ' Only the first period of the list gets 0; every later skipped period starts
            ' from the balance carried from the one before.
            If index_periodo = 0 Then
                lista_periodi_corrente(index_periodo).saldo_scalare_finale = 0
            Else
                ' Otherwise a period starts from the previous period's final balance, set on
                ' an earlier pass or call.
                lista_periodi_corrente(index_periodo).saldo_scalare_finale = lista_periodi_corrente(index_periodo - 1).saldo_scalare_finale
                'calcola la coda dei movimenti
                lista_movimenti_corrente = New List(Of riga_movimenti)
                lista_movimenti_corrente.AddRange(m_conto.lista_movimenti)
                lista_movimenti_corrente.AddRange(m_movimenti_enucleanti)
                'ordina i movimenti per registrazione
                lista_movimenti_corrente.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)
                'cerca l'ultima riga registrata prima o uguale alla data finale del periodo
                comparatore.data_confronto = dati_trimestre.data_fine_solare(lista_periodi_corrente(index_periodo).anno_finale, lista_periodi_corrente(index_periodo).quarto_finale)
                ' comparatore.data_confronto is set before each search because the predicates
                ' compare against it. This index bounds the movements recorded by the solar
                ' end of the period, and -1 gives an empty range below.
                ultima_data_valuta_periodo = lista_movimenti_corrente.FindLastIndex(AddressOf OperazioneMovimentiNonSuccessiva)

                'fai il resort in base alla valuta
                Dim lista_tmp As New List(Of riga_movimenti)
                lista_tmp.AddRange(lista_movimenti_corrente.GetRange(0, ultima_data_valuta_periodo + 1))
                ' Sorting by valuta makes the two searches below mark one contiguous range.
                lista_tmp.Sort(AddressOf ComparaMovimentiByDataValuta)

                'cerca l'ultima riga valuta registrata non successiva alla fine contabile del quarto considerato
                comparatore.data_confronto = dati_trimestre.data_fine_contabile(lista_periodi_corrente(index_periodo).anno_finale, lista_periodi_corrente(index_periodo).quarto_finale)
                ultima_data_valuta_periodo = lista_tmp.FindLastIndex(AddressOf ValutaMovimentiNonSuccessiva)

                'cerca l'ultima riga valuta registrata precedente a quella di inizio periodo
                comparatore.data_confronto = dati_trimestre.data_inizio_contabile(lista_periodi_corrente(index_periodo).anno_iniziale, lista_periodi_corrente(index_periodo).quarto_iniziale)
                ' The +1 turns the last valuta before the start into the first one inside.
                ' With none before, it becomes 0.
                prima_data_valuta_periodo = lista_tmp.FindLastIndex(AddressOf ValutaMovimentiPrecedente) + 1

                'applica i movimenti 
                'parti dalla prima data di valuta strettamente maggiore della data iniziale,
                'sommando dare ed avere al saldo scalare finale.
                'termina la sommatoria con l'ultima data di valuta non successiva alla data finale.
                If (prima_data_valuta_periodo >= 0) AndAlso (ultima_data_valuta_periodo >= 0) Then
                    ' When ultima_data_valuta_periodo is below prima_data_valuta_periodo the
                    ' loop does not run and the carried balance stays.
                    For indice_coda As Integer = prima_data_valuta_periodo To ultima_data_valuta_periodo
                        lista_periodi_corrente(index_periodo).saldo_scalare_finale += (lista_tmp(indice_coda).avere - lista_tmp(indice_coda).dare + lista_tmp(indice_coda).rettifica_banca)
                    Next indice_coda
                End If
                If lista_tmp.Count > 0 Then lista_tmp.Clear()
                lista_tmp = Nothing

                If lista_movimenti_corrente.Count > 0 Then lista_movimenti_corrente.Clear()
                lista_movimenti_corrente = Nothing
            End If

            index_periodo += 1
        Loop
    End Sub

    'forza_trimestre_successivo determina se dev'essere considerato il trimestre successivo per motivi di acquisizione dal database
    Public Shared Function forza_trimestre_successivo(ByVal periodo As dati_periodo, ByVal lista_trimestri As List(Of dati_trimestre), ByVal index_trimestre As Integer, ByRef trimestri_forzati As Boolean) As Boolean
        ' Returns True when index_trimestre is not the period's final quarter and a next
        ' quarter exists that is not past the period's end. trimestri_forzati is only ever set
        ' to True, and only when the next quarter's parameters differ, so the caller resets
        ' it.
        Dim dati_periodo_att As dati_periodo
        Dim torna_val As Boolean = False

        dati_periodo_att = periodo
        With lista_trimestri
            If (Not ((lista_trimestri(index_trimestre).anno = dati_periodo_att.anno_finale) And (lista_trimestri(index_trimestre).quarto = dati_periodo_att.quarto_finale))) AndAlso (index_trimestre < (.Count - 1)) Then
                If (lista_trimestri(index_trimestre + 1).anno < dati_periodo_att.anno_finale) OrElse ((lista_trimestri(index_trimestre + 1).anno = dati_periodo_att.anno_finale) And (lista_trimestri(index_trimestre + 1).quarto <= dati_periodo_att.quarto_finale)) Then
                    'controlla se il trimestre successivo ha gli stessi parametri
                    If Not dati_trimestre.compara_parametri(lista_trimestri(index_trimestre), lista_trimestri(index_trimestre + 1)) Then
                        trimestri_forzati = True
                    End If
                    torna_val = True
                End If
            End If
        End With
        dati_periodo_att = Nothing
        Return torna_val
    End Function

    Public Shared Function data_fine_capitalizzazione(ByVal l_anno As Integer, ByVal l_quarto As Byte) As Date
        Return dati_trimestre.data_fine_solare(l_anno, l_quarto)
    End Function
    Public Shared Sub trova_trimestre_capitalizzazione(ByVal l_data As Date, ByRef l_anno As Integer, ByRef l_quarto As Byte)
        dati_trimestre.trova_trimestre_solare(l_data, l_anno, l_quarto)
    End Sub

    Public Shared Sub Calcola_Interessi(ByRef l_competenze As dati_competenze,
                                        ByVal l_tipo As tipo_competenza,
                                        ByVal l_scalare_periodo As List(Of riga_scalare),
                                        ByVal l_master_tassi As List(Of riga_valori_competenza),
                                        ByVal l_offset_decorrenza As Integer,
                                        ByVal l_calcola_extra As Boolean,
                                        ByRef l_orfani As Boolean,
                                        Optional ByVal valore_MS As Int64 = 0,
                                        Optional ByVal data_MS As Date = Nothing)
        ' Rebuilds one list (debit, credit or CMS) from l_master_tassi and fills its dettagli.
        ' l_tipo must be one of the three handled values, because only they set dettagli,
        ' which is used right after. l_orfani is only ever set to True.
        Dim lista_costi As List(Of riga_valori_competenza) = Nothing
        Dim dettagli As dettagli_competenze = Nothing
        Dim dettagli_extra As dettagli_competenze = Nothing
        Dim indice_costi As Integer

        'assicura l'inizializzazione alla base
        If IsNothing(l_competenze) Then l_competenze = New dati_competenze

        Select Case l_tipo
            Case tipo_competenza.tasso_debito
                'assicura l'inizializzazione alla base
                If Not IsNothing(l_competenze.interessi_debitori) Then
                    If l_competenze.interessi_debitori.Count > 0 Then l_competenze.interessi_debitori.Clear()
                    l_competenze.interessi_debitori = Nothing
                End If
                l_competenze.interessi_debitori = New List(Of riga_valori_competenza)
                lista_costi = l_competenze.interessi_debitori
                dettagli = l_competenze.dettagli_debitori
                dettagli_extra = l_competenze.dettagli_debitori_extra

            Case tipo_competenza.tasso_credito
                'assicura l'inizializzazione alla base
                If Not IsNothing(l_competenze.interessi_creditori) Then
                    If l_competenze.interessi_creditori.Count > 0 Then l_competenze.interessi_creditori.Clear()
                    l_competenze.interessi_creditori = Nothing
                End If
                l_competenze.interessi_creditori = New List(Of riga_valori_competenza)
                lista_costi = l_competenze.interessi_creditori
                dettagli = l_competenze.dettagli_creditori
                ' Credit interest has no beyond-limit split, so dettagli_extra stays Nothing
                ' for it.
                l_calcola_extra = False

            Case tipo_competenza.CMS
                'assicura l'inizializzazione alla base
                If Not IsNothing(l_competenze.CMS) Then
                    If l_competenze.CMS.Count > 0 Then l_competenze.CMS.Clear()
                    l_competenze.CMS = Nothing
                End If
                l_competenze.CMS = New List(Of riga_valori_competenza)
                lista_costi = l_competenze.CMS
                dettagli = l_competenze.dettagli_CMS
                dettagli_extra = l_competenze.dettagli_CMS_extra
        End Select
        dettagli.interessi_totali = 0.0
        dettagli.interessi_precedenti_liquidati = 0.0
        dettagli.interessi_competenza = 0.0
        dettagli.numeri_totali = 0
        dettagli.numeri_orfani = 0
        If Not IsNothing(dettagli_extra) Then
            dettagli_extra.interessi_totali = 0.0
            dettagli_extra.interessi_precedenti_liquidati = 0.0
            dettagli_extra.interessi_competenza = 0.0
            dettagli_extra.numeri_totali = 0
            dettagli_extra.numeri_orfani = 0
        End If

        'se non c'e' uno scalare, non successe niente
        If l_scalare_periodo.Count = 0 Then Exit Sub

        'inizializza i saldi di costo
        For Each itm As riga_valori_competenza In l_master_tassi
            ' An empty ladder ends the method before this point. The list then stays empty
            ' rather than Nothing, and all totals stay at zero.
            lista_costi.Add(itm.Clone)
        Next itm

        'alloca l'interesse sul saldo scalare, in base dell'indice richiesto per la ricerca
        Try
            Select Case l_tipo
                Case tipo_competenza.tasso_debito
                    'scandisci in ordine lo scalare periodo
                    For Each riga_scalare_corrente As riga_scalare In l_scalare_periodo
                        If (riga_scalare_corrente.saldi < 0) Then
                            ' Debit rows pass the negated balance, so the allocator always
                            ' gets positive amounts. The orphan numbers of all rows add up.
                            dettagli.numeri_orfani += Alloca_numeri_DebCred(lista_costi, riga_scalare_corrente.valuta, -riga_scalare_corrente.saldi, riga_scalare_corrente.giorni, l_offset_decorrenza)
                        End If
                    Next riga_scalare_corrente
                    'considera solo le quote dello scalare periodo con differenza negativa a debito del correntista
                Case tipo_competenza.tasso_credito
                    'scandisci in ordine lo scalare periodo
                    For Each riga_scalare_corrente As riga_scalare In l_scalare_periodo
                        If (riga_scalare_corrente.saldi > 0) Then
                            dettagli.numeri_orfani += Alloca_numeri_DebCred(lista_costi, riga_scalare_corrente.valuta, riga_scalare_corrente.saldi, riga_scalare_corrente.giorni, l_offset_decorrenza)
                        End If
                    Next riga_scalare_corrente

                    'considera solo le quote dello scalare periodo positive a credito del correntista
                Case tipo_competenza.CMS
                    ' For CMS numeri_orfani holds the leftover overdraft amount, not days
                    ' times balance.
                    dettagli.numeri_orfani = Alloca_numeri_CMS(lista_costi, data_MS, valore_MS, l_offset_decorrenza)
            End Select

            If (dettagli.numeri_orfani <> 0) Then l_orfani = True


            If Not l_calcola_extra Then
                'nessun tasso extra necessita di essere calcolato, per cui converti tutti i conteggi a tasso normale
                'calcola tutti i tasso ed i numeri->interessi associati.
                'annota i risultati e crea i tasso extra, se previsti
                For indice_costi = lista_costi.Count - 1 To 0 Step -1
                    If lista_costi(indice_costi).numeri = 0 Then
                        lista_costi.RemoveAt(indice_costi)
                    Else
                        dettagli.numeri_totali += lista_costi(indice_costi).numeri
                        dettagli.interessi_totali += lista_costi(indice_costi).interessi
                    End If
                Next indice_costi
            Else
                'nel caso ci siano tassi extra, separa i tassi entro il fido da quelli extra fido
                If lista_costi.Count > 0 Then
                    Dim extra_fido As Boolean = True
                    Dim decorrenza_prec As Date = lista_costi(lista_costi.Count - 1).decorrenza

                    'calcola tutti i tasso ed i numeri->interessi associati.
                    'annota i risultati e crea i tasso extra, se previsti
                    For indice_costi = lista_costi.Count - 1 To 0 Step -1
                        If DateTime.Compare(decorrenza_prec, lista_costi(indice_costi).decorrenza) = 0 Then
                            'la regola del fido precedente si conserva
                            If riga_valori_competenza.IsLimiteFido(lista_costi(indice_costi)) Then
                                'la riga di limite del fido e le successive sono conteggiate entro il fido
                                extra_fido = False
                            End If
                        Else
                            'verifica l'applicazione delle condizioni
                            decorrenza_prec = lista_costi(indice_costi).decorrenza
                            If riga_valori_competenza.IsLimiteFido(lista_costi(indice_costi)) Then
                                'la riga di limite del fido e' conteggiata entro il fido
                                extra_fido = False
                            Else
                                'con una nuova decorrenza si riparte dalla quota extra fido
                                extra_fido = True
                            End If
                        End If

                        If lista_costi(indice_costi).numeri = 0 Then
                            'se il fido non e' definito e quindi non va calcolato in quanto suddiviso in una doppia riga
                            'e' necessario aggregarlo a quello precedente, creando una sommatoria di decorrenze.
                            If (indice_costi > 0) AndAlso (DateTime.Compare(lista_costi(indice_costi - 1).decorrenza, lista_costi(indice_costi).decorrenza) = 0) Then
                                'somma questo tasso con quello precedente
                                If riga_valori_competenza.IsLimiteFido(lista_costi(indice_costi)) Then
                                    ' An empty limit row is removed, but the row before it
                                    ' with the same decorrenza first gets AggiornaNotaFido.
                                    riga_valori_competenza.AggiornaNotaFido(lista_costi(indice_costi - 1))
                                End If
                            End If
                            lista_costi.RemoveAt(indice_costi)
                        ElseIf extra_fido Then
                            dettagli_extra.numeri_totali += lista_costi(indice_costi).numeri
                            dettagli_extra.interessi_totali += lista_costi(indice_costi).interessi
                        Else
                            dettagli.numeri_totali += lista_costi(indice_costi).numeri
                            dettagli.interessi_totali += lista_costi(indice_costi).interessi
                        End If
                    Next indice_costi
                End If
            End If

            ' A list left empty is replaced by Nothing.
            If lista_costi.Count = 0 Then
                Select Case l_tipo
                    Case tipo_competenza.tasso_debito : l_competenze.interessi_debitori = Nothing
                    Case tipo_competenza.tasso_credito : l_competenze.interessi_creditori = Nothing
                    Case tipo_competenza.CMS : l_competenze.CMS = Nothing
                End Select
            End If

            lista_costi = Nothing
            dettagli = Nothing
            dettagli_extra = Nothing
        Catch exc_overflow As System.OverflowException
            MsgBox("Errore di overflow: la procedura di calcolo degli interessi (debitori, creditori, CMS) non è andata a buon fine.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, stringhe_messaggi.MSG0x0000)
        Catch exc As Exception
            MsgBox("Errore di runtime: la procedura di calcolo degli interessi (debitori, creditori, CMS) non è andata a buon fine.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, stringhe_messaggi.MSG0x0000)
        End Try
    End Sub

    ''' <summary>
    ''' Spreads the maximum overdraft valore_MS over the limit bands of the rates in force at
    ''' data_MS plus the offset. No day count applies, so interest is amount times parametro. It
    ''' returns the amount no band could take, or all of valore_MS when no rate is in force by
    ''' then.
    ''' </summary>
    Private Shared Function Alloca_numeri_CMS(ByRef lista_costo As List(Of riga_valori_competenza), ByVal data_MS As Date, ByVal valore_MS As Int64, ByVal l_offset_decorrenza As Integer) As Int64
        Dim indice_costo_corrente As Integer
        Dim indice_costo_inf As Integer
        Dim ultimo_costo As Integer
        Dim limite_inf As Int64
        Dim valore_MS_rimanente As Int64

        Try
            valore_MS_rimanente = valore_MS

            'ottiene il costo minore, piu' prossimo ancora della data specificata
            data_confronto = DateAdd(DateInterval.Day, l_offset_decorrenza, data_MS)

            'Suppone di avere i costi ordinati in data crescente, se piu' righe hanno la stessa data, devono essere
            'ordinate in valore crescente
            ultimo_costo = lista_costo.FindLastIndex(AddressOf DecorrenzaCostoNonSuccessiva)
            Do While (ultimo_costo >= 0)
                indice_costo_inf = ultimo_costo
                'definisci il minimo indice per il prossimo giro
                Do While (indice_costo_inf > 0) AndAlso (DateTime.Compare(lista_costo(indice_costo_inf).decorrenza, lista_costo(indice_costo_inf - 1).decorrenza) = 0)
                    indice_costo_inf -= 1
                Loop
                limite_inf = 0 'sempre, al giro successivo
                For indice_costo_corrente = indice_costo_inf To ultimo_costo
                    If (valore_MS_rimanente <= lista_costo(indice_costo_corrente).limite) Then
                        ' Example: valore_MS 3000 with limits 1000 and 5000 puts 1000 on the
                        ' first row and 2000 on the second, leaving nothing.
                        lista_costo(indice_costo_corrente).incrementa_numeri_interessi(valore_MS_rimanente - limite_inf, (valore_MS_rimanente - limite_inf) * lista_costo(indice_costo_corrente).parametro)
                        valore_MS_rimanente = 0
                        Exit Do
                    Else
                        lista_costo(indice_costo_corrente).incrementa_numeri_interessi(lista_costo(indice_costo_corrente).limite - limite_inf, (lista_costo(indice_costo_corrente).limite - limite_inf) * lista_costo(indice_costo_corrente).parametro)
                        limite_inf = lista_costo(indice_costo_corrente).limite
                    End If
                Next indice_costo_corrente

                'tutti i fidi sono stati scanditi. Se rimane valore, considera l'ultimo fido
                If (valore_MS_rimanente = 0) Then Exit Do
                ' Example: valore_MS 7000 with the same limits fills 1000 and 4000, and the
                ' remaining 2000 moves to the rows of the previous decorrenza.
                valore_MS_rimanente = valore_MS_rimanente - limite_inf

                'controlla se esistono ulteriori costi precedenti alla prima decorrenza considerata
                ultimo_costo = indice_costo_inf - 1
            Loop
        Catch exc_overflow As System.OverflowException
            MsgBox("Errore di overflow: la procedura di calcolo bancario non è andata a buon fine.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, stringhe_messaggi.MSG0x0000)
        Catch exc As Exception
            MsgBox("Errore di runtime: la procedura di calcolo bancario non è andata a buon fine.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, stringhe_messaggi.MSG0x0000)
        End Try
        Return valore_MS_rimanente
    End Function

    ''' <summary>
    ''' Splits one ladder row into numbers per rate and per limit band. It returns the numbers
    ''' no rate row could take: days before the first decorrenza, and balance above every limit.
    ''' saldo is expected positive, and debit callers pass the negated balance.
    ''' </summary>
    Private Shared Function Alloca_numeri_DebCred(ByRef lista_costo As List(Of riga_valori_competenza), ByVal valuta As Date, ByVal saldo As Int64, ByVal giorni As Integer, ByVal l_offset_decorrenza As Integer) As Int64
        Dim data_attuale As Date
        Dim giorni_rimanenti As Integer
        Dim incremento_costo_saldo As Int64
        Dim indice_costo_corrente As Integer
        Dim indice_costo_inf As Integer
        Dim ultimo_costo As Integer
        Dim limite_inf As Int64
        Dim offset_costo_plus_decorrenza As Integer
        Dim decorrenze_costo_plus As New List(Of Integer)
        Dim valute_costo_plus As New List(Of Date)
        Dim indice_costo_plus As Integer
        Dim giorni_competenza_totali As Integer
        Dim giorni_costo_plus As Int64
        Dim offset_ultima_decorrenza As Integer

        Try
            giorni_rimanenti = giorni
            data_attuale = DateAdd(DateInterval.Day, l_offset_decorrenza, valuta)
            ' The year length comes from the day after valuta, so a row dated on the last day
            ' of a year is rated on the next year's length.
            If Date.IsLeapYear(DateAdd(DateInterval.Day, 1, valuta).Year) Then
                giorni_competenza_totali = BASE_CALCOLO_INTERESSI_BISESTILE
            Else
                giorni_competenza_totali = BASE_CALCOLO_INTERESSI
            End If
            'ciclo di allocazione. Prosegue finche' ci sono giorni disponibili
            Do While giorni_rimanenti > 0
                'cerca il costo minore prossimo al giorno considerato
                data_confronto = data_attuale 'riuso condiviso della procedura FindLastIndex di ricerca del costo precedente
                ' Each pass covers the days from data_attuale up to the next decorrenza.
                ' decorrenze_costo_plus gets the day count and valute_costo_plus the
                ' decorrenza in force, always as a pair. Example: 10 days with a new rate 4
                ' days after data_attuale give chunks of 4 and 6.
                ultimo_costo = lista_costo.FindLastIndex(AddressOf DecorrenzaCostoNonSuccessiva)

                'in base al costo rilevato, rapporta il giorno considerato al costo piu' prossimo realizzabile
                If ultimo_costo > -1 Then
                    'esiste un costo precedente. Considera come limite massimo il giorno che eguaglia il costo giorno piu' prossimo.
                    'controlla che ci siano giorni a sufficienza per raggiungere questa data
                    If (ultimo_costo = (lista_costo.Count - 1)) OrElse (DateTime.Compare(DateAdd(DateInterval.Day, giorni_rimanenti, data_attuale), lista_costo(ultimo_costo + 1).decorrenza) <= 0) Then
                        'l'allocazione puo' fermarsi semplicemente applicando il costo trovato all'intervallo di tempo considerato
                        decorrenze_costo_plus.Add(giorni_rimanenti)
                        giorni_rimanenti = 0
                    Else
                        'l'allocazione deve proseguire nel caso di primo salto temporale
                        offset_costo_plus_decorrenza = CType(DateDiff(DateInterval.Day, data_attuale, lista_costo(ultimo_costo + 1).decorrenza, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1), Integer)
                        decorrenze_costo_plus.Add(offset_costo_plus_decorrenza)
                        data_attuale = lista_costo(ultimo_costo + 1).decorrenza
                        giorni_rimanenti = giorni_rimanenti - offset_costo_plus_decorrenza
                    End If
                    valute_costo_plus.Add(lista_costo(ultimo_costo).decorrenza)
                Else
                    'nessun costo precedente, per cui tutto il calcolo si applica all'ultimo costo
                    If lista_costo.Count > 0 Then
                        'controlla che ci siano giorni a sufficienza per raggiungere questa data
                        If DateTime.Compare(DateAdd(DateInterval.Day, giorni_rimanenti, data_attuale), lista_costo(0).decorrenza) <= 0 Then
                            'l'allocazione puo' fermarsi semplicemente applicando il costo trovato all'intervallo di tempo considerato
                            offset_ultima_decorrenza = giorni_rimanenti
                            giorni_rimanenti = 0
                        Else
                            'l'allocazione deve proseguire ulteriormente
                            offset_costo_plus_decorrenza = CType(DateDiff(DateInterval.Day, data_attuale, lista_costo(0).decorrenza, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1), Integer)
                            offset_ultima_decorrenza = offset_costo_plus_decorrenza
                            data_attuale = lista_costo(0).decorrenza
                            giorni_rimanenti -= offset_costo_plus_decorrenza
                        End If
                    Else
                        'non esiste neanche un costo ad inizio periodo, per cui tutto il rimanente saldo va allocato su tassi a zero
                        offset_ultima_decorrenza = giorni_rimanenti
                        giorni_rimanenti = 0
                    End If
                End If
            Loop

            'realizza il nuovo saldo scalare, tenendo conto dell'ultima quota di giorni non allocati a costi determinati
            incremento_costo_saldo = offset_ultima_decorrenza * saldo

            'disponi dei dettagli calcolati, alla ricerca di eventuali costi a cavallo e delle date riferite
            'alloca al saldo scalare tutte le cedole di competenza
            For indice_costo_plus = decorrenze_costo_plus.Count - 1 To 0 Step -1
                'il pattern asciuga il saldo precedente, ricalcolandolo ad ogni iterazione, e 
                'riutilizza per l'allocazione scalare vera e propria sommando il valore parziale di decorrenza
                Dim saldo_temp As Int64 = saldo

                data_confronto = valute_costo_plus(indice_costo_plus) 'ricerca costo precedente
                ultimo_costo = lista_costo.FindLastIndex(AddressOf DecorrenzaCostoNonSuccessiva)
                Do While ultimo_costo >= 0
                    'cerca l'indice minimo appena prima di cui la decorrenza cambia
                    indice_costo_inf = ultimo_costo
                    Do While (indice_costo_inf > 0) AndAlso (DateTime.Compare(lista_costo(indice_costo_inf).decorrenza, lista_costo(indice_costo_inf - 1).decorrenza) = 0)
                        indice_costo_inf -= 1
                    Loop
                    limite_inf = 0 'sempre, al giro successivo
                    ' Rows sharing a decorrenza are taken as ascending limits, and each gets
                    ' the band between the previous limit and its own. Example: balance 3000,
                    ' limits 1000 and 5000, and 6 days give 6000 numbers on the first row and
                    ' 12000 on the second. Interest is numbers times parametro divided by 365
                    ' or 366.
                    For indice_costo_corrente = indice_costo_inf To ultimo_costo
                        If (saldo_temp <= lista_costo(indice_costo_corrente).limite) Then
                            giorni_costo_plus = CType(saldo_temp - limite_inf, Int64) * decorrenze_costo_plus(indice_costo_plus)
                            lista_costo(indice_costo_corrente).incrementa_numeri_interessi(giorni_costo_plus, giorni_costo_plus * lista_costo(indice_costo_corrente).parametro / giorni_competenza_totali)
                            saldo_temp = 0
                            Exit Do
                        Else
                            giorni_costo_plus = (lista_costo(indice_costo_corrente).limite - limite_inf) * decorrenze_costo_plus(indice_costo_plus)
                            lista_costo(indice_costo_corrente).incrementa_numeri_interessi(giorni_costo_plus, giorni_costo_plus * lista_costo(indice_costo_corrente).parametro / giorni_competenza_totali)
                            limite_inf = lista_costo(indice_costo_corrente).limite
                        End If
                    Next indice_costo_corrente

                    'tutte le quote minori sono state scandite. Se rimane valore, considera la prossima quota
                    If (saldo_temp = 0) Then Exit Do
                    ' Balance above the highest limit of this decorrenza moves to the rows of
                    ' the previous decorrenza, starting again from a lower bound of zero.
                    saldo_temp = saldo_temp - limite_inf

                    'controlla se esistono ulteriori quote precedenti alla prima data considerata
                    ultimo_costo = indice_costo_inf - 1
                Loop
                ' Balance still left after the earliest decorrenza becomes orphan numbers for
                ' this chunk.
                incremento_costo_saldo += saldo_temp * decorrenze_costo_plus(indice_costo_plus)
            Next indice_costo_plus
        Catch exc_overflow As System.OverflowException
            MsgBox("Errore di overflow: la procedura di calcolo bancario non è andata a buon fine.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, stringhe_messaggi.MSG0x0000)
        Catch exc As Exception
            MsgBox("Errore di runtime: la procedura di calcolo bancario non è andata a buon fine.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, stringhe_messaggi.MSG0x0000)
        End Try
        If decorrenze_costo_plus.Count > 0 Then
            decorrenze_costo_plus.Clear()
            valute_costo_plus.Clear()
        End If
        decorrenze_costo_plus = Nothing
        valute_costo_plus = Nothing
        Return incremento_costo_saldo
    End Function

    ''' <summary>
    ''' Splits saldo_globale into saldo_intra and saldo_extra, guided by the two weights. Except
    ''' where the weights are copied as they are, the two parts always add up to saldo_globale.
    ''' </summary>
    Public Shared Sub AggiustaRipartizione(ByVal saldo_globale As Int64, ByVal intra_weight As Double, ByVal extra_weight As Double, ByRef saldo_intra As Int64, ByRef saldo_extra As Int64, Optional ByVal mantieni_pesi_anomali As Boolean = False)
        'AggiustaRipartizione serve ad equilibrare gli interessi intra_fido con quelli extra_fido, in modo da recuperare
        'differenze sospette di arrotondamento, e mantenere la coerenza algebrica
        If (((intra_weight + extra_weight) < 0.0) And (saldo_globale > 0)) OrElse (((intra_weight + extra_weight) > 0.0) And (saldo_globale < 0)) Then
            'l'arrotondamento ha portato il saldo intra_fido e quello extra_fido dalla stessa parte dello zero, per cui non c'e' modo 
            'di soddisfare l'uguaglianza.
            'per salvare l'uguaglianza, si reinveste totalmente sul saldo intra_fido
            If (mantieni_pesi_anomali) Then
                saldo_intra = CLng(intra_weight)
                saldo_extra = CLng(extra_weight)
            Else
                saldo_intra = saldo_globale
                saldo_extra = 0
            End If
        ElseIf (Math.Abs(intra_weight - extra_weight) <= 100000.0) Then
            'spartisci sostanzialmente in due parti
            saldo_intra = CLng(saldo_globale / 2.0)
            saldo_extra = saldo_globale - saldo_intra
        ElseIf (mantieni_pesi_anomali) AndAlso (Math.Abs(saldo_globale) > 100000) AndAlso (Math.Abs(intra_weight + extra_weight - saldo_globale) > 0.1 * Math.Abs(saldo_globale)) Then
            'riconversione di valori di peso discordanti con la logica non lineare
            saldo_intra = CLng(intra_weight)
            saldo_extra = CLng(extra_weight)
        ElseIf extra_weight = 0 Then
            'evita instabilita' di allocazione, in caso di peso nullo del saldo extra_fido
            saldo_extra = 0
            ' The zero-weight branches are reached only when the weights differ by more than
            ' 100000.
            saldo_intra = saldo_globale
        ElseIf intra_weight = 0 Then
            'evita instabilita' di allocazione, in caso di peso nullo del saldo intra_fido
            saldo_intra = 0
            saldo_extra = saldo_globale
        ElseIf (Math.Abs(intra_weight + extra_weight) <= 100000.0) Then
            'come sopra, evita instabilita' di allocazione, in caso di elevati numeri di interessi
            If extra_weight <= intra_weight Then
                ' Here the weights differ by more than 100000 but sum to at most 100000 in
                ' size, so they have opposite signs. The smaller weight is added to half the
                ' total. Example: total 1000 with weights 150000 and -120000 gives saldo_extra
                ' -119500 and saldo_intra 120500.
                saldo_extra = CLng(saldo_globale / 2.0 + extra_weight)
                saldo_intra = saldo_globale - saldo_extra
            Else
                saldo_intra = CLng(saldo_globale / 2.0 + intra_weight)
                saldo_extra = saldo_globale - saldo_intra
            End If
        Else
            'mantieni il rapporto tra il saldo intra_fido e quello extra_fido il piu' possibile
            saldo_intra = CLng(intra_weight * (saldo_globale / (intra_weight + extra_weight)))
            saldo_extra = saldo_globale - saldo_intra
        End If
    End Sub

    Private Sub RipartisciSpeseIntraExtra(ByVal saldo_globale As Int64, valore_MS As Int64, data_MS As Date, ByVal lista_fidi As List(Of riga_condizioni_competenza), ByRef saldo_intra As Int64, ByRef saldo_extra As Int64)
        'RipartisciSpeseIntraExtra determina i saldi intra ed extra fido, in base alla posizione della data MS ed al supero del fido

        If IsNothing(lista_fidi) OrElse (lista_fidi.Count = 0) OrElse (saldo_globale <= 0) Then
            'nessun fido considerato e/o gestito: quindi e' tutto da considerarsi Tasso_Intra per la parte a debito
            saldo_intra = saldo_globale
            ' A zero or credit total goes wholly within the limit.
            saldo_extra = 0
        Else
            Dim fido_in_vigore As Int64

            If Not dati_ricalcolo.IsExtraFido(lista_fidi, data_MS, valore_MS, fido_in_vigore) Then
                'il saldo intra_fido maggiormente sforato e' minore del MS: quindi e' tutto da considerarsi Tasso_Intra
                saldo_intra = saldo_globale
                saldo_extra = 0
            Else
                ' The within-limit part is the share of the maximum overdraft returned by
                ' IsExtraFido in fido_in_vigore. Example: total 900, MS 3000 and
                ' fido_in_vigore 1000 give 300 within and 600 beyond.
                saldo_intra = CLng(saldo_globale * (fido_in_vigore / valore_MS))
                saldo_extra = saldo_globale - saldo_intra
            End If
        End If
    End Sub

    Public Shared Sub Aggiorna_liquidazioni(ByVal dettagli_competenze As dettagli_competenze, ByVal liquidazione As tipo_liquidazione_antergata, ByVal anno As Integer, ByVal quarto As Byte, ByVal LUT(,) As Double, ByVal IsAntergato As Boolean)
        ' LUT rows are years counted from 1900, and columns are quarters 1 to 4 stored at 0 to
        ' 3. A year or quarter outside the array bounds throws. The value read is what an
        ' earlier call stored for the same quarter, or the array's initial value.
        dettagli_competenze.interessi_precedenti_liquidati = LUT(anno - ANNO_OFFSET, quarto - 1)

        ' And binds tighter than Or, so each line is one case. The stored total is replaced
        ' and only the difference is charged when IsAntergato is False, under
        ' saldo_precedenti, under solo_guadagno_banca when the new total is higher, or under
        ' solo_guadagno_cliente when it is lower. Example: stored 120.0 and new 150.0 under
        ' solo_guadagno_banca give LUT 150.0 and interessi_competenza 30.0.
        If (IsAntergato And liquidazione = tipo_liquidazione_antergata.saldo_precedenti) Or
           (IsAntergato And liquidazione = tipo_liquidazione_antergata.solo_guadagno_banca) And dettagli_competenze.interessi_totali > dettagli_competenze.interessi_precedenti_liquidati Or
           (IsAntergato And liquidazione = tipo_liquidazione_antergata.solo_guadagno_cliente) And dettagli_competenze.interessi_totali < dettagli_competenze.interessi_precedenti_liquidati Or
           Not IsAntergato Then
            LUT(anno - ANNO_OFFSET, quarto - 1) = dettagli_competenze.interessi_totali
            dettagli_competenze.interessi_competenza = dettagli_competenze.interessi_totali - dettagli_competenze.interessi_precedenti_liquidati
        ElseIf (IsAntergato And liquidazione = tipo_liquidazione_antergata.solo_guadagno_banca) Or (IsAntergato And liquidazione = tipo_liquidazione_antergata.solo_guadagno_cliente) Or (IsAntergato And liquidazione = tipo_liquidazione_antergata.non_liquidare) Then
            ' These modes land here only when the branch above did not match, so nothing is
            ' charged and LUT keeps the stored total. Example: stored 120.0 and new 150.0
            ' under solo_guadagno_cliente give 0.0. With IsAntergato True, any mode not listed
            ' matches no branch and leaves interessi_competenza as it was.
            dettagli_competenze.interessi_competenza = 0.0
        ElseIf IsAntergato And liquidazione = tipo_liquidazione_antergata.aggiungi_sempre Then
            ' aggiungi_sempre charges the whole new total and adds it on top of the stored one
            ' instead of replacing it.
            LUT(anno - ANNO_OFFSET, quarto - 1) += dettagli_competenze.interessi_totali
            dettagli_competenze.interessi_competenza = dettagli_competenze.interessi_totali
        End If
    End Sub
#End Region

#Region " Variabili "
#End Region

End Class
