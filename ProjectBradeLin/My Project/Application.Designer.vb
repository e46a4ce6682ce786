Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ProjectBradeLin.frmComplaint
        End Sub

    End Class

End Namespace
