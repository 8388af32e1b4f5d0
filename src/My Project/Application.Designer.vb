Namespace My

    ' Form1 is the main form; the application ends when it closes.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SetZipPW.Form1
        End Sub

    End Class

End Namespace
