Public Class RecalculationTests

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
    Public Sub Ricalcolo_refuses_an_account_not_updated()
        Dim conto As New dati_conto()
        Dim calc As New calcolatore_banca(conto)
        Dim ric As New ricalcolatore(conto, calc)
        ric.esegui_silente = True
        Assert.False(ric.ricalcolo(False))
        Assert.False(ric.IsCalcolato)
    End Sub
End Class
