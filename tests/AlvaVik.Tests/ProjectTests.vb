Imports System.IO

''' <summary>
''' Project files, quarters and the history update, through the objects Form_principale_Load creates.
''' </summary>
Public Class ProjectTests
    ''' <summary>
    ''' Runs once, before the class's first test, and fills the two shared tables that every quarter
    ''' built below relies on.
    ''' </summary>
    Shared Sub New()
        Inizializza_LUT_ORDINE_CAPITALIZZAZIONI()
        Inizializza_PARAMETRI_DATA_DISPONIBILE()
    End Sub

    ''' <summary>
    ''' The operation date and the value date are the same, with a generic value-date operation and
    ''' tipo_rimessa.mai.
    ''' </summary>
    Friend Shared Function Movimento(d As Date, dare As Long, avere As Long) As riga_movimenti
        Movimento = New riga_movimenti
        Movimento.SetEditableData(d, d, dare, avere, tipo_operazione.generica_data_valuta, tipo_rimessa.mai, "")
    End Function

    ''' <summary>
    ''' A scalare row holds only a value date and a balance; its other amounts are 0.
    ''' </summary>
    Friend Shared Function Scalare(v As Date, saldo As Long) As riga_scalare
        Scalare = New riga_scalare
        Scalare.SetEditableData(v, saldo, 0, 0, "")
    End Function

    ''' <summary>
    ''' A quarter committed as Form_inser_trimestre does: all its grids bound, then the commit of the
    ''' entry mode.
    ''' </summary>
    Friend Shared Function Trimestre(conto As dati_conto, anno As Integer, quarto As Byte, movimenti() As riga_movimenti,
                                      righe_scalare() As riga_scalare, Optional postergati As Long = 0) As dati_trimestre
        Dim t As dati_trimestre = conto.new_trimestre(anno, quarto)
        Dim bl_mov = t.GetMovimentiBindingList(), bl_scal = t.GetScalareBindingList()
        ' Each competence type's cost list and the paper competences list are fetched and left
        ' empty.
        For Each c As tipo_competenza In [Enum].GetValues(GetType(tipo_competenza))
            t.GetCostiBindingList(c)
        Next
        t.GetCompetenzeCartaceeBindingList()
        ' A Nothing scalare array selects movement entry. Otherwise the quarter is entered by
        ' scalare with the given postergati, and movimenti is not read.
        If righe_scalare Is Nothing Then
            For Each r In movimenti : bl_mov.Add(r) : Next
            ' The currency, fiscal rate and liquidation settings passed to the commit are the
            ' quarter's own, so the commit keeps what new_trimestre set.
            Assert.True(t.CommittDaMovimentiInserimento(t.tipo_valuta, 0, t.aliquota_fiscale, 0, 0, False, t.liquidazione_creditori,
                        t.liquidazione_debitori, t.liquidazione_CMS, t.saldi_CMS))
        Else
            For Each r In righe_scalare : bl_scal.Add(r) : Next
            Assert.True(t.CommittDaScalareInserimento(t.tipo_valuta, postergati, tipo_data_scalare.data_valuta, t.data_specifica_operazione_scalare, 0, 0,
                        t.aliquota_fiscale, 0, 0, t.liquidazione_creditori, t.liquidazione_debitori, t.liquidazione_CMS, t.saldi_CMS, tipo_rimessa.saldo_neg_extra))
        End If
        Return t
    End Function

    ''' <summary>
    ''' One "date value dare avere" entry per account movement, joined by ";", so two accounts can
    ''' be compared as one string.
    ''' </summary>
    Private Shared Function Descrivi(conto As dati_conto) As String
        Return String.Join(";", conto.lista_movimenti.Select(Function(m) m.data.ToShortDateString & " " & m.valuta.ToShortDateString & " " & m.dare & " " & m.avere))
    End Function

    <Fact>
    Public Sub Progetto_salvato_riaperto_e_aggiornato_da_gli_stessi_movimenti_e_saldo()
        ' 2001 Q4 by movements in lire, 2002 Q1 by scalare in euro
        Dim conto As New dati_conto()
        Dim calc As New calcolatore_banca(conto)
        Dim ricalc As New ricalcolatore(conto, calc)
        Trimestre(conto, 2001, 4, {Movimento(#10/5/2001#, 0, 1000000), Movimento(#11/20/2001#, 200000, 0)}, Nothing)
        Trimestre(conto, 2002, 1, Nothing, {Scalare(#1/15/2002#, 600000000), Scalare(#2/20/2002#, 450000000)})
        ' AggiornaConto builds the account's movement list from its quarters. The assertions below
        ' read that list.
        Assert.True(conto.AggiornaConto(2100, 4, False, True))
        Assert.True(conto.IsConsistente())
        ' 1.000.000 - 200.000 lire = 516.456899 - 103.291380 euro; the scalare adds the rest up to 600 euro, then -150
        Assert.Equal("05/10/2001 05/10/2001 0 516456899;20/11/2001 20/11/2001 103291380 0;15/01/2002 15/01/2002 0 186834481;20/02/2002 20/02/2002 150000000 0",
                     Descrivi(conto))
        ' Euro amounts are held in millionths, so 450000000 is 450 euro. The lire quarter's
        ' 1.000.000 lire become 516,456899 euro (516456899). After the 200.000-lire debit the
        ' balance is 413,165519 euro, so the scalare adds 600 - 413,165519 = 186,834481 to reach
        ' its first balance.
        Assert.Equal(450000000L, conto.saldo_finale_movimenti)
        Assert.Equal(2002, conto.anno_ultimo_aggiornamento)
        ' The last possible date is the end of the last quarter entered, 2002 Q1.
        Assert.Equal(#3/31/2002#, conto.ultima_data_possibile)

        ' saved with inner_save's calls, opened with inner_open's on new objects (inner_reset)
        Dim nome_file As String = Path.GetTempFileName()
        Using ostream As New StreamWriter(nome_file, False)
            ' The header and the four saves are written in the same order as the four loads below
            ' read them.
            ostream.WriteLine("VERSIONE 6.0")
            Assert.True(conto.Save(ostream, True) AndAlso calc.parametri.Save(ostream, True) AndAlso ricalc.parametri.Save(ostream, True) AndAlso
                        riga_movimenti.Salva_Parametri_Disponibilità(ostream, True))
        End Using
        Dim conto2 As New dati_conto()
        Dim calc2 As New calcolatore_banca(conto2)
        Dim ricalc2 As New ricalcolatore(conto2, calc2)
        ' first_bar_pos is passed to all four loads in turn.
        Dim first_bar_pos As Long = 0
        Using log_writer As New StreamWriter(New MemoryStream()), istream As New StreamReader(nome_file)
            Assert.True(conto2.Load(istream, TIPO_VERSIONE_FILE.VERSIONE_6, True, log_writer, first_bar_pos) AndAlso
                        calc2.parametri.Load(istream, TIPO_VERSIONE_FILE.VERSIONE_6, True, log_writer, first_bar_pos) AndAlso
                        ricalc2.parametri.Load(istream, TIPO_VERSIONE_FILE.VERSIONE_6, True, log_writer, first_bar_pos) AndAlso
                        riga_movimenti.Carica_Parametri_Disponibilità(istream, TIPO_VERSIONE_FILE.VERSIONE_6, True, log_writer, first_bar_pos))
            log_writer.Flush()
            ' An empty log after the flush means none of the loads wrote anything to it.
            Assert.Equal(0L, log_writer.BaseStream.Length)
        End Using
        File.Delete(nome_file)
        ' The reopened quarters keep their currency and entry mode.
        Assert.Equal(VALUTA_LIRE, conto2.get_trimestre(2001, 4).tipo_valuta)
        Assert.Equal(INS_SCALARE, conto2.get_trimestre(2002, 1).tipo_inserimento)
        ' The reopened account, once updated, gives the same movements and final balance as the
        ' original.
        Assert.True(conto2.AggiornaConto(2100, 4, False, True))
        Assert.Equal(Descrivi(conto), Descrivi(conto2))
        Assert.Equal(conto.saldo_finale_movimenti, conto2.saldo_finale_movimenti)
    End Sub

    <Fact>
    Public Sub Sequenza_movimenti_importata_nei_trimestri_riga_illeggibile_segnalata()
        Dim conto As New dati_conto()
        Dim log As New MemoryStream()
        Dim righe As String = "05/10/2001" & vbTab & "05/10/2001" & vbTab & vbTab & "1.000.000" & vbCrLf &
                              "15/01/2002" & vbTab & "16/01/2002" & vbTab & "100,50" & vbTab & vbTab & "generica_data_operazione" & vbCrLf &
                              "31/02/2002" & vbTab & "01/03/2002" & vbTab & "5" & vbCrLf
        Using reader As New StreamReader(New MemoryStream(Text.Encoding.UTF8.GetBytes(righe))), log_writer As New StreamWriter(log)
            ' The import still succeeds: the bad line is only reported in the log, and the euro
            ' quarter ends up with a single movement.
            Assert.True(conto.Load_sequenza_movimenti(reader, True, True, log_writer))
        End Using
        Dim lire As dati_trimestre = conto.get_trimestre(2001, 4), euro As dati_trimestre = conto.get_trimestre(2002, 1)
        Assert.Equal(VALUTA_LIRE, lire.tipo_valuta)
        Assert.Equal(1000000L, lire.lista_movimenti(0).avere)
        Assert.Equal(VALUTA_EURO, euro.tipo_valuta)
        Assert.Equal(100500000L, euro.lista_movimenti(0).dare)
        Assert.Equal(tipo_operazione.generica_data_operazione, euro.lista_movimenti(0).descrizione)
        Assert.Single(euro.lista_movimenti)
        Dim testo As String = Text.Encoding.UTF8.GetString(log.ToArray())
        Assert.StartsWith("Riga 3: movimento: 31/02/2002", testo)
        Assert.Contains("data operazione non valida", testo)
    End Sub

    <Fact>
    Public Sub Sequenza_movimenti_con_riga_vuota_importata_intera()
        Dim conto As New dati_conto()
        ' A blank line between the two rows does not end the import, so the 2002 row is still
        ' read.
        Dim righe As String = "05/10/2001" & vbTab & "05/10/2001" & vbTab & vbTab & "1.000.000" & vbCrLf & vbCrLf &
                              "15/01/2002" & vbTab & "16/01/2002" & vbTab & "100,50" & vbCrLf
        Using reader As New StreamReader(New MemoryStream(Text.Encoding.UTF8.GetBytes(righe))), log_writer As New StreamWriter(New MemoryStream())
            Assert.True(conto.Load_sequenza_movimenti(reader, True, True, log_writer))
        End Using
        Assert.Single(conto.get_trimestre(2002, 1).lista_movimenti)
    End Sub

    <Fact>
    Public Sub Cambio_valuta_converte_anche_il_saldo_finale()
        Dim conto As New dati_conto()
        Dim t As dati_trimestre = Trimestre(conto, 2001, 4, {Movimento(#10/5/2001#, 0, 1000000)}, Nothing)
        Assert.True(conto.AggiornaConto(2100, 4, False, True))
        ' Converting the lire quarter also converts its final balance: 1.000.000 lire become
        ' 516456899.
        Assert.True(t.CambiaValuta())
        Assert.Equal(516456899L, t.saldo_finale_movimenti)
    End Sub

    <Fact>
    Public Sub Sequenza_competenze_righe_cartacee_a_fine_trimestre_con_rimessa()
        Dim conto As New dati_conto()
        ' Paper competences dated 30/03. The credit line has 12,34 in avere, the debit line has
        ' 3,00 in dare, and the last line has 5,00 and no description.
        Dim righe As String = String.Join(vbCrLf, "INIZIO_INTERESSI_CREDITORI", "FINE_INTERESSI_CREDITORI", "INIZIO_INTERESSI_DEBITORI",
            "FINE_INTERESSI_DEBITORI", "INIZIO_CMS", "FINE_CMS", "INIZIO_COMPETENZE_CARTACEE",
            "30/03/2002" & vbTab & vbTab & "12,34" & vbTab & "accredito_competenze", "30/03/2002" & vbTab & "3,00" & vbTab & vbTab & "addebito_competenze",
            "30/03/2002" & vbTab & "5,00", "FINE_COMPETENZE_CARTACEE")
        Using reader As New StreamReader(New MemoryStream(Text.Encoding.UTF8.GetBytes(righe)))
            Assert.True(conto.Load_sequenza_competenze(reader, True, True))
        End Using
        Dim cartacee = conto.get_trimestre(2002, 1).lista_competenze_cartacee
        Assert.Equal(4, cartacee.Count)
        ' The expected rows are moved to 31/03, the quarter's end. The credit is 12340000 with
        ' rimessa saldo_neg_extra; row 2 has no dare, and row 3 is spese_trimestrali with rimessa
        ' mai.
        Assert.Equal(#3/31/2002#, cartacee(0).data)
        Assert.Equal(12340000L, cartacee(0).avere)
        Assert.Equal(tipo_rimessa.saldo_neg_extra, cartacee(0).rimessa)
        Assert.Equal(0L, cartacee(2).dare)
        Assert.Equal(tipo_operazione.spese_trimestrali, cartacee(3).descrizione)
        Assert.Equal(tipo_rimessa.mai, cartacee(3).rimessa)
    End Sub

    <Fact>
    Public Sub Postergati_di_uno_scalare_senza_successivo_con_valuta_fittizia_al_trimestre_dopo()
        Dim conto As New dati_conto()
        ' A single scalare row of 100 euro with 50 euro postergati, so there is no later row to
        ' carry them.
        Dim t As dati_trimestre = Trimestre(conto, 2002, 1, Nothing, {Scalare(#1/15/2002#, 100000000)}, 50000000)
        Assert.True(conto.AggiornaConto(2100, 4, False, True))
        ' The postergati become a credit of 50 euro on 31/03 with a value date of 01/04, the first
        ' day of the next quarter.
        Assert.Equal("15/01/2002 15/01/2002 0 100000000;31/03/2002 01/04/2002 0 50000000", Descrivi(conto))
        Assert.Equal(50000000L, conto.postergati_scalare)
        Assert.Equal(50000000L, t.postergati_scalare)
        Assert.True(t.IsConsistente)
    End Sub

    <Fact>
    Public Sub Aggiornamento_con_licenza_rifiutata_non_cambia_nulla()
        Dim conto As New dati_conto()
        Trimestre(conto, 2002, 1, {Movimento(#1/15/2002#, 0, 7000000)}, Nothing)
        ' With the third argument True the update returns False, the account is not consistent and
        ' no movements are built. With False the same account updates, while a new empty account
        ' does not.
        Assert.False(conto.AggiornaConto(2100, 4, True, True))
        Assert.False(conto.IsConsistente())
        Assert.Empty(conto.lista_movimenti)
        Assert.True(conto.AggiornaConto(2100, 4, False, True))
        Assert.False(New dati_conto().AggiornaConto(2100, 4, False, True))
    End Sub
End Class
