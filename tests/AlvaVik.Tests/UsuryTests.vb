Imports System.IO

Public Class UsuryTests

    ' The tables are read from "Dati storici" beside the running exe; under the test runner that
    ' is the runner's folder, so the files the build ships beside AlvaVik.exe are put there first.
    Friend Shared Sub Prepara_tabelle()
        Dim l_origine As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Dati storici")
        Dim l_destinazione As String = Path.Combine(Application.StartupPath, "Dati storici")
        Directory.CreateDirectory(l_destinazione)
        For Each l_file As String In Directory.GetFiles(l_origine, "*.txt")
            File.Copy(l_file, Path.Combine(l_destinazione, Path.GetFileName(l_file)), True)
        Next
        Assert.True(funzioni_tabelle.Carica_soglie_usura())
        Assert.True(funzioni_tabelle.Carica_tassi_bot_legali())
    End Sub

    <Fact>
    Public Sub Tabelle_caricate_dai_file_distribuiti()
        Prepara_tabelle()
        ' 30 years of quarters, from 31/3/1997 to 31/12/2026, in date order.
        For Each l_tabella In {TABELLA_SOGLIE_ORDINARI, TABELLA_SOGLIE_ORD_NON_AFFIDATI, TABELLA_SOGLIE_ANTICIPI,
                               TABELLA_TEGM_ORDINARI, TABELLA_TEGM_ORD_NON_AFFIDATI, TABELLA_TEGM_ANTICIPI,
                               TABELLA_SOGLIE_CMS, TABELLA_TASSI_BOT_CREDITO, TABELLA_TASSI_BOT_DEBITO}
            Assert.Equal(120, l_tabella.Count)
            Assert.Equal(#3/31/1997#, l_tabella(0).data)
            Assert.Equal(#12/31/2026#, l_tabella(119).data)
            Assert.Equal(Long.MaxValue, l_tabella(0).limite)
        Next
        ' The legal rate of 2023 (5%) is read as a fraction on the row ending that year.
        Dim l_riga = TABELLA_TASSI_LEGALI.Find(Function(r) r.data = #12/31/2023#)
        Assert.Equal(0.05, l_riga.aliquota, 10)
        Assert.Equal(0.0001, TABELLA_TASSI_LEGALI.Find(Function(r) r.data = #12/31/2021#).aliquota, 10)
    End Sub

    ' One quarter of 2021 in euro (millionths): 10000 owed from 1/1 to 31/3 (89 days) at 30%, no CMS
    ' or fees, so the TEG of BdI 2002 (interest x 365 / numbers) is 30%, above the sample 12.12%.
    <Fact>
    Public Sub Usura_flag_stima_debordi_e_azzera()
        Const E As Long = 1000000L
        Prepara_tabelle()
        Dim conto As New dati_conto()
        Dim calc As New calcolatore_banca(conto)
        Dim ric As New ricalcolatore(conto, calc)
        funzioni_generali.Inizializza_LUT_ORDINE_CAPITALIZZAZIONI()
        funzioni_generali.Inizializza_PARAMETRI_DATA_DISPONIBILE(conto)
        Dim t As dati_trimestre = conto.new_trimestre(2021, 1)
        Dim m As New riga_movimenti
        m.SetAllData(#1/1/2021#, #1/1/2021#, 10000 * E, 0, tipo_operazione.bonifico_uscita, tipo_rimessa.mai, 0, 0, #1/1/2021#, "", "")
        t.GetMovimentiBindingList().Add(m)
        Dim c As New riga_condizioni_competenza
        c.SetAllData(#1/1/2000#, 0.3, Long.MaxValue, tipo_competenza.tasso_debito, "", "")
        t.GetCostiBindingList(tipo_competenza.tasso_debito).Add(c)
        Dim cc = t.GetCompetenzeCartaceeBindingList()
        cc.Clear()
        For Each tipo In {tipo_operazione.accredito_competenze, tipo_operazione.addebito_competenze, tipo_operazione.CMS, tipo_operazione.spese_trimestrali}
            Dim r As New riga_movimenti
            r.SetAllData(#3/31/2021#, #3/31/2021#, 0, 0, tipo, tipo_rimessa.mai, 0, 0, #3/31/2021#, "", "")
            cc.Add(r)
        Next
        Assert.True(t.CommittDaMovimentiInserimento(1, 0, 0.26, 0, 0, False, tipo_liquidazione_antergata.saldo_precedenti,
                    tipo_liquidazione_antergata.saldo_precedenti, tipo_liquidazione_antergata.saldo_precedenti, tipo_saldi_CMS.valuta_scalare))
        Assert.True(conto.AggiornaConto(2021, 1, False, True))
        calc.esegui_silente = True
        Assert.True(calc.calcolo_bancario(False, False, Nothing))

        Using f As New Form_banca_usura(conto, ric, calc, True, False)
            f.Show()
            ' Each of the eight criteria tabs shows the quarter and the totals row.
            For Each g In {f.usura1int_DataGrid, f.usura1one_DataGrid, f.usura2_DataGrid, f.usura3_DataGrid,
                           f.usura4_DataGrid, f.usura5_DataGrid, f.usura6_DataGrid, f.usura7_DataGrid}
                Assert.Equal(2, g.Rows.Count)
            Next
            Dim riga = f.usura1int_DataGrid.Rows(0)
            Assert.StartsWith("NO", CStr(riga.Cells("Rispetto soglia").Value))
            ' Stima debordi, existing corrections kept (No).
            Using catcher As New MessageBoxCatcher(DialogResult.No)
                f.rettifica_diretta_Button.PerformClick()
            End Using
            f.TabControl.SelectedTab = f.usura1int_TabPage
            ' Interest above the threshold: 10000 x 89 / 365 x (30% - 12.12%).
            Assert.Equal(10000 * E * 89 / 365 * (0.3 - 0.1212), CDbl(riga.Cells("Rettifica interessi").Value), 1.0)
            Assert.Equal(0.1212, CDbl(riga.Cells("T.E.G.").Value), 6)
            Assert.Equal("SI", CStr(riga.Cells("Rispetto soglia").Value))
            ' Azzera rettifiche (OK), the correction movements of the recalculation left alone.
            Using catcher As New MessageBoxCatcher(DialogResult.OK)
                f.rettifica_reset_Button.PerformClick()
            End Using
            f.TabControl.SelectedTab = f.usura1int_TabPage
            Assert.Equal(0L, CLng(riga.Cells("Rettifica interessi").Value))
            Assert.StartsWith("NO", CStr(riga.Cells("Rispetto soglia").Value))
            ' the tab saved as text
            Dim nome As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")
            Using catcher As New MessageBoxCatcher() With {.FileName = nome}
                f.Salva_Button.PerformClick()
            End Using
            Assert.Contains("T.E.G.", File.ReadAllText(nome))
            File.Delete(nome)
        End Using
    End Sub

    <Fact>
    Public Sub Riga_errata_contata_e_saltata()
        Prepara_tabelle()
        File.AppendAllText(Path.Combine(Application.StartupPath, "Dati storici", "tassi_LEGALI.txt"), "31/12/2027" & vbTab & "x" & vbCrLf)
        Using catcher As New MessageBoxCatcher()
            Assert.True(funzioni_tabelle.Carica_tassi_bot_legali())
            Assert.Equal({"Il caricamento dei tassi legali è terminato con 1 righe saltate a causa di errori nei dati contenuti"}, catcher.Texts)
        End Using
        Assert.Equal(#12/31/2026#, TABELLA_TASSI_LEGALI.Last().data)
        Prepara_tabelle()
    End Sub

    ' The bank and the recalculation charge 30% on the account of RecalculationTests.
    <Fact>
    Public Sub Rettifica_ricalcolo_annulla_gli_interessi_oltre_soglia()
        Const E As Long = 1000000L
        Prepara_tabelle()
        Dim conto As dati_conto = Nothing, calc As calcolatore_banca = Nothing
        Dim ric = RecalculationTests.Ricalcolatore(conto, 0.3, tipo_capitalizzazione.trimestrale, calc:=calc, tasso_banca:=0.3)
        Using catcher As New MessageBoxCatcher(), principale As New Form_principale(),
              f As New Form_banca_usura(conto, ric, calc, True, False)
            f.Show(principale)
            f.formula_rettifiche_ComboBox.SelectedIndex = tipo_formula_rettifiche_usura.BdI_2002_CMS_Int
            ' The button is kept hidden by the form: clicked as the user's click would run it.
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.rettifica_ricalcolo_Button, {EventArgs.Empty})
            ' The storni are added to the existing recalculation; running it again needs licence 3 or 4.
            Assert.Equal("Il ricalcolo non è disponibile con questa licenza del software.", catcher.Texts.Last())
        End Using
        ' Cancelled by default (annulla competenze): the recalculated 30% on 1000 for 44 days in Q1, and in Q2
        ' on 1036,164384 for 1 day, both quarters above the threshold.
        Dim storni = ric.parametri.lista_storni.Where(Function(m) m.IsRettificaUsuraInteressi).ToList()
        Assert.Equal({#3/31/2021#, #6/30/2021#}, storni.Select(Function(m) m.data))
        Assert.Equal({CLng(44000 * E * 0.3 / 365), CLng(1036164384 * 0.3 / 365)}, storni.Select(Function(m) m.avere))
    End Sub

End Class
