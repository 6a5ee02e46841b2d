Namespace My

    ' The reader starts on its article list, the default instance of Form1.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Wis2.Form1
        End Sub

    End Class

End Namespace
