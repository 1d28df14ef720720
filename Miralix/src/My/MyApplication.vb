' Casts the application's splash screen to MiralixSplash at startup.
Namespace My
    Partial Class MyApplication

        ''並行してスプラッシュ表示中の処理
        ''スプラッシュ表示中に行いたい場合は、スプラッシュのLoadイベント内が向いている
        Private Sub MyApplication_StartUp(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' A splash form of another type throws InvalidCastException.
            Dim splash As MiralixSplash = CType(My.Application.SplashScreen, MiralixSplash)
        End Sub

    End Class
End Namespace
