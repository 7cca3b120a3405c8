Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.UpDatemoLo.UpDateF
        End Sub
    End Class
End Namespace
