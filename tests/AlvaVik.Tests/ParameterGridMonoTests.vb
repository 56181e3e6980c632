''' <summary>
''' The rate grids of the recalculation parameters window, used as the user does: the debit rates
''' imported, a cell of the grid made current, then OK.
''' </summary>
Public Class ParameterGridMonoTests

    ' The account of RecalculationTests charges 10% (the bank) while the parameters hold 5%.
    <Fact>
    Public Sub Tassi_da_conto_con_cella_corrente_salvati_con_OK()
        UsuryTests.Prepara_tabelle()
        variabili_globali.TASSI_BOT_LEGALI_ABILITATI = True
        Dim conto As dati_conto = Nothing
        Dim calc As calcolatore_banca = Nothing
        Dim ric = RecalculationTests.Ricalcolatore(conto, 0.05, tipo_capitalizzazione.trimestrale, calc:=calc)
        Using catcher As New MessageBoxCatcher(), principale As New Form_principale(), f As New Form_parametri_ricalcolo(ric, calc, conto)
            f.Show(principale)
            f.TabControl.SelectedTab = f.costi_TabPage
            f.importa_debito_Button.PerformClick()
            f.tassi_debito_DataGrid.CurrentCell = f.tassi_debito_DataGrid.Rows(0).Cells(1)
            f.Button_OK.PerformClick()
        End Using
        Assert.Equal({0.1}, ric.parametri.lista_tassi_debito.Select(Function(r) r.parametro).Distinct())
    End Sub

End Class
