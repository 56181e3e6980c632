' Keeps form-wide settings in shared fields and hands every window message, with the base handler,
' to riga_nuova_Mono.Messaggio_della_finestra.
Partial Public Class Form_banca_usura
    Inherits System.Windows.Forms.Form

#Region "Controlli"

#End Region

#Region "Variabili"

    ''' <summary>
    ''' Shared, so one value serves all instances of the form; it starts as entrambi_uguali.
    ''' </summary>
    Public Shared origine_banca_numeri_competenze As tipo_origine_banca_numeri_competenze = tipo_origine_banca_numeri_competenze.entrambi_uguali
    Private Shared m_conto_anticipi As Boolean = False

#End Region

#Region "Metodi"

    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ' Mono: the activation and the close box, as riga_nuova_Mono.Messaggio_della_finestra says.
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Default processing happens only if Messaggio_della_finestra invokes the passed
        ' MyBase.WndProc delegate.
        riga_nuova_Mono.Messaggio_della_finestra(Me, m, AddressOf MyBase.WndProc)
    End Sub

#End Region

End Class
