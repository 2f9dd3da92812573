Namespace My

    Partial Friend Class MyApplication

        ' Before the splash screen's licence check: requests for the data and licence hosts go where settings.xml says.
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            DataServerSetting.Apply()
        End Sub
    End Class
End Namespace
