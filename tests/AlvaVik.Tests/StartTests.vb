Imports System.Reflection

Public Class StartTests

    ''' <summary>
    ''' The start as the program joins it: splash, licence check, and with the licence library
    ''' refusing, the licence message and no account.
    ''' </summary>
    <Fact>
    Public Sub Start_with_licence_refused_shows_message_and_creates_no_account()
        Using catcher As New MessageBoxCatcher(), principale As New Form_principale()
            principale.Show()
            Assert.Contains(catcher.Texts, Function(t) t.StartsWith("La licenza d'uso dell'applicazione non è valida") AndAlso t.Contains("Codice errore: STANDIN-0001"))
            Dim conto = GetType(Form_principale).GetField("m_conto_banca", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static).GetValue(principale)
            Assert.Null(conto)
        End Using
    End Sub

End Class
