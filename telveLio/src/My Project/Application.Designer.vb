Namespace My
    Partial Friend Class MyApplication
        ' "/alpha" on the command line opens the task window instead of K-MX Sync.
        Protected Overrides Sub OnCreateMainForm()
            If Me.CommandLineArgs.Contains("/alpha") Then
                Me.MainForm = Global.telveLio.frmAlpha
            Else
                Me.MainForm = Global.telveLio.Form1
            End If
        End Sub
    End Class
End Namespace
