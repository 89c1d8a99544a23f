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
        ' A blank line, as an editor leaves one, is skipped and the lines after it are still read.
        Dim conf = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Conf", "Conf.txt")
        Dim lineas = IO.File.ReadAllLines(conf)
        Try
            IO.File.WriteAllLines(conf, lineas.Take(5).Concat({""}).Concat(lineas.Skip(5)).Concat({""}))
            WindowsApplication1.My.Settings.ADRoot = ""
            form = New AdminTool()
            form.Show()
            form.Close()
            Assert.Equal("DC=ejemplo,DC=test", Settings.ADRoot)
        Finally
            IO.File.Delete(conf) ' a new file, even where a failed Load left the old one open
            IO.File.WriteAllLines(conf, lineas)
            WindowsApplication1.My.Settings.ADRoot = "DC=ejemplo,DC=test"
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
