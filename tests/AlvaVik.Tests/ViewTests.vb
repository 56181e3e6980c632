Imports System.IO

''' <summary>
''' The views that Form_principale opens, owned by it, on an account updated and calculated by the bank: each
''' tab shown in turn fills its grids.
''' </summary>
Public Class ViewTests

    ''' <summary>
    ''' Shows the form owned by Form_principale and each of its tabs in turn; a covering label
    ''' ("griglia_..._Label") is clicked and its question answered OK, as the user does.
    ''' </summary>
    Private Shared Function Controlli(c As Control) As IEnumerable(Of Control)
        ' Returns each child control followed by all of its descendants, depth first, so labels
        ' inside panels nested in a tab page are found too; a control with no children gives an
        ' empty sequence.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Controlli(x)))
    End Function

    ''' <summary>
    ''' Uses the slow-table-update warning as the prefix that every message box shown while the tabs
    ''' fill must start with.
    ''' </summary>
    Private Shared Function Righe(form As Form, ParamArray griglie() As DataGridView) As Integer()
        Return Righe(form, "L'aggiornamento della tabella potrebbe richiedere", griglie)
    End Function

    ''' <summary>
    ''' Shows the form owned by a new Form_principale, selects each tab page in turn, then clicks
    ''' its covering labels. It returns the row count of each grid passed, read only after every
    ''' page has been shown. Single throws unless the form holds exactly one TabControl at any
    ''' depth.
    ''' </summary>
    Private Shared Function Righe(form As Form, messaggio As String, ParamArray griglie() As DataGridView) As Integer()
        Using catcher As New MessageBoxCatcher(), principale As New Form_principale()
            form.Show(principale)
            Dim tabs = form.Controls.Find("TabControl", True).OfType(Of TabControl).Single()
            For Each page As TabPage In tabs.TabPages
                tabs.SelectedTab = page
                ' The labels are copied to a list before any click, so a click that changes the
                ' page's controls cannot break the enumeration.
                For Each l In Controlli(page).OfType(Of Label).Where(Function(x) x.Name.StartsWith("griglia_")).ToList()
                    ' OnClick is protected and labels have no PerformClick, so reflection raises
                    ' the Click event that the label's handler listens for.
                    GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(l, {EventArgs.Empty})
                Next
                ' Lets queued window messages run before the next page is selected, so work posted
                ' by the click or the page change finishes first.
                Application.DoEvents()
            Next
            ' Passes when no message box was shown, so pages without a covering label need no
            ' prompt.
            Assert.All(catcher.Texts, Sub(t) Assert.StartsWith(messaggio, t))
        End Using
        Return griglie.Select(Function(g) g.Rows.Count).ToArray()
    End Function

    <Fact>
    Public Sub Trimestre_e_conto_storico_mostrano_movimenti_e_scalare()
        Dim conto As dati_conto = Nothing
        BankTests.Calcolatore(conto)
        Using f As New Form_visual_trimestre(conto, 2021, 1)
            ' Each grid must have at least one row once every tab of the quarter view has been
            ' shown.
            Assert.DoesNotContain(0, Righe(f, f.movimenti_DataGrid, f.scalare_DataGrid, f.tassi_debito_DataGrid, f.cartacee_DataGrid))
        End Using
        Using f As New Form_visual_conto(conto)
            Assert.DoesNotContain(0, Righe(f, f.movimenti_DataGrid, f.scalare_DataGrid))
        End Using
    End Sub

    <Fact>
    Public Sub Calcolo_banca_di_trimestre_e_conto_mostra_le_griglie()
        Dim conto As dati_conto = Nothing
        Dim calc = BankTests.Calcolatore(conto)
        ' The bank calculation must succeed first, since the bank forms show its results.
        Assert.True(calc.calcolo_bancario(False, False, Nothing))
        Using f As New Form_banca_trimestre(calc, conto, 2021, 1)
            Assert.DoesNotContain(0, Righe(f, f.interessi_creditori_DataGridView, f.interessi_debitori_DataGridView, f.CMS_DataGridView,
                                           f.competenze_DataGridView, f.capitalizzazioni_DataGridView, f.movimenti_DataGrid, f.scalare_DataGrid))
            ' the debit interest tab saved as text
            Dim nome As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")
            ' Salva saves the selected tab, so the debit interest page is chosen by name; the
            ' catcher answers the save dialog with the temporary file name.
            f.TabControl.SelectedTab = f.TabControl.TabPages("interessi_debitori_TabPage")
            Using catcher As New MessageBoxCatcher() With {.FileName = nome}
                f.Salva_Button.PerformClick()
            End Using
            ' The saved file holds one more line than the grid has rows.
            Assert.Equal(f.interessi_debitori_DataGridView.Rows.Count, File.ReadAllLines(nome).Length - 1)
            File.Delete(nome)
        End Using
        ' the movements, scalare and capitalisation tabs are shown with the advanced options only
        variabili_globali.ABILITA_OPZIONI_AVANZATE = True
        ' Finally puts the global flag back to False even when an assertion fails, so later tests
        ' see the default.
        Try
            Using f As New Form_banca_conto(calc, conto)
                Assert.DoesNotContain(0, Righe(f, f.scalare_DataGrid, f.movimenti_DataGrid, f.capitalizzazioni_DataGrid, f.capital_sintesi_DataGrid))
            End Using
        Finally
            variabili_globali.ABILITA_OPZIONI_AVANZATE = False
        End Try
    End Sub

    <Fact>
    Public Sub Ricalcolo_di_trimestre_e_conto_e_dettagli_rimesse_mostrano_le_griglie()
        Dim conto As dati_conto = Nothing
        Dim calc As calcolatore_banca = Nothing
        ' Amounts are in millionths of euro: a 5% rate with quarterly capitalisation, plus one
        ' movement of 3000 on 1/4/2021 marked saldo_neg_extra.
        Dim ric = RecalculationTests.Ricalcolatore(conto, 0.05, tipo_capitalizzazione.trimestrale, True, 500 * 1000000L,
                                                   {RecalculationTests.Movimento(#4/1/2021#, 0, 3000 * 1000000L, rimessa:=tipo_rimessa.saldo_neg_extra)}, calc)
        Using f As New Form_ricalcolo_trimestre(ric, conto, 2021, 1)
            Assert.DoesNotContain(0, Righe(f, f.interessi_debitori_DataGridView, f.competenze_DataGridView, f.capitalizzazioni_DataGridView,
                                           f.movimenti_DataGrid, f.scalare_DataGrid))
        End Using
        variabili_globali.ABILITA_OPZIONI_AVANZATE = True
        Try
            Using principale As New Form_principale(), f As New Form_ricalcolo_conto(ric, calc, conto, principale)
                Assert.DoesNotContain(0, Righe(f, f.scalare_DataGrid, f.movimenti_DataGrid, f.capitalizzazioni_DataGrid, f.capital_sintesi_DataGrid,
                                               f.rimesse_DataGrid, f.disponibile_DataGrid, f.creditori_DataGrid))
            End Using
        Finally
            variabili_globali.ABILITA_OPZIONI_AVANZATE = False
        End Try
        ' This form is checked directly on its details grid, without going through Righe.
        Using f As New Form_dettagli_rimesse(ric, New List(Of Integer) From {0}, conto, 0, 0)
            f.Show()
            Assert.True(f.dettagli_DataGridView.Rows.Count > 0)
        End Using
    End Sub

    <Fact>
    Public Sub Parametri_banca_e_ricalcolo_si_aprono_con_le_griglie()
        ' the BOT and legal rates that the rate grids check, loaded at start as Form_principale_Load does
        UsuryTests.Prepara_tabelle()
        ' Turns on the BOT and legal rate checks, which need the tables Prepara_tabelle has just
        ' loaded.
        variabili_globali.TASSI_BOT_LEGALI_ABILITATI = True
        Dim conto As dati_conto = Nothing
        Dim calc As calcolatore_banca = Nothing
        Dim ric = RecalculationTests.Ricalcolatore(conto, 0.05, tipo_capitalizzazione.trimestrale, calc:=calc)
        Using catcher As New MessageBoxCatcher(), principale As New Form_principale(), f As New Form_parametri_calcolo_banca(calc, conto, ric)
            f.Show(principale)
            ' Opening the form must show no message at all.
            Assert.Empty(catcher.Texts)
            ' OK with nothing changed keeps the bank calculation
            f.Button_OK.PerformClick()
            Assert.True(calc.IsCalcolato)
        End Using
        Using f As New Form_parametri_ricalcolo(ric, calc, conto)
            ' quarterly creditor capitalisation before the bank's threshold is turned into annual, with a warning
            Assert.DoesNotContain(0, Righe(f, "E' stata rilevata una capitalizzazione", f.periodicità_DataGridView, f.tassi_debito_DataGrid, f.tassi_credito_DataGrid, f.CMS_DataGrid))
            ' The storni grid must be empty once the blank new row, if the grid shows one, is left
            ' out.
            Assert.Equal(0, f.storni_DataGrid.Rows.Count - If(f.storni_DataGrid.AllowUserToAddRows, 1, 0))
        End Using
    End Sub

    <Fact>
    Public Sub Conto_storico_salva_i_movimenti_in_un_file_di_testo()
        Dim conto As dati_conto = Nothing
        BankTests.Calcolatore(conto)
        Dim nome As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")
        ' The catcher answers Yes to any question and supplies the file name to the save dialog.
        Using catcher As New MessageBoxCatcher(DialogResult.Yes) With {.FileName = nome}, principale As New Form_principale(), f As New Form_visual_conto(conto)
            f.Show(principale)
            f.TabControl.SelectedTab = f.TabControl.TabPages("movimenti_TabPage")
            f.Salva_Button.PerformClick()
        End Using
        Dim righe = File.ReadAllLines(nome)
        File.Delete(nome)
        ' The third line of the file must begin with the 15/02/2021 movement of 3000, written
        ' tab-separated with dot thousands and comma decimals.
        Assert.StartsWith("15/02/2021" & vbTab & "15/02/2021" & vbTab & "3.000,00" & vbTab, righe(2))
    End Sub

End Class
