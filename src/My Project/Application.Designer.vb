Namespace My

    ' My.Application starts the program with Form1 as its main form.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.DvdCoverPrinter.Form1
        End Sub
    End Class
End Namespace
