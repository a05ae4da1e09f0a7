Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Start: splash screen, databases, licence check. AvviaSoftware shows FrmMainIris for an
        ''' activated licence, otherwise FrmPW, which closes itself and shows FrmMainIris; if FrmPW
        ''' is closed without that, the program ends here. FrmMainIris_Load hides the splash screen.
        ''' </summary>
        Private Sub MyApplication_Startup(sender As Object, e As Global.Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            FrmSplash.Show()
            FrmSplash.Refresh()
            ZenvozoIO.ImpostaDB()
            AvviaSoftware(ZenvozoAttiv.VerifAttiv(True))
            If Not System.Windows.Forms.Application.OpenForms.OfType(Of FrmMainIris).Any Then e.Cancel = True
        End Sub
    End Class
End Namespace
