' Recomputes the derived columns of rows in m_usura_DataGrid and writes a summary row after them.
' Aggiorna_Riga rebuilds one row in a fixed order: covered credit, thresholds, total charges, the
' three TEG components, the TEG and the compliance text. It picks formulas by m_tipo and the row's
' quarter date, and may then redo the next three rows, because a row's averaged charges read up to
' three earlier rows. Aggiorna_Totali sums the contiguous data rows starting at m_ROW_OFFSET into
' the first row after them. Calcola_TEGM supplies the average-rate lookup, and m_OnModifying is
' held True during a row update.
Partial Public Class gestore_usura_datagrid


    ''' <summary>
    ''' The three flags choose whether the CMS threshold is refreshed, whether the usury threshold
    ''' and TEGM are refreshed, and whether following rows are recomputed; silent mode only
    ''' suppresses the warning box.
    ''' </summary>
    Private Sub Aggiorna_Riga(ByVal row As Integer, ByVal l_aggiorna_sogliaCMS As Boolean, ByVal l_aggiorna_sogliaUsura As Boolean, ByVal l_aggiorna_righe_avanti As Boolean, Optional ByVal l_silent_mode As Boolean = False)
        Dim x As Double

        ' The previous flag value is saved rather than reset to False, so the nested calls made
        ' for following rows give back the outer call's state when they finish.
        Dim old_OnModifying = m_OnModifying
        Try
            m_OnModifying = True
            With m_usura_DataGrid.Rows(row)
                Dim data As Date = .Cells(m_Itrimestre).Value
                Dim accscoperto_old As Long = .Cells(m_Iaccscoperto).Value
                ' Covered credit is rebuilt first because the threshold lookups, the look-back
                ' window and fido_rif below all read it; the old value is kept only to detect a
                ' change.
                .Cells(m_Iaccscoperto).Value = Calcola_AccScoperto(.Cells(m_Iaccordato).Value, .Cells(m_Imaxscoperto).Value)
                ' The warning appears at most once while m_salto_SAID stays True, and only when
                ' m_salto_CMS is set and the recomputed covered credit really differs from the old
                ' one.
                If (Not l_silent_mode) AndAlso m_salto_CMS AndAlso (Not m_salto_SAID) AndAlso (Not (accscoperto_old = CLng(.Cells(m_Iaccscoperto).Value))) Then
                    MsgBox("ATTENZIONE: la modifica manuale dei valori relativi all'accordato/max. scoperto non modifica automaticamente la ripartizione nei trimestri (di uno stesso anno) delle CMS calcolate con periodicità annuale.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MSG0x0000)
                    m_salto_SAID = True
                End If
                ' The checkbox state is captured before threshold cells are rewritten and put back
                ' after each rewrite, so the updates in this method leave it as it was.
                Dim soglie_modificate = m_controllo_soglie_modificate.Checked
                If l_aggiorna_sogliaCMS Then
                    ' The CMS threshold is refreshed for every Circ_2005 row, for BdI_vigente rows
                    ' dated 2006 to 2009, and for BdI_vig_cass_18 rows after 31 March 1997 up to
                    ' 2009; any other row keeps its current value.
                    If (m_tipo = tipo_calcolo_usura.Circ_2005) OrElse _
                       ((m_tipo = tipo_calcolo_usura.BdI_vigente) And (data.Year >= 2006) And (data.Year <= 2009)) OrElse _
                       ((m_tipo = tipo_calcolo_usura.BdI_vig_cass_18) And (data > #03/31/1997#) And (data.Year <= 2009)) Then
                        .Cells(m_IsogliaCMS).Value = Calcola_soglia_CMS(data)
                    End If
                End If
                m_controllo_soglie_modificate.Checked = soglie_modificate
                soglie_modificate = m_controllo_soglie_modificate.Checked
                If l_aggiorna_sogliaUsura Then
                    ' Lire rows have their credit turned into euro before the lookups, so both the
                    ' usury threshold and the TEGM are looked up in euro.
                    Dim fido As Long = .Cells(m_Iaccscoperto).Value
                    If IsRowLire(row) Then riga_valori_competenza.Converti_Lira2Euro(fido)
                    .Cells(m_Isogliausura).Value = Calcola_soglia_usura(data, _
                                                                        fido, _
                                                                        .Cells(m_Itipoconto).Value)
                    .Cells(m_Itegmedio).Value = Calcola_TEGM(data, _
                                                             fido, _
                                                             .Cells(m_Itipoconto).Value)
                End If
                m_controllo_soglie_modificate.Checked = soglie_modificate
                ' Total charges are interest plus CMS plus both expense columns, each net of its
                ' own adjustment; for example interest 1000 minus 100, CMS 200, expenses 50 plus
                ' 30 minus 10 gives 1170.
                x = CLng(.Cells(m_Iinteressi).Value) - CLng(.Cells(m_Irettificausura_interessi).Value) + _
                    CLng(.Cells(m_ICMS).Value) - CLng(.Cells(m_Irettificausura_CMS).Value) + _
                    CLng(.Cells(m_Ispese).Value) + CLng(.Cells(m_Ialtrespese).Value) - CLng(.Cells(m_Irettificausura_spese).Value)
                .Cells(m_Itotale).Value = CLng(x)

                ' The TEG is built from three parts: interessi_teg is annualized by days over
                ' scaled numeri, while oneri_teg and non_ann_teg are divided by fido_rif; each
                ' branch below fills them for one regime.
                Dim interessi_teg As Double
                Dim oneri_teg As Double
                Dim non_ann_teg As Double
                ' In these older regimes CMS stays out of the TEG, except under
                ' BdI_2002_interessi, where net CMS joins the interest part.
                If (m_tipo = tipo_calcolo_usura.BdI_2002_interessi) OrElse _
                   ((m_tipo = tipo_calcolo_usura.BdI_vigente) AndAlso (data.Year <= 2005)) OrElse _
                   ((m_tipo = tipo_calcolo_usura.BdI_vig_cass_18) AndAlso (data <= #03/31/1997#)) Then
                    interessi_teg = CLng(.Cells(m_Iinteressi).Value) - CLng(.Cells(m_Irettificausura_interessi).Value)
                    If m_tipo = tipo_calcolo_usura.BdI_2002_interessi Then
                        interessi_teg += (CLng(.Cells(m_ICMS).Value) - CLng(.Cells(m_Irettificausura_CMS).Value))
                    End If
                    oneri_teg = CLng(.Cells(m_Ispese).Value) + CLng(.Cells(m_Ialtrespese).Value) - CLng(.Cells(m_Irettificausura_spese).Value)
                    non_ann_teg = 0

                ElseIf m_tipo = tipo_calcolo_usura.BdI_2002_oneri Then
                    interessi_teg = CLng(.Cells(m_Iinteressi).Value) - CLng(.Cells(m_Irettificausura_interessi).Value)
                    oneri_teg = CLng(.Cells(m_Ispese).Value) + CLng(.Cells(m_Ialtrespese).Value) - CLng(.Cells(m_Irettificausura_spese).Value) + _
                        CLng(.Cells(m_ICMS).Value) - CLng(.Cells(m_Irettificausura_CMS).Value)
                    non_ann_teg = 0

                ElseIf (m_tipo = tipo_calcolo_usura.BdI_vigente AndAlso data.Year <= 2009) OrElse _
                       ((m_tipo = tipo_calcolo_usura.BdI_vig_cass_18) AndAlso (data.Year <= 2009)) OrElse _
                       m_tipo = tipo_calcolo_usura.Circ_2005 Then
                    x = CLng(.Cells(m_ICMS).Value) - CLng(.Cells(m_Irettificausura_CMS).Value)
                    If Math.Abs(CLng(.Cells(m_Imaxscoperto).Value)) < EPSILON_TOLERANCE_ZERO And Math.Abs(x) >= EPSILON_TOLERANCE_ZERO Then
                        .Cells(m_IaliquotaCMS).Value = 10000
                    ElseIf Math.Abs(x) >= EPSILON_TOLERANCE_ZERO Then
                        .Cells(m_IaliquotaCMS).Value = x / CLng(.Cells(m_Imaxscoperto).Value)
                    Else
                        .Cells(m_IaliquotaCMS).Value = 0
                    End If

                    ' With a rate of 600/100000 = 0.006 and a threshold of 0.005, the excess is
                    ' 0.001 × 100000 = 100; a negative threshold leaves the excess at zero.
                    .Cells(m_IdebordoCMS).Value = 0
                    If CDbl(.Cells(m_IsogliaCMS).Value) >= 0 Then
                        x = CDbl(.Cells(m_IaliquotaCMS).Value) - CDbl(.Cells(m_IsogliaCMS).Value)
                        ' With a zero max overdraft there is nothing to scale the excess by, so
                        ' the whole net CMS counts as excess.
                        If Math.Abs(CLng(.Cells(m_Imaxscoperto).Value)) < EPSILON_TOLERANCE_ZERO And x >= EPSILON_TOLERANCE_ZERO Then
                            .Cells(m_IdebordoCMS).Value = CLng(.Cells(m_ICMS).Value) - CLng(.Cells(m_Irettificausura_CMS).Value)
                        ElseIf x >= EPSILON_TOLERANCE_ZERO Then
                            .Cells(m_IdebordoCMS).Value = CLng(x * CLng(.Cells(m_Imaxscoperto).Value))
                        End If
                    End If

                    interessi_teg = CLng(.Cells(m_Iinteressi).Value) - CLng(.Cells(m_Irettificausura_interessi).Value) + _
                        CLng(.Cells(m_IdebordoCMS).Value)
                    oneri_teg = CLng(.Cells(m_Ispese).Value) + CLng(.Cells(m_Ialtrespese).Value) - CLng(.Cells(m_Irettificausura_spese).Value)
                    non_ann_teg = 0

                ElseIf (m_tipo = tipo_calcolo_usura.BdI_2009) OrElse _
                       ((m_tipo = tipo_calcolo_usura.BdI_vigente) And (data <= #03/31/2017#)) OrElse _
                       ((m_tipo = tipo_calcolo_usura.BdI_vig_cass_18) And (data <= #03/31/2017#)) Then
                    x = 0
                    ' The count starts at 1 for the current row; with charges of 300 here and 500
                    ' in one earlier row before the window stops, the value is 800 × 4 / 2 = 1600.
                    Dim count As Integer = 1
                    x = CLng(.Cells(m_ICMS).Value) - CLng(.Cells(m_Irettificausura_CMS).Value) + _
                        CLng(.Cells(m_Ispese).Value) + CLng(.Cells(m_Ialtrespese).Value) - CLng(.Cells(m_Irettificausura_spese).Value)
                    Dim fido_medio As Long = .Cells(m_Iaccscoperto).Value
                    For i = 1 To 3
                        ' The look-back never goes above the first data row at m_ROW_OFFSET.
                        If (row - i) < m_ROW_OFFSET Then Exit For
                        Dim fido_loop As Long = m_usura_DataGrid.Rows(row - i).Cells(m_Iaccscoperto).Value
                        ' Earlier rows are brought into the current row's currency before
                        ' comparing credit and summing charges, so mixed lire and euro quarters
                        ' average in one unit.
                        If IsRowEuro(row) And IsRowLire(row - i) Then
                            riga_valori_competenza.Converti_Lira2Euro(fido_loop)
                        ElseIf IsRowLire(row) And IsRowEuro(row - i) Then
                            riga_valori_competenza.Converti_Euro2Lira(fido_loop)
                        End If
                        ' The window stops at the first earlier row whose converted covered credit
                        ' differs from this row's by more than 100000, so quarters with a
                        ' different credit level are not averaged in.
                        If Math.Abs(fido_medio - fido_loop) > 100000 Then Exit For
                        Dim z As Double = CLng(m_usura_DataGrid.Rows(row - i).Cells(m_ICMS).Value) - _
                                          CLng(m_usura_DataGrid.Rows(row - i).Cells(m_Irettificausura_CMS).Value) + _
                                          CLng(m_usura_DataGrid.Rows(row - i).Cells(m_Ispese).Value) + _
                                          CLng(m_usura_DataGrid.Rows(row - i).Cells(m_Ialtrespese).Value) - _
                                          CLng(m_usura_DataGrid.Rows(row - i).Cells(m_Irettificausura_spese).Value)
                        If IsRowEuro(row) And IsRowLire(row - i) Then
                            riga_valori_competenza.Converti_Lira2Euro(z)
                        ElseIf IsRowLire(row) And IsRowEuro(row - i) Then
                            riga_valori_competenza.Converti_Euro2Lira(z)
                        End If
                        x += z
                        count += 1
                    Next
                    ' The averaged value is written only when the column index is non-negative.
                    If m_Iannualizzati >= 0 Then .Cells(m_Iannualizzati).Value = CLng(x * 4 / count)
                    interessi_teg = CLng(.Cells(m_Iinteressi).Value) - CLng(.Cells(m_Irettificausura_interessi).Value)
                    oneri_teg = CLng(.Cells(m_Iannualizzati).Value)
                    ' Non-annualized charges enter the TEG as they stand, net of their adjustment,
                    ' without the ×4 factor.
                    non_ann_teg = CLng(.Cells(m_INONannualizzati).Value) - CLng(.Cells(m_Irettificausura_NONannualizzati).Value)

                ElseIf (m_tipo = tipo_calcolo_usura.BdI_2016) OrElse _
                       ((m_tipo = tipo_calcolo_usura.BdI_vigente) And (data > #03/31/2017#)) OrElse _
                       ((m_tipo = tipo_calcolo_usura.BdI_vig_cass_18) And (data > #03/31/2017#)) Then
                    interessi_teg = CLng(.Cells(m_Iinteressi).Value) - CLng(.Cells(m_Irettificausura_interessi).Value)
                    oneri_teg = CLng(.Cells(m_ICMS).Value) - CLng(.Cells(m_Irettificausura_CMS).Value) + _
                        CLng(.Cells(m_Ispese).Value) + CLng(.Cells(m_Ialtrespese).Value) - CLng(.Cells(m_Irettificausura_spese).Value)
                    oneri_teg *= 4
                    non_ann_teg = CLng(.Cells(m_INONannualizzati).Value) - CLng(.Cells(m_Irettificausura_NONannualizzati).Value)

                ElseIf m_tipo = tipo_calcolo_usura.TAEG Then
                End If

                ' Numeri are scaled by a currency-specific factor; the result is the denominator
                ' for annualizing interest, and zero makes the TEG zero below.
                If IsRowLire(row) Then
                    x = CLng(.Cells(m_Inumeri).Value) * SCALA_NUMERI_LIRE
                Else
                    x = CLng(.Cells(m_Inumeri).Value) * SCALA_NUMERI_EURO
                End If

                ' The day base switches to the leap-year constant when the quarter's year is a
                ' leap year.
                Dim gg_anno As Integer = BASE_CALCOLO_INTERESSI
                If Date.IsLeapYear(data.Year) Then gg_anno = BASE_CALCOLO_INTERESSI_BISESTILE

                ' For TAEG the rate is total charges × day base / scaled numeri, ignoring the
                ' three parts.
                If m_tipo = tipo_calcolo_usura.TAEG Then
                    If Math.Abs(x) < EPSILON_TOLERANCE_ZERO Then
                        .Cells(m_Iteg).Value = 0
                    Else
                        .Cells(m_Iteg).Value = CLng(.Cells(m_Itotale).Value) * (gg_anno / x)
                    End If

                Else
                    ' By default charges are divided by the covered credit; from the BdI_2016
                    ' regime on, the larger absolute value of granted credit and max overdraft is
                    ' used, so granted -50000 and overdraft -80000 give 80000.
                    Dim fido_rif As Long = .Cells(m_Iaccscoperto).Value
                    If (m_tipo = tipo_calcolo_usura.BdI_2016) OrElse _
                       ((m_tipo = tipo_calcolo_usura.BdI_vigente) And (data > #03/31/2017#)) OrElse _
                       ((m_tipo = tipo_calcolo_usura.BdI_vig_cass_18) And (data > #03/31/2017#)) Then
                        ' A granted value of 0 or Long.MaxValue falls back to the max overdraft
                        ' alone.
                        If CLng(.Cells(m_Iaccordato).Value) = 0 Or CLng(.Cells(m_Iaccordato).Value) = Long.MaxValue Then
                            fido_rif = Math.Abs(CLng(.Cells(m_Imaxscoperto).Value))
                        Else
                            If Math.Abs(CLng(.Cells(m_Iaccordato).Value)) >= Math.Abs(CLng(.Cells(m_Imaxscoperto).Value)) Then
                                fido_rif = Math.Abs(CLng(.Cells(m_Iaccordato).Value))
                            Else
                                fido_rif = Math.Abs(CLng(.Cells(m_Imaxscoperto).Value))
                            End If
                        End If

                    End If

                    ' A zero credit base with non-zero charges would divide by zero, so the value
                    ' 10000 is written instead.
                    If Math.Abs(x) < EPSILON_TOLERANCE_ZERO Then
                        .Cells(m_Iteg).Value = 0
                    ElseIf (fido_rif < EPSILON_TOLERANCE_ZERO) And ((Math.Abs(oneri_teg) >= EPSILON_TOLERANCE_ZERO) Or (Math.Abs(non_ann_teg) >= EPSILON_TOLERANCE_ZERO)) Then
                        .Cells(m_Iteg).Value = 10000
                    Else
                        ' Parts below tolerance are skipped; for example interest 2000 × 365 /
                        ' 10000000 = 0.073 plus charges 1600 / 100000 = 0.016 gives a TEG of
                        ' 0.089.
                        Dim z As Double = 0
                        If Math.Abs(interessi_teg) >= EPSILON_TOLERANCE_ZERO Then z = interessi_teg * (gg_anno / x)
                        If Math.Abs(oneri_teg) >= EPSILON_TOLERANCE_ZERO Then z += oneri_teg / fido_rif
                        If Math.Abs(non_ann_teg) >= EPSILON_TOLERANCE_ZERO Then z += non_ann_teg / fido_rif
                        .Cells(m_Iteg).Value = z
                    End If
                End If

                ' The TEG is compared directly with the usury threshold; a negative threshold
                ' leaves the cell empty, and an excess of at least 0.00001 gives "NO" with the
                ' excess in percentage points.
                If (m_tipo = tipo_calcolo_usura.BdI_2002_oneri) OrElse _
                   (m_tipo = tipo_calcolo_usura.BdI_2002_interessi) OrElse _
                   (m_tipo = tipo_calcolo_usura.BdI_2009) OrElse _
                   (m_tipo = tipo_calcolo_usura.BdI_2016) OrElse _
                   ((m_tipo = tipo_calcolo_usura.BdI_vigente) And ((data.Year <= 2005) Or (data.Year > 2009))) OrElse _
                   ((m_tipo = tipo_calcolo_usura.BdI_vig_cass_18) And ((data <= #03/31/1997#) Or (data.Year > 2009))) OrElse _
                   (m_tipo = tipo_calcolo_usura.TAEG) Then
                    If CDbl(.Cells(m_Isogliausura).Value) >= 0 Then
                        x = CDbl(.Cells(m_Iteg).Value) - CDbl(.Cells(m_Isogliausura).Value)
                        ' A TEG of 0.12 against 0.10 gives an excess of 2, shown with three
                        ' decimals in the current culture's number format; an excess above 100 is
                        ' shown as ">100%".
                        If x >= 0.00001 Then
                            Dim str As String = "NO ("
                            x = x * 100
                            If (x > 100) Then
                                str = str & ">100%)"
                            Else
                                str = str & FormatNumber(x, 3, TriState.True, TriState.False, TriState.True) + "%)"
                            End If
                            .Cells(m_Irispetto).Value = str
                        Else
                            .Cells(m_Irispetto).Value = "SI"
                        End If
                    Else
                        .Cells(m_Irispetto).Value = ""
                    End If

                ElseIf (m_tipo = tipo_calcolo_usura.Circ_2005) OrElse _
                       (m_tipo = tipo_calcolo_usura.BdI_vigente) OrElse _
                       (m_tipo = tipo_calcolo_usura.BdI_vig_cass_18) Then
                    If CDbl(.Cells(m_Isogliausura).Value) >= 0 Then
                        x = CDbl(.Cells(m_Iteg).Value) - CDbl(.Cells(m_Isogliausura).Value)
                        If x >= 0.00001 Then
                            Dim str As String = "NO ("
                            x = x * 100
                            If (x > 100) Then
                                str = str & ">100%)"
                            Else
                                str = str & FormatNumber(x, 3, TriState.True, TriState.False, TriState.True) + "%)"
                            End If
                            .Cells(m_Irispetto).Value = str
                        Else
                            .Cells(m_Irispetto).Value = "SI"
                        End If
                    Else
                        .Cells(m_Irispetto).Value = ""
                    End If
                End If

                ' Only these regimes cascade, since later rows may average this row's charges in
                ' their look-back; the nested calls pass False everywhere, so the cascade is one
                ' level deep and refreshes no thresholds.
                If (l_aggiorna_righe_avanti AndAlso (m_tipo = tipo_calcolo_usura.BdI_2009 Or _
                                                     m_tipo = tipo_calcolo_usura.BdI_2016 Or _
                                                     m_tipo = tipo_calcolo_usura.BdI_vigente Or _
                                                     m_tipo = tipo_calcolo_usura.BdI_vig_cass_18)) Then
                    For i = 1 To 3

                        If (row + i > m_usura_DataGrid.Rows.Count - 1) Then Exit For
                        ' The cascade stops at the grid's end or at the first row that is neither
                        ' euro nor lire.
                        If Not (IsRowEuro(row + i) Or IsRowLire(row + i)) Then Exit For
                        Aggiorna_Riga(row + i, False, False, False, False)
                    Next
                End If

            End With

        Catch
            ' Any exception is reported with this box and swallowed; cells written before the
            ' failure keep their new values.
            MsgBox("Errore nell'aggiornamento (riga per riga) dei parametri di usura", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MSG0x0000)
        Finally
            ' The flag is restored even after an error.
            m_OnModifying = old_OnModifying
        End Try
    End Sub

    ''' <summary>
    ''' Sums the data rows from m_ROW_OFFSET up to the first row that is neither euro nor lire, and
    ''' writes the totals into that row.
    ''' </summary>
    Private Sub Aggiorna_Totali()
        Dim tot_interessi As Double
        Dim tot_CMS As Double
        Dim tot_spese, tot_altrespese, tot_rett_interessi, tot_rett_spese, tot_rett_CMS As Long
        Dim tot_rett_NONann As Long
        Dim tot_totale As Double
        Dim i As Integer

        tot_interessi = 0
        tot_CMS = 0
        tot_spese = 0
        tot_altrespese = 0
        tot_rett_interessi = 0
        tot_rett_spese = 0
        tot_rett_CMS = 0
        tot_totale = 0
        i = m_ROW_OFFSET
        ' The running totals are kept in the currency of the last row read; when the currency
        ' changes, every accumulator is converted before the new row is added, so the final totals
        ' and m_tot_valuta follow the last data row.
        m_tot_valuta = VALUTA_LIRE 'MARK: Totale Lire
        Do While i <= m_usura_DataGrid.Rows.Count - 1
            If Not (IsRowEuro(i) Or IsRowLire(i)) Then Exit Do
            If IsRowLire(i) And (m_tot_valuta = VALUTA_EURO) Then
                riga_valori_competenza.Converti_Euro2Lira(tot_interessi)
                riga_valori_competenza.Converti_Euro2Lira(tot_CMS)
                riga_valori_competenza.Converti_Euro2Lira(tot_spese)
                riga_valori_competenza.Converti_Euro2Lira(tot_altrespese)
                riga_valori_competenza.Converti_Euro2Lira(tot_rett_interessi)
                riga_valori_competenza.Converti_Euro2Lira(tot_rett_CMS)
                riga_valori_competenza.Converti_Euro2Lira(tot_rett_spese)
                riga_valori_competenza.Converti_Euro2Lira(tot_rett_NONann)
                riga_valori_competenza.Converti_Euro2Lira(tot_totale)
                m_tot_valuta = VALUTA_LIRE
            ElseIf IsRowEuro(i) And (m_tot_valuta = VALUTA_LIRE) Then
                riga_valori_competenza.Converti_Lira2Euro(tot_interessi)
                riga_valori_competenza.Converti_Lira2Euro(tot_CMS)
                riga_valori_competenza.Converti_Lira2Euro(tot_spese)
                riga_valori_competenza.Converti_Lira2Euro(tot_altrespese)
                riga_valori_competenza.Converti_Lira2Euro(tot_rett_interessi)
                riga_valori_competenza.Converti_Lira2Euro(tot_rett_CMS)
                riga_valori_competenza.Converti_Lira2Euro(tot_rett_spese)
                riga_valori_competenza.Converti_Lira2Euro(tot_rett_NONann)
                riga_valori_competenza.Converti_Lira2Euro(tot_totale)
                m_tot_valuta = VALUTA_EURO
            End If
            tot_interessi = tot_interessi + CLng(m_usura_DataGrid.Rows(i).Cells(m_Iinteressi).Value)
            tot_CMS = tot_CMS + CLng(m_usura_DataGrid.Rows(i).Cells(m_ICMS).Value)
            tot_spese = tot_spese + CLng(m_usura_DataGrid.Rows(i).Cells(m_Ispese).Value)
            tot_altrespese = tot_altrespese + CLng(m_usura_DataGrid.Rows(i).Cells(m_Ialtrespese).Value)
            tot_rett_interessi = tot_rett_interessi + CLng(m_usura_DataGrid.Rows(i).Cells(m_Irettificausura_interessi).Value)
            tot_rett_CMS = tot_rett_CMS + CLng(m_usura_DataGrid.Rows(i).Cells(m_Irettificausura_CMS).Value)
            tot_rett_spese = tot_rett_spese + CLng(m_usura_DataGrid.Rows(i).Cells(m_Irettificausura_spese).Value)
            If m_Irettificausura_NONannualizzati >= 0 Then tot_rett_NONann = tot_rett_NONann + CLng(m_usura_DataGrid.Rows(i).Cells(m_Irettificausura_NONannualizzati).Value)
            tot_totale = tot_totale + CLng(m_usura_DataGrid.Rows(i).Cells(m_Itotale).Value)
            i += 1
        Loop

        ' When the data rows reach the grid's end there is no row left, and nothing is written.
        If i <= m_usura_DataGrid.Rows.Count - 1 Then
            With m_usura_DataGrid.Rows(i)
                ' The totals row is marked with the date 31 December 9999 and a covered credit of
                ' Long.MaxValue, and it is made read-only.
                .Cells(m_Itrimestre).Value = New Date(9999, 12, 31)
                .Cells(m_Iaccscoperto).Value = Long.MaxValue
                .Cells(m_Iinteressi).Value = tot_interessi
                .Cells(m_ICMS).Value = tot_CMS
                .Cells(m_Ispese).Value = tot_spese
                .Cells(m_Ialtrespese).Value = tot_altrespese
                .Cells(m_Irettificausura_interessi).Value = tot_rett_interessi
                .Cells(m_Irettificausura_CMS).Value = tot_rett_CMS
                .Cells(m_Irettificausura_spese).Value = tot_rett_spese
                If m_Irettificausura_NONannualizzati >= 0 Then .Cells(m_Irettificausura_NONannualizzati).Value = tot_rett_NONann
                .Cells(m_Itotale).Value = tot_totale
                .ReadOnly = True
            End With
        End If
    End Sub

#Region "NICE TABLES"

    ''' <summary>
    ''' Picks the table for the account type and returns the aliquota of the first row whose date is
    ''' on or after l_data and whose limit is at least l_fido, so the table's order decides which
    ''' row matches; only the three listed account types select a table.
    ''' </summary>
    Private Function Calcola_TEGM(ByVal l_data As Date, ByVal l_fido As Long, ByVal l_tipo_conto As tipo_conto_usura) As Double

        Dim temp_tabella As List(Of funzioni_tabelle.riga_aliquota) = Nothing
        Select Case l_tipo_conto
            Case tipo_conto_usura.ordinario
                temp_tabella = TABELLA_TEGM_ORDINARI
            Case tipo_conto_usura.ord_non_affidato
                temp_tabella = TABELLA_TEGM_ORD_NON_AFFIDATI
            Case tipo_conto_usura.anticipi
                temp_tabella = TABELLA_TEGM_ANTICIPI
        End Select
        Dim i = 0
        ' When no row matches, the result stays at -1.
        Dim x As Double = -1
        For Each riga_tabella In temp_tabella
            If ((l_data <= riga_tabella.data) AndAlso (l_fido <= riga_tabella.limite)) Then
                x = riga_tabella.aliquota
                Exit For
            End If
            i = i + 1
        Next
        ' A zero aliquota found at the very first table row is also returned as -1, the same as no
        ' match.
        If i = 0 And x = 0 Then x = -1
        Return x

    End Function

#End Region

End Class
