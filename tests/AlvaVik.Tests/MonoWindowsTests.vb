Imports System.IO

''' <summary>
''' Windows closed and files opened as Mono runs them: the errors that a window's message handling
''' meets go to Application.ThreadException, where they are kept.
''' </summary>
Public Class MonoWindowsTests

    Private Shared Function Errori(azione As Action) As List(Of Exception)
        Dim l_errori As New List(Of Exception)
        Dim h As New Threading.ThreadExceptionEventHandler(Sub(s, e) l_errori.Add(e.Exception))
        AddHandler Application.ThreadException, h
        Try
            azione()
        Finally
            RemoveHandler Application.ThreadException, h
        End Try
        Return l_errori
    End Function

    ' What the test does, with an opener in place of the machine's xdg-open that keeps what it is
    ' handed and ends at once; the lines it kept once there are as many as expected.
    Private Shared Function Aperti(azione As Action, quanti As Integer) As String()
        Dim cartella As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(cartella)
        Dim elenco As String = Path.Combine(cartella, "aperti.txt")
        File.WriteAllText(Path.Combine(cartella, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & elenco & "'" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(cartella, "xdg-open")).WaitForExit()
        Dim l_path As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", cartella & ":" & l_path)
        Try
            azione()
            For i As Integer = 1 To 50
                If File.Exists(elenco) AndAlso File.ReadAllLines(elenco).Length >= quanti Then Exit For
                Threading.Thread.Sleep(100)
            Next
        Finally
            Environment.SetEnvironmentVariable("PATH", l_path)
        End Try
        Return If(File.Exists(elenco), File.ReadAllLines(elenco), New String() {})
    End Function

    <Fact>
    Public Sub OK_delle_viste_banca_senza_enucleato_chiude_le_finestre()
        ' a normal bank calculation: the enucleate box of both views stays unbound
        Dim conto As dati_conto = Nothing
        Dim calc = BankTests.Calcolatore(conto)
        Assert.True(calc.calcolo_bancario(False, False, Nothing))
        Using principale As New Form_principale(), f As New Form_banca_trimestre(calc, conto, 2021, 1), c As New Form_banca_conto(calc, conto)
            Assert.Empty(Errori(Sub()
                                    f.Show(principale) : f.Button_OK.PerformClick()
                                    c.Show(principale) : c.Button_OK.PerformClick()
                                End Sub))
            Assert.False(f.Visible Or c.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub Dati_storici_guida_e_sito_si_aprono_con_xdg_open()
        UsuryTests.Prepara_tabelle()
        Dim l_aperti As String()
        Using catcher As New MessageBoxCatcher(), principale As New Form_principale()
            l_aperti = Aperti(Sub()
                                  principale.TassoLegaleToolStripMenuItem.PerformClick()
                                  principale.VisualizzaGuidaToolStripMenuItem.PerformClick()
                                  principale.ToolStripMenuItem3.PerformClick()
                              End Sub, 3)
            Assert.DoesNotContain(catcher.Texts, Function(t) t.StartsWith("Errore nell'apertura del file"))
        End Using
        ' the two addresses are opened without waiting, so in either order
        Assert.Equal({Path.Combine(Application.StartupPath, "Dati storici", "tassi_LEGALI.txt"), "http://localhost/alvavik/", "http://localhost/alvavik/guida/"}, l_aperti.OrderBy(Function(s) s.StartsWith("http")).ThenBy(Function(s) s))
    End Sub

End Class
