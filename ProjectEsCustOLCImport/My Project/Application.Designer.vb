Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ProjectEsCustOLCImport.frmSync
        End Sub

    End Class

End Namespace
