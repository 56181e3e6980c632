' A quarter kept in lire (2001 Q4; 1 euro = 1936,27 lire) as Form_inser_trimestre commits it: 9.681.350 lire
' (5.000 euro) paid out on 1/10, a debit balance for 91 days (1/10-31/12); bank debit rate 10%, CMS 0,5%, no credit
' rate. By hand, in lire: numeri = balance x days, interest = numeri x rate / 365, CMS = rate x peak.
Public Class LireTests
    ''' <summary>
    ''' LIRE is 5.000 euro at 1936,27 lire per euro (5.000 x 1936,27 = 9.681.350). It is both the
    ''' debit balance held through the quarter and the peak that CMS is charged on.
    ''' </summary>
    Private Const LIRE As Long = 9681350L
    ''' <summary>
    ''' NUMERI is the balance times the 91 days from 1/10 to 31/12: 9.681.350 x 91 = 881.002.850.
    ''' </summary>
    Private Const NUMERI As Long = LIRE * 91L

    ''' <summary>
    ''' Builds the lire account and hands back through calc a bank calculator that has already run
    ''' on it. Both tests start from this state, so calc must be assigned before the calculation at
    ''' the end.
    ''' </summary>
    Private Shared Function Conto_lire(ByRef calc As calcolatore_banca) As dati_conto
        Conto_lire = New dati_conto()
        funzioni_generali.Inizializza_LUT_ORDINE_CAPITALIZZAZIONI()
        funzioni_generali.Inizializza_PARAMETRI_DATA_DISPONIBILE(Conto_lire)
        variabili_globali.NOME_DIRECTORY_CORRENTE = IO.Path.GetTempPath().TrimEnd(IO.Path.DirectorySeparatorChar)
        variabili_globali.NOME_FILE_CORRENTE = "lire_test"
        calc = New calcolatore_banca(Conto_lire)
        Dim t = Conto_lire.new_trimestre(2001, 4)
        ' A single outgoing transfer of LIRE in dare on 1/10 keeps the account in debit by that
        ' amount for the whole quarter.
        t.GetMovimentiBindingList().Add(RecalculationTests.Movimento(#10/1/2001#, LIRE, 0, tipo_operazione.bonifico_uscita))
        For Each c As tipo_competenza In [Enum].GetValues(GetType(tipo_competenza))
            Dim r As New riga_condizioni_competenza
            ' Each competence type gets a condition from 1/1/2000 with no limit: the debit rate is
            ' 0,1, CMS is 0,005 and every other type is 0, so no credit interest can arise.
            r.SetAllData(#1/1/2000#, If(c = tipo_competenza.tasso_debito, 0.1, If(c = tipo_competenza.CMS, 0.005, 0)), Long.MaxValue, c, "", "")
            t.GetCostiBindingList(c).Add(r)
        Next
        Dim cc = t.GetCompetenzeCartaceeBindingList()
        ' The paper competences are emptied and refilled with zero rows on 31/12 for credit, debit
        ' and CMS.
        cc.Clear()
        For Each tipo In {tipo_operazione.accredito_competenze, tipo_operazione.addebito_competenze, tipo_operazione.CMS}
            cc.Add(RecalculationTests.Movimento(#12/31/2001#, 0, 0, tipo))
        Next
        Assert.True(t.CommittDaMovimentiInserimento(tipo_valuta.lira, 0, 0.27, 0, 0, False, tipo_liquidazione_antergata.saldo_precedenti,
                    tipo_liquidazione_antergata.saldo_precedenti, tipo_liquidazione_antergata.saldo_precedenti, tipo_saldi_CMS.valuta_scalare))
        ' The quarter is committed first, then the account is updated, and only then does the bank
        ' calculation run at the end.
        Assert.True(Conto_lire.AggiornaConto(2100, 4, False, True))
        calc.esegui_silente = True
        Assert.True(calc.calcolo_bancario(False, False, Nothing))
    End Function

    <Fact>
    Public Sub CalcoloBancario_TrimestreInLire_FigureInLire()
        Dim calc As calcolatore_banca = Nothing
        Dim t = Conto_lire(calc).get_trimestre(2001, 4)
        Assert.Equal(NUMERI, t.lista_competenze_calcolo_banca(0).interessi_debitori(0).numeri, 0)
        ' 881.002.850 x 0,1 / 365 = 241.370,64 lire, compared at 0 decimals.
        Assert.Equal(NUMERI * 0.1 / 365, t.competenza_globale_DebCMS_calcolo_banca.dettagli_debitori.interessi_competenza, 0)
        ' 9.681.350 x 0,005 = 48.406,75 lire.
        Assert.Equal(LIRE * 0.005, t.competenza_globale_DebCMS_calcolo_banca.dettagli_CMS.interessi_competenza, 0)
        ' the usury row reads the same quarter's figures in lire
        Assert.Equal(NUMERI, t.dati_usura_calcolo_banca.numeri_debitori)
        Assert.Equal(NUMERI * 0.1 / 365, t.dati_usura_calcolo_banca.interessi_debitori, 0)
    End Sub

    <Fact>
    Public Sub Ricalcolo_TrimestreInLire_RiassuntoInLire()
        Dim calc As calcolatore_banca = Nothing
        Dim conto = Conto_lire(calc)
        Dim ric As New ricalcolatore(conto, calc)
        Dim p = ric.parametri
        Dim r As New riga_condizioni_competenza
        r.SetAllData(#1/1/2000#, 0.05, Long.MaxValue, tipo_competenza.tasso_debito, "", "")
        p.GetCostiBindingList(tipo_competenza.tasso_debito).Add(r)
        Dim capital = tipo_capitalizzazione.trimestrale
        p.CommittData(1, p.ordinamento_data, p.ordinamento_disponibili, p.liquidazione_creditori, p.liquidazione_debitori, p.liquidazione_CMS, p.saldi_CMS,
                      capital, capital, capital, capital, #1/1/2000#, #1/1/2000#, #1/1/2000#, #1/1/2000#, capital, capital, capital, capital,
                      capital, capital, False, False, False, False, p.calcolo_creditori, False,
                      p.tipo_rimessa_creditori, p.rimessa_prescritto, p.rimessa_decennio, True, True, True, False, False, False, False,
                      #1/1/2000#, p.utilizza_saldo, p.scansione_competenze, False, True, p.pos_extrafido_rettificato)
        ric.esegui_silente = True
        Assert.True(ric.ricalcolo(False))
        Dim t = conto.get_trimestre(2001, 4)
        ' Under the recalculation parameters' 5% rate: 881.002.850 x 0,05 / 365 = 120.685,32 lire.
        Assert.Equal(NUMERI * 0.05 / 365, t.competenza_globale_Deb_ricalcolo.dettagli_debitori.interessi_competenza, 0)
        ' the summary shows the recalculated debit interest, capitalised in the quarter, in lire
        Dim g As New DataGridView()
        ric.Aggiorna_Griglia_Competenze(g, t)
        ' The summary row is found by its description in cell 3, and its amount is read from cell
        ' 4. First throws if no row matches.
        Dim riga = g.Rows.Cast(Of DataGridViewRow).First(Function(x) CStr(x.Cells(3).Value) = "Interessi debitori")
        Assert.Equal(NUMERI * 0.05 / 365, CDbl(riga.Cells(4).Value), 0)
    End Sub
End Class
