''' <summary>
''' Checks that EncryptPassword in mode "E" changes each sample login, and that mode "D" in either
''' program's Module1 turns the result back into the original text.
''' </summary>
Public Class CredentialsTests

    <Fact>
    Public Sub ServerDetailCredentialsComeBackAsWritten()
        For Each lLogin In {"sa", "OfficeUser", "Pa55w0rd!"}
            Dim lWritten = ProjectEsCustOLCImport.Module1.EncryptPassword(lLogin, "E")
            Assert.NotEqual(lLogin, lWritten)
            Assert.Equal(lLogin, ProjectEsCustOLCImport.Module1.EncryptPassword(lWritten, "D"))
            Assert.Equal(lLogin, ProjectBradeLin.Module1.EncryptPassword(lWritten, "D"))
        Next
    End Sub

End Class
