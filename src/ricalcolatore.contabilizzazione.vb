' Recomputes one quarter's interest, commission (CMS) and fee postings and rebuilds the daily
' running balance ("scalare") behind them. contabilizza_periodo cuts the account's movements at
' the quarter's end and finds how many earlier periods those movements reach into. For each of
' those periods, oldest first, a Crea_scalare_periodo_* builder turns the movements into balance
' rows, and calcolatore_banca computes the competences from those rows. The competences are summed
' per type and drive the final capitalizations. Every FindLastIndex predicate reads the shared
' comparatore.data_confronto, so it is assigned right before each search.
Imports System.Math

Partial Public Class ricalcolatore
    Implements IDisposable

#Region " Private members "

    ' Parametri per il ricalcolo.

    ' Dati iniziali.

    ' Riporto competenze.


#End Region

#Region " Private methods "

    ''' <summary>
    ''' Ricontabilizza gli interessi creditori, debitori e scalari per un determinato periodo.
    ''' </summary>
    ''' <param name="lista_periodi_corrente">Lista dei periodi corrente.</param>
    ''' <param name="index_periodo">Indice del periodo da contabilizzare.</param>
    ''' <param name="lista_trimestri">Lista completa dei trimestri del conto.</param>
    ''' <param name="index_trimestre">Indice del trimestre di ricalcolo nella lista completa dei trimestri del conto.</param>
    ''' <param name="ultima_data_possibile">Ultima data possibile per le contabilizzazioni.</param>
    ''' <param name="contabilizza_Deb">Flag che indica se devono essere contabilizzati gli interessi debitori.</param>
    ''' <param name="contabilizza_Cred">Flag che indica se devono essere contabilizzati gli interessi creditori.</param>
    ''' <param name="contabilizza_CMS">Flag che indica se devono essere contabilizzati gli interessi della CMS.</param>
    ''' <param name="contabilizza_Spese">Flag che indica se devono essere contabilizzate le spese.</param>
    Private Sub contabilizza_periodo(ByVal lista_periodi_corrente As List(Of dati_periodo), ByVal index_periodo As Integer, ByVal lista_trimestri As List(Of dati_trimestre), _
                                     ByVal index_trimestre As Integer, ByVal ultima_data_possibile As Date, ByVal contabilizza_Deb As Boolean, ByVal contabilizza_Cred As Boolean, _
                                     ByVal contabilizza_CMS As Boolean, ByVal contabilizza_Spese As Boolean, ByRef l_credito_imposta As Integer, ByRef l_orfani_cred As Boolean, _
                                     ByRef l_orfani_deb As Boolean, ByRef l_orfani_CMS As Boolean, Optional ByVal saldo_globale_spese As Long = 0, _
                                     Optional ByVal saldo_globale_creditori_lordi As Long = 0, Optional ByVal mantieni_creditori As Boolean = False)

        ' Capitalization year, quarter and date for this posting. They come from the period unless
        ' its capitalization end falls after ultima_data_possibile; then they are derived from
        ' that limit date.
        Dim l_anno_capital As Integer
        Dim l_data_calcolo_capital As Date
        Dim l_quarto_capital As Byte

        ' Largest overdraft and its date. Each builder call resets valore_MS and rewrites both, so
        ' the CMS calculation and the debit usury data in the same loop pass see the values of the
        ' period just rebuilt.
        Dim l_valore_MS As Long
        Dim l_data_MS As Date
        ' Intra and extra shares of the fee total used for the fee capitalizations. Without
        ' m_calcola_extra only the intra share is set, to -saldo_globale_spese. Otherwise
        ' AggiustaRipartizione fills both.
        Dim MS_decr_uso_plafond As Long
        Dim usura_spese_extra_previsto As Long

        ' finale_anno_contabile and finale_quarto_contabile receive the period's starting year and
        ' quarter. anno_iniziale_contabile and quarto_finale_contabile receive the year and
        ' quarter of the target quarter. Every capitalization call below passes them in that
        ' order.
        Dim finale_anno_contabile As Integer
        Dim finale_quarto_contabile As Byte
        Dim anno_iniziale_contabile As Integer
        Dim quarto_finale_contabile As Byte

        ' Stays Nothing when the movement rebuild block is skipped, which is why the cleanup at
        ' the end checks it before clearing.
        Dim l_sub_movimenti_trimestre As List(Of riga_movimenti) = Nothing

        ' Estrazione dei dati limite per la capitalizzazione.
        Dim trimestre As dati_trimestre = lista_trimestri(index_trimestre)
        ' One running total per competence type, summed over every period processed in the loop.
        ' They start empty, so a type whose flag is off adds nothing, and its capitalization step
        ' is skipped anyway.
        Dim comp_globale_deb As New dati_competenze
        Dim comp_globale_creditori As New dati_competenze
        Dim comp_globale_CMS As New dati_competenze

        ' Estrande capitalizzazione e inizio/fine competenze dal periodo; estrande anno/quarto
        ' e data

        With lista_periodi_corrente(index_periodo)
            ' Comparing a Date with Nothing compares it with the default Date value. forced_date
            ' therefore wins only when it is later than that default; otherwise the end comes from
            ' the period's capitalization year and quarter.
            If .forced_date > Nothing Then
                l_data_calcolo_capital = .forced_date
            Else
                l_data_calcolo_capital = calcolatore_banca.data_fine_capitalizzazione(.anno_capital, .quarto_capital)
            End If
            ' Capitalization never goes past ultima_data_possibile. When the derived date is
            ' later, the date is clamped to the limit and the year and quarter are looked up from
            ' the clamped date rather than taken from the period.
            If l_data_calcolo_capital <= ultima_data_possibile Then
                l_anno_capital = .anno_capital
                l_quarto_capital = .quarto_capital
            Else
                l_data_calcolo_capital = ultima_data_possibile
                calcolatore_banca.trova_trimestre_capitalizzazione(l_data_calcolo_capital, l_anno_capital, l_quarto_capital)
            End If
            finale_anno_contabile = .anno_iniziale
            finale_quarto_contabile = .quarto_iniziale
            anno_iniziale_contabile = trimestre.anno
            quarto_finale_contabile = trimestre.quarto
        End With

        ' Seleziona quali movimenti verranno usati nell'analisi per il trimestre indicato.
        If contabilizza_Deb Or contabilizza_CMS Or (contabilizza_Cred And (Not mantieni_creditori)) Then
            ' The rebuild runs only when debit, CMS or recomputed credit interest is requested.
            ' With only kept credits (mantieni_creditori), it is skipped and just the
            ' capitalization steps below run. The first cut uses operation dates, bounded by the
            ' target quarter's solar end, clamped to ultima_data_possibile.
            comparatore.data_confronto = dati_trimestre.data_fine_solare(anno_iniziale_contabile, quarto_finale_contabile)
            If comparatore.data_confronto > ultima_data_possibile Then
                comparatore.data_confronto = ultima_data_possibile
            End If
            ' FindLastIndex returns -1 when nothing matches, so indice_finale can be -1. The count
            ' checks below then yield empty lists instead of a GetRange call with a negative
            ' count.
            Dim indice_finale As Integer = m_movimenti_complessivi.FindLastIndex(AddressOf comparatore.OperazioneMovimentiNonSuccessiva)
            ' Lower bound of the window: the solar start of the period being recalculated, not of
            ' the target quarter.
            comparatore.data_confronto = dati_trimestre.data_inizio_solare(finale_anno_contabile, finale_quarto_contabile)

            ' Adding 1 to the last index matched by OperazioneMovimentiPrecedente gives the first
            ' index after it, and 0 when nothing matches. The window is
            ' index_periodo_solare..indice_finale of m_movimenti_complessivi.
            Dim index_periodo_solare As Integer = m_movimenti_complessivi.FindLastIndex(AddressOf comparatore.OperazioneMovimentiPrecedente) + 1

            l_sub_movimenti_trimestre = New List(Of riga_movimenti)
            ' An empty or inverted range leaves the list empty, and the backward period walk below
            ' is then skipped.
            If indice_finale - index_periodo_solare + 1 > 0 Then
                l_sub_movimenti_trimestre.AddRange(m_movimenti_complessivi.GetRange(index_periodo_solare, indice_finale - index_periodo_solare + 1))
            End If

            ' Scorre dal periodo corrente verso il basso fino a che una rata non ha la data
            ' inferiore al suo inizio contabile.

            Dim index_per_temp As Integer = index_periodo ' Indice di partenza.

            ' This first pass only needs the earliest date of the window under the account's
            ' ordering: the list is sorted, element 0 is read, and the list is cleared.
            ' index_per_temp then moves back while that date precedes the accounting start of the
            ' period it points at. Movements reaching into earlier periods therefore force those
            ' periods to be rebuilt too; the walk stops at 0.
            If l_sub_movimenti_trimestre.Count > 0 Then

                ' Primo passaggio: recupero del saldo.
                Dim d_ini_min As Date
                ' Stabilisce, in memoria, il tipo di sort sulla lista di operazioni a seconda dell'ordinamento prestabilito.
                If m_parametri.ordinamento_data = tipo_ordinamento_data.data_valuta Then
                    l_sub_movimenti_trimestre.Sort(AddressOf comparatore.ComparaMovimentiByDataValuta)
                    d_ini_min = l_sub_movimenti_trimestre(0).valuta
                ElseIf m_parametri.ordinamento_data = tipo_ordinamento_data.data_disponibilità Then
                    l_sub_movimenti_trimestre.Sort(AddressOf comparatore.ComparaMovimentiByDataDisponibilità)
                    d_ini_min = l_sub_movimenti_trimestre(0).data_disponibilità
                ElseIf m_parametri.ordinamento_data = tipo_ordinamento_data.data_operazione Then
                    l_sub_movimenti_trimestre.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazione)
                    d_ini_min = l_sub_movimenti_trimestre(0).data
                Else
                    ' Every date-dependent step repeats this three-way dispatch on
                    ' ordinamento_data and throws NotSupportedException for any other value. A new
                    ' ordering has to be added to each such chain.
                    Throw New NotSupportedException("Ricalcolatore.contabilizza_periodo(): Unknown ordinamento_data type.")
                End If

                ' Scorre i periodi all'indietro fino a che la data delle rata è inferiore alla data iniziale di uno dei periodi.
                While index_per_temp > 0 AndAlso DateTime.Compare(d_ini_min, dati_trimestre.data_inizio_contabile(lista_periodi_corrente(index_per_temp).anno_iniziale, lista_periodi_corrente(index_per_temp).quarto_iniziale)) < 0
                    ' Example: with index_periodo = 5 and the earliest date inside period 3, the
                    ' test passes against periods 5 and 4 and fails against 3. Periods 3 to 5 are
                    ' rebuilt.
                    index_per_temp -= 1
                End While
                l_sub_movimenti_trimestre.Clear()

            End If

            l_sub_movimenti_trimestre = Nothing

            ' Preleva i movimenti validi per il calcolo dei saldi al 2° e successivo passaggio.
            l_sub_movimenti_trimestre = New List(Of riga_movimenti)
            ' The second list takes every movement from index 0 up to the operation-date cut, not
            ' just the window. Movements of earlier periods are thus available when those periods
            ' are rebuilt. With indice_finale = -1 the range is empty.
            l_sub_movimenti_trimestre.AddRange(m_movimenti_complessivi.GetRange(0, indice_finale + 1))
            ' Stabilisce, in memoria, il tipo di sort sulla lista di operazioni a seconda dell'ordinamento prestabilito.
            ' Pre-ordina la lista dell'intero trimestre in base all'ordinamento previsto per il conto.
            ' Gli ordinamenti (per data operazione, valuta o disponibilita') vengono fatti in ordine crescente.
            If m_parametri.ordinamento_data = tipo_ordinamento_data.data_valuta Then
                ' saldi_CMS picks the comparer in each branch. In the non-valuta_scalare modes the
                ' builders test the overdraft after every single movement, so the order these
                ' comparers give to movements of one date can change valore_MS.
                If m_parametri.saldi_CMS = tipo_saldi_CMS.prima_avere Then
                    l_sub_movimenti_trimestre.Sort(AddressOf comparatore.ComparaMovimentiByDataValutaPrimaAvereRettRicalc)
                ElseIf m_parametri.saldi_CMS = tipo_saldi_CMS.prima_dare Then
                    l_sub_movimenti_trimestre.Sort(AddressOf comparatore.ComparaMovimentiByDataValutaPrimaDareRettRicalc)
                Else
                    l_sub_movimenti_trimestre.Sort(AddressOf comparatore.ComparaMovimentiByDataValuta)
                End If
            ElseIf m_parametri.ordinamento_data = tipo_ordinamento_data.data_disponibilità Then
                If m_parametri.saldi_CMS = tipo_saldi_CMS.prima_avere Then
                    l_sub_movimenti_trimestre.Sort(AddressOf comparatore.ComparaMovimentiByDataDisponibilitàPrimaAvereRettRicalc)
                ElseIf m_parametri.saldi_CMS = tipo_saldi_CMS.prima_dare Then
                    l_sub_movimenti_trimestre.Sort(AddressOf comparatore.ComparaMovimentiByDataDisponibilitàPrimaDareRettRicalc)
                Else
                    l_sub_movimenti_trimestre.Sort(AddressOf comparatore.ComparaMovimentiByDataDisponibilità)
                End If
            ElseIf m_parametri.ordinamento_data = tipo_ordinamento_data.data_operazione Then
                If m_parametri.saldi_CMS = tipo_saldi_CMS.prima_avere Then
                    l_sub_movimenti_trimestre.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazionePrimaAvereRettRicalc)
                ElseIf m_parametri.saldi_CMS = tipo_saldi_CMS.prima_dare Then
                    l_sub_movimenti_trimestre.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazionePrimaDareRettRicalc)
                Else
                    l_sub_movimenti_trimestre.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazione)
                End If
            Else
                Throw New NotSupportedException("Ricalcolatore.contabilizza_periodo(): Unknown ordinamento_data type.")
            End If

            ' Pre-ordina la lista col solo trimestre.
            ' Cerca la data fine dopo l'ultima rata da considerare.
            comparatore.data_confronto = dati_trimestre.data_fine_contabile(anno_iniziale_contabile, quarto_finale_contabile)
            ' Second cut, now on the configured date. Everything after the target quarter's
            ' accounting end is dropped, and all earlier movements stay.
            If m_parametri.ordinamento_data = tipo_ordinamento_data.data_valuta Then
                indice_finale = l_sub_movimenti_trimestre.FindLastIndex(AddressOf comparatore.ValutaMovimentiNonSuccessiva)
            ElseIf m_parametri.ordinamento_data = tipo_ordinamento_data.data_disponibilità Then
                indice_finale = l_sub_movimenti_trimestre.FindLastIndex(AddressOf comparatore.DisponibilitàMovimentiNonSuccessiva)
            ElseIf m_parametri.ordinamento_data = tipo_ordinamento_data.data_operazione Then
                indice_finale = l_sub_movimenti_trimestre.FindLastIndex(AddressOf comparatore.OperazioneMovimentiNonSuccessiva)
            Else
                Throw New NotSupportedException("Ricalcolatore.contabilizza_periodo(): Unknown ordinamento_data type.")
            End If
            ' When nothing qualifies, indice_finale is -1 and the expression equals Count, so
            ' RemoveRange(0, Count) empties the list. When the last element already qualifies, the
            ' expression is 0 and nothing is removed.
            If l_sub_movimenti_trimestre.Count - indice_finale - 1 > 0 Then
                l_sub_movimenti_trimestre.RemoveRange(indice_finale + 1, l_sub_movimenti_trimestre.Count - indice_finale - 1) ' Lascia anche i pegressi.
            End If

            ' Effettua il calcolo sul periodo selezionato a partire da quello con data iniziale più vecchia fino a quello corrente.
            Dim saldo_scalare_per_precedente As Long
            Dim Scalare_periodo As List(Of riga_scalare) = Nothing
            Dim valuta_per_iniziale As Date
            Dim l_quarto_fine_temp As Byte
            Dim l_anno_fine_temp As Integer

            ' Oldest period first. Each period opens with the previous period's
            ' saldo_scalare_finale, which the end of this loop rewrites, so a later period starts
            ' from the freshly rebuilt closing balance. The first period in the list opens at 0.
            For periodo_temp = index_per_temp To index_periodo
                If periodo_temp > 0 Then
                    saldo_scalare_per_precedente = lista_periodi_corrente(periodo_temp - 1).saldo_scalare_finale
                Else
                    saldo_scalare_per_precedente = 0
                End If

                With lista_periodi_corrente(periodo_temp)
                    ' For the period being recalculated the end is the quarter of trimestre;
                    ' earlier periods end at their own anno_finale and quarto_finale.
                    If periodo_temp = index_periodo Then
                        l_anno_fine_temp = anno_iniziale_contabile
                        l_quarto_fine_temp = quarto_finale_contabile
                    Else
                        l_anno_fine_temp = .anno_finale
                        l_quarto_fine_temp = .quarto_finale
                    End If
                    ' If the period's solar end is within ultima_data_possibile, the movement cut
                    ' uses the accounting end and the balance runs to the solar end. Otherwise
                    ' both use ultima_data_possibile; DateAdd with 0 days returns the same date.
                    valuta_per_iniziale = dati_trimestre.data_fine_solare(l_anno_fine_temp, l_quarto_fine_temp)
                    If valuta_per_iniziale <= ultima_data_possibile Then
                        comparatore.data_confronto = dati_trimestre.data_fine_contabile(l_anno_fine_temp, l_quarto_fine_temp)
                    Else
                        comparatore.data_confronto = ultima_data_possibile
                        valuta_per_iniziale = DateAdd(DateInterval.Day, 0, ultima_data_possibile)
                    End If

                    If m_parametri.ordinamento_data = tipo_ordinamento_data.data_valuta Then
                        ' indice_finale must be taken now, while data_confronto still holds the
                        ' end bound; the next assignment replaces it.
                        indice_finale = l_sub_movimenti_trimestre.FindLastIndex(AddressOf comparatore.ValutaMovimentiNonSuccessiva)
                    ElseIf m_parametri.ordinamento_data = tipo_ordinamento_data.data_disponibilità Then
                        indice_finale = l_sub_movimenti_trimestre.FindLastIndex(AddressOf comparatore.DisponibilitàMovimentiNonSuccessiva)
                    ElseIf m_parametri.ordinamento_data = tipo_ordinamento_data.data_operazione Then
                        indice_finale = l_sub_movimenti_trimestre.FindLastIndex(AddressOf comparatore.OperazioneMovimentiNonSuccessiva)
                    Else
                        Throw New NotSupportedException("Ricalcolatore.contabilizza_periodo(): Unknown ordinamento_data type.")
                    End If

                    ' data_confronto now becomes the period's accounting start. That value is what
                    ' the builder below receives as its starting date.
                    comparatore.data_confronto = dati_trimestre.data_inizio_contabile(.anno_iniziale, .quarto_iniziale)
                    If m_parametri.ordinamento_data = tipo_ordinamento_data.data_valuta Then
                        index_periodo_solare = l_sub_movimenti_trimestre.FindLastIndex(AddressOf comparatore.ValutaMovimentiPrecedente) + 1
                    ElseIf m_parametri.ordinamento_data = tipo_ordinamento_data.data_disponibilità Then
                        index_periodo_solare = l_sub_movimenti_trimestre.FindLastIndex(AddressOf comparatore.DisponibilitàMovimentiPrecedente) + 1
                    ElseIf m_parametri.ordinamento_data = tipo_ordinamento_data.data_operazione Then
                        index_periodo_solare = l_sub_movimenti_trimestre.FindLastIndex(AddressOf comparatore.OperazioneMovimentiPrecedente) + 1
                    Else
                        Throw New NotSupportedException("Ricalcolatore.contabilizza_periodo(): Unknown ordinamento_data type.")
                    End If

                    ' The period's movements lie between the first one at or after the accounting
                    ' start and the last one within the end bound. An empty list still goes to the
                    ' builder: the valuta and disponibilità builders then return a single row
                    ' carrying the opening balance.
                    Dim l_sub_movimenti_periodo As New List(Of riga_movimenti)
                    If indice_finale - index_periodo_solare + 1 > 0 Then
                        l_sub_movimenti_periodo.AddRange(l_sub_movimenti_trimestre.GetRange(index_periodo_solare, indice_finale - index_periodo_solare + 1))
                    End If

                    ' Ricostruisce lo scalare all'interno del periodo.
                    If m_parametri.ordinamento_data = tipo_ordinamento_data.data_valuta Then
                        ' The builder gets the opening balance, the accounting start and
                        ' valuta_per_iniziale as end date. It returns the balance rows in
                        ' Scalare_periodo and the period's overdraft peak in l_valore_MS and
                        ' l_data_MS.
                        Crea_scalare_periodo_valuta(Scalare_periodo, l_sub_movimenti_periodo, _
                                    saldo_scalare_per_precedente, comparatore.data_confronto, valuta_per_iniziale, _
                                    l_valore_MS, l_data_MS, m_parametri.saldi_CMS)
                    ElseIf m_parametri.ordinamento_data = tipo_ordinamento_data.data_disponibilità Then
                        Crea_scalare_periodo_disponibilità(Scalare_periodo, l_sub_movimenti_periodo, _
                                    saldo_scalare_per_precedente, comparatore.data_confronto, valuta_per_iniziale, _
                                    l_valore_MS, l_data_MS, m_parametri.saldi_CMS)
                    ElseIf m_parametri.ordinamento_data = tipo_ordinamento_data.data_operazione Then
                        Crea_scalare_periodo_operazione(Scalare_periodo, l_sub_movimenti_periodo, _
                                    saldo_scalare_per_precedente, comparatore.data_confronto, valuta_per_iniziale, _
                                    l_valore_MS, l_data_MS, m_parametri.saldi_CMS)
                    Else
                        Throw New NotSupportedException("Ricalcolatore.contabilizza_periodo(): Unknown ordinamento_data type.")
                    End If

                    ' Crea la competenza complessiva (la somma algebrica delle competenze parziali) e la dà in uscita.
                    Dim competenze_ricalcolo_preesistente As Boolean = False
                    ' A stored competence is reused only when all six keys match: start, end and
                    ' capitalization year and quarter. Otherwise the reference is still Nothing
                    ' going into Calcola_Interessi, and the lines after the calls write to its
                    ' fields. At least one call made in this pass must therefore leave it set.
                    Dim dati_competenze_ricalcolo As dati_competenze = Nothing
                    For Each competenza_temp As dati_competenze In trimestre.lista_competenze_ricalcolo
                        If competenza_temp.anno_iniziale = .anno_iniziale And competenza_temp.quarto_iniziale = .quarto_iniziale _
                               And competenza_temp.anno_finale = l_anno_fine_temp And competenza_temp.quarto_finale = l_quarto_fine_temp _
                               And competenza_temp.anno_capital = l_anno_capital And competenza_temp.quarto_capital = l_quarto_capital Then
                            dati_competenze_ricalcolo = competenza_temp
                            competenze_ricalcolo_preesistente = True
                            Exit For
                        End If
                    Next

                    If contabilizza_Deb Then
                        ' All enabled types are computed from the same balance rows, each with its
                        ' own rate table. Only the CMS call also receives the overdraft peak.
                        ' Credit interest always gets False for the extra part, while debit and
                        ' CMS follow m_calcola_extra. The l_orfani_* flags are passed through to
                        ' the caller.
                        calcolatore_banca.Calcola_Interessi(dati_competenze_ricalcolo, tipo_competenza.tasso_debito, Scalare_periodo, m_master_tassi_debito, _
                                        m_calcolatore_banca.parametri.offset_decorrenza, m_calcola_extra, l_orfani_deb)
                    End If
                    If contabilizza_CMS Then
                        calcolatore_banca.Calcola_Interessi(dati_competenze_ricalcolo, tipo_competenza.CMS, Scalare_periodo, m_master_CMS, _
                                       m_calcolatore_banca.parametri.offset_decorrenza, m_calcola_extra, l_orfani_CMS, l_valore_MS, l_data_MS)
                    End If
                    If contabilizza_Cred Then
                        calcolatore_banca.Calcola_Interessi(dati_competenze_ricalcolo, tipo_competenza.tasso_credito, Scalare_periodo, m_master_tassi_credito, _
                                        m_calcolatore_banca.parametri.offset_decorrenza, False, l_orfani_cred)
                    End If

                    ' (Ri)Inizializzazione della competenza_residua.
                    If Not competenze_ricalcolo_preesistente Then
                        ' Keys are written only on a new entry, after the interest calls. A reused
                        ' entry keeps the keys it was matched on.
                        dati_competenze_ricalcolo.anno_iniziale = .anno_iniziale
                        dati_competenze_ricalcolo.quarto_iniziale = .quarto_iniziale
                        dati_competenze_ricalcolo.anno_finale = l_anno_fine_temp
                        dati_competenze_ricalcolo.quarto_finale = l_quarto_fine_temp
                        dati_competenze_ricalcolo.anno_capital = l_anno_capital
                        dati_competenze_ricalcolo.quarto_capital = l_quarto_capital
                    End If

                    ' The last argument is True for every period except the current one, telling
                    ' Aggiorna_liquidazioni whether the period is an earlier one. The LUT
                    ' arguments are class members, so their content carries across calls.
                    If contabilizza_Deb Then
                        ' Aggiorna le liquidazioni su debitori per il periodo appena ricalcolato.
                        calcolatore_banca.Aggiorna_liquidazioni(dati_competenze_ricalcolo.dettagli_debitori, m_parametri.liquidazione_debitori, dati_competenze_ricalcolo.anno_finale, dati_competenze_ricalcolo.quarto_finale, debitori_precedenti_LUT, periodo_temp <> index_periodo)
                        If m_calcola_extra Then
                            calcolatore_banca.Aggiorna_liquidazioni(dati_competenze_ricalcolo.dettagli_debitori_extra, m_parametri.liquidazione_debitori, dati_competenze_ricalcolo.anno_finale, dati_competenze_ricalcolo.quarto_finale, debitori_precedenti_extra_LUT, periodo_temp <> index_periodo)
                        End If
                        ' Fa la somma algebrica delle competenze per tutti i suoi sottoperiodi componenti.
                        comp_globale_deb.somma_competenza(dati_competenze_ricalcolo)
                        ' Imposta i dati di usura.
                        If periodo_temp = index_periodo Then
                            trimestre.Imposta_dati_usura_ricalcolo_Debitori(dati_competenze_ricalcolo, l_valore_MS, VALUTA_EURO)
                        Else
                            ' Usury data go to the quarter whose year and quarter match the
                            ' period's end. The current period writes to trimestre; an earlier one
                            ' searches backwards from index_trimestre - 1 and stops at the first
                            ' match. With no match nothing is written.
                            For index_tri_temp As Integer = index_trimestre - 1 To 0 Step -1
                                If lista_trimestri(index_tri_temp).anno = l_anno_fine_temp And lista_trimestri(index_tri_temp).quarto = l_quarto_fine_temp Then
                                    lista_trimestri(index_tri_temp).Imposta_dati_usura_ricalcolo_Debitori(dati_competenze_ricalcolo, l_valore_MS, VALUTA_EURO)
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    ' Same sequence as for debits, applied to the CMS details; the CMS usury data
                    ' take no overdraft value.
                    If contabilizza_CMS Then
                        ' Aggiorna le liquidazioni per CMS per il periodo appena ricalcolato.
                        calcolatore_banca.Aggiorna_liquidazioni(dati_competenze_ricalcolo.dettagli_CMS, m_parametri.liquidazione_CMS, dati_competenze_ricalcolo.anno_finale, dati_competenze_ricalcolo.quarto_finale, CMS_precedenti_LUT, periodo_temp <> index_periodo)
                        If m_calcola_extra Then
                            calcolatore_banca.Aggiorna_liquidazioni(dati_competenze_ricalcolo.dettagli_CMS_extra, m_parametri.liquidazione_CMS, dati_competenze_ricalcolo.anno_finale, dati_competenze_ricalcolo.quarto_finale, CMS_precedenti_extra_LUT, periodo_temp <> index_periodo)
                        End If
                        ' Fa la somma algebrica delle competenze per tutti i suoi sottoperiodi componenti.
                        comp_globale_CMS.somma_competenza(dati_competenze_ricalcolo)
                        ' Imposta i dati di usura.
                        If periodo_temp = index_periodo Then
                            trimestre.Imposta_dati_usura_ricalcolo_CMS(dati_competenze_ricalcolo, VALUTA_EURO)
                        Else
                            For index_tri_temp As Integer = index_trimestre - 1 To 0 Step -1
                                If lista_trimestri(index_tri_temp).anno = l_anno_fine_temp And lista_trimestri(index_tri_temp).quarto = l_quarto_fine_temp Then
                                    lista_trimestri(index_tri_temp).Imposta_dati_usura_ricalcolo_CMS(dati_competenze_ricalcolo, VALUTA_EURO)
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    ' Credits update only their liquidations and the credit total; no usury data
                    ' are set for them.
                    If contabilizza_Cred Then
                        calcolatore_banca.Aggiorna_liquidazioni(dati_competenze_ricalcolo.dettagli_creditori, m_parametri.liquidazione_creditori, dati_competenze_ricalcolo.anno_finale, dati_competenze_ricalcolo.quarto_finale, creditori_precedenti_LUT, periodo_temp <> index_periodo)
                        comp_globale_creditori.somma_competenza(dati_competenze_ricalcolo)
                    End If

                    ' Aggiunge le competenze ricalcolate (se nuove) alla lista.
                    If Not competenze_ricalcolo_preesistente Then trimestre.Aggiungi_competenze_ricalcolo(dati_competenze_ricalcolo)
                    ' Competences of earlier periods are also added to the target quarter's list.
                    ' That is the list the six-key lookup above searches, so a later run can find
                    ' and reuse them.
                    trimestre.competenze_ricalcolo_valide = True

                    dati_competenze_ricalcolo = Nothing

                    ' Svuota lo scalare.
                    If Scalare_periodo.Count > 0 Then
                        ' The closing balance is the last row's cumulative balance. If the builder
                        ' returned no rows, the previous period's closing balance carries over, or
                        ' 0 for the first period.
                        lista_periodi_corrente(periodo_temp).saldo_scalare_finale = Scalare_periodo(Scalare_periodo.Count - 1).saldi
                        Scalare_periodo.Clear()
                    ElseIf periodo_temp > 0 Then
                        lista_periodi_corrente(periodo_temp).saldo_scalare_finale = lista_periodi_corrente(periodo_temp - 1).saldo_scalare_finale
                    Else
                        lista_periodi_corrente(periodo_temp).saldo_scalare_finale = 0
                    End If
                    Scalare_periodo = Nothing

                    If l_sub_movimenti_periodo.Count > 0 Then l_sub_movimenti_periodo.Clear()
                    l_sub_movimenti_periodo = Nothing
                End With

            Next
        End If

        ' Crea le due capitalizzazioni (debitori e CMS) per il trimestre corrente, sulla base della somma puntuale di tutte
        ' le competenze contabilizzate.
        If contabilizza_Deb Then
            ' Capitalizations are built from the summed competences of all processed periods, with
            ' tipo_rimessa.mai. The intra call writes to m_competenze and forwards
            ' m_calcola_extra; the extra call writes to m_competenze_extra with True.
            calcolatore_banca.Aggiorna_capitalizzazioni_debitori(comp_globale_deb.dettagli_debitori.interessi_competenza, m_capitalizzazioni_debitori, m_competenze, tipo_rimessa.mai, _
                    finale_anno_contabile, finale_quarto_contabile, anno_iniziale_contabile, quarto_finale_contabile, l_anno_capital, l_quarto_capital, l_data_calcolo_capital, m_calcola_extra, "(intra)")
            If m_calcola_extra Then calcolatore_banca.Aggiorna_capitalizzazioni_debitori(comp_globale_deb.dettagli_debitori_extra.interessi_competenza, m_capitalizzazioni_debitori, m_competenze_extra, tipo_rimessa.mai, _
                    finale_anno_contabile, finale_quarto_contabile, anno_iniziale_contabile, quarto_finale_contabile, l_anno_capital, l_quarto_capital, l_data_calcolo_capital, True, "(extra)")

            ' Imposta le competenze globali debitori, per l'uso successivo (crediti di imposta...).
            trimestre.competenza_globale_Deb_ricalcolo = comp_globale_deb
        End If

        If contabilizza_CMS Then
            ' Same pair of calls as for debits, fed by the CMS totals.
            calcolatore_banca.Aggiorna_capitalizzazioni_CMS(comp_globale_CMS.dettagli_CMS.interessi_competenza, m_capitalizzazioni_CMS, m_competenze, tipo_rimessa.mai, _
                    finale_anno_contabile, finale_quarto_contabile, anno_iniziale_contabile, quarto_finale_contabile, l_anno_capital, l_quarto_capital, l_data_calcolo_capital, m_calcola_extra, "(intra)")
            If m_calcola_extra Then calcolatore_banca.Aggiorna_capitalizzazioni_CMS(comp_globale_CMS.dettagli_CMS_extra.interessi_competenza, m_capitalizzazioni_CMS, m_competenze_extra, tipo_rimessa.mai, _
                    finale_anno_contabile, finale_quarto_contabile, anno_iniziale_contabile, quarto_finale_contabile, l_anno_capital, l_quarto_capital, l_data_calcolo_capital, True, "(extra)")

            ' Imposta le competenze globali CMS, per l'uso successivo (crediti di imposta...).
            trimestre.competenza_globale_CMS_ricalcolo = comp_globale_CMS
        End If

        If contabilizza_Spese Then
            ' Net amount of the movements accepted by Is_spese_usura, as avere - dare +
            ' rettifica_banca. This uses the bank adjustment, not rettifica_ricalcolo as the
            ' balance builders do. It stays 0 unless aggiungi_spese_usura is set, and lira amounts
            ' pass through Converti_Lira2Euro.
            Dim spese_usura_intra_periodo As Long = 0
            If trimestre.aggiungi_spese_usura Then
                Dim movimento As riga_movimenti
                For Each movimento In trimestre.lista_movimenti
                    If riga_movimenti.Is_spese_usura(movimento.descrizione) Then
                        spese_usura_intra_periodo += movimento.avere - movimento.dare + movimento.rettifica_banca
                    End If
                Next
                If trimestre.tipo_valuta = tipo_valuta.lira Then
                    riga_valori_competenza.Converti_Lira2Euro(spese_usura_intra_periodo)
                End If
            End If
            ' Both amounts are passed with their sign flipped; for example, saldo_globale_spese =
            ' -150 is handed over as 150.
            trimestre.Imposta_dati_usura_ricalcolo_Spese(-saldo_globale_spese, -spese_usura_intra_periodo, VALUTA_EURO)

            ' Aggiorna le capitalizzazioni delle spese in base alle nuove competenze.
            ' Mentre capitalizzazione_intra va sempre calcolato, 
            ' capitalizzazione_extra esiste solo se m_calcola_extra è abilitato.
            If Not m_calcola_extra Then
                ' Without extra, the whole flipped total counts as intra, and the capitalization
                ' call negates it again. saldo_globale_spese = -150 gives MS_decr_uso_plafond =
                ' 150, so the capitalization receives -150. With extra, AggiustaRipartizione
                ' splits the flipped total using the quarter's bank intra and extra fee figures.
                MS_decr_uso_plafond = -saldo_globale_spese
            Else
                calcolatore_banca.AggiustaRipartizione(-saldo_globale_spese, trimestre.spese_intra_calcolo_banca, trimestre.spese_extra_calcolo_banca, MS_decr_uso_plafond, usura_spese_extra_previsto, False)
            End If
            calcolatore_banca.Aggiorna_capitalizzazioni_spese(-MS_decr_uso_plafond, m_capitalizzazioni_spese, m_competenze, tipo_rimessa.mai, _
                    finale_anno_contabile, finale_quarto_contabile, anno_iniziale_contabile, quarto_finale_contabile, l_anno_capital, l_quarto_capital, l_data_calcolo_capital, m_calcola_extra, "(intra)")
            If m_calcola_extra Then calcolatore_banca.Aggiorna_capitalizzazioni_spese(-usura_spese_extra_previsto, m_capitalizzazioni_spese, m_competenze_extra, tipo_rimessa.mai, _
                    finale_anno_contabile, finale_quarto_contabile, anno_iniziale_contabile, quarto_finale_contabile, l_anno_capital, l_quarto_capital, l_data_calcolo_capital, True, "(extra)")
        End If

        If contabilizza_Cred Then
            ' By default the tax rate and effective date follow the capitalization quarter. With
            ' aliquota_creditori_trimestre they follow the target quarter and its capitalization
            ' end; if that end is past ultima_data_possibile, the date is clamped and the rate
            ' comes from the quarter containing the limit.
            Dim l_aliquota_fiscale_per_capitalizzazione As Double
            Dim l_data_capitalizzazione_effettiva As Date
            If Not m_parametri.aliquota_creditori_trimestre Then
                l_aliquota_fiscale_per_capitalizzazione = m_conto.get_aliquota_fiscale_trimestre(l_anno_capital, l_quarto_capital)
                l_data_capitalizzazione_effettiva = l_data_calcolo_capital
            Else
                l_aliquota_fiscale_per_capitalizzazione = m_conto.get_aliquota_fiscale_trimestre(anno_iniziale_contabile, quarto_finale_contabile)
                l_data_capitalizzazione_effettiva = calcolatore_banca.data_fine_capitalizzazione(anno_iniziale_contabile, quarto_finale_contabile)
                If l_data_capitalizzazione_effettiva > ultima_data_possibile Then
                    l_data_capitalizzazione_effettiva = ultima_data_possibile
                    Dim anno_cap_dbg As Integer
                    Dim qua_cap_dbg As Byte
                    calcolatore_banca.trova_trimestre_capitalizzazione(ultima_data_possibile, anno_cap_dbg, qua_cap_dbg)
                    l_aliquota_fiscale_per_capitalizzazione = m_conto.get_aliquota_fiscale_trimestre(anno_cap_dbg, qua_cap_dbg)
                End If
            End If

            Dim interessi_a_capital As Double
            ' With mantieni_creditori the original gross amount saldo_globale_creditori_lordi is
            ' capitalized unchanged, and competenza_globale_Cred_ricalcolo is left untouched.
            If Not mantieni_creditori Then
                ' Ricalcola capitalizzazione creditori.
                interessi_a_capital = comp_globale_creditori.dettagli_creditori.interessi_competenza
                ' Imposta le competenze globali creditori, per l'uso successivo (crediti di imposta...).
                trimestre.competenza_globale_Cred_ricalcolo = comp_globale_creditori
            Else
                ' Recupera gli interessi creditori originari, perché non sono stati ricalcolati.
                interessi_a_capital = saldo_globale_creditori_lordi
            End If
            calcolatore_banca.Aggiorna_capitalizzazioni_creditori(interessi_a_capital, m_capitalizzazioni_creditori, m_parametri.tipo_rimessa_creditori, _
                    l_aliquota_fiscale_per_capitalizzazione, m_dettagli_creditori, finale_anno_contabile, finale_quarto_contabile, anno_iniziale_contabile, quarto_finale_contabile, _
                    l_anno_capital, l_quarto_capital, l_data_calcolo_capital, l_data_capitalizzazione_effettiva, mantieni_creditori)
            ' A negative credit amount increments the caller's l_credito_imposta, which is ByRef
            ' and never reset here, so it counts across calls.
            If interessi_a_capital < 0 Then l_credito_imposta += 1
        End If

        ' Svuota le competenze globali.
        If Not IsNothing(comp_globale_deb) Then
            comp_globale_deb = Nothing
        End If
        If Not IsNothing(comp_globale_creditori) Then
            comp_globale_creditori = Nothing
        End If
        If Not IsNothing(comp_globale_CMS) Then
            comp_globale_CMS = Nothing
        End If
        ' Release the working list; it is Nothing when the rebuild block was skipped.
        If Not IsNothing(l_sub_movimenti_trimestre) Then
            If l_sub_movimenti_trimestre.Count > 0 Then
                l_sub_movimenti_trimestre.Clear()
            End If
            l_sub_movimenti_trimestre = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Il metodo ricostruisce lo scalare per il periodo in esame, sulla base delle movimentazioni disponibili e del
    ''' criterio valuta.
    ''' </summary>
    ''' <param name="l_saldi_CMS">Tipo di collezionamento effettuato sui saldi di fine giornata.</param>
    Private Sub Crea_scalare_periodo_valuta( _
                    ByRef l_scalare_periodo As List(Of riga_scalare), _
                    ByVal l_sub_movimenti_periodo As List(Of riga_movimenti), _
                    ByVal l_saldo_scalare_iniziale As Long, _
                    ByVal l_data_iniziale As Date, _
                    ByVal l_data_finale As Date, _
                    Optional ByRef valore_MS As Long = 0, _
                    Optional ByRef data_MS As Date = Nothing, _
                    Optional ByVal l_saldi_CMS As tipo_saldi_CMS = tipo_saldi_CMS.valuta_scalare)
        ' valore_MS restarts at 0, so only strictly negative balances can raise it. data_MS is not
        ' reset: if the period is never overdrawn, it keeps whatever value the caller passed in.
        valore_MS = 0
        l_scalare_periodo = New List(Of riga_scalare)
        Dim l_scalare_temp As riga_scalare
        Dim l_valuta_periodo As Date
        ' An opening row dated l_data_iniziale with the incoming balance is added when there are
        ' no movements or the first one is later than the start, so the days before the first
        ' movement are covered. If the first movement falls on the start date, no opening row is
        ' added and that date's row already includes the opening balance.
        If l_sub_movimenti_periodo.Count = 0 OrElse DateTime.Compare(l_sub_movimenti_periodo(0).valuta, l_data_iniziale) > 0 Then
            l_scalare_temp = New riga_scalare
            l_scalare_temp.SetEditableData(l_data_iniziale, l_saldo_scalare_iniziale, "")
            l_scalare_periodo.Add(l_scalare_temp)
            If l_saldo_scalare_iniziale < 0 Then
                ' An overdraft counts only on dates strictly before l_data_finale. A row on the
                ' end date gets 0 days in the backward pass.
                If -l_saldo_scalare_iniziale > valore_MS AndAlso DateTime.Compare(l_data_iniziale, l_data_finale) < 0 Then
                    valore_MS = -l_saldo_scalare_iniziale
                    data_MS = l_data_iniziale
                End If
            End If
            l_scalare_temp = Nothing
        End If
        If l_sub_movimenti_periodo.Count > 0 Then
            ' Movements must be sorted by valuta so that equal dates are adjacent. Each run of
            ' equal dates becomes one row holding the running total after all of them, built from
            ' avere - dare + rettifica_ricalcolo. A row is written when the next date appears, so
            ' the last date is written after the loop.
            l_valuta_periodo = l_sub_movimenti_periodo(0).valuta
            Dim l_scalare_periodo_temp As Long = l_saldo_scalare_iniziale
            Dim l_movimento_periodo As riga_movimenti
            For Each l_movimento_periodo In l_sub_movimenti_periodo
                If DateTime.Compare(l_valuta_periodo, l_movimento_periodo.valuta) = 0 Then
                    l_scalare_periodo_temp += l_movimento_periodo.avere - l_movimento_periodo.dare + l_movimento_periodo.rettifica_ricalcolo
                Else
                    l_scalare_temp = New riga_scalare
                    l_scalare_temp.SetEditableData(l_valuta_periodo, l_scalare_periodo_temp, "")
                    l_scalare_periodo.Add(l_scalare_temp)
                    l_scalare_temp = Nothing
                    ' In valuta_scalare mode the overdraft is tested only on end-of-day balances,
                    ' as each row is written. In any other mode it is tested after every movement,
                    ' below. Example: opening at 100, same-day movements -300 then +250. Per
                    ' movement this sees -200 (peak 200); end of day sees 50, which is no
                    ' overdraft.
                    If l_saldi_CMS = tipo_saldi_CMS.valuta_scalare Then
                        If l_scalare_periodo_temp < 0 Then
                            If -l_scalare_periodo_temp > valore_MS AndAlso DateTime.Compare(l_valuta_periodo, l_data_finale) < 0 Then
                                valore_MS = -l_scalare_periodo_temp
                                data_MS = l_valuta_periodo
                            End If
                        End If
                    End If
                    l_valuta_periodo = l_movimento_periodo.valuta
                    l_scalare_periodo_temp = l_scalare_periodo_temp + l_movimento_periodo.avere - l_movimento_periodo.dare + l_movimento_periodo.rettifica_ricalcolo
                End If
                ' Per-movement check for the modes other than valuta_scalare, dated with the
                ' movement's own valuta.
                If l_saldi_CMS <> tipo_saldi_CMS.valuta_scalare Then
                    If l_scalare_periodo_temp < 0 Then
                        If -l_scalare_periodo_temp > valore_MS AndAlso DateTime.Compare(l_movimento_periodo.valuta, l_data_finale) < 0 Then
                            valore_MS = -l_scalare_periodo_temp
                            data_MS = l_movimento_periodo.valuta
                        End If
                    End If
                End If

            Next
            ' Row for the last date, which the loop never writes.
            l_scalare_temp = New riga_scalare
            l_scalare_temp.SetEditableData(l_valuta_periodo, l_scalare_periodo_temp, "")
            l_scalare_periodo.Add(l_scalare_temp)
            l_scalare_temp = Nothing
            If l_saldi_CMS = tipo_saldi_CMS.valuta_scalare Then
                If l_scalare_periodo_temp < 0 Then
                    If -l_scalare_periodo_temp > valore_MS AndAlso DateTime.Compare(l_valuta_periodo, l_data_finale) < 0 Then
                        valore_MS = -l_scalare_periodo_temp
                        data_MS = l_valuta_periodo
                    End If
                End If
            End If
        End If
        ' Associa le informazioni anche al passo precedente.
        l_valuta_periodo = l_data_finale
        ' The backward pass gives each row the days until the next row's date, and the last row
        ' the days until l_data_finale. A negative balance puts (-days)*saldo in the second
        ' number, a non-negative one puts days*saldo in the third, so both are non-negative.
        ' Example: +1000 on 1 Jan, -500 on 11 Jan, end 31 Jan. The last row gets 20 days and 10000
        ' as second number; the first gets 10 days and 10000 as third.
        Dim delta_giorni As Integer
        For index As Integer = l_scalare_periodo.Count - 1 To 0 Step -1
            delta_giorni = -l_scalare_periodo(index).valuta.Subtract(l_valuta_periodo).Days
            If l_scalare_periodo(index).saldi >= 0 Then
                l_scalare_periodo(index).SetNonEditableData(delta_giorni, 0, delta_giorni * l_scalare_periodo(index).saldi)
            Else
                l_scalare_periodo(index).SetNonEditableData(delta_giorni, (-delta_giorni) * l_scalare_periodo(index).saldi, 0)
            End If
            l_valuta_periodo = l_scalare_periodo(index).valuta
        Next
    End Sub

    ''' <summary>
    ''' Il metodo ricostruisce lo scalare per il periodo in esame, sulla base delle movimentazioni disponibili e del
    ''' criterio disponibilità.
    ''' </summary>
    ''' <param name="l_saldi_CMS">Tipo di collezionamento effettuato sui saldi di fine giornata.</param>
    Private Sub Crea_scalare_periodo_disponibilità( _
                        ByRef l_scalare_periodo As List(Of riga_scalare), _
                        ByVal l_sub_movimenti_periodo As List(Of riga_movimenti), _
                        ByVal l_saldo_scalare_iniziale As Long, _
                        ByVal l_data_iniziale As Date, _
                        ByVal l_data_finale As Date, _
                        Optional ByRef valore_MS As Long = 0, _
                        Optional ByRef data_MS As Date = Nothing, _
                        Optional ByVal l_saldi_CMS As tipo_saldi_CMS = tipo_saldi_CMS.valuta_scalare)
        ' Same algorithm as the valuta builder, keyed on data_disponibilità, so the movements must
        ' be sorted by that date. The rows store the availability date in the field the backward
        ' pass reads back as valuta.
        valore_MS = 0
        l_scalare_periodo = New List(Of riga_scalare)
        Dim l_scalare_temp As riga_scalare
        Dim l_disp_periodo As Date
        ' The opening row at l_data_iniziale is needed when there are no movements or the first
        ' availability date is later than the start.
        If l_sub_movimenti_periodo.Count = 0 OrElse DateTime.Compare(l_sub_movimenti_periodo(0).data_disponibilità, l_data_iniziale) > 0 Then
            l_scalare_temp = New riga_scalare
            l_scalare_temp.SetEditableData(l_data_iniziale, l_saldo_scalare_iniziale, "")
            l_scalare_periodo.Add(l_scalare_temp)
            If l_saldo_scalare_iniziale < 0 Then
                If -l_saldo_scalare_iniziale > valore_MS AndAlso DateTime.Compare(l_data_iniziale, l_data_finale) < 0 Then
                    valore_MS = -l_saldo_scalare_iniziale
                    data_MS = l_data_iniziale
                End If
            End If

            l_scalare_temp = Nothing
        End If
        If l_sub_movimenti_periodo.Count > 0 Then
            l_disp_periodo = l_sub_movimenti_periodo(0).data_disponibilità
            Dim l_scalare_periodo_temp As Long = l_saldo_scalare_iniziale
            Dim l_movimento_periodo As riga_movimenti
            For Each l_movimento_periodo In l_sub_movimenti_periodo
                ' Movements sharing an availability date accumulate into one row.
                If DateTime.Compare(l_disp_periodo, l_movimento_periodo.data_disponibilità) = 0 Then
                    l_scalare_periodo_temp += l_movimento_periodo.avere - l_movimento_periodo.dare + l_movimento_periodo.rettifica_ricalcolo
                Else
                    l_scalare_temp = New riga_scalare
                    l_scalare_temp.SetEditableData(l_disp_periodo, l_scalare_periodo_temp, "")
                    l_scalare_periodo.Add(l_scalare_temp)
                    l_scalare_temp = Nothing
                    If l_saldi_CMS = tipo_saldi_CMS.valuta_scalare Then
                        If l_scalare_periodo_temp < 0 Then
                            If -l_scalare_periodo_temp > valore_MS AndAlso DateTime.Compare(l_disp_periodo, l_data_finale) < 0 Then
                                valore_MS = -l_scalare_periodo_temp
                                data_MS = l_disp_periodo
                            End If
                        End If
                    End If
                    l_disp_periodo = l_movimento_periodo.data_disponibilità
                    l_scalare_periodo_temp = l_scalare_periodo_temp + l_movimento_periodo.avere - l_movimento_periodo.dare + l_movimento_periodo.rettifica_ricalcolo
                End If

                ' Per-movement overdraft check for the modes other than valuta_scalare.
                If l_saldi_CMS <> tipo_saldi_CMS.valuta_scalare Then
                    If l_scalare_periodo_temp < 0 Then
                        If -l_scalare_periodo_temp > valore_MS AndAlso DateTime.Compare(l_movimento_periodo.data_disponibilità, l_data_finale) < 0 Then
                            valore_MS = -l_scalare_periodo_temp
                            data_MS = l_movimento_periodo.data_disponibilità
                        End If
                    End If
                End If

            Next
            ' Row for the last availability date.
            l_scalare_temp = New riga_scalare
            l_scalare_temp.SetEditableData(l_disp_periodo, l_scalare_periodo_temp, "")
            l_scalare_periodo.Add(l_scalare_temp)
            l_scalare_temp = Nothing
            If l_saldi_CMS = tipo_saldi_CMS.valuta_scalare Then
                If l_scalare_periodo_temp < 0 Then
                    If -l_scalare_periodo_temp > valore_MS AndAlso DateTime.Compare(l_disp_periodo, l_data_finale) < 0 Then
                        valore_MS = -l_scalare_periodo_temp
                        data_MS = l_disp_periodo
                    End If
                End If
            End If
        End If
        ' Associa le informazioni anche al passo precedente.
        l_disp_periodo = l_data_finale
        Dim delta_giorni As Integer
        For index As Integer = l_scalare_periodo.Count - 1 To 0 Step -1
            ' Days run from each row to the next row's date, and from the last row to
            ' l_data_finale. The result is split into second or third number by the balance's
            ' sign, as in the valuta builder.
            delta_giorni = -l_scalare_periodo(index).valuta.Subtract(l_disp_periodo).Days
            If l_scalare_periodo(index).saldi >= 0 Then
                l_scalare_periodo(index).SetNonEditableData(delta_giorni, 0, delta_giorni * l_scalare_periodo(index).saldi)
            Else
                l_scalare_periodo(index).SetNonEditableData(delta_giorni, (-delta_giorni) * l_scalare_periodo(index).saldi, 0)
            End If
            l_disp_periodo = l_scalare_periodo(index).valuta
        Next
    End Sub

#End Region

End Class
