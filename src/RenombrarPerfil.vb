''' <summary>
''' Renames a user profile on a remote computer through WMIClass, then writes the attempt to the log
''' and closes the form. The computer, old name and new name move from the text boxes through local
''' checks (no empty field, no invalid file name characters) and then WMI checks (old profile
''' exists, new one does not) before renameProfile runs. A new query then decides whether the log
''' records success or failure.
''' </summary>
Public Class RenombrarPerfil

    Private Sub AceptarButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AceptarButton.Click
        'Se quitan los espacios del nombre del equipo, como en IExplorer
        ComputerTextBox.Text = ComputerTextBox.Text.Replace(" ", "")
        Dim equipo As String = ComputerTextBox.Text
        Dim viejo As String = PerfilTextBox.Text
        Dim nuevo As String = NuevoPerfilTextBox.Text
        ' Any empty field stops here, before WMI is contacted, and nothing is logged.
        If equipo = "" Or viejo = "" Or nuevo = "" Then
            MsgBox("Se ha de indicar el equipo, el perfil a renombrar y su nuevo nombre")
            Exit Sub
        End If
        'El nuevo nombre es el de una carpeta: no puede tener símbolos no permitidos
        For Each c As Char In IO.Path.GetInvalidFileNameChars()
            If nuevo.Contains(c) Then
                MsgBox("El nuevo nombre del perfil incluye símbolos no permitidos")
                Exit Sub
            End If
        Next

        ' strL collects the log text, but it is written only if the code reaches the final Log
        ' call, so the early exits inside the Try leave no log entry.
        Dim strL As String = "-------Renombrar perfil-------"
        Me.Cursor = Cursors.WaitCursor
        Try
            If Not WMIClass.isProfile(equipo, viejo) Then
                ' The cursor is reset before each early exit because Exit Sub skips the reset
                ' after the Try.
                Me.Cursor = Cursors.Default
                MsgBox("El perfil " & viejo & " no existe en el equipo " & equipo)
                Exit Sub
            End If
            If WMIClass.isProfile(equipo, nuevo) Then
                Me.Cursor = Cursors.Default
                MsgBox("Ya existe un perfil " & nuevo & " en el equipo " & equipo)
                Exit Sub
            End If
            strL = strL & vbNewLine & "Equipo: " & equipo
            strL = strL & vbNewLine & "Perfil: " & viejo & " nuevo nombre: " & nuevo
            strL = strL & vbNewLine & "Renombrar..."
            WMIClass.renameProfile(equipo, viejo, nuevo)
            'renameProfile muestra sus propios errores, se comprueba que el perfil nuevo existe
            If WMIClass.isProfile(equipo, nuevo) Then
                strL = strL & vbNewLine & "Perfil renombrado"
            Else
                strL = strL & vbNewLine & "Error: el perfil no se ha renombrado"
            End If
        Catch ex As Exception
            MsgBox("Error al renombrar el perfil " & ex.Message)
            strL = strL & vbNewLine & "Error: al renombrar el perfil " & ex.Message
        End Try
        Me.Cursor = Cursors.Default
        ' Reached after a success, a failed rename or an exception, and the form then closes in
        ' each of those cases.
        GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", strL, False, MessageBoxIcon.Information)
        Me.Close()
    End Sub

    Private Sub CancelarButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelarButton.Click
        Me.Close()
    End Sub
End Class
