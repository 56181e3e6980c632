Imports System.IO

Public Class UsuryTests

    ' The tables are read from "Dati storici" beside the running exe; under the test runner that
    ' is the runner's folder, so the files the build ships beside AlvaVik.exe are put there first.
    Friend Shared Sub Prepara_tabelle()
        If IsNothing(STILE_CULTURA) Then STILE_CULTURA = New Globalization.CultureInfo("it-IT")
        If IsNothing(DTFI) Then DTFI = STILE_CULTURA.DateTimeFormat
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

End Class
