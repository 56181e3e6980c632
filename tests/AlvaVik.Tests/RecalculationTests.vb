<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
' the program's start-up globals (LUTs, availability parameters, current file) are shared: test classes run one at a time

Public Class RecalculationTests
    Private Const E As Long = 1000000L

    Friend Shared Function Movimento(d As Date, dare As Long, avere As Long, Optional tipo As tipo_operazione = tipo_operazione.bonifico_entrata,
                                      Optional rimessa As tipo_rimessa = tipo_rimessa.mai) As riga_movimenti
        Movimento = New riga_movimenti
        Movimento.SetAllData(d, d, dare, avere, tipo, rimessa, 0, 0, d, "", "")
    End Function

    Private Shared Sub Tassi(bl As MyBindingList(Of riga_condizioni_competenza), tipo As tipo_competenza, tasso As Double)
        Dim c As New riga_condizioni_competenza
        c.SetAllData(#1/1/2000#, tasso, Long.MaxValue, tipo, "", "")
        bl.Add(c)
    End Sub

    ' Account of 2021 as Form_inser_trimestre commits it, bank rates debit tasso_banca (10%), credit 0, CMS 0; balance
    ' -1000 from 15/2 (44 days in Q1, 1 in Q2), the bank charges its 12,054794 of Q1 on 31/3.
    ' The recalculation has debit rate tasso capitalised as given; ex sentenza with a credit line of fido.
    Friend Shared Function Ricalcolatore(ByRef conto As dati_conto, tasso As Double, capital As tipo_capitalizzazione,
                                          Optional ex_sentenza As Boolean = False, Optional fido As Long = 0,
                                          Optional movimenti_Q2 As riga_movimenti() = Nothing,
                                          Optional ByRef calc As calcolatore_banca = Nothing, Optional tasso_banca As Double = 0.1) As ricalcolatore
        conto = New dati_conto()
        funzioni_generali.Inizializza_LUT_ORDINE_CAPITALIZZAZIONI()
        funzioni_generali.Inizializza_PARAMETRI_DATA_DISPONIBILE(conto)
        variabili_globali.NOME_DIRECTORY_CORRENTE = IO.Path.GetTempPath().TrimEnd(IO.Path.DirectorySeparatorChar)
        variabili_globali.NOME_FILE_CORRENTE = "ricalcolo_test"
        calc = New calcolatore_banca(conto)
        Dim ric As New ricalcolatore(conto, calc)
        Dim q1 = {Movimento(#1/1/2021#, 0, 2000 * E), Movimento(#2/15/2021#, 3000 * E, 0, tipo_operazione.bonifico_uscita),
                  Movimento(#3/31/2021#, 12054794, 0, tipo_operazione.addebito_competenze)}
        For q As Byte = 1 To 2
            Dim t = conto.new_trimestre(2021, q)
            Dim bl = t.GetMovimentiBindingList()
            For Each m In If(q = 1, q1, If(movimenti_Q2, {Movimento(#4/1/2021#, 0, 3000 * E)})) : bl.Add(m) : Next
            For Each c As tipo_competenza In [Enum].GetValues(GetType(tipo_competenza))
                Tassi(t.GetCostiBindingList(c), c, If(c = tipo_competenza.tasso_debito, tasso_banca, 0))
            Next
            Dim cc = t.GetCompetenzeCartaceeBindingList()
            cc.Clear()
            cc.Add(Movimento(t.data_fine_solare(2021, q), 0, 0, tipo_operazione.accredito_competenze))
            cc.Add(Movimento(t.data_fine_solare(2021, q), If(q = 1, 12054794, 0), 0, tipo_operazione.addebito_competenze))
            cc.Add(Movimento(t.data_fine_solare(2021, q), 0, 0, tipo_operazione.CMS))
            Assert.True(t.CommittDaMovimentiInserimento(1, 0, 0.26, 0, 0, False, tipo_liquidazione_antergata.saldo_precedenti,
                        tipo_liquidazione_antergata.saldo_precedenti, tipo_liquidazione_antergata.saldo_precedenti, tipo_saldi_CMS.valuta_scalare))
        Next
        Assert.True(conto.AggiornaConto(2100, 4, False, True))
        calc.esegui_silente = True
        Assert.True(calc.calcolo_bancario(False, False, Nothing))
        Dim p = ric.parametri
        For Each c As tipo_competenza In [Enum].GetValues(GetType(tipo_competenza))
            Tassi(p.GetCostiBindingList(c), c, If(c = tipo_competenza.tasso_debito, tasso, 0))
        Next
        If fido > 0 Then
            Dim f As New riga_condizioni_competenza
            f.SetAllData(#1/1/2000#, 0, fido, -1, "", "")
            p.GetFidiBindingList().Add(f)
        End If
        p.CommittData(1, p.ordinamento_data, p.ordinamento_disponibili, p.liquidazione_creditori, p.liquidazione_debitori, p.liquidazione_CMS, p.saldi_CMS,
                      capital, capital, capital, capital, #1/1/2000#, #1/1/2000#, #1/1/2000#, #1/1/2000#, capital, capital, capital, capital,
                      tipo_capitalizzazione.trimestrale, tipo_capitalizzazione.trimestrale, False, False, False, False, p.calcolo_creditori, False,
                      p.tipo_rimessa_creditori, p.rimessa_prescritto, p.rimessa_decennio, True, True, True, False, False, False, ex_sentenza,
                      If(ex_sentenza, #12/31/2021#, #1/1/2000#), p.utilizza_saldo, p.scansione_competenze, False, True, p.pos_extrafido_rettificato)
        ric.esegui_silente = True
        Assert.True(ric.ricalcolo(False))
        Return ric
    End Function

    <Fact>
    Public Sub Ricalcolo_lower_debit_rate_gives_less_interest_than_the_bank()
        Dim conto As dati_conto = Nothing
        Dim ric = Ricalcolatore(conto, 0.05, tipo_capitalizzazione.trimestrale)
        Dim t = conto.get_trimestre(2021, 1)
        Dim banca = t.competenza_globale_DebCMS_calcolo_banca.dettagli_debitori.interessi_competenza
        Dim ricalcolo = t.competenza_globale_Deb_ricalcolo.dettagli_debitori.interessi_competenza
        Assert.Equal(44000 * E * 0.1 / 365, banca, 0)
        Assert.Equal(44000 * E * 0.05 / 365, banca - ricalcolo, 0)
        Dim griglia As New DataGridView()
        ric.Aggiorna_Griglia_Competenze(griglia, t, tipo_competenza.tasso_debito)
        Assert.True(griglia.Rows.Count > 1)
    End Sub

    ' Periodi (inizio, fine, capitalizzazione) come "q-aaaa q-aaaa q-aaaa"
    Private Shared Function Descrivi(ByVal p As dati_periodo) As String
        Return p.quarto_iniziale & "-" & p.anno_iniziale & " " & p.quarto_finale & "-" & p.anno_finale & " " & p.quarto_capital & "-" & p.anno_capital
    End Function

    Private Shared Sub Periodi(ByRef cred As List(Of dati_periodo), ByRef deb As List(Of dati_periodo), ByRef cms As List(Of dati_periodo), ByRef spese As List(Of dati_periodo),
                               Optional ByVal semplice_2013 As Boolean = False, Optional ByVal TUB As Boolean = False, Optional ByVal fine As Date = #12/31/2001#)
        Dim s As Date = #6/30/2000#
        dati_ricalcolo.Definisci_periodi(fine, cred, deb, cms, spese, s, False,
            tipo_capitalizzazione.annuale, tipo_capitalizzazione.annuale, tipo_capitalizzazione.semplice, tipo_capitalizzazione.trimestrale,
            s, s, s, s,
            tipo_capitalizzazione.trimestrale, tipo_capitalizzazione.trimestrale, tipo_capitalizzazione.semplice, tipo_capitalizzazione.trimestrale,
            tipo_capitalizzazione.annuale, tipo_capitalizzazione.trimestrale,
            False, True, False, False, semplice_2013, TUB)
    End Sub

    <Fact>
    Public Sub Definisci_periodi_annual_before_threshold_quarterly_after()
        Dim cred, deb, cms, spese As List(Of dati_periodo)
        Periodi(cred, deb, cms, spese)
        ' debitori: anni interi fino al 1999, poi 2000 Q1-Q2 capitalizzato alla soglia (capital_var), poi trimestri
        Assert.Equal(100 + 1 + 6, deb.Count)
        Assert.Equal("1-1999 4-1999 4-1999", Descrivi(deb(99)))
        Assert.Equal("1-2000 2-2000 2-2000", Descrivi(deb(100)))
        Assert.Equal("3-2000 3-2000 3-2000", Descrivi(deb(101)))
        Assert.Equal("4-2001 4-2001 4-2001", Descrivi(deb(106)))
        ' creditori senza capital_var: il tratto 2000 Q1-Q2 capitalizza a fine anno
        Assert.Equal("1-2000 2-2000 4-2000", Descrivi(cred(100)))
        Assert.Equal("3-2000 3-2000 3-2000", Descrivi(cred(101)))
        ' spese trimestrali: un periodo per trimestre fino alla fine
        Assert.Equal(102 * 4, spese.Count)
    End Sub

    <Fact>
    Public Sub Definisci_periodi_simple_capitalises_at_threshold_and_end()
        Dim cred, deb, cms, spese As List(Of dati_periodo)
        Periodi(cred, deb, cms, spese)
        ' CMS semplice: periodi annuali prima della soglia, tutti capitalizzati alla soglia; dopo, trimestrali capitalizzati alla fine
        Assert.Equal("1-1950 4-1950 2-2000", Descrivi(cms(50)))
        Assert.Equal("1-2000 2-2000 2-2000", Descrivi(cms(100)))
        Assert.Equal("3-2000 3-2000 4-2001", Descrivi(cms(101)))
        Assert.Equal(107, cms.Count)
    End Sub

    <Fact>
    Public Sub Definisci_periodi_simple_after_2013_then_annual_TUB_with_charge_date()
        Dim cred, deb, cms, spese As List(Of dati_periodo)
        Periodi(cred, deb, cms, spese, True, True, #12/31/2017#)
        Dim i As Integer = deb.FindIndex(Function(p) p.anno_iniziale = 2014)
        Assert.Equal("1-2014 1-2014 3-2016", Descrivi(deb(i)))
        Assert.Equal("3-2016 3-2016 3-2016", Descrivi(deb(i + 10)))
        Assert.Equal("4-2016 4-2016 4-2016", Descrivi(deb(i + 11)))
        Assert.Equal("1-2017 4-2017 4-2017", Descrivi(deb(i + 12)))
        Assert.Equal(#3/1/2018#, deb(i + 12).forced_date)
        Assert.Equal(i + 13, deb.Count)
    End Sub

    <Fact>
    Public Sub Quarterly_capitalisation_charges_interest_on_interest_annual_does_not()
        ' quarterly: the Q1 interest of 6,027397 is booked on 31/3 and the day of Q2 runs on 1006,027397;
        ' annual: one period to the end of the account, 45 days on 1000, booked in Q2
        Dim conto As dati_conto = Nothing
        Dim ric = Ricalcolatore(conto, 0.05, tipo_capitalizzazione.trimestrale)
        Assert.True(ric.trimestre_capitalizzato(2021, 1))
        Assert.Equal(1006027397 * 0.05 / 365, conto.get_trimestre(2021, 2).competenza_globale_Deb_ricalcolo.dettagli_debitori.interessi_competenza, 0)
        ric = Ricalcolatore(conto, 0.05, tipo_capitalizzazione.annuale)
        Assert.False(ric.trimestre_capitalizzato(2021, 1))
        Assert.Equal(45000 * E * 0.05 / 365, conto.get_trimestre(2021, 2).competenza_globale_Deb_ricalcolo.dettagli_debitori.interessi_competenza, 0)
    End Sub

    <Fact>
    Public Sub Ex_sentenza_remittance_over_the_credit_line_pays_the_earlier_bank_interest()
        ' fido 500: on 1/4 the bank balance is -1012,054794, so 3000 is solutory for 512,054794 and, before the
        ' prescription date, pays the bank's Q1 interest (extra then intra fido, 6,027397 each on 500 x 44 days)
        Dim conto As dati_conto = Nothing
        Dim ric = Ricalcolatore(conto, 0.05, tipo_capitalizzazione.trimestrale, True, 500 * E,
                                {Movimento(#4/1/2021#, 0, 3000 * E, rimessa:=tipo_rimessa.saldo_neg_extra)})
        Dim griglia As New DataGridView(), indici As List(Of Integer) = Nothing
        ric.Aggiorna_Griglia_Rimesse_Solutorie(griglia, 1, indici)
        Assert.Equal({0}, indici)
        Dim riga = griglia.Rows.Cast(Of DataGridViewRow).First(Function(r) TypeOf r.Cells(0).Value Is Date)
        Assert.Equal(3000 * E, CLng(riga.Cells(4).Value))
        Assert.Equal(12054794L, CLng(riga.Cells(8).Value))
        ric.Aggiorna_Griglia_Dettagli_Rimesse(griglia, 1, 0)
        Assert.True(griglia.Rows.Count > 3)
        ric.Aggiorna_Griglia_Disponibile_Complessivo(griglia, 1)
        Assert.Equal(-1012054794L, CLng(griglia.Rows(4).Cells(1).Value))
    End Sub

    <Fact>
    Public Sub Ex_sentenza_payments_reach_the_recalculated_account()
        ' the same remittance pays the bank's 12,054794 and reduces the recalculated Q1 interest (5%: 3,013699 intra
        ' + 3,013699 extra) to 0, in the capitalisations and in the account alike; the remittance keeps 2987,945206,
        ' so (less 1 day of Q2 on -1000 at 5%, 0,136986) the account ends at 2000 - 3000 + 2987,945206 - 0,136986:
        ' the bank's excess paid before prescription is lost
        Dim conto As dati_conto = Nothing
        Dim ric = Ricalcolatore(conto, 0.05, tipo_capitalizzazione.trimestrale, True, 500 * E,
                                {Movimento(#4/1/2021#, 0, 3000 * E, rimessa:=tipo_rimessa.saldo_neg_extra)})
        Dim ridotte = ric.movimenti_complessivi.Where(Function(r) r.nota.StartsWith("Rid. (pag. banca)")).ToList()
        Assert.Equal(2, ridotte.Count)
        Assert.Equal(0L, ridotte.Sum(Function(r) r.dare - r.avere))
        Assert.Equal(3000 * E - 12054794L, ric.movimenti_complessivi.Single(Function(r) r.data = #4/1/2021#).avere)
        Assert.Equal(1987945206L - 136986L, ric.scalare_complessivo.Last.saldi)
    End Sub

    <Fact>
    Public Sub Negative_competence_with_no_earlier_residue_goes_into_the_account_at_once()
        ' a debit rate of -5% gives Q1 competences of -3,013699 intra and extra: nothing is owed before, so both go
        ' into the account on 31/3 as correcting entries and the competences keep 0; the balance is unchanged:
        ' 2000 + 6,027398, then Q2 (1 day on -993,972602 at -5%, 0,067667 + 0,068493) the same way
        Dim conto As dati_conto = Nothing
        Dim ric = Ricalcolatore(conto, -0.05, tipo_capitalizzazione.trimestrale, True, 500 * E)
        Dim q1 = ric.movimenti_complessivi.Where(Function(r) r.data = #3/31/2021# AndAlso r.descrizione = tipo_operazione.storno_avere).ToList()
        Assert.Equal({3013699L, 3013699L}, q1.Where(Function(r) r.nota = "Rettif. da comp. neg.").Select(Function(r) r.avere))
        Assert.Equal(2, q1.Where(Function(r) r.nota.StartsWith("Subito in conto") AndAlso r.avere = 0).Count)
        Assert.Equal(2000 * E + 2 * 3013699L + 67667L + 68493L, ric.scalare_complessivo.Last.saldi)
    End Sub

    <Fact>
    Public Sub Full_corrected_statement_written_to_a_text_file()
        ' the sections of Form_principale.Salva_Riepilogo, after an ex sentenza recalculation
        Dim conto As dati_conto = Nothing
        Dim ric = Ricalcolatore(conto, 0.05, tipo_capitalizzazione.trimestrale, True, 500 * E,
                                {Movimento(#4/1/2021#, 0, 3000 * E, rimessa:=tipo_rimessa.saldo_neg_extra)})
        Dim nome_file As String = IO.Path.GetTempFileName()
        IO.File.Delete(nome_file)
        Dim indici As List(Of Integer) = Nothing
        For Each t In conto.get_trimestri_allocati()
            Dim griglie As New List(Of DataGridView)
            For i = 0 To 6 : griglie.Add(New DataGridView()) : Next
            ric.Aggiorna_Griglia_Movimenti_Complessivi(griglie(0), t.tipo_valuta, t.anno, t.quarto, t.anno, t.quarto)
            ric.Aggiorna_Griglia_Scalare_Trimestre(griglie(1), t.tipo_valuta, t)
            ric.Aggiorna_Griglia_Competenze(griglie(2), t, tipo_competenza.tasso_credito)
            ric.Aggiorna_Griglia_Competenze(griglie(3), t, tipo_competenza.tasso_debito)
            ric.Aggiorna_Griglia_Competenze(griglie(4), t, tipo_competenza.CMS)
            ric.Aggiorna_Griglia_Competenze(griglie(5), t, -1)
            ric.Aggiorna_Griglia_Rimesse_Solutorie(griglie(6), t.tipo_valuta, indici, t.anno, t.quarto)
            For Each g In griglie
                Assert.True(funzioni_generali.AppendDatagridToFile(nome_file, g, False, "Sezione " & t.quarto))
            Next
        Next
        Dim sintesi As New DataGridView()
        ric.Aggiorna_Griglia_Sintesi_Capitalizzazioni(sintesi, 1, 1900, 1, 2100, 4)
        Assert.True(funzioni_generali.AppendDatagridToFile(nome_file, sintesi, False, "Riepilogo capitalizzazioni (sintesi)"))
        Dim testo As String = IO.File.ReadAllText(nome_file)
        IO.File.Delete(nome_file)
        Assert.Contains("Riepilogo capitalizzazioni", testo)
        ' the remittance row of Q2: 3000 in avere, 2 payments for 12,054794
        Assert.Contains(vbTab & "3000000000" & vbTab & "Bonifico in entrata" & vbTab & vbTab & "2" & vbTab & "12054794", testo)
    End Sub

    <Fact>
    Public Sub Ricalcolo_refuses_an_account_not_updated()
        Dim conto As New dati_conto()
        Dim calc As New calcolatore_banca(conto)
        Dim ric As New ricalcolatore(conto, calc)
        ric.esegui_silente = True
        Assert.False(ric.ricalcolo(False))
        Assert.False(ric.IsCalcolato)
    End Sub
#Region "The quarter's last balance, the bank's figures after a second recalculation"
    <Fact>
    Public Sub Quarter_scalare_ends_with_the_capitalisation_of_the_quarters_last_day()
        ' the recalculated Q1 interest (5%: 6,027397) is booked on 31/3, where the bank's charge is annulled:
        ' the quarter view ends on 31/3 at -1006,027397, as the account view
        Dim conto As dati_conto = Nothing
        Dim ric = Ricalcolatore(conto, 0.05, tipo_capitalizzazione.trimestrale)
        Dim griglia As New DataGridView()
        ric.Aggiorna_Griglia_Scalare_Trimestre(griglia, 1, conto.get_trimestre(2021, 1))
        Dim ultima = griglia.Rows(griglia.Rows.Count - 1)
        Assert.Equal(#3/31/2021#, CDate(ultima.Cells(7).Value))
        Assert.Equal(-1006027397L, CLng(ultima.Cells(8).Value))
    End Sub
    <Fact>
    Public Sub Second_recalculation_keeps_the_bank_figures_of_the_usury_window()
        ' the enucleated bank calculation (then the usual one again) associates the competences with another
        ' option, so the second recalculation rebuilds the account to redo its association, and the rebuild clears
        ' the bank's data of each quarter: the bank calculation, done before, is done again, so the usury window
        ' shows the bank's Q1 interest (10% on 1000 for 44 days) as after the first
        UsuryTests.Prepara_tabelle()
        Dim conto As dati_conto = Nothing, calc As calcolatore_banca = Nothing
        Dim ric = Ricalcolatore(conto, 0.05, tipo_capitalizzazione.trimestrale, calc:=calc)
        Assert.True(calc.calcolo_bancario(False, True, Nothing))
        Assert.True(calc.calcolo_bancario(False, False, Nothing))
        Assert.True(ric.ricalcolo(False))
        Using principale As New Form_principale(), f As New Form_banca_usura(conto, ric, calc, True, False)
            f.Show(principale)
            Assert.Equal(44000 * E * 0.1 / 365, CDbl(f.usura1int_DataGrid.Rows(0).Cells("Interessi debitori").Value), 0)
        End Using
    End Sub
#End Region
End Class
