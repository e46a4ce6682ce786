' Stand-in for SendKeys.Send alone, compiled into Online Complaint when it is not built on Windows: Mono's SendKeys
' sends nothing (seen here). For the keys Online Complaint sends it does what they do in the active form:
' {tab} and +{tab} move the focus on and back, {Escape} presses the form's CancelButton.
Namespace Global.System.Windows.Forms

    Public Class SendKeys

        Public Shared Sub Send(ByVal lKeys As String)
            Dim lForm = Form.ActiveForm
            If lForm Is Nothing Then Return
            Select Case lKeys.ToLowerInvariant()
                Case "{tab}", "+{tab}"
                    lForm.SelectNextControl(lForm.ActiveControl, lKeys.StartsWith("{"), True, True, True)
                Case "{escape}"
                    If lForm.CancelButton IsNot Nothing Then lForm.CancelButton.PerformClick()
            End Select
        End Sub

    End Class

End Namespace
