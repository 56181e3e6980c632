Option Compare Text

Imports AlvaVik.funzioni_formattazione
Imports AlvaVik.funzioni_tabelle
Imports System.Math

Partial Public Class gestore_usura_datagrid
    'OFFSET delle righe che contengono dati sull'usura rispetto alle eventuali righe precedenti
    'tipo di calcolo dell'usura
    'indice della colonna in cui si trova il trimestre
    'indice della colonna in cui si trova periodicità
    'indice della colonna in cui si trova il max scoperto
    'indice della colonna in cui si trova giorni per max scoperto
    'indice della colonna in cui si trovano gli interessi
    'indice della colonna in cui si trovano le competenze CMS
    'indice della colonna in cui si trovano le spese
    'indice della colonna in cui si trovano le altre spese
    'indice della colonna in cui si trovano le rettifiche usura di spese
    'indice della colonna in cui si trovano le rettifiche usura di CMS
    'indice della colonna in cui si trovano le rettifiche usura di interessi
    'indice della colonna in cui si trova la soglia usura
    'indice della colonna in cui si trova il rispetto
    'indice della colonna in cui si trova il debordo dello scoperto
    'indice della colonna contenente le rettifiche conteggiate in modo non annualizzato
    'indice della colonna contenente la soglia CMS
    'indice della colonna contenente il tipo di rettifiche

    'variabile usata per evitare reinserimenti dei valori in inizializzazione

    'restituisce la soglia usura (espressa in termini annui percentuali) ufficiale relativa ad un dato trimestre
    'tipo di conto credito: corrente ordinario, corrente in sconfinamento, anticipi
    Private Function Calcola_soglia_usura(ByVal l_data As Date, ByVal l_fido As Long, ByVal l_tipo_conto As tipo_conto_usura) As Double
        Dim i As Integer
        Dim val As Double
        Dim bTrovata As Boolean
        Dim m_tabella As List(Of riga_aliquota)

        m_tabella = Nothing
        Select Case l_tipo_conto
            Case tipo_conto_usura.ordinario
                m_tabella = TABELLA_SOGLIE_ORDINARI
            Case tipo_conto_usura.ord_non_affidato
                m_tabella = TABELLA_SOGLIE_ORD_NON_AFFIDATI
            Case tipo_conto_usura.anticipi
                m_tabella = TABELLA_SOGLIE_ANTICIPI
        End Select


        ' The first row whose date is on or after l_data and whose limit covers l_fido wins, so
        ' the table order decides which band applies. If no row matches, the result is -1.
        i = 0
        val = -1
        For Each riga As riga_aliquota In m_tabella
            If l_data <= riga.data Then
                If l_fido <= riga.limite Then
                    val = riga.aliquota
                    Exit For
                End If
            End If

            i = i + 1
        Next

        'gestisce il caso di mancata inizializzazione
        If i = 0 And val = 0 Then val = -1

        Return val
    End Function
    'restituisce la soglia commissioni di messa a disposizione (espressa in lire per euro disponibile) ufficiale relativa ad un dato trimestre
    Private Function Calcola_soglia_CMS(ByVal l_data As Date) As Double
        Dim i As Integer
        Dim val As Double


        ' The first row dated on or after l_data wins, so rows must be in ascending date order. A
        ' date later than every row gives -1.
        i = 0
        val = -1
        For Each riga As riga_aliquota In TABELLA_SOGLIE_CMS
            If l_data <= riga.data Then
                val = riga.aliquota
                Exit For
            End If

            i = i + 1
        Next

        'gestisce il caso di mancata inizializzazione
        If i = 0 And val = 0 Then val = -1

        Return val
    End Function

    'effettua il calcolo delle rettifiche CMS, spese e interessi in maniera diretta
    'al superamento della soglia usura di una riga della lista dell'usura se tali rettifiche sono diverse da zero
    Public Sub Rettifica_diretta(ByVal label As Global.System.Windows.Forms.Label, _
                                               ByVal reset As Boolean, Optional ByVal resetta_diverse_zero As Boolean = False)

        Dim last_row As Integer

        last_row = m_usura_DataGrid.Rows.Count - 1

        ' Rows before m_ROW_OFFSET are never touched. The loop stops at the first row that is
        ' neither a euro nor a lire row, so any row after that is ignored.
        For i = m_ROW_OFFSET To last_row
            'passa le righe relative ad euro, lire, e non considerate
            If Not (IsRowEuro(i) Or IsRowLire(i)) Then Exit For

            If reset = False Then
                label.Text = "Rettifica del trimestre " & CStr(m_usura_DataGrid.Rows(i).Cells(m_Itrimestre).Value) & " in corso..."

                ' Rows that already carry a correction are first set back to zero. The
                ' recalculation below then compares against zero, so any nonzero result is treated
                ' as a change and rewritten.
                If resetta_diverse_zero Then
                    If CLng(m_usura_DataGrid.Rows(i).Cells(m_Irettificausura_interessi).Value) <> 0 OrElse _
                    CLng(m_usura_DataGrid.Rows(i).Cells(m_Irettificausura_CMS).Value) <> 0 OrElse _
                    CLng(m_usura_DataGrid.Rows(i).Cells(m_Irettificausura_spese).Value) <> 0 OrElse _
                    (m_Irettificausura_NONannualizzati >= 0 AndAlso CLng(m_usura_DataGrid.Rows(i).Cells(m_Irettificausura_NONannualizzati).Value) <> 0) Then
                        'resetta
                        Rettifica_diretta_riga(i, True, False)

                    End If
                End If
            Else
                label.Text = "Reset del trimestre " & CStr(m_usura_DataGrid.Rows(i).Cells(m_Itrimestre).Value) & " in corso..."
            End If

            Rettifica_diretta_riga(i, reset, False)

            ' Lets the label repaint between quarters. Grid events can also run here while the
            ' loop is in progress.
            Application.DoEvents()
        Next i
    End Sub

    'effettua il calcolo delle rettifiche CMS, spese e interessi in maniera diretta
    'al superamento della soglia usura di una riga della lista dell'usura
    Private Sub Rettifica_diretta_riga(ByVal row As Integer, ByVal reset_rettifiche As Boolean, ByVal reset_in_rispetto As Boolean)

        Dim r_spese As Long, r_CMS As Long, r_interessi As Long    'rettifiche

        Dim b_res As Boolean
        Dim saveModify As Boolean, r_non_annualizzato As Long

        'effettua il reset se necessario
        If reset_rettifiche = True Then
            r_interessi = 0
            r_CMS = 0
            r_spese = 0

            r_non_annualizzato = 0
        Else
            'effettua il calcolo delle rettifiche se il rispetto è nullo, oppure se reset_in_rispetto è true
            If InStr(CStr(Me.m_usura_DataGrid.Rows(row).Cells(Me.m_Irispetto).Value), "NO") <> 0 Then
                r_non_annualizzato = 0

                'calcola le rettifiche secondo il tipo di calcolo di usura
                Select Case m_tipo
                    Case tipo_calcolo_usura.BdI_2002_interessi
                        Calcolo_rientro_soglia_BdI_2002_interessi(row, r_spese, r_CMS, r_interessi)
                    Case tipo_calcolo_usura.BdI_2002_oneri
                        Calcolo_rientro_soglia_BdI_2002_oneri(row, r_spese, r_CMS, r_interessi)
                    Case tipo_calcolo_usura.BdI_2009
                        Calcolo_rientro_soglia_BdI_2009(row, r_spese, r_CMS, r_interessi, r_non_annualizzato, reset_in_rispetto)
                    Case tipo_calcolo_usura.Circ_2005
                        Calcolo_rientro_soglia_Circ_2005(row, r_spese, r_CMS, r_interessi)
                    Case tipo_calcolo_usura.TAEG
                        Calcolo_rientro_soglia_TAEG(row, r_spese, r_CMS, r_interessi)
                    Case tipo_calcolo_usura.BdI_2016
                        Calcolo_rientro_soglia_BdI_2016(row, r_spese, r_CMS, r_interessi, r_non_annualizzato, False)
                    Case tipo_calcolo_usura.BdI_vigente
                        Calcolo_rientro_soglia_BdI_vigente(row, r_spese, r_CMS, r_interessi, r_non_annualizzato, False)
                    Case tipo_calcolo_usura.BdI_vig_cass_18
                        Calcolo_rientro_soglia_BdI_vig_cass_18(row, r_spese, r_CMS, r_interessi, r_non_annualizzato, False)
                End Select
            Else
                'effettua il reset delle rettifiche anche se il trimestre è in rispetto
                If reset_in_rispetto Then
                    r_interessi = 0
                    r_CMS = 0
                    r_spese = 0

                    r_non_annualizzato = 0
                Else
                    'in questo caso esce
                    Exit Sub
                End If
            End If
        End If


        'memorizza le rettifiche nel datagrid
        b_res = False

        'disabilita l'evento
        saveModify = m_OnModifying
        ' The flag stays true while the correction cells are written one by one. The caller's
        ' value is saved and put back at the end, so a nested call does not clear a flag its
        ' caller set.
        m_OnModifying = True

        ' CLng turns an empty cell into 0, so a blank correction equals a zero result and is not
        ' rewritten.
        If CLng(m_usura_DataGrid.Rows(row).Cells(m_Irettificausura_interessi).Value) <> r_interessi Then
            m_usura_DataGrid.Rows(row).Cells(m_Irettificausura_interessi).Value = r_interessi
            b_res = True
        End If

        If CLng(m_usura_DataGrid.Rows(row).Cells(m_Irettificausura_CMS).Value) <> r_CMS Then
            m_usura_DataGrid.Rows(row).Cells(m_Irettificausura_CMS).Value = r_CMS
            b_res = True
        End If

        If CLng(m_usura_DataGrid.Rows(row).Cells(m_Irettificausura_spese).Value) <> r_spese Then
            m_usura_DataGrid.Rows(row).Cells(m_Irettificausura_spese).Value = r_spese
            b_res = True
        End If

        ' A negative index means the grid has no non-annualised column. The AndAlso keeps the cell
        ' from being read in that case.
        If m_Irettificausura_NONannualizzati >= 0 AndAlso CLng(m_usura_DataGrid.Rows(row).Cells(m_Irettificausura_NONannualizzati).Value) <> r_non_annualizzato Then
            m_usura_DataGrid.Rows(row).Cells(m_Irettificausura_NONannualizzati).Value = r_non_annualizzato
            b_res = True
        End If

        'se le rettifiche sono diverse
        If b_res = True Then
            'rimuove il valore precedente per effettuare l'aggiornamento sull'interfaccia utente
            m_usura_DataGrid.Rows(row).Cells(Me.m_Irettificausura_interessi).Value = Nothing

            m_OnModifying = False

            'effettua il calcolo degli interessi
            m_usura_DataGrid.Rows(row).Cells(Me.m_Irettificausura_interessi).Value = r_interessi
        End If

        ' Restores the caller's state on every path that reaches the writes, including when
        ' nothing changed.
        m_OnModifying = saveModify

    End Sub

    'restituisce il tipo di rettifica delle competenze usura associato ad un trimestre
    'passato come parametro
    Public Function tipo_riduzione_ricalcolo(ByVal data As Date) As tipo_rettifica_competenze_usura
        Dim i_row As Integer

        i_row = m_ROW_OFFSET

        ' The same stop rule as the correction loop: the search ends at the first row that is
        ' neither euro nor lire.
        Do While i_row <= m_usura_DataGrid.Rows.Count - 1
            'passa le righe relative ad euro, lire, e non considerate
            If Not (IsRowEuro(i_row) Or IsRowLire(i_row)) Then Exit Do

            Dim row As DataGridViewRow

            row = m_usura_DataGrid.Rows(i_row)
            'cerca il trimestre corrente
            If data = CDate(row.Cells(m_Itrimestre).Value) Then
                ' An empty type cell converts to 0 here, whatever that value maps to in the enum.
                Return CInt(row.Cells(m_Itiporettifiche).Value)
            End If

            i_row = i_row + 1
        Loop

        ' A quarter not found in the grid falls back to cancelling the charges outright.
        Return tipo_rettifica_competenze_usura.annulla_competenze

    End Function

    Public Function Rettifica_competenze_ricalcolo(ByVal l_val_riduzione As tipo_rettifica_competenze_usura, ByRef l_trimestre As dati_trimestre, _
                                                   ByRef l_ricalcolatore As ricalcolatore) _
                                                    As Boolean
        Dim i_row As Integer, data As Date

        Dim l_altrespese As Long
        Dim euro As Byte

        i_row = m_ROW_OFFSET

        ' Grid quarters are matched on the calendar end date of the quarter, so the quarter column
        ' must hold that exact date.
        data = dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto)

        Do While i_row <= m_usura_DataGrid.Rows.Count - 1
            'passa le righe relative ad euro, lire, e non considerate
            If IsRowEuro(i_row) = True Then
                euro = 1
            ElseIf IsRowLire(i_row) = True Then
                euro = 0
            Else
                Exit Do
            End If

            Dim row As DataGridViewRow
            row = m_usura_DataGrid.Rows(i_row)
            'cerca il trimestre corrente
            If data <> CDate(row.Cells(m_Itrimestre).Value) Then
                i_row = i_row + 1
                Continue Do
            End If

            'copia delle altre spese non rettificate
            l_altrespese = CLng(row.Cells(m_Ialtrespese).Value)
            ' Other fees from lire rows are converted before they reach the recalculator, which
            ' receives them in euro.
            If euro = 0 Then
                riga_valori_competenza.Converti_Lira2Euro(l_altrespese)
            End If

            'se il trimestre non è in rispetto
            If InStr(CStr(row.Cells(m_Irispetto).Value), "NO") <> 0 Then
                'annulla le competenze
                If l_val_riduzione = tipo_rettifica_competenze_usura.annulla_competenze Then
                    Call l_ricalcolatore.Calcola_annullamento_competenze_usura(l_trimestre, l_altrespese, False, 0, 0, 0)
                Else    'altrimenti rettifica la parte in eccesso
                    'rettifica le competenze
                    Call l_ricalcolatore.Calcola_rettifiche_competenze_usura(l_trimestre, l_altrespese, CDbl(row.Cells(m_Isogliausura).Value))
                End If

                ' False means the quarter was found and corrected. True is returned only for a
                ' quarter that was found and complies.
                Return False
            Else
                Return True
            End If
        Loop

        ' A quarter missing from the grid also gives False, the same as a corrected one.
        Return False
    End Function

    'calcola il rientro della soglia di un singolo trimestre
    Private Sub Calcolo_rientro_soglia_BdI_2002_interessi(ByVal row As Integer, ByRef rettifica_spese As Long, ByRef rettifica_CMS As Long, ByRef rettifica_interessi As Long, _
                                               Optional ByVal azzera_CMS As Boolean = False)
        Dim competenze_PMS As Double, competenze_PCS As Double, competenze_PPS As Double, c_competenze As Double, c_competenze2 As Double
        Dim l_data As Date, l_giorni_anno As Integer
        Dim l_deltagiorni As Integer
        Dim supero_soglia_PMS As Double
        Dim supero_soglia_PCS As Double
        Dim supero_soglia_PPS As Double
        Dim l_numeri As Double

        ' The outputs start at zero, so the early exit for zero numbers and the Catch both leave
        ' "no correction".
        rettifica_spese = 0
        rettifica_CMS = 0
        rettifica_interessi = 0

        Try
            With m_usura_DataGrid.Rows(row)
                l_data = CDate(.Cells(Me.m_Itrimestre).Value)

                'calcola il periodo
                If IsRowLire(row) Then
                    l_numeri = CLng(.Cells(Me.m_Inumeri).Value) * SCALA_NUMERI_LIRE '<-- converte in Euro
                Else
                    l_numeri = CLng(.Cells(Me.m_Inumeri).Value) * SCALA_NUMERI_EURO
                End If

                ' The number of days in the year, 365 or 366, used to annualise the numbers.
                l_giorni_anno = BASE_CALCOLO_INTERESSI
                If Date.IsLeapYear(l_data.Year) = True Then l_giorni_anno = BASE_CALCOLO_INTERESSI_BISESTILE

                ' Zero numbers mean no use of the credit line. Leaving here also avoids dividing
                ' by zero in the rate below.
                If Abs(l_numeri) < EPSILON_TOLERANCE_ZERO Then Exit Sub

                'N.B. Il rapporto deve essere sempre minore uguale di uno.
                'Se così non fosse per eventuali errori umani l'algoritmo
                'deve impedire rettifiche maggiori del 100%
                If azzera_CMS = True Then
                    '[azzerante]
                    'determina gli interessi con il Massimo Scoperto
                    competenze_PMS = CLng(.Cells(Me.m_Iinteressi).Value) * (l_giorni_anno / l_numeri) 'interessi solo
                Else
                    '[senza]
                    'determina gli interessi senza il Massimo Scoperto
                    competenze_PMS = (CLng(.Cells(Me.m_Iinteressi).Value) + CLng(.Cells(Me.m_ICMS).Value)) * (l_giorni_anno / l_numeri) 'interessi+CMS
                End If

                ' With no days at the overdraft peak, all fees and other fees are cancelled, and
                ' the CMS and interest stages still follow.
                If Abs(CLng(.Cells(Me.m_Iaccscoperto).Value)) < EPSILON_TOLERANCE_ZERO Then  '0.000001 invece di 0.01
                    'PMS = 0
                    supero_soglia_PMS = 0

                    ' Assigning a Double result to these Long outputs rounds to the nearest unit,
                    ' with halves going to the even number.
                    rettifica_spese = CLng(.Cells(Me.m_Ispese).Value) + CLng(.Cells(Me.m_Ialtrespese).Value)
                Else
                    'PMS = accordato * (pmi - I/(m/360))
                    supero_soglia_PMS = CLng(.Cells(Me.m_Iaccscoperto).Value) * (CDbl(.Cells(Me.m_Isogliausura).Value) - competenze_PMS)

                    'rettifica spese
                    rettifica_spese = CLng(.Cells(Me.m_Ispese).Value) + CLng(.Cells(Me.m_Ialtrespese).Value) - supero_soglia_PMS

                    ' The stages run in order: fees, then CMS, then interest. A stage with
                    ' non-negative headroom reduces its own item by the excess, with a floor of
                    ' zero, and ends the calculation. Negative headroom cancels that item in full
                    ' and moves on to the next stage.
                    If supero_soglia_PMS >= 0 Then  'se si ha eccesso
                        'verifica se la spesa di rettifica è minore di zero in modo da eliminare le competenze
                        If rettifica_spese < 0 Then rettifica_spese = 0
                        Exit Sub
                    Else
                        'annullamento degli interessi
                        supero_soglia_PMS = 0

                        'non ha eccesso in spese e altre spese
                        rettifica_spese = CLng(.Cells(Me.m_Ispese).Value) + CLng(.Cells(Me.m_Ialtrespese).Value)
                    End If

                End If

                'Periodo commissioni su massimo - gestione CMS / Periodo senza oneri oppure con oneri ma senza utilizzo del fido
                ' PMS = accordato * (pmi - I/(m/360)) - ( CMS+ (1 - NU * pmi))
                supero_soglia_PCS = CDbl(.Cells(Me.m_Isogliausura).Value) * (l_numeri / l_giorni_anno) - CLng(.Cells(Me.m_Iinteressi).Value)

                'rettifica CMS
                rettifica_CMS = CLng(.Cells(Me.m_ICMS).Value) - supero_soglia_PCS  'importo della rettifica usura di CMS

                ' Example for the CMS stage: threshold × numbers / days = 1,200 and interest 1,000
                ' give headroom 200. CMS of 350 is then corrected by 150.
                If supero_soglia_PCS >= 0 Then  'se si ha eccesso
                    'verifica se le CMS sono minori di zero in modo da eliminare le competenze
                    If rettifica_CMS < 0 Then rettifica_CMS = 0
                    Exit Sub
                Else
                    'annullamento degli interessi
                    supero_soglia_PCS = 0

                    'CMS non ha eccesso
                    rettifica_CMS = CLng(.Cells(Me.m_ICMS).Value)
                End If

                'Periodo ordinario - gestione del rilevamento dell'eccesso
                ' PDS = accordato * (pmi - I/(m/360))
                competenze_PPS = CDbl(.Cells(Me.m_Isogliausura).Value) * (l_numeri / l_giorni_anno)

                'rettifica interessi
                rettifica_interessi = CLng(.Cells(Me.m_Iinteressi).Value) - competenze_PPS   'importo della rettifica usura di interessi

                ' The allowed interest is threshold × numbers / days. With numbers 3,650,000 in a
                ' 365-day year it is threshold × 10,000, and only the interest above that is
                ' corrected.
                If competenze_PPS >= 0 Then
                    'verifica se le interessi sono minori di zero in modo da eliminare le competenze
                    If rettifica_interessi < 0 Then rettifica_interessi = 0
                    Exit Sub
                Else
                    'annullamento degli interessi
                    competenze_PPS = 0

                    'interessi non ha eccesso
                    rettifica_interessi = CLng(.Cells(Me.m_Iinteressi).Value)
                End If
            End With
        Catch ex As Exception
            rettifica_spese = 0
            rettifica_CMS = 0
            rettifica_interessi = 0
            Avvisa_rettifica_non_calcolata(row, ex)
        End Try
    End Sub

    'calcola il rientro della soglia di un singolo trimestre
    Private Sub Calcolo_rientro_soglia_BdI_2002_oneri(ByVal row As Integer, ByRef rettifica_spese As Long, ByRef rettifica_CMS As Long, ByRef rettifica_interessi As Long)
        Dim competenze_PMS As Double, competenze_PCS As Double, competenze_PPS As Double, c_competenze As Double, c_competenze2 As Double
        Dim l_data As Date, l_giorni_anno As Integer
        Dim l_deltagiorni As Integer
        Dim supero_soglia_PMS As Double
        Dim supero_soglia_PCS As Double
        Dim supero_soglia_PPS As Double
        Dim l_numeri As Double

        rettifica_spese = 0
        rettifica_CMS = 0
        rettifica_interessi = 0

        Try
            With m_usura_DataGrid.Rows(row)
                l_data = CDate(.Cells(Me.m_Itrimestre).Value)

                'calcola il periodo
                If IsRowLire(row) Then
                    l_numeri = CLng(.Cells(Me.m_Inumeri).Value) * SCALA_NUMERI_LIRE '<-- converte in Euro
                Else
                    l_numeri = CLng(.Cells(Me.m_Inumeri).Value) * SCALA_NUMERI_EURO
                End If

                l_giorni_anno = BASE_CALCOLO_INTERESSI
                If Date.IsLeapYear(l_data.Year) = True Then l_giorni_anno = BASE_CALCOLO_INTERESSI_BISESTILE

                If Abs(l_numeri) < EPSILON_TOLERANCE_ZERO Then Exit Sub

                'N.B. Il rapporto deve essere sempre minore uguale di uno.
                'Se così non fosse per eventuali errori umani l'algoritmo
                'deve impedire rettifiche maggiori del 100%

                '[interessi+SDF]
                'determina gli interessi senza le commissioni + oneri
                competenze_PMS = CLng(.Cells(Me.m_Iinteressi).Value) * (l_giorni_anno / l_numeri) 'interessi+spese+altre+SDF

                ' With no days at the peak, fees, other fees and the overdraft charge held in the
                ' CMS column are all cancelled. The interest stage still follows.
                If Abs(CLng(.Cells(Me.m_Iaccscoperto).Value)) < EPSILON_TOLERANCE_ZERO Then  '0.000001 invece di 0.01
                    'PMS = 0
                    competenze_PCS = 0
                    supero_soglia_PCS = 0

                    'rettifica spese: vengono eliminate in quanto agiscono sul risultato delle oneri
                    rettifica_spese = CLng(.Cells(Me.m_Ispese).Value) + CLng(.Cells(Me.m_Ialtrespese).Value)
                    'rettifica SDF
                    rettifica_CMS = CLng(.Cells(Me.m_ICMS).Value)
                Else
                    'PMS = accordato * (pmi - (I - CMS)/(m/360))
                    'dove CMS costituisce l'importo delle spese per scoperto di c/c
                    competenze_PCS = CLng(.Cells(Me.m_Iaccscoperto).Value) * (CDbl(.Cells(Me.m_Isogliausura).Value) - competenze_PMS) - CLng(.Cells(Me.m_ICMS).Value)

                    'rettifica spese
                    rettifica_spese = CLng(.Cells(Me.m_Ispese).Value) + CLng(.Cells(Me.m_Ialtrespese).Value) - competenze_PCS

                    ' Here the charge in the CMS column is subtracted from the headroom first, so
                    ' fees are cut only by what remains after that charge.
                    If competenze_PCS >= 0 Then  'se si ha eccesso
                        'verifica se la spesa di rettifica è minore di zero in modo da eliminare le competenze
                        If rettifica_spese < 0 Then rettifica_spese = 0
                        Exit Sub
                    Else
                        'annullamento degli interessi
                        competenze_PCS = 0

                        'non ha eccesso in spese e altre spese... gestione della rettifica SDF
                        rettifica_spese = CLng(.Cells(Me.m_Ispese).Value) + CLng(.Cells(Me.m_Ialtrespese).Value)

                        'PDS = PCD *(pmi-I/(m/360))
                        supero_soglia_PCS = CLng(.Cells(Me.m_Iaccscoperto).Value) * (CDbl(.Cells(Me.m_Isogliausura).Value) - competenze_PMS)

                        'rettifica SDF
                        rettifica_CMS = CLng(.Cells(Me.m_ICMS).Value) - supero_soglia_PCS

                        ' This is reached only after the fees have been cancelled in full. The
                        ' CMS-column charge is then checked against the headroom with the charge
                        ' itself excluded.
                        If supero_soglia_PCS >= 0 Then  'se si ha eccesso
                            'verifica se le CMS sono minori di zero in modo da eliminare le competenze
                            If rettifica_CMS < 0 Then rettifica_CMS = 0
                            Exit Sub
                        Else
                            'annullamento degli interessi
                            supero_soglia_PCS = 0

                            'CMS non ha eccesso
                            rettifica_CMS = CLng(.Cells(Me.m_ICMS).Value)
                        End If
                    End If
                End If


                'Periodo ordinario - gestione del rilevamento dell'eccesso
                ' PDS = accordato * (pmi -I/(m/360))
                competenze_PPS = CDbl(.Cells(Me.m_Isogliausura).Value) * (l_numeri / l_giorni_anno)

                'rettifica interessi
                rettifica_interessi = CLng(.Cells(Me.m_Iinteressi).Value) - competenze_PPS   'importo della rettifica usura di interessi

                If competenze_PPS >= 0 Then
                    'verifica se le interessi sono minori di zero in modo da eliminare le competenze
                    If rettifica_interessi < 0 Then rettifica_interessi = 0
                    Exit Sub
                Else
                    'annullamento degli interessi
                    competenze_PPS = 0

                    'interessi non ha eccesso
                    rettifica_interessi = CLng(.Cells(Me.m_Iinteressi).Value)
                End If
            End With
        Catch ex As Exception
            rettifica_spese = 0
            rettifica_CMS = 0
            rettifica_interessi = 0
            Avvisa_rettifica_non_calcolata(row, ex)
        End Try
    End Sub

    'calcola il rientro della soglia di un singolo trimestre
    Private Sub Calcolo_rientro_soglia_Circ_2005(ByVal row As Integer, ByRef rettifica_spese As Long, ByRef rettifica_CMS As Long, ByRef rettifica_interessi As Long)
        Dim competenze_PMS As Double, competenze_PCS As Double, c_competenze2 As Double
        Dim l_data As Date, l_giorni_anno As Integer
        Dim l_deltagiorni As Integer
        Dim supero_soglia_PMS As Double
        Dim supero_soglia_PCS As Double
        Dim l_numeri As Double

        rettifica_spese = 0
        rettifica_CMS = 0
        rettifica_interessi = 0

        Try
            With m_usura_DataGrid.Rows(row)
                l_data = CDate(.Cells(Me.m_Itrimestre).Value)

                'calcola il periodo
                If IsRowLire(row) Then
                    l_numeri = CLng(.Cells(Me.m_Inumeri).Value) * SCALA_NUMERI_LIRE '<-- converte in Euro
                Else
                    l_numeri = CLng(.Cells(Me.m_Inumeri).Value) * SCALA_NUMERI_EURO
                End If

                l_giorni_anno = BASE_CALCOLO_INTERESSI
                If Date.IsLeapYear(l_data.Year) = True Then l_giorni_anno = BASE_CALCOLO_INTERESSI_BISESTILE

                If Abs(l_numeri) < EPSILON_TOLERANCE_ZERO Then Exit Sub

                'N.B. Il rapporto deve essere sempre minore uguale di uno.
                'Se così non fosse per eventuali errori umani l'algoritmo
                'deve impedire rettifiche maggiori del 100%

                'PMS = accordato * (pmi - I/(m/360))
                If CDbl(.Cells(Me.m_IdebordoCMS).Value) > 0 Then
                    'verifica l'esistenza di debordo
                    If Abs(CLng(.Cells(Me.m_Imaxscoperto).Value)) < EPSILON_TOLERANCE_ZERO Then
                        ' With no maximum overdraft, the whole CMS is corrected.
                        rettifica_CMS = CLng(.Cells(Me.m_ICMS).Value)
                    Else
                        ' The allowed CMS is maximum overdraft × CMS threshold. Example: 10,000 ×
                        ' 0.005 = 50, so CMS of 80 gives a correction of 30.
                        supero_soglia_PMS = CLng(.Cells(Me.m_Imaxscoperto).Value) * CDbl(.Cells(Me.m_IsogliaCMS).Value)

                        'CMS
                        rettifica_CMS = CLng(.Cells(Me.m_ICMS).Value) - supero_soglia_PMS 'importo della rettifica usura di interessi

                        If rettifica_CMS < 0 Then  'se si ha eccesso
                            'annullamento delle CMS
                            rettifica_CMS = 0
                        End If
                    End If
                End If

                'Periodo ordinario - gestione del rilevamento dell'eccesso
                competenze_PCS = CLng(.Cells(Me.m_Iinteressi).Value) * (l_giorni_anno / l_numeri)
                If Abs(CLng(.Cells(Me.m_Iaccscoperto).Value)) < EPSILON_TOLERANCE_ZERO Then
                    'spese con utilizzo del fido = 0
                    supero_soglia_PCS = 0

                    rettifica_spese = CLng(.Cells(Me.m_Ispese).Value) + CLng(.Cells(Me.m_Ialtrespese).Value)
                Else
                    'PCS = accordato * (pmi - I/(m/360))
                    supero_soglia_PCS = CLng(.Cells(Me.m_Iaccscoperto).Value) * (CDbl(.Cells(Me.m_Isogliausura).Value) - competenze_PCS)

                    'rettifica spese
                    rettifica_spese = CLng(.Cells(Me.m_Ispese).Value) + CLng(.Cells(Me.m_Ialtrespese).Value) - supero_soglia_PCS

                    If supero_soglia_PCS >= 0 Then  'se si ha eccesso
                        'verifica se la spesa di rettifica è minore di zero in modo da eliminare le competenze
                        If rettifica_spese < 0 Then rettifica_spese = 0
                        ' Leaving here keeps the CMS correction already set above. Only the
                        ' interest stage is skipped.
                        Exit Sub
                    Else
                        'annullamento degli interessi
                        supero_soglia_PCS = 0

                        'non ha eccesso in spese e altre spese
                        rettifica_spese = CLng(.Cells(Me.m_Ispese).Value) + CLng(.Cells(Me.m_Ialtrespese).Value)
                    End If
                End If

                'PPS = accordato * (pmi - I/(m/360))
                c_competenze2 = CDbl(.Cells(Me.m_Isogliausura).Value) * (l_numeri / l_giorni_anno)

                'rettifica interessi
                rettifica_interessi = CLng(.Cells(Me.m_Iinteressi).Value) - c_competenze2   'importo della rettifica usura di interessi

                If c_competenze2 >= 0 Then
                    'verifica se le interessi sono minori di zero in modo da eliminare le competenze
                    If rettifica_interessi < 0 Then rettifica_interessi = 0
                    Exit Sub
                Else
                    'annullamento degli interessi
                    c_competenze2 = 0

                    'interessi non ha eccesso
                    rettifica_interessi = CLng(.Cells(Me.m_Iinteressi).Value)
                End If
            End With
        Catch ex As Exception
            rettifica_spese = 0
            rettifica_CMS = 0
            rettifica_interessi = 0
            Avvisa_rettifica_non_calcolata(row, ex)
        End Try
    End Sub

    'calcola il rientro della soglia di un singolo trimestre
    Private Sub Calcolo_rientro_soglia_TAEG(ByVal row As Integer, ByRef rettifica_spese As Long, ByRef rettifica_CMS As Long, ByRef rettifica_interessi As Long)
        Dim competenze_PMS As Double, competenze_PCS As Double, competenze_PPS As Double
        Dim l_data As Date, l_giorni_anno As Integer
        Dim l_deltagiorni As Integer
        Dim supero_soglia_PMS As Double
        Dim supero_soglia_PCS As Double
        Dim supero_soglia_PPS As Double
        Dim l_numeri As Double

        rettifica_spese = 0
        rettifica_CMS = 0
        rettifica_interessi = 0

        Try
            With m_usura_DataGrid.Rows(row)
                l_data = CDate(.Cells(Me.m_Itrimestre).Value)

                'calcola il periodo
                If IsRowLire(row) Then
                    l_numeri = CLng(.Cells(Me.m_Inumeri).Value) * SCALA_NUMERI_LIRE '<-- converte in Euro
                Else
                    l_numeri = CLng(.Cells(Me.m_Inumeri).Value) * SCALA_NUMERI_EURO
                End If

                l_giorni_anno = BASE_CALCOLO_INTERESSI
                If Date.IsLeapYear(l_data.Year) = True Then l_giorni_anno = BASE_CALCOLO_INTERESSI_BISESTILE

                If Abs(l_numeri) < EPSILON_TOLERANCE_ZERO Then Exit Sub

                'N.B. Il rapporto deve essere sempre minore uguale di uno.
                'Se così non fosse per eventuali errori umani l'algoritmo
                'deve impedire rettifiche maggiori del 100%

                'PMS = accordato *(pmi-G/m) - CMS - int
                competenze_PMS = CDbl(.Cells(Me.m_Isogliausura).Value) * (l_numeri / l_giorni_anno)
                ' Example: allowed 1,200, interest 900 and CMS 200 leave 100. Fees of 160 are then
                ' corrected by 60.
                competenze_PMS = competenze_PMS - CLng(.Cells(Me.m_Iinteressi).Value) - CLng(.Cells(Me.m_ICMS).Value)

                'rettifica spese
                rettifica_spese = CLng(.Cells(Me.m_Ispese).Value) + CLng(.Cells(Me.m_Ialtrespese).Value) - competenze_PMS

                If competenze_PMS >= 0 Then  'se si ha eccesso
                    'verifica se la spesa di rettifica è minore di zero in modo da eliminare le competenze
                    If rettifica_spese < 0 Then rettifica_spese = 0
                    Exit Sub
                Else
                    'annullamento degli interessi
                    competenze_PMS = 0

                    'non ha eccesso in spese e altre spese
                    rettifica_spese = CLng(.Cells(Me.m_Ispese).Value) + CLng(.Cells(Me.m_Ialtrespese).Value)
                End If

                'PCS = accordato(pmi-G/m) - int
                competenze_PCS = CDbl(.Cells(Me.m_Isogliausura).Value) * (l_numeri / l_giorni_anno)
                ' Once the fees are cancelled, only interest is deducted from the allowed amount,
                ' and CMS must fit in what is left.
                supero_soglia_PCS = competenze_PCS - CLng(.Cells(Me.m_Iinteressi).Value)   'importo della rettifica usura di commissioni

                'rettifica CMS
                rettifica_CMS = CLng(.Cells(Me.m_ICMS).Value) - supero_soglia_PCS  'importo della rettifica usura di interessi

                If supero_soglia_PCS >= 0 Then  'se si ha eccesso
                    'verifica se le CMS sono minori di zero in modo da eliminare le competenze
                    If rettifica_CMS < 0 Then rettifica_CMS = 0
                    Exit Sub
                Else
                    'annullamento degli interessi
                    supero_soglia_PCS = 0

                    'CMS non ha eccesso
                    rettifica_CMS = CLng(.Cells(Me.m_ICMS).Value)
                End If

                'PDS = accordato *(pmi-G/m)
                competenze_PPS = CDbl(.Cells(Me.m_Isogliausura).Value) * (l_numeri / l_giorni_anno)

                'rettifica interessi
                rettifica_interessi = CLng(.Cells(Me.m_Iinteressi).Value) - competenze_PPS   'importo della rettifica usura di interessi

                If competenze_PPS >= 0 Then
                    'verifica se le interessi sono minori di zero in modo da eliminare le competenze
                    If rettifica_interessi < 0 Then rettifica_interessi = 0
                    Exit Sub
                Else
                    'annullamento degli interessi
                    competenze_PPS = 0

                    'interessi non ha eccesso
                    rettifica_interessi = CLng(.Cells(Me.m_Iinteressi).Value)
                End If

            End With
        Catch ex As Exception
            rettifica_spese = 0
            rettifica_CMS = 0
            rettifica_interessi = 0
            Avvisa_rettifica_non_calcolata(row, ex)
        End Try
    End Sub

End Class
