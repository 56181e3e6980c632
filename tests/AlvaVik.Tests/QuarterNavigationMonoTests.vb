Imports System.Reflection

''' <summary>
''' The quarter entry form under Mono, on an account already entered: its grids bound again when
''' the form moves between quarters, currencies, entry modes, opened by Form_principale as behind
''' the licence.
''' </summary>
Public Class QuarterNavigationMonoTests
    ''' <summary>
    ''' Both flags are needed because the form's event handlers are private instance methods, and
    ''' GetMethod finds nothing without NonPublic and Instance.
    ''' </summary>
    Private Const PRIVATO As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' Runs once before the first test of the class and fills the shared start-up globals that the
    ''' account and the forms read, so each test finds them ready.
    ''' </summary>
    Shared Sub New()
        Inizializza_LUT_ORDINE_CAPITALIZZAZIONI()
        Inizializza_PARAMETRI_DATA_DISPONIBILE()
    End Sub

    ''' <summary>
    ''' Calls a private handler by name with a null sender and empty arguments, standing in for a
    ''' committed user action; a handler renamed in the form makes GetMethod return Nothing and
    ''' Invoke throw.
    ''' </summary>
    Private Shared Sub Invoca(f As Form_inser_trimestre, metodo As String)
        GetType(Form_inser_trimestre).GetMethod(metodo, PRIVATO).Invoke(f, {Nothing, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub Saldi_iniziali_dopo_il_passaggio_al_trimestre_successivo()
        Dim conto As New dati_conto()
        ' Q1 holds 2000000000 in avere and 5000000000 in dare, so the balance carried into Q2 is
        ' 2000000000 - 5000000000 = -3000000000, the value checked below.
        ProjectTests.Trimestre(conto, 2003, 1, {ProjectTests.Movimento(#1/5/2003#, 0, 2000000000L), ProjectTests.Movimento(#2/20/2003#, 5000000000L, 0)}, Nothing)
        Dim t As dati_trimestre = ProjectTests.Trimestre(conto, 2003, 2, {ProjectTests.Movimento(#4/5/2003#, 1200000000L, 0)}, Nothing)
        ' The account is updated up to 2100 Q4 before the form opens; the test works on an account
        ' already entered, and the Assert stops it if the update fails.
        Assert.True(conto.AggiornaConto(2100, 4, False, True))
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            ' Setting Value from code does not raise the Click handler, so Invoca runs it and the
            ' form moves to Q2.
            f.trimestre_NumericUpDown.Value = 2
            Invoca(f, "trimestre_NumericUpDown_Click")
            f.Saldi_Iniziali_Button.PerformClick()
            ' Only Q1 feeds the initial balance: the 1200000000 of Q2's own movement does not
            ' enter it.
            Assert.Equal(-3000000000L, t.saldo_iniziale_movimenti)
            ' Assert.Single also requires that exactly one message box was raised during the
            ' navigation and the button click.
            Assert.StartsWith("E' stato richiesto l'aggiornamento automatico del saldo iniziale", Assert.Single(catcher.Texts))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Conversione_in_lire_di_un_trimestre_con_tassi()
        Dim conto As New dati_conto()
        Dim t As dati_trimestre = ProjectTests.Trimestre(conto, 2003, 1, {ProjectTests.Movimento(#1/5/2003#, 0, 2000000000L)}, Nothing)
        Dim tasso As New riga_condizioni_competenza
        ' One debit-rate row of 0.12 from 1/1/2003, which the currency conversion must keep as a
        ' single row.
        tasso.SetAllData(#1/1/2003#, 0.12, Long.MaxValue, tipo_competenza.tasso_debito, "", "")
        t.Aggiungi_riga_competenza(tasso, t.tipo_valuta)
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            ' Index 0 is the choice that gives the conversion message from Euro to Lire checked
            ' below.
            f.Valuta_ComboBox.SelectedIndex = 0
            Invoca(f, "Valuta_ComboBox_SelectionChangeCommitted")
            Assert.StartsWith("E' stata richiesta una conversione di valuta da Euro a Lire", Assert.Single(catcher.Texts))
            Assert.Single(t.lista_tassi_debito)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Da_scalare_a_movimenti_su_conto_aggiornato()
        Dim conto As New dati_conto()
        ' The quarter is entered only as scalare rows, with no movements, so the switch to
        ' movements works on an updated account.
        Dim t As dati_trimestre = ProjectTests.Trimestre(conto, 2003, 1, Nothing, {ProjectTests.Scalare(#1/10/2003#, -1000000000L), ProjectTests.Scalare(#2/20/2003#, 500000000L)})
        Assert.True(conto.AggiornaConto(2100, 4, False, True))
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            f.tipo_inserimento_ComboBox.SelectedIndex = 0
            Invoca(f, "tipo_inserimento_ComboBox_SelectionChangeCommitted")
            ' Switching the entry mode to index 0 raises no message at all and sets the quarter's
            ' tipo_inserimento to 0.
            Assert.Empty(catcher.Texts)
            Assert.Equal(0, t.tipo_inserimento)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Reset_di_un_trimestre_scalare()
        Dim conto As New dati_conto()
        ProjectTests.Trimestre(conto, 2003, 1, Nothing, {ProjectTests.Scalare(#1/10/2003#, -1000000000L)})
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            ' Reset asks once before deleting the quarter's data; the quarter must then be empty.
            f.Button_Reset.PerformClick()
            Assert.StartsWith("Continuando verranno eliminati tutti i dati del trimestre", Assert.Single(catcher.Texts))
            Assert.True(conto.get_trimestre(2003, 1).IsEmpty)
            f.Close()
        End Using
    End Sub
End Class
