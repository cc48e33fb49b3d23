Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.AquaDesUpdater.frm_update
        End Sub
    End Class
End Namespace
