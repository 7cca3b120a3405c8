Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.solroTix.SolrotixMeMain
        End Sub
    End Class
End Namespace
