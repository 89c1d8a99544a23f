' S1: the program's start.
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

    <Fact>
    Public Sub NoChoiceGivesItsMessageAndCancelarCloses()
        Using u As New Usuario()
            Dim form As New AdminTool()
            form.Show()
            CType(Usuario.Control(form, "PrincipalComboBox"), ComboBox).SelectedIndex = -1
            Usuario.Pulsar(form, "AcceptButton")
            Application.DoEvents()
            Assert.Equal({"Seleccione una de las opciones"}, u.Mensajes)
            Usuario.Pulsar(form, "CancelButton")
            Assert.False(form.Visible)
        End Using
    End Sub
End Class
