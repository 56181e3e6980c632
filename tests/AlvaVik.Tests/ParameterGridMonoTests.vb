''' <summary>
''' The rate grids of the recalculation parameters window, used as the user does: the debit rates
''' imported, a cell of the grid made current, then OK.
''' </summary>
Public Class ParameterGridMonoTests

    ' The account of RecalculationTests, with the tables and the BOT/legal rates on: the bank
    ' charges 10% while the parameters hold 5%.
    Private Shared Function Ricalcolatore(ByRef conto As dati_conto, ByRef calc As calcolatore_banca) As ricalcolatore
        UsuryTests.Prepara_tabelle()
        variabili_globali.TASSI_BOT_LEGALI_ABILITATI = True
        Return RecalculationTests.Ricalcolatore(conto, 0.05, tipo_capitalizzazione.trimestrale, calc:=calc)
    End Function

    <Fact>
    Public Sub Tassi_da_conto_con_cella_corrente_salvati_con_OK()
        Dim conto As dati_conto = Nothing, calc As calcolatore_banca = Nothing
        Dim ric = Ricalcolatore(conto, calc)
        Using catcher As New MessageBoxCatcher(), principale As New Form_principale(), f As New Form_parametri_ricalcolo(ric, calc, conto)
            f.Show(principale)
            f.TabControl.SelectedTab = f.costi_TabPage
            f.importa_debito_Button.PerformClick()
            f.tassi_debito_DataGrid.CurrentCell = f.tassi_debito_DataGrid.Rows(0).Cells(1)
            f.Button_OK.PerformClick()
        End Using
        Assert.Equal({0.1}, ric.parametri.lista_tassi_debito.Select(Function(r) r.parametro).Distinct())
    End Sub

    ' "Da Legali" on the filled grid: its rows removed, then the legal rates from 2021 (0.01%) to the
    ' year after the last quarter (2022, 1.25%) inserted.
    <Fact>
    Public Sub Tassi_legali_importati_e_salvati_con_OK()
        Dim conto As dati_conto = Nothing, calc As calcolatore_banca = Nothing
        Dim ric = Ricalcolatore(conto, calc)
        Using catcher As New MessageBoxCatcher(), principale As New Form_principale(), f As New Form_parametri_ricalcolo(ric, calc, conto)
            f.Show(principale)
            f.TabControl.SelectedTab = f.costi_TabPage
            f.importa_debito_Legali_Button.PerformClick()
            f.Button_OK.PerformClick()
        End Using
        Assert.Equal({#1/1/2021#, #1/1/2022#}, ric.parametri.lista_tassi_debito.Select(Function(r) r.decorrenza))
        Assert.Equal({0.0001, 0.0125}, ric.parametri.lista_tassi_debito.Select(Function(r) Math.Round(r.parametro, 6)))
    End Sub

    ' The account of RecalculationTests runs from 01/01/2021 to 30/06/2021: a date typed inside it is
    ' taken by each grid, one after it refused with the program's message.
    <Theory>
    <InlineData(0, "Data decorrenza successiva alla fine del trimestre")>
    <InlineData(1, "Data operazione successiva alla fine del trimestre")>
    <InlineData(2, "Data decorrenza successiva alla fine del trimestre")>
    Public Sub Data_digitata_nel_periodo_del_conto_accettata_dopo_rifiutata(griglia As Integer, messaggio As String)
        Dim conto As dati_conto = Nothing, calc As calcolatore_banca = Nothing
        Dim ric = Ricalcolatore(conto, calc)
        Using catcher As New MessageBoxCatcher(), principale As New Form_principale(), f As New Form_parametri_ricalcolo(ric, calc, conto)
            f.Show(principale)
            Dim g = {f.fidi_DataGrid, f.storni_DataGrid, f.tassi_debito_DataGrid}(griglia)
            Dim c = g.Parent
            While c IsNot Nothing
                If TypeOf c Is TabPage Then CType(c.Parent, TabControl).SelectedTab = CType(c, TabPage)
                c = c.Parent
            End While
            Dim riga = g.Rows.Count - 1
            g.CurrentCell = g.Rows(riga).Cells(0)
            g.BeginEdit(True)
            g.EditingControl.Text = "15/03/2021"
            Assert.True(g.EndEdit())
            Assert.DoesNotContain(catcher.Texts, Function(t) t.StartsWith("Data"))
            Assert.Equal(#3/15/2021#, g.Rows(riga).Cells(0).Value)
            g.BeginEdit(True)
            g.EditingControl.Text = "01/07/2021"
            Assert.False(g.EndEdit())
            Assert.Contains(messaggio, catcher.Texts)
            g.CancelEdit()
            f.Close()
        End Using
    End Sub

    ' The usury window's grids hold the same quarter: fees typed in one go to its sisters, and each
    ' recomputes the row's total and T.E.G.
    <Fact>
    Public Sub Spese_di_una_griglia_usura_ricalcolano_totale_e_TEG()
        UsuryTests.Prepara_tabelle()
        Dim conto As dati_conto = Nothing, calc As calcolatore_banca = Nothing
        Dim ric = RecalculationTests.Ricalcolatore(conto, 0.3, tipo_capitalizzazione.trimestrale, calc:=calc, tasso_banca:=0.3)
        Using catcher As New MessageBoxCatcher(), principale As New Form_principale(),
              f As New Form_banca_usura(conto, ric, calc, True, False)
            f.Show(principale)
            Dim riga = f.usura2_DataGrid.Rows(0)
            Dim totale = CLng(riga.Cells("Totale").Value), teg = CDbl(riga.Cells("T.E.G.").Value)
            f.usura1int_DataGrid.Rows(0).Cells("Spese").Value = 10000000L
            Assert.Equal(totale + 10000000L, CLng(riga.Cells("Totale").Value))
            Assert.True(CDbl(riga.Cells("T.E.G.").Value) > teg)
        End Using
    End Sub

End Class
