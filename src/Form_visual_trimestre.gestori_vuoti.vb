' Adds to this Windows Forms window a Label9 click-event method with an empty body.
Partial Class Form_visual_trimestre
    Inherits System.Windows.Forms.Form

    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
