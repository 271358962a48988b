Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.JalreNex.frmAggiorna
        End Sub
    End Class
End Namespace
