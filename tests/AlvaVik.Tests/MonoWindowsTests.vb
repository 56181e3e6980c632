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

End Class
