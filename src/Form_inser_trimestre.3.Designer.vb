Partial Class Form_inser_trimestre
    Inherits System.Windows.Forms.Form

End Class
