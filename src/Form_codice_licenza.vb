''' <summary>
''' One dialog for the three licence requests: it hands the request to the licence library and
''' shows its answer.
''' </summary>
Public Class Form_codice_licenza

    ''' <summary>
    ''' The request kind, fixed at construction; both the captions and the OK handler branch on it.
    ''' </summary>
    Private m_tipo As tipo_gestione_licenza

    Public Sub New(ByVal l_tipo As tipo_gestione_licenza)
        MyBase.New()
        m_tipo = l_tipo
        InitializeComponent()

        ' Any value other than generazione or aggiornamento is treated as removal. Only the update
        ' request leaves the code box editable, because only it takes a code typed by the user.
        Select Case m_tipo
            Case tipo_gestione_licenza.generazione
                Me.Text = "Genera codici"
                Istruzioni_Label.Text = "Premere OK per generare i codici da inviare al fornitore del software."
                Codice_TextBox.ReadOnly = True
            Case tipo_gestione_licenza.aggiornamento
                Me.Text = "Aggiorna licenza"
                Istruzioni_Label.Text = "Inserire il codice di licenza ricevuto dal fornitore del software."
            Case Else
                Me.Text = "Rimuovi licenza"
                Istruzioni_Label.Text = "Premere OK per rimuovere la licenza d'uso da questo computer."
                Codice_TextBox.ReadOnly = True
        End Select
    End Sub

    Private Sub Button_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Dim message As String = ""
        Dim codice As String = Codice_TextBox.Text.Trim

        If CGSecurity.Registry.OnRequest(m_tipo, codice, message) Then
            If m_tipo = tipo_gestione_licenza.generazione Then Codice_TextBox.Text = codice
            MsgBox("Operazione completata." & vbCrLf & message, MsgBoxStyle.Information, MSG0x0000)
            ' A generation keeps the dialog open so the codes shown in the box can be copied; the
            ' other requests set DialogResult, which closes a modal dialog.
            If m_tipo <> tipo_gestione_licenza.generazione Then Me.DialogResult = DialogResult.OK
        Else
            MsgBox("Operazione non riuscita." & vbCrLf & vbCrLf & "Messaggio di errore: " & message, MsgBoxStyle.Critical, MSG0x0000)
        End If
    End Sub

End Class
