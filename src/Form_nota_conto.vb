''' <summary>
''' Edits an account's free-text note in a modal dialog. Load fills the box from the account, and
''' each later text change sets m_modified_controls. OK writes the text back, and marks the main
''' file unsaved, only when it changed. Any other user close loses the edit and warns if there was
''' one.
''' </summary>
Public Class Form_nota_conto


#Region "Variabili private"

    Private m_conto As dati_conto
    Private forced_closure As Boolean = True
    Private m_modified_controls As Boolean
#End Region

#Region " Codice generato da Progettazione Windows Form "

    Public Sub New(ByVal l_conto As dati_conto)
        MyBase.New()

        m_conto = l_conto

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

    End Sub

#End Region

    Private Sub Form_trimestre_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Annotazioni del conto" & CalcolaNomeIntestazione(True)
        forced_closure = True
        Nota_TextBox.Text = m_conto.nota
        ' Filling the box fires TextChanged, so the flag is reset afterwards; otherwise the
        ' untouched note would count as an edit.
        m_modified_controls = False
    End Sub

    Private Sub Form_trimestre_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' forced_closure is still True only when OK was not used. The note is written only in the
        ' OK handler, so here the edit is discarded.
        If e.CloseReason = CloseReason.UserClosing And forced_closure = True Then
            If m_modified_controls Then
                MsgBox("Le ultime modifche inserite sono andate perse.", MsgBoxStyle.Exclamation, MSG0x0000)
            End If
        End If
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        If m_modified_controls Then
            Form_principale.FILE_SAVED = False
            m_conto.nota = Nota_TextBox.Text
        End If
        ' Clearing the flag stops FormClosing from warning about lost changes.
        forced_closure = False
        Me.Close()
    End Sub

    Private Sub Nota_TextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nota_TextBox.TextChanged
        m_modified_controls = True
    End Sub

End Class
