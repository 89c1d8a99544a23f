' S1: AdminTool's Load reads Conf\Conf.txt (decrypted) into the settings the classes read.
Public Class StartTests
    <Fact>
    Public Sub LoadReadsConfIntoTheSettingsTheClassesRead()
        Dim form As New AdminTool()
        form.Show()
        Try
            Assert.Equal("EJEMPLO\Administrator", Settings.adminLogon)
            Assert.Equal("Admin.Pass1", Settings.adminPassword)
            Assert.Equal("localhost", Settings.ldapServerName)
            Assert.Equal("ejemplo.test", Settings.userDNSDomain)
            Assert.Equal("DC=ejemplo,DC=test", Settings.ADRoot)
        Finally
            form.Close()
        End Try
    End Sub
End Class
