Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            FrmMain = New FrmBrowser
            Me.MainForm = FrmMain
        End Sub
    End Class
End Namespace
