''' <summary>
''' This form is empty. Main hides it before the game window is set up.
''' </summary>
Public Class frmStartup

End Class
