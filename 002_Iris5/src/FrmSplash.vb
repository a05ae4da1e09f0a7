''' <summary>
''' Splash screen shown during the start (My/ApplicationEvents.vb) and hidden by FrmMainIris_Load.
''' </summary>
Public Class FrmSplash

End Class
