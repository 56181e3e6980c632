''' <summary>
''' Splash shown by Form_principale while the licence is checked and closed by it.
''' </summary>
Public Class Form_splash

End Class
