Imports System.Reflection

''' <summary>
''' The quarter entry form under Mono: its tab pages and its grids bound again, opened by
''' Form_principale as behind the licence.
''' </summary>
Public Class QuarterEntryMonoTests
    Private Const PRIVATO As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Shared Sub New()
        Inizializza_LUT_ORDINE_CAPITALIZZAZIONI()
        Inizializza_PARAMETRI_DATA_DISPONIBILE()
    End Sub

    Private Shared Function Finestra_principale(conto As dati_conto) As Form_principale
        Finestra_principale = New Form_principale()
        Dim calc As New calcolatore_banca(conto)
        GetType(Form_principale).GetField("m_conto_banca", PRIVATO).SetValue(Finestra_principale, conto)
        GetType(Form_principale).GetField("m_calcolatore_banca", PRIVATO).SetValue(Finestra_principale, calc)
        GetType(Form_principale).GetField("m_ricalcolatore", PRIVATO).SetValue(Finestra_principale, New ricalcolatore(conto, calc))
    End Function

    <Fact>
    Public Sub Apertura_mostra_la_griglia_dei_movimenti()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            Assert.Empty(catcher.Texts)
            Assert.Same(f.movimenti_DataGrid.Parent.Parent.Parent, f.TabControl.SelectedTab)
            Assert.True(f.movimenti_DataGrid.Visible)
            f.Close()
        End Using
    End Sub
End Class
