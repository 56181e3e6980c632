Imports System.Reflection

Public Class StartTests

    ''' <summary>
    ''' The start as the program joins it: splash, licence check, and with the licence library
    ''' refusing, the licence message and no account. It runs in its own application domain,
    ''' because the refusal ends the application.
    ''' </summary>
    <Fact>
    Public Sub Start_with_licence_refused_shows_message_and_creates_no_account()
        ' The new domain reuses the current setup information, so it loads the same assemblies,
        ' and the end of the application after the refusal stays inside it.
        Dim domain As AppDomain = AppDomain.CreateDomain("start", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            ' StartRunner derives from MarshalByRefObject, so the unwrapped object is a proxy and
            ' Run executes inside the new domain, returning the caught texts as a string array.
            Dim runner = CType(domain.CreateInstanceAndUnwrap(GetType(StartRunner).Assembly.FullName, GetType(StartRunner).FullName), StartRunner)
            Dim texts As String() = runner.Run()
            Assert.Contains(texts, Function(t) t.StartsWith("La licenza d'uso dell'applicazione non è valida") AndAlso t.Contains("Codice errore: STANDIN-0001"))
            ' Run appends the account line after all the caught messages, so it is always the last
            ' entry.
            Assert.Equal("account: none", texts.Last)
        Finally
            ' Unloading in Finally frees the domain even when an assertion fails.
            AppDomain.Unload(domain)
        End Try
    End Sub

    Public Class StartRunner
        Inherits MarshalByRefObject

        Public Function Run() As String()
            Using catcher As New MessageBoxCatcher(), principale As New Form_principale()
                principale.Show()
                ' Static is included in the flags so the field is found whether it is declared
                ' shared or per instance.
                Dim conto = GetType(Form_principale).GetField("m_conto_banca", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static).GetValue(principale)
                catcher.Texts.Add(If(conto Is Nothing, "account: none", "account: created"))
                Return catcher.Texts.ToArray()
            End Using
        End Function
    End Class

    <Fact>
    Public Sub Licence_status_reports_the_refusal()
        Using catcher As New MessageBoxCatcher(), principale As New Form_principale()
            ' The menu handler is invoked directly, without showing the form, with a null sender.
            GetType(Form_principale).GetMethod("InformazioniToolStripMenuItem1_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(principale, {Nothing, EventArgs.Empty})
            Assert.Contains(catcher.Texts, Function(t) t.StartsWith("Errore nella lettura delle informazioni relative alla licenza") AndAlso t.Contains("STANDIN-0001"))
        End Using
    End Sub

    <Theory>
    <InlineData(tipo_gestione_licenza.generazione)>
    <InlineData(tipo_gestione_licenza.aggiornamento)>
    <InlineData(tipo_gestione_licenza.rimozione)>
    Public Sub Licence_requests_are_handed_to_the_library_and_refused(tipo As tipo_gestione_licenza)
        ' Each request kind goes through the same OK click; a refused request must raise the
        ' failure message and leave DialogResult other than OK.
        Using catcher As New MessageBoxCatcher(), dialog As New Form_codice_licenza(tipo)
            dialog.Codice_TextBox.Text = "ABCD-1234"
            dialog.Show()
            dialog.Button_OK.PerformClick()
            Assert.Contains(catcher.Texts, Function(t) t.StartsWith("Operazione non riuscita") AndAlso t.Contains("STANDIN-0001"))
            Assert.NotEqual(DialogResult.OK, dialog.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub About_shows_title_and_version()
        Using about As New Form_about()
            about.Show()
            ' The title label's text must begin with two lines joined by vbCrLf: the program name,
            ' then the version.
            Assert.StartsWith("AlvaVik" & vbCrLf & "Versione 6.0.0", about.Titolo_Label.Text)
        End Using
    End Sub

End Class
