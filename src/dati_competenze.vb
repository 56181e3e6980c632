''' <summary>
''' Holds the results of an interest calculation over a span of years and quarters. The results are
''' three row lists (interessi_debitori, interessi_creditori, CMS) and five dettagli_competenze
''' totals objects: two for debitori, one for creditori and two for CMS. somma_competenza folds
''' another instance into this one by widening the period bounds, appending rows and merging those
''' with equal decorrenza and limite, and adding the totals field by field. The shared
''' Converti_Lira2Euro and Converti_Euro2Lira overloads rescale one instance, or each instance of a
''' list, in place. Dispose empties and drops the lists and totals, after which summing into the
''' instance fails whenever the addend carries totals.
''' </summary>
Public Class dati_competenze

    ''' <summary>
    ''' Start, end and capital positions are each a year here plus a quarter in the matching quarto_
    ''' field, and somma_competenza compares them as (year, quarter) pairs.
    ''' </summary>
    Public anno_iniziale As Integer = 0
    Public anno_finale As Integer = 0
    Public anno_capital As Integer = 0

    ''' <summary>
    ''' Quarters are compared only when the years are equal, so they just break ties within a year.
    ''' </summary>
    Public quarto_iniziale As Byte = 0
    Public quarto_finale As Byte = 0
    Public quarto_capital As Byte = 0

    ''' <summary>
    ''' Row lists start as Nothing and are created by somma_competenza on first use; every method
    ''' here checks them for Nothing before touching them.
    ''' </summary>
    Public interessi_debitori As List(Of riga_valori_competenza) = Nothing
    ''' <summary>
    ''' Totals objects exist from construction, so somma_competenza adds into them with no null
    ''' check on this side; only Dispose or outside code sets them to Nothing.
    ''' </summary>
    Public dettagli_debitori As New dettagli_competenze
    Public dettagli_debitori_extra As New dettagli_competenze

    Public interessi_creditori As List(Of riga_valori_competenza) = Nothing
    Public dettagli_creditori As New dettagli_competenze

    ''' <summary>
    ''' CMS rows follow the same Nothing-until-first-use rule as the two interest lists.
    ''' </summary>
    Public CMS As List(Of riga_valori_competenza) = Nothing
    Public dettagli_CMS As New dettagli_competenze
    Public dettagli_CMS_extra As New dettagli_competenze

    ''' <summary>
    ''' Used as a plain multiplier on every amount. Its product with TASSO_CONVERSIONE_EURO2LIRA is
    ''' 1 to within rounding (516.4568990894865 × 0.00193627 ≈ 1.0000), so the two conversions undo
    ''' each other except where CLng rounds.
    ''' </summary>
    Public Const TASSO_CONVERSIONE_LIRA2EURO As Double = 516.4568990894865
    Public Const TASSO_CONVERSIONE_EURO2LIRA As Double = 0.00193627

    ''' <summary>
    ''' Empties each non-empty list before dropping the reference, so any other holder of the same
    ''' list object also sees it empty. The class declares no interface here, so this has to be
    ''' called explicitly.
    ''' </summary>
    Public Sub Dispose()
        If Not IsNothing(interessi_debitori) AndAlso interessi_debitori.Count > 0 Then
            interessi_debitori.Clear()
        End If
        interessi_debitori = Nothing
        dettagli_debitori = Nothing
        dettagli_debitori_extra = Nothing
        If Not IsNothing(interessi_creditori) AndAlso interessi_creditori.Count > 0 Then
            interessi_creditori.Clear()
        End If
        interessi_creditori = Nothing
        dettagli_creditori = Nothing
        If Not IsNothing(CMS) AndAlso CMS.Count > 0 Then
            CMS.Clear()
        End If
        CMS = Nothing
        dettagli_CMS = Nothing
        dettagli_CMS_extra = Nothing
    End Sub

    ''' <summary>
    ''' Merges l_addend into this instance. A Nothing l_addend raises NullReferenceException on the
    ''' first comparison.
    ''' </summary>
    Public Sub somma_competenza(ByVal l_addend As dati_competenze)

        ' Keeps the earlier start. Example: this at 2003 quarter 2, addend at 2003 quarter 1 gives
        ' equal years and 1 < 2, so the start becomes 2003 quarter 1; an addend at 2002 quarter 4
        ' wins on the year alone.
        If l_addend.anno_iniziale < anno_iniziale Or _
            (l_addend.anno_iniziale = anno_iniziale And l_addend.quarto_iniziale < quarto_iniziale) Then
            anno_iniziale = l_addend.anno_iniziale
            quarto_iniziale = l_addend.quarto_iniziale
        End If

        ' Keeps the later end, using the same year-then-quarter test with the comparisons
        ' reversed.
        If l_addend.anno_finale > anno_finale Or _
            (l_addend.anno_finale = anno_finale And l_addend.quarto_finale > quarto_finale) Then
            anno_finale = l_addend.anno_finale
            quarto_finale = l_addend.quarto_finale
        End If

        ' The capital position also takes the later of the two, not the earlier.
        If l_addend.anno_capital > anno_capital Or _
            (l_addend.anno_capital = anno_capital And l_addend.quarto_capital > quarto_capital) Then
            anno_capital = l_addend.anno_capital
            quarto_capital = l_addend.quarto_capital
        End If

        Dim indice As Integer

        ' A Nothing list on the addend leaves this list as it is, even if it is Nothing. Otherwise
        ' this list is created if needed and each addend row's Clone is appended.
        If Not IsNothing(l_addend.interessi_debitori) Then
            If IsNothing(interessi_debitori) Then
                interessi_debitori = New List(Of riga_valori_competenza)
            End If
            For Each l_riga As riga_valori_competenza In l_addend.interessi_debitori
                interessi_debitori.Add(l_riga.Clone)
            Next
            ' Sorting must come before the merge loop. The loop compares only neighbours, so rows
            ' with equal decorrenza and limite are merged only when the comparator places them
            ' next to each other.
            interessi_debitori.Sort(AddressOf comparatore.ComparaCostiByDecorrenzaLimite)
            ' Walks from the end down to index 1 so that RemoveAt(indice) shifts only rows already
            ' visited. Example with three equal-key rows at 0, 1, 2: row 2 is added into row 1 and
            ' removed, then row 1, now holding both, is added into row 0 and removed, leaving one
            ' row that carries the sum of all three.
            For indice = interessi_debitori.Count - 1 To 1 Step -1
                ' On an equal key, the later row's numeri and interessi are folded into the
                ' earlier row, which survives. Rows that were in this list before the call are
                ' merged too, not only the new ones.
                If interessi_debitori(indice).decorrenza = interessi_debitori(indice - 1).decorrenza And _
                    interessi_debitori(indice).limite = interessi_debitori(indice - 1).limite Then
                    interessi_debitori(indice - 1).incrementa_numeri_interessi(interessi_debitori(indice).numeri, _
                                                                       interessi_debitori(indice).interessi)
                    interessi_debitori.RemoveAt(indice)
                End If
            Next
        End If

        ' Adds all five totals fields; a Nothing totals object on the addend contributes nothing.
        ' This side's object must not be Nothing, which holds unless Dispose has run.
        If Not IsNothing(l_addend.dettagli_debitori) Then
            dettagli_debitori.interessi_totali += l_addend.dettagli_debitori.interessi_totali
            dettagli_debitori.interessi_precedenti_liquidati += l_addend.dettagli_debitori.interessi_precedenti_liquidati
            dettagli_debitori.interessi_competenza += l_addend.dettagli_debitori.interessi_competenza
            dettagli_debitori.numeri_totali += l_addend.dettagli_debitori.numeri_totali
            dettagli_debitori.numeri_orfani += l_addend.dettagli_debitori.numeri_orfani
        End If

        ' The extra debitori totals are summed separately from the main ones, field by field in
        ' the same way.
        If Not IsNothing(l_addend.dettagli_debitori_extra) Then
            dettagli_debitori_extra.interessi_totali += l_addend.dettagli_debitori_extra.interessi_totali
            dettagli_debitori_extra.interessi_precedenti_liquidati += l_addend.dettagli_debitori_extra.interessi_precedenti_liquidati
            dettagli_debitori_extra.interessi_competenza += l_addend.dettagli_debitori_extra.interessi_competenza
            dettagli_debitori_extra.numeri_totali += l_addend.dettagli_debitori_extra.numeri_totali
            dettagli_debitori_extra.numeri_orfani += l_addend.dettagli_debitori_extra.numeri_orfani
        End If

        ' Same append, sort and backward merge as for interessi_debitori, applied to the creditori
        ' rows.
        If Not IsNothing(l_addend.interessi_creditori) Then
            If IsNothing(interessi_creditori) Then
                interessi_creditori = New List(Of riga_valori_competenza)
            End If
            For Each l_riga As riga_valori_competenza In l_addend.interessi_creditori
                interessi_creditori.Add(l_riga.Clone)
            Next
            interessi_creditori.Sort(AddressOf comparatore.ComparaCostiByDecorrenzaLimite)
            For indice = interessi_creditori.Count - 1 To 1 Step -1
                If interessi_creditori(indice).decorrenza = interessi_creditori(indice - 1).decorrenza And _
                    interessi_creditori(indice).limite = interessi_creditori(indice - 1).limite Then
                    interessi_creditori(indice - 1).incrementa_numeri_interessi(interessi_creditori(indice).numeri, _
                                                                       interessi_creditori(indice).interessi)
                    interessi_creditori.RemoveAt(indice)
                End If
            Next
        End If

        ' Creditori have a single totals object, with no extra counterpart to sum.
        If Not IsNothing(l_addend.dettagli_creditori) Then
            dettagli_creditori.interessi_totali += l_addend.dettagli_creditori.interessi_totali
            dettagli_creditori.interessi_precedenti_liquidati += l_addend.dettagli_creditori.interessi_precedenti_liquidati
            dettagli_creditori.interessi_competenza += l_addend.dettagli_creditori.interessi_competenza
            dettagli_creditori.numeri_totali += l_addend.dettagli_creditori.numeri_totali
            dettagli_creditori.numeri_orfani += l_addend.dettagli_creditori.numeri_orfani
        End If

        ' Same again for the CMS rows, with the same comparator and the same decorrenza-and-limite
        ' key.
        If Not IsNothing(l_addend.CMS) Then
            If IsNothing(CMS) Then
                CMS = New List(Of riga_valori_competenza)
            End If
            For Each l_riga As riga_valori_competenza In l_addend.CMS
                CMS.Add(l_riga.Clone)
            Next
            CMS.Sort(AddressOf comparatore.ComparaCostiByDecorrenzaLimite)
            For indice = CMS.Count - 1 To 1 Step -1
                If CMS(indice).decorrenza = CMS(indice - 1).decorrenza And _
                    CMS(indice).limite = CMS(indice - 1).limite Then
                    CMS(indice - 1).incrementa_numeri_interessi(CMS(indice).numeri, _
                                                                CMS(indice).interessi)
                    CMS.RemoveAt(indice)
                End If
            Next
        End If

        ' CMS totals and their extra counterpart are summed exactly like the debitori pair above.
        If Not IsNothing(l_addend.dettagli_CMS) Then
            dettagli_CMS.interessi_totali += l_addend.dettagli_CMS.interessi_totali
            dettagli_CMS.interessi_precedenti_liquidati += l_addend.dettagli_CMS.interessi_precedenti_liquidati
            dettagli_CMS.interessi_competenza += l_addend.dettagli_CMS.interessi_competenza
            dettagli_CMS.numeri_totali += l_addend.dettagli_CMS.numeri_totali
            dettagli_CMS.numeri_orfani += l_addend.dettagli_CMS.numeri_orfani
        End If

        If Not IsNothing(l_addend.dettagli_CMS_extra) Then
            dettagli_CMS_extra.interessi_totali += l_addend.dettagli_CMS_extra.interessi_totali
            dettagli_CMS_extra.interessi_precedenti_liquidati += l_addend.dettagli_CMS_extra.interessi_precedenti_liquidati
            dettagli_CMS_extra.interessi_competenza += l_addend.dettagli_CMS_extra.interessi_competenza
            dettagli_CMS_extra.numeri_totali += l_addend.dettagli_CMS_extra.numeri_totali
            dettagli_CMS_extra.numeri_orfani += l_addend.dettagli_CMS_extra.numeri_orfani
        End If

    End Sub

    ''' <summary>
    ''' Rescales every element of lista_competenze in place by TASSO_CONVERSIONE_LIRA2EURO,
    ''' repeating per element the steps of the single-instance overload, so a change to one overload
    ''' must be copied to the other. Nothing records which currency an instance holds, so converting
    ''' the same instance twice scales it twice.
    ''' </summary>
    Public Shared Sub Converti_Lira2Euro(ByVal lista_competenze As List(Of dati_competenze))

        ' An empty list runs no iterations; a Nothing list or a Nothing element raises
        ' NullReferenceException on first access.
        For indice As Integer = 0 To lista_competenze.Count - 1

            With lista_competenze(indice)

                ' Row lists are converted by riga_valori_competenza's own overload; only the
                ' totals objects are scaled in this class.
                If Not IsNothing(.interessi_debitori) Then
                    riga_valori_competenza.Converti_Lira2Euro(.interessi_debitori)
                End If

                If Not IsNothing(.dettagli_debitori) Then
                    .dettagli_debitori.interessi_totali *= TASSO_CONVERSIONE_LIRA2EURO
                    ' numeri fields are brought back to whole numbers with CLng, which rounds to
                    ' the nearest integer with halves going to even. Example: 1000 ×
                    ' 516.4568990894865 = 516456.899…, stored as 516457.
                    .dettagli_debitori.numeri_totali = CLng(.dettagli_debitori.numeri_totali * TASSO_CONVERSIONE_LIRA2EURO)
                    .dettagli_debitori.numeri_orfani = CLng(.dettagli_debitori.numeri_orfani * TASSO_CONVERSIONE_LIRA2EURO)
                    ' Interest amounts are multiplied in place with no explicit rounding step,
                    ' unlike the numeri fields.
                    .dettagli_debitori.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_LIRA2EURO
                    .dettagli_debitori.interessi_competenza *= TASSO_CONVERSIONE_LIRA2EURO
                End If

                If Not IsNothing(.dettagli_debitori_extra) Then
                    .dettagli_debitori_extra.interessi_totali *= TASSO_CONVERSIONE_LIRA2EURO
                    .dettagli_debitori_extra.numeri_totali = CLng(.dettagli_debitori_extra.numeri_totali * TASSO_CONVERSIONE_LIRA2EURO)
                    .dettagli_debitori_extra.numeri_orfani = CLng(.dettagli_debitori_extra.numeri_orfani * TASSO_CONVERSIONE_LIRA2EURO)
                    .dettagli_debitori_extra.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_LIRA2EURO
                    .dettagli_debitori_extra.interessi_competenza *= TASSO_CONVERSIONE_LIRA2EURO
                End If

                ' Creditori rows and totals get the same treatment as the debitori ones above.
                If Not IsNothing(.interessi_creditori) Then
                    riga_valori_competenza.Converti_Lira2Euro(.interessi_creditori)
                End If

                If Not IsNothing(.dettagli_creditori) Then
                    .dettagli_creditori.interessi_totali *= TASSO_CONVERSIONE_LIRA2EURO
                    .dettagli_creditori.numeri_totali = CLng(.dettagli_creditori.numeri_totali * TASSO_CONVERSIONE_LIRA2EURO)
                    .dettagli_creditori.numeri_orfani = CLng(.dettagli_creditori.numeri_orfani * TASSO_CONVERSIONE_LIRA2EURO)
                    .dettagli_creditori.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_LIRA2EURO
                    .dettagli_creditori.interessi_competenza *= TASSO_CONVERSIONE_LIRA2EURO
                End If

                ' CMS rows are handed to the same riga_valori_competenza conversion as the
                ' interest rows.
                If Not IsNothing(.CMS) Then
                    riga_valori_competenza.Converti_Lira2Euro(.CMS)
                End If

                If Not IsNothing(.dettagli_CMS) Then
                    .dettagli_CMS.interessi_totali *= TASSO_CONVERSIONE_LIRA2EURO
                    .dettagli_CMS.numeri_totali = CLng(.dettagli_CMS.numeri_totali * TASSO_CONVERSIONE_LIRA2EURO)
                    .dettagli_CMS.numeri_orfani = CLng(.dettagli_CMS.numeri_orfani * TASSO_CONVERSIONE_LIRA2EURO)
                    .dettagli_CMS.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_LIRA2EURO
                    .dettagli_CMS.interessi_competenza *= TASSO_CONVERSIONE_LIRA2EURO
                End If

                If Not IsNothing(.dettagli_CMS_extra) Then
                    .dettagli_CMS_extra.interessi_totali *= TASSO_CONVERSIONE_LIRA2EURO
                    .dettagli_CMS_extra.numeri_totali = CLng(.dettagli_CMS_extra.numeri_totali * TASSO_CONVERSIONE_LIRA2EURO)
                    .dettagli_CMS_extra.numeri_orfani = CLng(.dettagli_CMS_extra.numeri_orfani * TASSO_CONVERSIONE_LIRA2EURO)
                    .dettagli_CMS_extra.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_LIRA2EURO
                    .dettagli_CMS_extra.interessi_competenza *= TASSO_CONVERSIONE_LIRA2EURO
                End If

            End With

        Next

    End Sub

    ''' <summary>
    ''' Single-instance form of the list overload above, with the same null checks and the same five
    ''' fields scaled in each of the five totals objects. A Nothing argument fails at the first
    ''' member access inside With.
    ''' </summary>
    Public Shared Sub Converti_Lira2Euro(ByVal competenza As dati_competenze)

        With competenza

            If Not IsNothing(.interessi_debitori) Then
                riga_valori_competenza.Converti_Lira2Euro(.interessi_debitori)
            End If

            If Not IsNothing(.dettagli_debitori) Then
                .dettagli_debitori.interessi_totali *= TASSO_CONVERSIONE_LIRA2EURO
                ' Rounding up to a larger scale loses almost nothing: converting 516457 back gives
                ' 516457 × 0.00193627 = 1000.0002…, which CLng returns to 1000.
                .dettagli_debitori.numeri_totali = CLng(.dettagli_debitori.numeri_totali * TASSO_CONVERSIONE_LIRA2EURO)
                .dettagli_debitori.numeri_orfani = CLng(.dettagli_debitori.numeri_orfani * TASSO_CONVERSIONE_LIRA2EURO)
                .dettagli_debitori.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_LIRA2EURO
                .dettagli_debitori.interessi_competenza *= TASSO_CONVERSIONE_LIRA2EURO
            End If

            If Not IsNothing(.dettagli_debitori_extra) Then
                .dettagli_debitori_extra.interessi_totali *= TASSO_CONVERSIONE_LIRA2EURO
                .dettagli_debitori_extra.numeri_totali = CLng(.dettagli_debitori_extra.numeri_totali * TASSO_CONVERSIONE_LIRA2EURO)
                .dettagli_debitori_extra.numeri_orfani = CLng(.dettagli_debitori_extra.numeri_orfani * TASSO_CONVERSIONE_LIRA2EURO)
                .dettagli_debitori_extra.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_LIRA2EURO
                .dettagli_debitori_extra.interessi_competenza *= TASSO_CONVERSIONE_LIRA2EURO
            End If

            If Not IsNothing(.interessi_creditori) Then
                riga_valori_competenza.Converti_Lira2Euro(.interessi_creditori)
            End If

            ' The creditori totals are scaled like those of the debitori.
            If Not IsNothing(.dettagli_creditori) Then
                .dettagli_creditori.interessi_totali *= TASSO_CONVERSIONE_LIRA2EURO
                .dettagli_creditori.numeri_totali = CLng(.dettagli_creditori.numeri_totali * TASSO_CONVERSIONE_LIRA2EURO)
                .dettagli_creditori.numeri_orfani = CLng(.dettagli_creditori.numeri_orfani * TASSO_CONVERSIONE_LIRA2EURO)
                .dettagli_creditori.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_LIRA2EURO
                .dettagli_creditori.interessi_competenza *= TASSO_CONVERSIONE_LIRA2EURO
            End If

            If Not IsNothing(.CMS) Then
                riga_valori_competenza.Converti_Lira2Euro(.CMS)
            End If

            If Not IsNothing(.dettagli_CMS) Then
                .dettagli_CMS.interessi_totali *= TASSO_CONVERSIONE_LIRA2EURO
                .dettagli_CMS.numeri_totali = CLng(.dettagli_CMS.numeri_totali * TASSO_CONVERSIONE_LIRA2EURO)
                .dettagli_CMS.numeri_orfani = CLng(.dettagli_CMS.numeri_orfani * TASSO_CONVERSIONE_LIRA2EURO)
                .dettagli_CMS.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_LIRA2EURO
                .dettagli_CMS.interessi_competenza *= TASSO_CONVERSIONE_LIRA2EURO
            End If

            If Not IsNothing(.dettagli_CMS_extra) Then
                .dettagli_CMS_extra.interessi_totali *= TASSO_CONVERSIONE_LIRA2EURO
                .dettagli_CMS_extra.numeri_totali = CLng(.dettagli_CMS_extra.numeri_totali * TASSO_CONVERSIONE_LIRA2EURO)
                .dettagli_CMS_extra.numeri_orfani = CLng(.dettagli_CMS_extra.numeri_orfani * TASSO_CONVERSIONE_LIRA2EURO)
                .dettagli_CMS_extra.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_LIRA2EURO
                .dettagli_CMS_extra.interessi_competenza *= TASSO_CONVERSIONE_LIRA2EURO
            End If

        End With

    End Sub

    ''' <summary>
    ''' Inverse of the list Converti_Lira2Euro, multiplying by TASSO_CONVERSIONE_EURO2LIRA instead.
    ''' The field order and null checks are identical.
    ''' </summary>
    Public Shared Sub Converti_Euro2Lira(ByVal lista_competenze As List(Of dati_competenze))

        ' Same rules as the other list overload: an empty list does nothing, and a Nothing list or
        ' element throws.
        For indice As Integer = 0 To lista_competenze.Count - 1

            With lista_competenze(indice)

                If Not IsNothing(.interessi_debitori) Then
                    riga_valori_competenza.Converti_Euro2Lira(.interessi_debitori)
                End If

                If Not IsNothing(.dettagli_debitori) Then
                    .dettagli_debitori.interessi_totali *= TASSO_CONVERSIONE_EURO2LIRA
                    ' Scaling down loses most digits of the numeri. Example: 1000 × 0.00193627 =
                    ' 1.936…, stored as 2; converting that back gives 2 × 516.4568990894865 =
                    ' 1032.9…, stored as 1033, not 1000.
                    .dettagli_debitori.numeri_totali = CLng(.dettagli_debitori.numeri_totali * TASSO_CONVERSIONE_EURO2LIRA)
                    .dettagli_debitori.numeri_orfani = CLng(.dettagli_debitori.numeri_orfani * TASSO_CONVERSIONE_EURO2LIRA)
                    ' Interest amounts keep their fractions, so they survive a round trip apart
                    ' from floating-point error.
                    .dettagli_debitori.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_EURO2LIRA
                    .dettagli_debitori.interessi_competenza *= TASSO_CONVERSIONE_EURO2LIRA
                End If

                If Not IsNothing(.dettagli_debitori_extra) Then
                    .dettagli_debitori_extra.interessi_totali *= TASSO_CONVERSIONE_EURO2LIRA
                    .dettagli_debitori_extra.numeri_totali = CLng(.dettagli_debitori_extra.numeri_totali * TASSO_CONVERSIONE_EURO2LIRA)
                    .dettagli_debitori_extra.numeri_orfani = CLng(.dettagli_debitori_extra.numeri_orfani * TASSO_CONVERSIONE_EURO2LIRA)
                    .dettagli_debitori_extra.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_EURO2LIRA
                    .dettagli_debitori_extra.interessi_competenza *= TASSO_CONVERSIONE_EURO2LIRA
                End If

                If Not IsNothing(.interessi_creditori) Then
                    riga_valori_competenza.Converti_Euro2Lira(.interessi_creditori)
                End If

                If Not IsNothing(.dettagli_creditori) Then
                    .dettagli_creditori.interessi_totali *= TASSO_CONVERSIONE_EURO2LIRA
                    .dettagli_creditori.numeri_totali = CLng(.dettagli_creditori.numeri_totali * TASSO_CONVERSIONE_EURO2LIRA)
                    .dettagli_creditori.numeri_orfani = CLng(.dettagli_creditori.numeri_orfani * TASSO_CONVERSIONE_EURO2LIRA)
                    .dettagli_creditori.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_EURO2LIRA
                    .dettagli_creditori.interessi_competenza *= TASSO_CONVERSIONE_EURO2LIRA
                End If

                If Not IsNothing(.CMS) Then
                    riga_valori_competenza.Converti_Euro2Lira(.CMS)
                End If

                If Not IsNothing(.dettagli_CMS) Then
                    .dettagli_CMS.interessi_totali *= TASSO_CONVERSIONE_EURO2LIRA
                    .dettagli_CMS.numeri_totali = CLng(.dettagli_CMS.numeri_totali * TASSO_CONVERSIONE_EURO2LIRA)
                    .dettagli_CMS.numeri_orfani = CLng(.dettagli_CMS.numeri_orfani * TASSO_CONVERSIONE_EURO2LIRA)
                    .dettagli_CMS.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_EURO2LIRA
                    .dettagli_CMS.interessi_competenza *= TASSO_CONVERSIONE_EURO2LIRA
                End If

                If Not IsNothing(.dettagli_CMS_extra) Then
                    .dettagli_CMS_extra.interessi_totali *= TASSO_CONVERSIONE_EURO2LIRA
                    .dettagli_CMS_extra.numeri_totali = CLng(.dettagli_CMS_extra.numeri_totali * TASSO_CONVERSIONE_EURO2LIRA)
                    .dettagli_CMS_extra.numeri_orfani = CLng(.dettagli_CMS_extra.numeri_orfani * TASSO_CONVERSIONE_EURO2LIRA)
                    .dettagli_CMS_extra.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_EURO2LIRA
                    .dettagli_CMS_extra.interessi_competenza *= TASSO_CONVERSIONE_EURO2LIRA
                End If

            End With

        Next

    End Sub

    ''' <summary>
    ''' Single-instance inverse of Converti_Lira2Euro(competenza), scaling the same fields in the
    ''' same order with the other constant.
    ''' </summary>
    Public Shared Sub Converti_Euro2Lira(ByVal competenza As dati_competenze)

        With competenza

            ' Row-level rounding, if any, happens inside riga_valori_competenza and not here.
            If Not IsNothing(.interessi_debitori) Then
                riga_valori_competenza.Converti_Euro2Lira(.interessi_debitori)
            End If

            If Not IsNothing(.dettagli_debitori) Then
                .dettagli_debitori.interessi_totali *= TASSO_CONVERSIONE_EURO2LIRA
                ' Same CLng rounding as the list overload, so a small numeri value can move by
                ' hundreds after a later conversion back.
                .dettagli_debitori.numeri_totali = CLng(.dettagli_debitori.numeri_totali * TASSO_CONVERSIONE_EURO2LIRA)
                .dettagli_debitori.numeri_orfani = CLng(.dettagli_debitori.numeri_orfani * TASSO_CONVERSIONE_EURO2LIRA)
                .dettagli_debitori.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_EURO2LIRA
                .dettagli_debitori.interessi_competenza *= TASSO_CONVERSIONE_EURO2LIRA
            End If

            If Not IsNothing(.dettagli_debitori_extra) Then
                .dettagli_debitori_extra.interessi_totali *= TASSO_CONVERSIONE_EURO2LIRA
                .dettagli_debitori_extra.numeri_totali = CLng(.dettagli_debitori_extra.numeri_totali * TASSO_CONVERSIONE_EURO2LIRA)
                .dettagli_debitori_extra.numeri_orfani = CLng(.dettagli_debitori_extra.numeri_orfani * TASSO_CONVERSIONE_EURO2LIRA)
                .dettagli_debitori_extra.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_EURO2LIRA
                .dettagli_debitori_extra.interessi_competenza *= TASSO_CONVERSIONE_EURO2LIRA
            End If

            If Not IsNothing(.interessi_creditori) Then
                riga_valori_competenza.Converti_Euro2Lira(.interessi_creditori)
            End If

            If Not IsNothing(.dettagli_creditori) Then
                .dettagli_creditori.interessi_totali *= TASSO_CONVERSIONE_EURO2LIRA
                .dettagli_creditori.numeri_totali = CLng(.dettagli_creditori.numeri_totali * TASSO_CONVERSIONE_EURO2LIRA)
                .dettagli_creditori.numeri_orfani = CLng(.dettagli_creditori.numeri_orfani * TASSO_CONVERSIONE_EURO2LIRA)
                .dettagli_creditori.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_EURO2LIRA
                .dettagli_creditori.interessi_competenza *= TASSO_CONVERSIONE_EURO2LIRA
            End If

            If Not IsNothing(.CMS) Then
                riga_valori_competenza.Converti_Euro2Lira(.CMS)
            End If

            If Not IsNothing(.dettagli_CMS) Then
                .dettagli_CMS.interessi_totali *= TASSO_CONVERSIONE_EURO2LIRA
                .dettagli_CMS.numeri_totali = CLng(.dettagli_CMS.numeri_totali * TASSO_CONVERSIONE_EURO2LIRA)
                .dettagli_CMS.numeri_orfani = CLng(.dettagli_CMS.numeri_orfani * TASSO_CONVERSIONE_EURO2LIRA)
                .dettagli_CMS.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_EURO2LIRA
                .dettagli_CMS.interessi_competenza *= TASSO_CONVERSIONE_EURO2LIRA
            End If

            ' The CMS extra totals are the last object scaled. A new totals object in the class
            ' needs its own block here and in the other three conversion methods.
            If Not IsNothing(.dettagli_CMS_extra) Then
                .dettagli_CMS_extra.interessi_totali *= TASSO_CONVERSIONE_EURO2LIRA
                .dettagli_CMS_extra.numeri_totali = CLng(.dettagli_CMS_extra.numeri_totali * TASSO_CONVERSIONE_EURO2LIRA)
                .dettagli_CMS_extra.numeri_orfani = CLng(.dettagli_CMS_extra.numeri_orfani * TASSO_CONVERSIONE_EURO2LIRA)
                .dettagli_CMS_extra.interessi_precedenti_liquidati *= TASSO_CONVERSIONE_EURO2LIRA
                .dettagli_CMS_extra.interessi_competenza *= TASSO_CONVERSIONE_EURO2LIRA
            End If

        End With

    End Sub

End Class
