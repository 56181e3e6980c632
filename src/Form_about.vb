''' <summary>
''' Informazioni: the assembly's title and version.
''' </summary>
Public Class Form_about

    Private Sub Form_about_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Titolo_Label.Text = My.Application.Info.Title & vbCrLf & "Versione " & My.Application.Info.Version.ToString & vbCrLf & vbCrLf & My.Application.Info.Copyright
    End Sub

End Class
