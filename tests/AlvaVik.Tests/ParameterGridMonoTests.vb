Imports System.Reflection

''' <summary>
''' The rate grids of the recalculation parameters window, used as the user does: the debit rates
''' imported, a cell of the grid made current, then OK.
''' </summary>
Public Class ParameterGridMonoTests

    ' The parameters window shown over the main window, on the account of RecalculationTests with
    ' the tables and the BOT/legal rates on (the bank charges 10% while the parameters hold 5%), for
    ' the user's steps; the account's recalculation is returned once the window is gone.
    Private Shared Function Nella_finestra(passi As Action(Of Form_parametri_ricalcolo, MessageBoxCatcher)) As ricalcolatore
        UsuryTests.Prepara_tabelle()
        variabili_globali.TASSI_BOT_LEGALI_ABILITATI = True
        Dim conto As dati_conto = Nothing, calc As calcolatore_banca = Nothing
        Dim ric = RecalculationTests.Ricalcolatore(conto, 0.05, tipo_capitalizzazione.trimestrale, calc:=calc)
        Using catcher As New MessageBoxCatcher(), principale As New Form_principale(), f As New Form_parametri_ricalcolo(ric, calc, conto)
            f.Show(principale)
            passi(f, catcher)
        End Using
        Return ric
    End Function

    ' The usury window over the main window, on the account of RecalculationTests where the bank
    ' charges 30%, for the user's steps.
    Private Shared Sub Nella_finestra_usura(passi As Action(Of Form_banca_usura, MessageBoxCatcher))
        UsuryTests.Prepara_tabelle()
        Dim conto As dati_conto = Nothing, calc As calcolatore_banca = Nothing
        Dim ric = RecalculationTests.Ricalcolatore(conto, 0.3, tipo_capitalizzazione.trimestrale, calc:=calc, tasso_banca:=0.3)
        Using catcher As New MessageBoxCatcher(), principale As New Form_principale(),
              f As New Form_banca_usura(conto, ric, calc, True, False)
            f.Show(principale)
            passi(f, catcher)
        End Using
    End Sub

    ' The grid's tab pages brought up, as the user clicks them.
    Private Shared Function Mostra(g As DataGridView) As DataGridView
        Dim c = g.Parent
        While c IsNot Nothing
            If TypeOf c Is TabPage Then CType(c.Parent, TabControl).SelectedTab = CType(c, TabPage)
            c = c.Parent
        End While
        Return g
    End Function

    ' A date after the account's period typed into the new row of the credit lines.
    Private Shared Function Data_rifiutata(f As Form_parametri_ricalcolo, catcher As MessageBoxCatcher) As DataGridView
        Dim g = Mostra(f.fidi_DataGrid)
        g.Focus()
        g.CurrentCell = g.Rows(g.Rows.Count - 1).Cells(0)
        g.BeginEdit(True)
        g.EditingControl.Text = "01/07/2021"
        Assert.False(g.EndEdit())
        catcher.Texts.Clear()
        Return g
    End Function

    <Fact>
    Public Sub Tassi_da_conto_con_cella_corrente_salvati_con_OK()
        Dim ric = Nella_finestra(
            Sub(f, catcher)
                f.TabControl.SelectedTab = f.costi_TabPage
                f.importa_debito_Button.PerformClick()
                f.tassi_debito_DataGrid.CurrentCell = f.tassi_debito_DataGrid.Rows(0).Cells(1)
                f.Button_OK.PerformClick()
            End Sub)
        Assert.Equal({0.1}, ric.parametri.lista_tassi_debito.Select(Function(r) r.parametro).Distinct())
    End Sub

    ' "Da Legali" on the filled grid: its rows removed, then the legal rate of the account's period
    ' (2021, 0.01%) inserted, and none of the year after it.
    <Fact>
    Public Sub Tassi_legali_importati_e_salvati_con_OK()
        Dim ric = Nella_finestra(
            Sub(f, catcher)
                f.TabControl.SelectedTab = f.costi_TabPage
                f.importa_debito_Legali_Button.PerformClick()
                f.Button_OK.PerformClick()
            End Sub)
        Assert.Equal({#1/1/2021#}, ric.parametri.lista_tassi_debito.Select(Function(r) r.decorrenza))
        Assert.Equal({0.0001}, ric.parametri.lista_tassi_debito.Select(Function(r) Math.Round(r.parametro, 6)))
    End Sub

    ' The account of RecalculationTests runs from 01/01/2021 to 30/06/2021: a date typed inside it is
    ' taken by each grid, one after it refused with the program's message.
    <Theory>
    <InlineData(0, "Data decorrenza successiva alla fine del trimestre")>
    <InlineData(1, "Data operazione successiva alla fine del trimestre")>
    <InlineData(2, "Data decorrenza successiva alla fine del trimestre")>
    Public Sub Data_digitata_nel_periodo_del_conto_accettata_dopo_rifiutata(griglia As Integer, messaggio As String)
        Nella_finestra(
            Sub(f, catcher)
                Dim g = Mostra({f.fidi_DataGrid, f.storni_DataGrid, f.tassi_debito_DataGrid}(griglia))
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
            End Sub)
    End Sub

    ' Under Mono the new row of the credit lines, entered and left untouched for another grid,
    ' kept its item: OK stored a credit line with no limit. .NET cancels it.
    <Fact>
    Public Sub Nuova_riga_dei_fidi_lasciata_intatta_non_salvata()
        Dim ric = Nella_finestra(
            Sub(f, catcher)
                Dim g = Mostra(f.fidi_DataGrid)
                g.Focus()
                g.CurrentCell = g.Rows(0).Cells(0)
                f.tassi_debito_DataGrid.Focus()
                f.Button_OK.PerformClick()
            End Sub)
        Assert.Empty(ric.parametri.lista_fidi)
    End Sub

    ' A refused date: the press on OK checks it (one message) and the keyboard goes back to its
    ' cell, which Mono left on a container; OK keeps the window open (under Mono it stored the
    ' list being edited and threw); Escape, Escape cancel the value and the new row.
    <Fact>
    Public Sub OK_con_data_rifiutata_lascia_aperta_la_finestra()
        Dim ric = Nella_finestra(
            Sub(f, catcher)
                Dim g = Data_rifiutata(f, catcher)
                f.Button_OK.Focus()
                Application.DoEvents()
                Assert.True(g.EditingControl.Focused)
                f.Button_OK.PerformClick()
                Application.DoEvents()
                Assert.Equal({"Data decorrenza successiva alla fine del trimestre"}, catcher.Texts.Distinct())
                Assert.True(f.Visible)
                Assert.True(g.EditingControl.Focused)
                For Each c As Control In {g.EditingControl, g}
                    GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {New KeyEventArgs(Keys.Escape)})
                Next
                f.Button_OK.PerformClick()
                Assert.False(f.Visible)
            End Sub)
        Assert.Empty(ric.parametri.lista_fidi)
    End Sub

    ' The close box with a refused date: the window closes through its FormClosing, with its
    ' message; under Mono emptying the list being edited threw and took the program down.
    <Fact>
    Public Sub Chiusura_con_data_rifiutata_chiude_la_finestra()
        Dim ric = Nella_finestra(
            Sub(f, catcher)
                Data_rifiutata(f, catcher)
                GetType(Form).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, New Object() {Message.Create(f.Handle, &H10, IntPtr.Zero, IntPtr.Zero)})
                Assert.Equal({"Le ultime modifche inserite sono andate perse."}, catcher.Texts)
                Assert.True(f.IsDisposed OrElse Not f.Visible)
            End Sub)
        Assert.Empty(ric.parametri.lista_fidi)
    End Sub

    ' Under Mono a refused amount of the usury window, its message closed, was checked again
    ' without end; Escape in its cell did nothing. One message, then Escape gives back the fees.
    <Fact>
    Public Sub Spese_rifiutate_un_messaggio_poi_Esc_le_ripristina()
        Nella_finestra_usura(
            Sub(f, catcher)
                Dim g = f.usura1int_DataGrid
                g.Focus()
                g.CurrentCell = g.Rows(0).Cells("Spese")
                Dim spese = g.CurrentCell.Value
                g.BeginEdit(True)
                g.EditingControl.Text = "abc"
                Assert.False(g.EndEdit())
                GetType(Form).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, New Object() {Message.Create(f.Handle, &H6, New IntPtr(1), IntPtr.Zero)})
                Application.DoEvents()
                Assert.Equal({"Valore in Euro non corretto"}, catcher.Texts)
                Assert.True(g.EditingControl.Focused)
                GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g.EditingControl, New Object() {New KeyEventArgs(Keys.Escape)})
                Assert.False(g.IsCurrentCellInEditMode)
                Assert.Equal(spese, g.CurrentCell.Value)
            End Sub)
    End Sub

    ' The usury window's grids hold the same quarter: fees typed in one go to its sisters, and each
    ' recomputes the row's total and T.E.G.
    <Fact>
    Public Sub Spese_di_una_griglia_usura_ricalcolano_totale_e_TEG()
        Nella_finestra_usura(
            Sub(f, catcher)
                Dim riga = f.usura2_DataGrid.Rows(0)
                Dim totale = CLng(riga.Cells("Totale").Value), teg = CDbl(riga.Cells("T.E.G.").Value)
                f.usura1int_DataGrid.Rows(0).Cells("Spese").Value = 10000000L
                Assert.Equal(totale + 10000000L, CLng(riga.Cells("Totale").Value))
                Assert.True(CDbl(riga.Cells("T.E.G.").Value) > teg)
            End Sub)
    End Sub

End Class
