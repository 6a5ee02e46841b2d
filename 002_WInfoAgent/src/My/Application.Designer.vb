Namespace My

    ' The agent starts on Form1, and closing it ends the program.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.W_InfoAgent.Form1
        End Sub

    End Class

End Namespace
