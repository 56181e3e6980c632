Partial Public Class Form_principale
    Inherits System.Windows.Forms.Form

End Class
