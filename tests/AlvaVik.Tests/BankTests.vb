' Bank calculation (calcolatore_banca.calcolo_bancario) on a two-quarter account of 2021, amounts in
' millionths of euro. Q1: +2000 on 1/1, -3000 on 15/2 (balance +2000 for 45 days, -1000 for 44);
' Q2: +3000 on 1/4 (balance -1000 for 1 day, +2000 for 90). Debit 10%, credit 1%, CMS 0.5%, tax 26%,
' bank fees 10 in Q1. Year of 365 days.
Public Class BankTests
    ''' <summary>
    ''' Amounts are Long millionths of a euro, so 3000 * E is 3,000,000,000, which fits a Long but
    ''' would overflow a 32-bit Integer.
    ''' </summary>
    Private Const E As Long = 1000000L

    ''' <summary>
    ''' Builds one movement that uses d in all three date positions and has no remittance, so
    ''' booking and value date coincide in the day counts below.
    ''' </summary>
    Private Shared Function Movimento(d As Date, dare As Long, avere As Long, tipo As tipo_operazione) As riga_movimenti
        Dim r As New riga_movimenti
        r.SetAllData(d, d, dare, avere, tipo, tipo_rimessa.mai, 0, 0, d, "", "")
        Return r
    End Function

    ''' <summary>
    ''' Fills quarter q of 2021. It adds the movements, then flat rates from 1/1/2000: debit 10%,
    ''' credit as given and CMS 0.5%. It can add a second debit rate from 1/3/2021, then sets the
    ''' bank's paper competences at the quarter's end and commits with 26% tax.
    ''' </summary>
    Private Shared Sub Trimestre(conto As dati_conto, q As Byte, movimenti As riga_movimenti(), spese As Long, tasso_debito_marzo As Double, tasso_credito As Double, Optional debitori As Long = 0, Optional CMS As Long = 0)
        Dim t As dati_trimestre = conto.new_trimestre(2021, q)
        Dim fine As Date = dati_trimestre.data_fine_solare(2021, q)
        Dim bl = t.GetMovimentiBindingList()
        For Each m In movimenti : bl.Add(m) : Next
        ' Each pair holds a rate kind and its yearly rate, and each pair becomes one row starting
        ' on 1/1/2000 with a Long.MaxValue limit.
        Dim tassi = {New Object() {tipo_competenza.tasso_debito, 0.1}, New Object() {tipo_competenza.tasso_credito, tasso_credito}, New Object() {tipo_competenza.CMS, 0.005}}
        For Each x In tassi
            Dim bl_tassi = t.GetCostiBindingList(CType(x(0), tipo_competenza))
            Dim c As New riga_condizioni_competenza
            c.SetAllData(New Date(2000, 1, 1), CDbl(x(1)), Long.MaxValue, CType(x(0), tipo_competenza), "", "")
            bl_tassi.Add(c)
            ' Only the debit kind gets the extra row from 1/3/2021, and only when a March rate is
            ' given.
            If tasso_debito_marzo <> 0 And CType(x(0), tipo_competenza) = tipo_competenza.tasso_debito Then
                c = New riga_condizioni_competenza
                c.SetAllData(New Date(2021, 3, 1), tasso_debito_marzo, Long.MaxValue, tipo_competenza.tasso_debito, "", "")
                bl_tassi.Add(c)
            End If
        Next
        Dim cc = t.GetCompetenzeCartaceeBindingList()
        ' Clearing first leaves exactly the four quarter-end rows below: credit interest 0, then
        ' debit interest, CMS and fees as given.
        cc.Clear()
        cc.Add(Movimento(fine, 0, 0, tipo_operazione.accredito_competenze))
        cc.Add(Movimento(fine, debitori, 0, tipo_operazione.addebito_competenze))
        cc.Add(Movimento(fine, CMS, 0, tipo_operazione.CMS))
        cc.Add(Movimento(fine, spese, 0, tipo_operazione.spese_trimestrali))
        Assert.True(t.CommittDaMovimentiInserimento(1, 0, 0.26, 0, 0, False, tipo_liquidazione_antergata.saldo_precedenti,
                    tipo_liquidazione_antergata.saldo_precedenti, tipo_liquidazione_antergata.saldo_precedenti, tipo_saldi_CMS.valuta_scalare))
    End Sub

    ' Builds the account as Form_principale_Load and the quarter form do, updates it and returns
    ' the bank calculator on it.
    Friend Shared Function Calcolatore(ByRef conto As dati_conto, Optional tasso_debito_marzo As Double = 0,
                                        Optional tasso_credito As Double = 0.01, Optional soglia_creditori As Date = #12/31/2020#, Optional addebito As Boolean = False) As calcolatore_banca
        ' conto is ByRef so the test can inspect the same account the calculator was built on.
        conto = New dati_conto()
        Dim calc As New calcolatore_banca(conto)
        funzioni_generali.Inizializza_LUT_ORDINE_CAPITALIZZAZIONI()
        funzioni_generali.Inizializza_PARAMETRI_DATA_DISPONIBILE(conto)
        ' Any trailing separator is trimmed, so a temp path ending in "/" is stored without it.
        variabili_globali.NOME_DIRECTORY_CORRENTE = IO.Path.GetTempPath().TrimEnd(IO.Path.DirectorySeparatorChar)
        variabili_globali.NOME_FILE_CORRENTE = "banca_test"
        ' with addebito the bank charges 12 + 5 + 10 on 31/3 and its paper competences say so
        Dim movimenti As New List(Of riga_movimenti) From {Movimento(#1/1/2021#, 0, 2000 * E, tipo_operazione.bonifico_entrata),
                                                         Movimento(#2/15/2021#, 3000 * E, 0, tipo_operazione.bonifico_uscita)}
        If addebito Then movimenti.Add(Movimento(#3/31/2021#, 27 * E, 0, tipo_operazione.addebito_competenze))
        ' Q1 charges fees of 10; the debit and CMS amounts are nonzero only with addebito,
        ' matching the 27 charged on 31/3.
        Trimestre(conto, 1, movimenti.ToArray(), 10 * E, tasso_debito_marzo, tasso_credito, If(addebito, 12 * E, 0), If(addebito, 5 * E, 0))
        Trimestre(conto, 2, {Movimento(#4/1/2021#, 0, 3000 * E, tipo_operazione.bonifico_entrata)}, 0, tasso_debito_marzo, tasso_credito)
        ' The account must be updated through 2021 Q2 before calculating;
        ' ContoNonAggiornato_Rifiutato shows an un-updated account is refused.
        Assert.True(conto.AggiornaConto(2021, 2, False, True))
        ' By default the credit threshold of 31/12/2020 lies before the account, so credit
        ' interest is settled quarterly.
        calc.parametri.CommittData(soglia_creditori, False, 0)
        calc.esegui_silente = True
        Return calc
    End Function

    <Fact>
    Public Sub CalcoloBancario_CompetenzeCalcolate()
        Dim conto As dati_conto = Nothing
        Dim calc = Calcolatore(conto)
        Assert.False(calc.calcolo_bancario(True, False, Nothing)) ' the licence stand-in refuses
        ' With False as first argument the calculation runs and succeeds.
        Assert.True(calc.calcolo_bancario(False, False, Nothing))
        Assert.True(calc.IsCalcolato And Not calc.IsCalcolatoEnucleato And Not calc.IsFidiCalcolati)
        Dim q1 = conto.get_trimestre(2021, 1).competenza_globale_DebCMS_calcolo_banca
        Dim q2 = conto.get_trimestre(2021, 2).competenza_globale_DebCMS_calcolo_banca
        ' debit: 1000 x 44 days x 10% / 365 in Q1, 1000 x 1 day in Q2; CMS 0.5% of the peak 1000
        Assert.Equal(44000 * E * 0.1 / 365, q1.dettagli_debitori.interessi_competenza, 0)
        ' The precision argument 0 compares after rounding to whole millionths. Here 1,000,000,000
        ' x 0.1 / 365 is about 273,972.6.
        Assert.Equal(1000 * E * 0.1 / 365, q2.dettagli_debitori.interessi_competenza, 0)
        Assert.Equal(5 * E, q1.dettagli_CMS.interessi_competenza, 0)
        ' credit, quarterly: 2000 x 45 days x 1% / 365 gross 2,465753, tax 26%
        With calc.dettagli_creditori(121, 0)
            Assert.Equal(2465753L, .interessi_lordi)
            ' 26% of 2,465,753 is 641,095.78, rounded to 641,096.
            Assert.Equal(641096L, .ritenuta_fiscale)
        End With
        ' The second index is the quarter position: Q2 has +2000 for 90 days, 2e9 x 90 x 1% / 365
        ' = 4,931,506.8, giving 4,931,507.
        Assert.Equal(4931507L, calc.dettagli_creditori(121, 1).interessi_lordi)
        ' calculated scalare of the whole account: ends at +2000, nothing postponed
        Assert.Equal(2000 * E, calc.scalare_complessivo(calc.scalare_complessivo.Count - 1).saldi)
        Assert.Equal(0L, calc.postergati_complessivi)
    End Sub

    <Fact>
    Public Sub Viste_TrimestreEConto_MostranoLeRighe()
        Dim conto As dati_conto = Nothing
        Dim calc = Calcolatore(conto)
        Assert.True(calc.calcolo_bancario(False, False, Nothing))
        Dim t = conto.get_trimestre(2021, 1)
        Dim grids As New List(Of DataGridView)
        ' Seven fresh grids, one per view filled below.
        For i = 0 To 6 : grids.Add(New DataGridView()) : Next
        calc.Aggiorna_Griglia_Competenze(grids(0), t, tipo_competenza.tasso_debito)
        calc.Aggiorna_Griglia_Competenze(grids(1), t)
        calc.Aggiorna_Griglia_Scalare_Trimestre(grids(2), 1, t)
        calc.Aggiorna_Griglia_Movimenti_Complessivi(grids(3), 1)
        calc.Aggiorna_Griglia_Scalare_Complessivo(grids(4), 1)
        calc.Aggiorna_Griglia_Dettaglio_Capitalizzazioni(grids(5), tipo_valuta.euro)
        calc.Aggiorna_Griglia_Sintesi_Capitalizzazioni(grids(6), 1)
        ' Every view must show more than two rows after the calculation.
        For Each g In grids
            Assert.True(g.Rows.Count > 2)
        Next
        ' the bank's fees of 10 are booked as a calculated capitalisation
        Assert.Contains(grids(5).Rows.Cast(Of DataGridViewRow).SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)),
                        Function(c) IsNumeric(c.Value) AndAlso CDbl(c.Value) = 10 * E)
        ' the last quarter, its bank data no longer consistent, keeps its calculated rows
        t = conto.get_trimestre(2021, 2)
        ' Adding a movement on 3/5 after the calculation changes Q2's data.
        t.Aggiungi_movimento(Movimento(#5/3/2021#, 0, E, tipo_operazione.bonifico_entrata), t.tipo_valuta)
        calc.Aggiorna_Griglia_Sintesi_Capitalizzazioni(grids(6), 1)
        ' The Q2 summary row, labelled "2-2021", must still be present.
        Assert.Contains(grids(6).Rows.Cast(Of DataGridViewRow), Function(r) Equals(r.Cells(0).Value, "2-2021"))
    End Sub

    ' Two credit lines, the later one starting after the last rate: its limit gets its own rows.
    <Fact>
    Public Sub Fido_successivo_all_ultimo_tasso_applicato()
        ' One debit rate of 10% from 2000, plus two credit lines of kind -1: 1000 from 1/1/2021
        ' and 2000 from 1/7/2021.
        Dim tasso As New riga_condizioni_competenza, fidi As New List(Of riga_condizioni_competenza)
        tasso.SetAllData(#1/1/2000#, 0.1, Long.MaxValue, tipo_competenza.tasso_debito, "", "")
        For Each f In {New Object() {#1/1/2021#, 1000 * E}, New Object() {#7/1/2021#, 2000 * E}}
            fidi.Add(New riga_condizioni_competenza)
            fidi.Last.SetAllData(CDate(f(0)), 0, CLng(f(1)), -1, "", "")
        Next
        Dim master As List(Of riga_valori_competenza) = Nothing
        ' master is ByRef and is filled by the call.
        calcolatore_banca.Genera_master_tassi(master, New List(Of riga_condizioni_competenza) From {tasso}, True, fidi)
        Assert.Contains(master, Function(r) r.decorrenza = #7/1/2021# AndAlso r.limite = 2000 * E)
    End Sub

    <Fact>
    Public Sub TassoVariatoNelTrimestre_SiApplicaDallaDecorrenza()
        Dim conto As dati_conto = Nothing
        ' A 20% debit rate is added from 1/3/2021, on top of 10% from 2000.
        Dim calc = Calcolatore(conto, tasso_debito_marzo:=0.2)
        Assert.True(calc.calcolo_bancario(False, False, Nothing))
        ' 14 days at 10% (15/2-1/3), 30 days at 20% (1/3-31/3)
        Assert.Equal((1000 * E * 14 * 0.1 + 1000 * E * 30 * 0.2) / 365,
                     conto.get_trimestre(2021, 1).competenza_globale_DebCMS_calcolo_banca.dettagli_debitori.interessi_competenza, 0)
    End Sub

    <Fact>
    Public Sub Creditori_AnnualePrimaDellaSoglia_NegativiInStorno()
        Dim conto As dati_conto = Nothing
        ' switch date after the account: one credit period Q1-Q2 booked at its end
        Dim calc = Calcolatore(conto, soglia_creditori:=#12/31/2021#)
        Assert.True(calc.calcolo_bancario(False, False, Nothing))
        ' With the threshold after the account, nothing is settled on Q1 alone.
        Assert.Equal(0L, calc.dettagli_creditori(121, 0).interessi_lordi)
        With calc.dettagli_creditori(121, 1)
            ' The single period totals 2,465,753 + 4,931,507 = 7,397,260 and starts at quarter 1.
            Assert.Equal(7397260L, .interessi_lordi)
            Assert.Equal(1, .quarto_iniziale)
        End With
        ' negative credit rate: reversal in dare, counted as tax credit, no withholding
        calc = Calcolatore(conto, tasso_credito:=-0.01)
        Assert.True(calc.calcolo_bancario(False, False, Nothing))
        ' This is exactly the negative of the positive case's Q1 gross.
        Assert.Equal(-2465753L, calc.dettagli_creditori(121, 0).interessi_lordi)
        Assert.Equal(0L, calc.dettagli_creditori(121, 0).ritenuta_fiscale)
        Assert.Equal(2, calc.credito_imposta)
    End Sub

    <Fact>
    Public Sub Enucleato_TogliLeCompetenzeAddebitate()
        Dim conto As dati_conto = Nothing
        Dim calc = Calcolatore(conto, addebito:=True)
        ' normal: the charge of 27 on 31/3 weighs one day in Q2
        Assert.True(calc.calcolo_bancario(False, False, Nothing))
        ' On 31/3 the balance is -1000 - 27 = -1027 for one day before the +3000 of 1/4, giving
        ' 1,027,000,000 x 0.1 / 365, about 281,369.9.
        Assert.Equal(1027 * E * 0.1 / 365, conto.get_trimestre(2021, 2).competenza_globale_DebCMS_calcolo_banca.dettagli_debitori.interessi_competenza, 0)
        ' enucleated: the charge is cancelled by an opposite movement and reported
        Assert.True(calc.calcolo_bancario(False, True, Nothing))
        Assert.True(calc.IsCalcolatoEnucleato)
        ' The 27 charged in Q1 is reported as enucleated both for the quarter and in the total.
        Assert.Equal(27 * E, calc.competenze_enucleate(121, 0))
        Assert.Equal(27 * E, calc.competenze_enucleate_totali)
        ' Without the charge, Q2's single debit day falls back to -1000, as in the plain
        ' calculation.
        Assert.Equal(1000 * E * 0.1 / 365, conto.get_trimestre(2021, 2).competenza_globale_DebCMS_calcolo_banca.dettagli_debitori.interessi_competenza, 0)
    End Sub

    <Fact>
    Public Sub ContoNonAggiornato_Rifiutato()
        ' The account is never filled or updated, so the calculation must fail and leave
        ' IsCalcolato false.
        Dim calc As New calcolatore_banca(New dati_conto())
        calc.esegui_silente = True
        Assert.False(calc.calcolo_bancario(False, False, Nothing))
        Assert.False(calc.IsCalcolato)
    End Sub
End Class
