Imports System.IO
Imports System.Reflection

''' <summary>
''' The quarter, note and option windows and the project opening, run through Form_principale's own
''' methods and the forms it opens, owned by it.
''' </summary>
Public Class QuarterFormTests
    ''' <summary>
    ''' Drives the main window and the windows it owns through private members found by reflection,
    ''' since its Load refuses to run behind the licence. Finestra_principale builds a main form and
    ''' plants the account, its calculator and its recalculator in the form's private fields. Each
    ''' test then opens forms owned by it or calls its private handlers through Invoca, while
    ''' MessageBoxCatcher records message texts and supplies dialog answers and file names.
    ''' Form_principale.FILE_SAVED, EDITING_DESCRIZIONE_TEXT and PARAMETRI_DATA_DISPONIBILE are
    ''' shared, so tests set them first or put them back afterwards.
    ''' </summary>
    Private Const PRIVATO As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' Fills the shared tables the account code reads, once per class, before any test of the class
    ''' runs.
    ''' </summary>
    Shared Sub New()
        Inizializza_LUT_ORDINE_CAPITALIZZAZIONI()
        Inizializza_PARAMETRI_DATA_DISPONIBILE()
    End Sub

    ''' <summary>
    ''' A Form_principale holding the objects its Load creates (its Load refuses behind the licence).
    ''' </summary>
    Friend Shared Function Finestra_principale(conto As dati_conto) As Form_principale
        ' The form is created but not shown, so its Load does not run. The calculator is built on
        ' the account, and the recalculator on both.
        Finestra_principale = New Form_principale()
        Dim calc As New calcolatore_banca(conto)
        ' The field names must match the private fields exactly; after a rename GetField returns
        ' Nothing and SetValue throws.
        GetType(Form_principale).GetField("m_conto_banca", PRIVATO).SetValue(Finestra_principale, conto)
        GetType(Form_principale).GetField("m_calcolatore_banca", PRIVATO).SetValue(Finestra_principale, calc)
        GetType(Form_principale).GetField("m_ricalcolatore", PRIVATO).SetValue(Finestra_principale, New ricalcolatore(conto, calc))
    End Function

    Private Shared Sub Invoca(oggetto As Object, metodo As String, ParamArray argomenti() As Object)
        ' With no arguments it passes (Nothing, EventArgs.Empty), the sender and e of an event
        ' handler; otherwise it passes what it is given, such as a path for inner_open. Only
        ' non-public instance methods are found.
        oggetto.GetType.GetMethod(metodo, PRIVATO).Invoke(oggetto, If(argomenti.Length = 0, {Nothing, EventArgs.Empty}, argomenti))
    End Sub

    <Fact>
    Public Sub Apertura_da_riga_di_comando_e_versione_sconosciuta_rifiutata()
        Dim conto As New dati_conto()
        ProjectTests.Trimestre(conto, 2001, 4, {ProjectTests.Movimento(#10/5/2001#, 0, 1000000)}, Nothing)
        Dim calc As New calcolatore_banca(conto)
        ' A fresh folder, so the files left after each load can be listed exactly.
        Dim cartella As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim progetto As String = Path.Combine(cartella, "conto.prj"), ignoto As String = Path.Combine(cartella, "ignoto.prj")
        Using ostream As New StreamWriter(progetto)
            ostream.WriteLine("VERSIONE 6.0")
            ' Header first, then the sections in this order. AndAlso stops at the first Save that
            ' fails, and the assertion then fails too.
            Assert.True(conto.Save(ostream, True) AndAlso calc.parametri.Save(ostream, True) AndAlso
                        New ricalcolatore(conto, calc).parametri.Save(ostream, True) AndAlso riga_movimenti.Salva_Parametri_Disponibilità(ostream, True))
        End Using
        ' A file holding only a version line the loader does not know.
        File.WriteAllText(ignoto, "VERSIONE 9.0" & vbCrLf)
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = Finestra_principale(New dati_conto())
            Invoca(principale, "inner_open", progetto)
            ' After the load the form holds the loaded account, not the empty one it was built
            ' with.
            Dim aperto = CType(GetType(Form_principale).GetField("m_conto_banca", PRIVATO).GetValue(principale), dati_conto)
            Assert.Equal(1000000L, aperto.get_trimestre(2001, 4).lista_movimenti(0).avere)
            Assert.Empty(catcher.Texts)
            ' the log of a clean load is deleted; an unknown version is refused and logged
            Assert.Equal({"ignoto.prj", "conto.prj"}.OrderBy(Function(n) n), Directory.GetFiles(cartella).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n))
            ' The second load fails, shows a single message and writes its log next to the file,
            ' named after it.
            Invoca(principale, "inner_open", ignoto)
            Assert.StartsWith("Il caricamento dei dati del progetto non è andato a buon fine", Assert.Single(catcher.Texts))
            Assert.Contains("Versione del file non riconosciuta (VERSIONE 9.0)", File.ReadAllText(Path.Combine(cartella, "ignoto_CARICAMENTO.txt")))
            ' After the refused load, the account the form holds has no 2001 Q4 quarter.
            Assert.Null(CType(GetType(Form_principale).GetField("m_conto_banca", PRIVATO).GetValue(principale), dati_conto).get_trimestre(2001, 4))
        End Using
        ' The recursive delete also removes the load log.
        Directory.Delete(cartella, True)
    End Sub

    <Fact>
    Public Sub Trimestre_modificato_nella_griglia_e_confermato_con_OK()
        Dim conto As New dati_conto()
        ProjectTests.Trimestre(conto, 2002, 1, {ProjectTests.Movimento(#1/15/2002#, 0, 0), ProjectTests.Movimento(#2/20/2002#, 0, 0)}, Nothing)
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2002, 1)
            ' Set to True so the False after OK shows that the change marked the project unsaved.
            Form_principale.FILE_SAVED = True
            f.Show(principale)
            ' the amounts typed in the grid's cells
            f.movimenti_DataGrid.Rows(0).Cells("Avere").Value = 700000000L
            f.movimenti_DataGrid.Rows(1).Cells("Dare").Value = 150000000L
            f.Button_OK.PerformClick()
            Assert.Empty(catcher.Texts)
            ' OK records the quarter's year as the form's last year.
            Assert.Equal(2002, principale.last_anno)
        End Using
        Assert.False(Form_principale.FILE_SAVED)
        ' The history is recalculated up to 2100 Q4 before the final balance is read.
        Assert.True(conto.AggiornaConto(2100, 4, False, True))
        ' 700000000 credited minus 150000000 debited gives 550000000.
        Assert.Equal(550000000L, conto.saldo_finale_movimenti)
    End Sub

    <Fact>
    Public Sub Conversione_in_euro_saldi_iniziali_e_saldo_finale_dal_form()
        Dim conto As New dati_conto()
        ProjectTests.Trimestre(conto, 2001, 4, {ProjectTests.Movimento(#10/5/2001#, 0, 1000000)}, Nothing)
        Dim t As dati_trimestre = ProjectTests.Trimestre(conto, 2002, 1, {ProjectTests.Movimento(#1/15/2002#, 100000000, 0)}, Nothing)
        Assert.True(conto.AggiornaConto(2100, 4, False, True))
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2001, 4)
            f.Show(principale)
            ' Index 1 is the euro, as the next assertion shows.
            f.Valuta_ComboBox.SelectedIndex = 1
            Invoca(f, "Valuta_ComboBox_SelectionChangeCommitted")
            Assert.Equal(VALUTA_EURO, conto.get_trimestre(2001, 4).tipo_valuta)
            ' The 2001 Q4 credit of 1000000 lire becomes 516456899, which the final message shows
            ' as "516,45", so amounts keep six decimals.
            Assert.Equal(516456899L, conto.get_trimestre(2001, 4).lista_movimenti(0).avere)
            ' the history is updated again (silently, as behind the licence) before the opening balances
            Assert.True(conto.AggiornaConto(2100, 4, False, True))
            f.Saldi_Iniziali_Button.PerformClick()
            ' The next quarter opens with the converted closing balance of 2001 Q4.
            Assert.Equal(516456899L, t.saldo_iniziale_movimenti)
            Invoca(f, "saldo_finale_Button_Click")
            ' Three messages: the conversion warning first and the final balance third.
            Assert.Equal(3, catcher.Texts.Count)
            Assert.StartsWith("E' stata richiesta una conversione di valuta da Lire a Euro", catcher.Texts(0))
            Assert.Contains("Saldo finale: 516,45", catcher.Texts(2))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Elenco_descrizioni_nota_e_opzioni_data_disponibile()
        Dim conto As New dati_conto()
        ProjectTests.Trimestre(conto, 2002, 1, {ProjectTests.Movimento(#1/15/2002#, 0, 7000000)}, Nothing)
        ' The shared flag makes the quarter form open the descriptions list; Finally clears it so
        ' that later tests do not get that list.
        EDITING_DESCRIZIONE_TEXT = True
        Try
            Using catcher As New MessageBoxCatcher(), principale As Form_principale = Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2002, 1)
                f.Show(principale)
                Dim elenco = Application.OpenForms.OfType(Of Form_elenco_descrizioni).Single()
                ' The list is placed to the right of the quarter form.
                Assert.True(elenco.Left >= f.Right)
                f.Close()
                ' Closing the quarter form closes its list too.
                Assert.Empty(Application.OpenForms.OfType(Of Form_elenco_descrizioni))
            End Using
        Finally
            EDITING_DESCRIZIONE_TEXT = False
        End Try
        Using f As New Form_nota_conto(conto)
            f.Show()
            f.Nota_TextBox.Text = "Conto di prova"
            f.Button_OK.PerformClick()
        End Using
        Assert.Equal("Conto di prova", conto.nota)
        ' a changed availability option marks the history to be updated again
        Assert.True(conto.AggiornaConto(2100, 4, False, True))
        Using f As New Form_data_disponibile(conto)
            f.Show()
            ' The enum value serves directly as the index in the form's first ComboBox.
            f.Controls.OfType(Of ComboBox).First().SelectedIndex = tipo_data_disponibilità.data_operazione
            f.Close()
        End Using
        ' The table is shared by every test; the restore below puts its default back.
        Assert.Equal(tipo_data_disponibilità.data_operazione, PARAMETRI_DATA_DISPONIBILE(tipo_operazione.generica_data_valuta))
        Assert.False(conto.IsConsistente())
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = Finestra_principale(conto)
            ' Restoring the defaults shows one message.
            Invoca(principale, "RipristinaDefaultToolStripMenuItem_Click")
            Assert.Single(catcher.Texts)
        End Using
        Assert.Equal(tipo_data_disponibilità.data_valuta, PARAMETRI_DATA_DISPONIBILE(tipo_operazione.generica_data_valuta))
    End Sub

    <Fact>
    Public Sub Uscita_offre_il_salvataggio_che_scrive_il_progetto_e_nuovo_progetto_azzera()
        Dim conto As New dati_conto()
        ProjectTests.Trimestre(conto, 2001, 4, {ProjectTests.Movimento(#10/5/2001#, 0, 1000000)}, Nothing)
        Dim nome As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".prj")
        Using principale As Form_principale = Finestra_principale(conto)
            ' Unsaved, so every exit asks whether to save.
            Form_principale.FILE_SAVED = False
            ' Annulla stays on the project; Si saves it through the save dialog, then exits
            Using catcher As New MessageBoxCatcher(DialogResult.Cancel)
                ' Cancel keeps the project open: inner_exit returns False.
                Assert.False(CBool(principale.GetType.GetMethod("inner_exit", PRIVATO).Invoke(principale, Nothing)))
                Assert.StartsWith("Salvare le modifiche al progetto corrente", Assert.Single(catcher.Texts))
            End Using
            ' Si with a save that fails stays on the project too
            Using catcher As New MessageBoxCatcher(DialogResult.Yes) With {.FileName = Path.Combine(nome, "progetto.prj")}
                ' The chosen path lies inside a folder that does not exist, so the save fails and
                ' the project stays open.
                Assert.False(CBool(principale.GetType.GetMethod("inner_exit", PRIVATO).Invoke(principale, Nothing)))
            End Using
            Using catcher As New MessageBoxCatcher(DialogResult.Yes) With {.FileName = nome}
                ' The save to nome succeeds, and then the exit goes ahead.
                Assert.True(CBool(principale.GetType.GetMethod("inner_exit", PRIVATO).Invoke(principale, Nothing)))
            End Using
            ' The saved project starts with the same version header that the loader accepts.
            Assert.Equal("VERSIONE 6.0", File.ReadLines(nome).First)
            Assert.True(Form_principale.FILE_SAVED)
            ' Nuovo progetto: a new empty account in place of the old one
            principale.GetType.GetMethod("inner_reset", PRIVATO).Invoke(principale, Nothing)
            ' inner_reset puts a new empty account in the form's field.
            Dim nuovo = CType(GetType(Form_principale).GetField("m_conto_banca", PRIVATO).GetValue(principale), dati_conto)
            Assert.NotSame(conto, nuovo)
            Assert.Empty(nuovo.get_trimestri_allocati)
        End Using
        ' Only the saved project is left to delete.
        File.Delete(nome)
    End Sub

End Class
