Partial Public Class gestore_usura_datagrid

    ' ATTENZIONE: l'indice delle colonne parte da Zero (intestazione riga esclusa)

#Region "Campi privati"

#Region "Indice delle colonne"


#End Region

#End Region

    ''' <summary>
    ''' Tells the user that the correction of a row could not be computed; the caller then returns
    ''' zero corrections.
    ''' </summary>
    Private Sub Avvisa_rettifica_non_calcolata(ByVal row As Integer, ByVal ex As Exception)
        MsgBox("ATTENZIONE: impossibile calcolare la rettifica per il rientro nella soglia di usura della riga " & (row - m_ROW_OFFSET + 1).ToString & ": " & ex.Message, MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
    End Sub

    ''' <summary>
    ''' Corrects in a fixed order: non-annualised charges, then fees, then CMS, then interest. Each
    ''' step exits as soon as its remaining room under the threshold is non-negative, and
    ''' corrections are never negative.
    ''' </summary>
    Private Sub Calcolo_rientro_soglia_BdI_2009(ByVal row As Integer, ByRef rettifica_spese As Long, ByRef rettifica_CMS As Long, ByRef rettifica_interessi As Long, ByRef rettifica_NONannualizzati As Long, Optional ByVal IsDoubleClicked As Boolean = False)

        ' Outputs start at zero, so an early exit, for example on zero numeri, means no
        ' correction.
        rettifica_spese = 0
        rettifica_CMS = 0
        rettifica_interessi = 0
        rettifica_NONannualizzati = 0

        Try

#Region "Assegna variabili campo"

            Dim rigale As System.Windows.Forms.DataGridViewRow
            Dim s_scoperto_medio_fido_portafoglio_addendo1, s_scoperto_medio_fido_portafoglio_addendo2 As Double
            Dim sogliaCMS, sogliainteressi, sogliaspese As Double
            Dim NONannualizzati_produzione_cum, CMS_produzione_cum, spese_produzione_cum As Double
            Dim CMS_trimestre_prec, spese_trimestre_prec As Double
            Dim n As Integer
            Dim AnnoBisestile As Boolean
            Dim numeri As Double
            Dim num_trimestri_cumulati As Integer
            Dim dataele As Date
            Dim scoperto_medio_fido_p_xcum1 As Long
            Dim scoperto_medio_fido_p_xcum2 As Long

#End Region

            '                                     PUNTO 1
            '                       CALCOLO DEL GRADO DI SFORAMENTO DELLA SOGLIA.

            '                           A) calcolo delle compoenenti di spesa
            rigale = m_usura_DataGrid.Rows(row)
            dataele = rigale.Cells(m_Itrimestre).Value         ' la fonte primaria della data e' la colonna trimestre che contiene la data in formato DateTime piattaforma-specifico
            If IsRowLire(row) Then                            ' if fatto x evitare lo sporco di numero quindi in milioni di Lire.
                ' Lire rows hold numeri in thousands. Example: 5,000 in the cell becomes
                ' 5,000,000.
                numeri = CLng(rigale.Cells(m_Inumeri).Value) * SCALA_NUMERI_LIRE  ' la componente numero e' qui in migliaia di lire.
            Else                                                     ' cio' orile per l'utente, e' stata usata perche non sarebbe possibile immettere euro
                numeri = CLng(rigale.Cells(m_Inumeri).Value) * SCALA_NUMERI_EURO                         ' la componente numero e' qui in euro
            End If
            ' Interest is annualised as interessi * n / numeri, with n = 366 in leap years. The
            ' result is subtracted from the threshold cell, so both must be on the same scale.
            n = BASE_CALCOLO_INTERESSI
            AnnoBisestile = DateTime.IsLeapYear(dataele.Year)
            If AnnoBisestile Then n = BASE_CALCOLO_INTERESSI_BISESTILE
            ' Zero numeri would make that annualisation divide by zero, so the method returns with
            ' all corrections at zero.
            If Math.Abs(numeri) < EPSILON_TOLERANCE_ZERO Then Exit Sub
            CMS_produzione_cum = CLng(rigale.Cells(m_ICMS).Value)
            spese_produzione_cum = CLng(rigale.Cells(m_Ispese).Value) + CLng(rigale.Cells(m_Ialtrespese).Value)
            num_trimestri_cumulati = 1
            ' A) calcolo  le componenti di spesa interessi, commissione di massimo scoperto, altre commissioni
            scoperto_medio_fido_p_xcum1 = CLng(rigale.Cells(m_Iaccscoperto).Value)
            ' Looks back at most three quarters. num_trimestri_cumulati counts the quarters summed (1 to 4) and later
            ' scales the annual threshold to that many quarters.
            For j = 1 To 3
                ' Rows below m_ROW_OFFSET are not data quarters, so the look-back stops there.
                If (row - j) < m_ROW_OFFSET Then Exit For
                ' =========================================================================================
                ' PER INTERESSI, CMS E SPESE: dai dati dei trimestri precedenti, al netto delle rettifiche gia' applicate,
                ' si cumulano le componenti di spesa rispetto alle quali si calcola l'importo di rettifica
                ' =========================================================================================
                ' precedente trimestre corrispondente allo stesso indice di gestioneC/cessioni
                scoperto_medio_fido_p_xcum2 = CLng(m_usura_DataGrid.Rows(row - j).Cells(m_Iaccscoperto).Value)
                If IsRowEuro(row) And IsRowLire(row - j) Then  ' converto in euro i valori lire.
                    riga_valori_competenza.Converti_Lira2Euro(scoperto_medio_fido_p_xcum2)                           ' scoperto_medio_fido e' la componente NON prodotta 
                ElseIf IsRowLire(row) And IsRowEuro(row - j) Then
                    riga_valori_competenza.Converti_Euro2Lira(scoperto_medio_fido_p_xcum2)
                End If
                ' Only consecutive earlier quarters whose accscoperto stays within 100,000 of the
                ' current one are cumulated. The first jump ends the look-back, so older quarters
                ' beyond it are never reached even if they would match.
                If Math.Abs(scoperto_medio_fido_p_xcum1 - scoperto_medio_fido_p_xcum2) <= 100000 Then   ' tale differenza deve essere espressa in Lire.
                    ' The earlier CMS and fees are taken net of their own corrections, so amounts
                    ' already reversed in that quarter are not counted again here.
                    CMS_trimestre_prec = CLng(m_usura_DataGrid.Rows(row - j).Cells(m_ICMS).Value) - CLng(m_usura_DataGrid.Rows(row - j).Cells(m_Irettificausura_CMS).Value)
                    spese_trimestre_prec = CLng(m_usura_DataGrid.Rows(row - j).Cells(m_Ispese).Value) + CLng(m_usura_DataGrid.Rows(row - j).Cells(m_Ialtrespese).Value) - CLng(m_usura_DataGrid.Rows(row - j).Cells(m_Irettificausura_spese).Value)
                    If IsRowEuro(row) And IsRowLire(row - j) Then
                        riga_valori_competenza.Converti_Lira2Euro(CMS_trimestre_prec)
                        riga_valori_competenza.Converti_Lira2Euro(spese_trimestre_prec)
                    ElseIf IsRowLire(row) And IsRowEuro(row - j) Then
                        riga_valori_competenza.Converti_Euro2Lira(CMS_trimestre_prec)
                        riga_valori_competenza.Converti_Euro2Lira(spese_trimestre_prec)
                    End If
                    CMS_produzione_cum = CMS_produzione_cum + CMS_trimestre_prec
                    spese_produzione_cum = spese_produzione_cum + spese_trimestre_prec
                    num_trimestri_cumulati = num_trimestri_cumulati + 1
                Else
                    ' Lo scoperto medio non puo' fare dei balzi trimestrali che siano superiori a [100] milioni.
                    ' Ogni differenza maggiore di tale valore che dovesse risultare automaticamente implica che
                    ' i trimestri precedenti sono da ricercare nella produzione della vecchia gestore.
                    ' Per tale motivo occorre inserire manualmente i numeri della vecchia gestore.
                    Exit For
                End If
            Next
            ' A.a) CALCOLO PER GLI INTERESSI DECURTATI DELLA PARTE DI INTERESSI DI CAPITALE NON PRODOTTO
            s_scoperto_medio_fido_portafoglio_addendo1 = CLng(rigale.Cells(m_Iinteressi).Value) * (n / numeri)
            ' A.b) CALCOLO DEL FATTORE PER CONSIDERARE NEGLI INTERESSI GLI EFFETTI DEL CAPITALE NON PRODOTTO
            s_scoperto_medio_fido_portafoglio_addendo2 = (CLng(rigale.Cells(m_Iannualizzati).Value) / CLng(rigale.Cells(m_Iaccscoperto).Value))

            '________________________________________________________________ A.b.1.1) CALCOLO DELLO STORNO PER GLI INTERESSI DI CAPITALE NON PRODOTTO
            If Math.Abs(CLng(rigale.Cells(m_Iaccscoperto).Value)) < EPSILON_TOLERANCE_ZERO Then
                ' With accscoperto zero, addendo2 was computed by a Double division by zero. It is
                ' positive infinity when annualised charges are positive, which stops here with no
                ' correction. It is NaN when they are zero, which fails the test and lets the
                ' non-annualised charges be reversed in full.
                NONannualizzati_produzione_cum = 0.0#
                rettifica_NONannualizzati = CLng(rigale.Cells(m_INONannualizzati).Value)
                If s_scoperto_medio_fido_portafoglio_addendo2 > 0 Then
                    ' The message is shown only for a user double-click, so other callers get
                    ' silent zero corrections.
                    If IsDoubleClicked Then
                        MsgBox("ATTENZIONE: la rettifica per il rientro nella soglia di usura NON è possibile in quanto l'accordato/max. scoperto è pari a 0. Provare ad aumentare manualmente il valore dell'accordato/max. scoperto ovvero ad annullare gli oneri annualizzati e non annualizzati agendo sulle rettifiche dei trimestri precedenti.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
                    End If
                    rettifica_NONannualizzati = 0
                    Exit Sub
                End If
            Else
                ' CALCOLO SCONFINAMENTO INTERESSI DI CAPITALE NON PRODOTTO SENZA COSIDEARE LO STORNO
                NONannualizzati_produzione_cum = CLng(CLng(rigale.Cells(m_Iaccscoperto).Value) * (CDbl(rigale.Cells(m_Isogliausura).Value) - s_scoperto_medio_fido_portafoglio_addendo1 - s_scoperto_medio_fido_portafoglio_addendo2))
                ' Worked example: accscoperto 100,000, threshold 0.12, addendo1 0.08, addendo2
                ' 0.02 leave a room of 100,000 * 0.02 = 2,000. With 3,000 of non-annualised
                ' charges the correction is 1,000. If the room is 2,000 or more it is clamped to
                ' 0.
                rettifica_NONannualizzati = CLng(CLng(rigale.Cells(m_INONannualizzati).Value) - NONannualizzati_produzione_cum)
                ' A non-negative room ends the whole calculation here, so fees, CMS and interest
                ' are corrected only once the non-annualised charges are fully reversed.
                If NONannualizzati_produzione_cum >= 0 Then
                    If rettifica_NONannualizzati < 0 Then rettifica_NONannualizzati = 0
                    Exit Sub
                Else
                    ' altrimenti
                    NONannualizzati_produzione_cum = 0
                    ' The room is negative, so the whole non-annualised amount is reversed and the
                    ' remaining excess is taken from the fees.
                    rettifica_NONannualizzati = CLng(rigale.Cells(m_INONannualizzati).Value)
                End If
            End If

            '________________________________________________________________ A.b.1.2) CALCOLO DELLO STORNO PER IL CMS IL COMPARTO SPESE E GLI INTERESSI PRODOTTI
            If Math.Abs(CLng(rigale.Cells(m_Iaccscoperto).Value)) < EPSILON_TOLERANCE_ZERO Then
                ' A zero accscoperto gives no capacity, so all cumulated fees and CMS are reversed
                ' and the interest step still runs.
                sogliaspese = 0
                sogliaCMS = 0
                rettifica_spese = CLng(spese_produzione_cum)
                rettifica_CMS = CLng(CMS_produzione_cum)
            Else
                ' calcolo lo storno a retroso nei trimestri precedenti della componente "spese"
                sogliaspese = (num_trimestri_cumulati / 4) * CLng(rigale.Cells(m_Iaccscoperto).Value) * (CDbl(rigale.Cells(m_Isogliausura).Value) - s_scoperto_medio_fido_portafoglio_addendo1) - CMS_produzione_cum
                ' Fee room is the threshold capacity for num_trimestri_cumulati quarters minus the cumulated CMS.
                ' Example: num_trimestri_cumulati 2, accscoperto 100,000, threshold minus addendo1 = 0.04 gives 0.5 *
                ' 100,000 * 0.04 = 2,000. Minus CMS 500 that leaves 1,500, so fees of 2,000 need a
                ' correction of 500.
                rettifica_spese = CLng(spese_produzione_cum - sogliaspese)
                If sogliaspese >= 0 Then
                    If rettifica_spese < 0 Then rettifica_spese = 0
                    Exit Sub
                Else
                    ' altrimenti
                    sogliaspese = 0
                    ' With fees fully reversed, sogliaspese is 0 here, so the entire capacity for
                    ' num_trimestri_cumulati quarters becomes the room for CMS.
                    rettifica_spese = CLng(spese_produzione_cum)
                    ' calcolo lo storno della componete CMS che gmm deflaziona.
                    sogliaCMS = (num_trimestri_cumulati / 4) * CLng(rigale.Cells(m_Iaccscoperto).Value) * (CDbl(rigale.Cells(m_Isogliausura).Value) - s_scoperto_medio_fido_portafoglio_addendo1) - sogliaspese
                    rettifica_CMS = CLng(CMS_produzione_cum - sogliaCMS)
                    If sogliaCMS >= 0 Then
                        If rettifica_CMS < 0 Then rettifica_CMS = 0
                        Exit Sub
                    Else
                        ' altrimenti
                        sogliaCMS = 0
                        rettifica_CMS = CLng(CMS_produzione_cum)
                    End If
                End If
            End If

            '________________________________________________________________ A.b.1.3) CALCOLO DELLO STORNO PER IL CAPITALE PRODOTTO
            sogliainteressi = CDbl(rigale.Cells(m_Isogliausura).Value) * (numeri / n)
            ' Allowed interest is threshold * numeri / n. Example: numeri 3,650,000, n 365,
            ' threshold 0.1 allow 1,000. An interest of 1,200 needs a correction of 200.
            rettifica_interessi = CLng(CLng(rigale.Cells(m_Iinteressi).Value) - sogliainteressi)
            ' sogliainteressi is negative only with a negative threshold or negative numeri. In
            ' that case the whole interest is reversed.
            If sogliainteressi >= 0 Then
                If rettifica_interessi < 0 Then rettifica_interessi = 0
                Exit Sub
            Else
                ' altrimenti
                sogliainteressi = 0
                rettifica_interessi = CLng(rigale.Cells(m_Iinteressi).Value)
            End If

            rigale = Nothing
        Catch ex As Exception
            ' Any exception, such as a cell value CLng cannot convert or an OverflowException,
            ' yields all-zero corrections and a message naming the row.
            rettifica_spese = 0
            rettifica_CMS = 0
            rettifica_interessi = 0
            rettifica_NONannualizzati = 0
            Avvisa_rettifica_non_calcolata(row, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Same correction order as the 2009 rule, but the capital is capitale_riferimento, the larger of accordato
    ''' and max scoperto, and earlier quarters are not cumulated.
    ''' </summary>
    Private Sub Calcolo_rientro_soglia_BdI_2016(ByVal row As Integer, ByRef rettifica_spese As Long, ByRef rettifica_CMS As Long, ByRef rettifica_interessi As Long, ByRef rettifica_NONannualizzati As Long, Optional ByVal IsDoubleClicked As Boolean = False)

        rettifica_spese = 0
        rettifica_CMS = 0
        rettifica_interessi = 0
        rettifica_NONannualizzati = 0

        ' ======================================================================================================
        ' RETTIFICHE PER NUOVA INDICAZIONE DI BANCA DI ITALIA 23/12/2016
        '
        ' Coinvolto il calcolo del capitale massimo produttore di interessi:
        '
        ' K = 1/4 * max{Max(0; Smax); Acc} 
        ' ======================================================================================================

        Try
#Region "Assegna variabili campo"
            Dim rigale As System.Windows.Forms.DataGridViewRow
            Dim AnnoBisestile As Boolean
            Dim numeri As Double
            Dim interessi_produzione_cum, COSTI_Prodotti_da_attribuire_a_DT As Double
            Dim COSTI_non_prodotti As Double
            Dim sogliaCMS, sogliainteressi, sogliaspese As Double
            Dim n As Integer
            Dim dataele As Date
            Dim capitale_riferimento As Long
#End Region
            '                                     PUNTO 1
            '                       CALCOLO DEL GRADO DI SFORAMENTO DELLA SOGLIA.

            '                           A) calcolo delle compoenenti di spesa
            rigale = m_usura_DataGrid.Rows(row)
            dataele = rigale.Cells(m_Itrimestre).Value         ' la fonte primaria della data e' la colonna trimestre che contiene la data in formato DateTime piattaforma-specifico
            If IsRowLire(row) Then                              ' if fatto x evitare lo sporco di numero quindi in milioni di Lire.
                numeri = CLng(rigale.Cells(m_Inumeri).Value) * SCALA_NUMERI_LIRE  ' la componente numero e' qui in migliaia di lire.
            Else                                                     ' cio' orile per l'utente, e' stata usata perche non sarebbe possibile immettere euro
                numeri = CLng(rigale.Cells(m_Inumeri).Value) * SCALA_NUMERI_EURO                         ' la componente numero e' qui in euro
            End If

            n = BASE_CALCOLO_INTERESSI
            AnnoBisestile = DateTime.IsLeapYear(dataele.Year)
            If AnnoBisestile Then n = BASE_CALCOLO_INTERESSI_BISESTILE
            If Math.Abs(numeri) < EPSILON_TOLERANCE_ZERO Then Exit Sub

            capitale_riferimento = 0
            ' Zero and Int64.MaxValue in accordato are both treated as no accordato, and the
            ' capital falls back to max scoperto. Otherwise the larger absolute value is used.
            ' Example: accordato 50,000 and max scoperto -80,000 give capitale_riferimento 80,000.
            If CLng(rigale.Cells(m_Iaccordato).Value) = 0 Or CLng(rigale.Cells(m_Iaccordato).Value) = Int64.MaxValue Then
                capitale_riferimento = Math.Abs(CLng(rigale.Cells(m_Imaxscoperto).Value))
            ElseIf Math.Abs(CLng(rigale.Cells(m_Iaccordato).Value)) >= Math.Abs(CLng(rigale.Cells(m_Imaxscoperto).Value)) Then
                capitale_riferimento = Math.Abs(CLng(rigale.Cells(m_Iaccordato).Value))
            Else
                capitale_riferimento = Math.Abs(CLng(rigale.Cells(m_Imaxscoperto).Value))
            End If

            ' A.a) CALCOLO PER GLI INTERESSI DECURTATI DELLA PARTE DI INTERESSI DI CAPITALE NON PRODOTTO
            interessi_produzione_cum = CLng(rigale.Cells(m_Iinteressi).Value) * (n / numeri)
            COSTI_Prodotti_da_attribuire_a_DT = CLng(rigale.Cells(m_ICMS).Value) + CLng(rigale.Cells(m_Ispese).Value) + CLng(rigale.Cells(m_Ialtrespese).Value)
            ' Turns the quarter's CMS and fees into an annual rate on a quarter of capitale_riferimento. Example:
            ' costs 1,000 with capitale_riferimento 80,000 give 4 * 1,000 / 80,000 = 0.05.
            COSTI_Prodotti_da_attribuire_a_DT = 4 * COSTI_Prodotti_da_attribuire_a_DT / capitale_riferimento


            '________________________________________________________________ CALCOLO DELLO STORNO PER GLI INTERESSI DI CAPITALE NON PRODOTTO
            If Math.Abs(CLng(rigale.Cells(m_Iaccscoperto).Value)) < EPSILON_TOLERANCE_ZERO Then
                COSTI_non_prodotti = 0.0#
                rettifica_NONannualizzati = CLng(rigale.Cells(m_INONannualizzati).Value)
                If COSTI_Prodotti_da_attribuire_a_DT > 0 Then
                    If IsDoubleClicked Then
                        MsgBox("ATTENZIONE: la rettifica per il rientro nella soglia di usura NON è possibile in quanto l'accordato/max. scoperto è pari a 0. Provare ad aumentare manualmente il valore dell'accordato/max. scoperto ovvero ad annullare gli oneri annualizzati e non annualizzati agendo sulle rettifiche dei trimestri precedenti.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
                    End If
                    rettifica_NONannualizzati = 0
                    Exit Sub
                End If
            Else
                ' CALCOLO SCONFINAMENTO INTERESSI DI CAPITALE NON PRODOTTO SENZA COSIDEARE LO STORNO
                COSTI_non_prodotti = CLng(CLng(rigale.Cells(m_Iaccscoperto).Value) * (CDbl(rigale.Cells(m_Isogliausura).Value) - interessi_produzione_cum - COSTI_Prodotti_da_attribuire_a_DT))
                rettifica_NONannualizzati = CLng(CLng(rigale.Cells(m_INONannualizzati).Value) - COSTI_non_prodotti)
                If COSTI_non_prodotti >= 0 Then
                    If rettifica_NONannualizzati < 0 Then rettifica_NONannualizzati = 0
                    Exit Sub
                Else
                    ' altrimenti
                    COSTI_non_prodotti = 0
                    rettifica_NONannualizzati = CLng(rigale.Cells(m_INONannualizzati).Value)
                End If
            End If


            '________________________________________________________________CALCOLO DELLO STORNO PER GLI INTERESSI, IL COMPARTO SPESE E LA COMMISSIONE DI MASSIMO SCOPERTO
            If capitale_riferimento < EPSILON_TOLERANCE_ZERO Then
                sogliaspese = 0
                sogliaCMS = 0
                ' With no capital, the current quarter's fees and CMS are reversed in full and the
                ' interest step still runs.
                rettifica_spese = CLng(rigale.Cells(m_Ispese).Value) + CLng(rigale.Cells(m_Ialtrespese).Value)
                rettifica_CMS = CLng(rigale.Cells(m_ICMS).Value)
            Else
                ' calcolo lo storno del compoarto spese
                ' 0.25 * capitale_riferimento * (soglia_usura - Oi - Oa - Oc) = Isp + Il + Ap + Op
                sogliaspese = 0.25 * capitale_riferimento * (CDbl(rigale.Cells(m_Isogliausura).Value) - interessi_produzione_cum) - CLng(rigale.Cells(m_ICMS).Value)
                rettifica_spese = CLng(CLng(rigale.Cells(m_Ispese).Value) + CLng(rigale.Cells(m_Ialtrespese).Value) - sogliaspese)
                If sogliaspese >= 0 Then
                    If rettifica_spese < 0 Then rettifica_spese = 0
                    Exit Sub
                Else
                    ' altrimenti
                    sogliaspese = 0
                    rettifica_spese = CLng(rigale.Cells(m_Ispese).Value) + CLng(rigale.Cells(m_Ialtrespese).Value)
                    ' calcolo lo storno del'altro costo in questo caso la Commissione di massimo scoperto posto = 0 lo sforamento delle spese.
                    ' 0.25 * capitale_riferimento * (soglia_usura - Oi) = Isp + Il + Ap + Op + Oc
                    sogliaCMS = 0.25 * capitale_riferimento * (CDbl(rigale.Cells(m_Isogliausura).Value) - interessi_produzione_cum) - sogliaspese
                    rettifica_CMS = CLng(CLng(rigale.Cells(m_ICMS).Value) - sogliaCMS)
                    If sogliaCMS >= 0 Then
                        If rettifica_CMS < 0 Then rettifica_CMS = 0
                        Exit Sub
                    Else
                        ' altrimenti
                        sogliaCMS = 0
                        rettifica_CMS = CLng(rigale.Cells(m_ICMS).Value)
                    End If
                End If
            End If

            '________________________________________________________________ A.b.1.3) CALCOLO DELLO STORNO PER IL CAPITALE PRODOTTO
            sogliainteressi = CDbl(rigale.Cells(m_Isogliausura).Value) * (numeri / n)
            rettifica_interessi = CLng(CLng(rigale.Cells(m_Iinteressi).Value) - sogliainteressi)
            If sogliainteressi >= 0 Then
                If rettifica_interessi < 0 Then rettifica_interessi = 0
                Exit Sub
            Else
                ' altrimenti
                sogliainteressi = 0
                rettifica_interessi = CLng(rigale.Cells(m_Iinteressi).Value)
            End If

            rigale = Nothing
        Catch ex As Exception
            rettifica_spese = 0
            rettifica_CMS = 0
            rettifica_interessi = 0
            rettifica_NONannualizzati = 0
            Avvisa_rettifica_non_calcolata(row, ex)
        End Try
    End Sub


    ' =========================================================================================================================================================
    ' Funzioni specializate nella gestione del rientro nella soglia di usura
    ' =========================================================================================================================================================

    Private Sub Calcolo_rientro_soglia_BdI_vigente(ByVal row As Integer, ByRef rettifica_spese As Long, ByRef rettifica_CMS As Long, ByRef rettifica_interessi As Long, ByRef rettifica_NONannualizzati As Long, Optional ByVal IsDoubleClicked As Boolean = False)
        rettifica_spese = 0
        rettifica_CMS = 0
        rettifica_interessi = 0
        rettifica_NONannualizzati = 0

        Try
            Dim rigale As System.Windows.Forms.DataGridViewRow
            Dim data_elemento As System.DateTime
            rigale = m_usura_DataGrid.Rows(row)
            data_elemento = rigale.Cells(m_Itrimestre).Value
            ' The ElseIf order defines the periods: each test relies on the earlier ones having
            ' failed. The older rules receive no NONannualizzati output, so for those quarters it
            ' stays 0.
            If data_elemento.Year <= 2005 Then
                Calcolo_rientro_soglia_BdI_2002_interessi(row, rettifica_spese, rettifica_CMS, rettifica_interessi, True)
            ElseIf data_elemento.Year <= 2009 Then
                Calcolo_rientro_soglia_Circ_2005(row, rettifica_spese, rettifica_CMS, rettifica_interessi)
            ElseIf data_elemento <= New Date(2017, 3, 31) Then
                Calcolo_rientro_soglia_BdI_2009(row, rettifica_spese, rettifica_CMS, rettifica_interessi, rettifica_NONannualizzati, IsDoubleClicked)
            Else
                Calcolo_rientro_soglia_BdI_2016(row, rettifica_spese, rettifica_CMS, rettifica_interessi, rettifica_NONannualizzati, IsDoubleClicked)
            End If
            rigale = Nothing
        Catch ex As Exception
            rettifica_spese = 0
            rettifica_CMS = 0
            rettifica_interessi = 0
            rettifica_NONannualizzati = 0
            Avvisa_rettifica_non_calcolata(row, ex)
        End Try
    End Sub

    Private Sub Calcolo_rientro_soglia_BdI_vig_cass_18(ByVal row As Integer, ByRef rettifica_spese As Long, ByRef rettifica_CMS As Long, ByRef rettifica_interessi As Long, ByRef rettifica_NONannualizzati As Long, Optional ByVal IsDoubleClicked As Boolean = False)
        rettifica_spese = 0
        rettifica_CMS = 0
        rettifica_interessi = 0
        rettifica_NONannualizzati = 0

        Try
            Dim rigale As System.Windows.Forms.DataGridViewRow
            Dim data_elemento As System.DateTime
            rigale = m_usura_DataGrid.Rows(row)
            data_elemento = rigale.Cells(m_Itrimestre).Value
            ' Differs from Calcolo_rientro_soglia_BdI_vigente only in the first branch: just
            ' quarters up to this earlier cut-off use the 2002 interest rule, and all others
            ' through 2009 use Circ_2005.
            If data_elemento <= New Date(1997, 3, 31) Then
                Calcolo_rientro_soglia_BdI_2002_interessi(row, rettifica_spese, rettifica_CMS, rettifica_interessi, True)
            ElseIf data_elemento.Year <= 2009 Then                       ' Sbagliato usare < in quanto nel 2002 era vigente un regola diversa
                Calcolo_rientro_soglia_Circ_2005(row, rettifica_spese, rettifica_CMS, rettifica_interessi)
            ElseIf data_elemento <= New Date(2017, 3, 31) Then
                Calcolo_rientro_soglia_BdI_2009(row, rettifica_spese, rettifica_CMS, rettifica_interessi, rettifica_NONannualizzati, IsDoubleClicked)
            Else
                Calcolo_rientro_soglia_BdI_2016(row, rettifica_spese, rettifica_CMS, rettifica_interessi, rettifica_NONannualizzati, IsDoubleClicked)
            End If
            rigale = Nothing
        Catch ex As Exception
            rettifica_spese = 0
            rettifica_CMS = 0
            rettifica_interessi = 0
            rettifica_NONannualizzati = 0
            Avvisa_rettifica_non_calcolata(row, ex)
        End Try
    End Sub


#Region "Eventi della DataGridView"

    Private Sub m_usura_DataGrid_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_usura_DataGrid.CellDoubleClick

        If Not IsNothing(e) Then
            ' Only euro and lire rows take corrections, and double-clicks elsewhere are ignored.
            If Not (IsRowEuro(e.RowIndex) Or IsRowLire(e.RowIndex)) Then Exit Sub
            If e.RowIndex > m_usura_DataGrid.Rows.Count - 1 Then Exit Sub
        Else
            Exit Sub
        End If

        ' RETTIFICA per GLI INTERESSI =----------------------------------------------------------------------
        If e.ColumnIndex = m_Irettificausura_interessi Then
            ' CLng of an empty cell is 0, so an empty correction is filled with the full interest,
            ' and any non-zero correction is cleared. Double-click therefore toggles between no
            ' correction and full reversal.
            If CLng(m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_interessi).Value) = 0 Then
                m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_interessi).Value = m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Iinteressi).Value
            Else
                m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_interessi).Value = 0
            End If
            ' Moving the current cell off the edited cell and back re-enters it after the value
            ' change. Errors are ignored, for example a neighbouring column at index -1 or a
            ' hidden cell that cannot become current, so the toggled value is kept.
            On Error Resume Next
            If m_usura_DataGrid.CurrentCell Is m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_interessi) Then
                m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_interessi - 1)
            End If
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_interessi)
            On Error GoTo 0
            ' RETTIFICA per LA CMS======-------------------------------------------------------------------------------------
        ElseIf e.ColumnIndex = m_Irettificausura_CMS Then
            If CLng(m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_CMS).Value) = 0 Then
                m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_CMS).Value = m_usura_DataGrid.Rows(e.RowIndex).Cells(m_ICMS).Value
            Else
                m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_CMS).Value = 0
            End If
            On Error Resume Next
            If m_usura_DataGrid.CurrentCell Is m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_CMS) Then
                m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_CMS - 1)
            End If
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_CMS)
            On Error GoTo 0
            ' RETTIFICA per LE SPESE E GLI ALTRI COSTI=------------------------------------------------------------------------------------------------------
        ElseIf e.ColumnIndex = m_Irettificausura_spese Then
            If CLng(m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_spese).Value) = 0 Then
                ' The fee correction toggles to spese plus altrespese, the same sum the
                ' calculations use for fees.
                m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_spese).Value = CLng(m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Ispese).Value) + CLng(m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Ialtrespese).Value)
            Else
                m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_spese).Value = 0
            End If
            On Error Resume Next
            If m_usura_DataGrid.CurrentCell Is m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_spese) Then
                m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_spese - 1)
            End If
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_spese)
            On Error GoTo 0

        ElseIf e.ColumnIndex = m_Irettificausura_NONannualizzati Then
            If CLng(m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_NONannualizzati).Value) = 0 Then
                m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_NONannualizzati).Value = CLng(m_usura_DataGrid.Rows(e.RowIndex).Cells(m_INONannualizzati).Value)
            Else
                m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_NONannualizzati).Value = 0
            End If
            On Error Resume Next
            If m_usura_DataGrid.CurrentCell Is m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_NONannualizzati) Then
                m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_NONannualizzati - 1)
            End If
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows(e.RowIndex).Cells(m_Irettificausura_NONannualizzati)
            On Error GoTo 0
            '=============================================================================================================================================================
        ElseIf e.ColumnIndex = m_Irispetto Then
            funzioni_generali.Abilita_cursore_attesa()
            Rettifica_diretta_riga(e.RowIndex, False, True)
            funzioni_generali.Ripristina_cursore()
        End If
    End Sub

    Private Sub m_usura_DataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_usura_DataGrid.CellMouseEnter

        If IsNothing(e) Then Exit Sub
        If e.ColumnIndex < 0 Or e.RowIndex < 0 Then Exit Sub
        If e.RowIndex > m_usura_DataGrid.Rows.Count - 1 Then Exit Sub

        Dim s As String
        Dim bigNumber_reale As Double
        s = "Valore formattato e mostrato: "
        If m_usura_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue.ToString = "" Then
            s += "stringa vuota"
        Else
            s += m_usura_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue.ToString
        End If
        If e.ColumnIndex = m_Inumeri Or e.ColumnIndex = m_Iaccordato Or _
            e.ColumnIndex = m_Imaxscoperto Or (e.ColumnIndex = m_Iaccscoperto And (IsRowLire(e.RowIndex) Or IsRowEuro(e.RowIndex))) Or _
            e.ColumnIndex = m_Iinteressi Or e.ColumnIndex = m_ICMS Or _
            e.ColumnIndex = m_Ispese Or e.ColumnIndex = m_Ialtrespese Or _
            e.ColumnIndex = m_Irettificausura_interessi Or e.ColumnIndex = m_Irettificausura_CMS Or e.ColumnIndex = m_Irettificausura_spese Or _
            e.ColumnIndex = m_Itotale Or e.ColumnIndex = m_IdebordoCMS Or e.ColumnIndex = m_Icapienza Or e.ColumnIndex = m_Iannualizzati Or e.ColumnIndex = m_INONannualizzati Or e.ColumnIndex = m_Irettificausura_NONannualizzati Then
            s += Chr(13) + "Valuta reale considerata: "
            ' The Nothing test must come before conversion or ToString, because empty cells are
            ' common while rows are being filled.
            If IsNothing(m_usura_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then
                s += "nothing"
            ElseIf IsRowLire(e.RowIndex) Then
                s += CLng(m_usura_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value).ToString
            Else
                ' For non-lire rows the stored value is shown divided by 1,000,000. Example:
                ' 12,500,000 appears as 12.5.
                bigNumber_reale = CDbl(m_usura_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) / 1000000
                s += bigNumber_reale.ToString
            End If
        End If
        s += Chr(13) + "Valore sottostante elaborato: "
        If IsNothing(m_usura_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then
            s += "nothing"
        Else
            If m_usura_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString = "" Then
                s += "stringa vuota"
            Else
                s += m_usura_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
            End If
        End If
        m_usura_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = s

    End Sub

    Private Sub m_usura_DataGrid_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles m_usura_DataGrid.DataError
        ' Handling DataError suppresses the grid's default error dialog, and ThrowException False
        ' drops the error silently.
        e.ThrowException = False
    End Sub

#End Region

End Class
