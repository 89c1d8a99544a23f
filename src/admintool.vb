Public Class AdminTool
    ''' <summary>
    ''' Opens the dialog that matches the option chosen in PrincipalComboBox. Each ShowDialog call
    ''' blocks until that window closes, so the wait cursor stays on and the entry banner is logged
    ''' only after the dialog returns.
    ''' </summary>
    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        Try
            Dim banner As String = "------Entrada en Admintool------"
            Dim index As Integer
            index = PrincipalComboBox.SelectedIndex
            Me.Cursor = Cursors.WaitCursor
            ' Indexes 0 to 3 map to the four combo box entries in order. Any other value, such as
            ' -1 when nothing is selected, falls through to the message box.
            If index = 0 Then
                Dim arbolNuevo As New Arbol
                Arbol.ShowDialog()
            ElseIf index = 1 Then
                recursosCompartidosArbol.ShowDialog()
            ElseIf index = 2 Then
                IExplorer.ShowDialog()
            ElseIf index = 3 Then
                RenombrarPerfil.ShowDialog()
            Else
                MsgBox("Seleccione una de las opciones")
            End If
            Me.Cursor = Cursors.Default
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", banner, False, MessageBoxIcon.Asterisk)
        Catch ex As Exception
            ' Any exception from the dialogs is logged with its message. The End statement that
            ' follows then terminates the whole application.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Sub
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    'Selección del elemento de principalComboBox que se mostrará por defecto al abrir la ventana.
    Private Sub AdminTool_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Preselecting index 0 means that pressing Accept without making a choice opens the first
        ' dialog.
        PrincipalComboBox.SelectedIndex = 0

        'Se cargan automáticamente los "settings" con los datos del archivo de configuración
        Dim arrayVar() As String
        Dim var, valor As Object
        Dim archivo As Object = My.Application.Info.DirectoryPath & "\Conf\Conf.txt"
        Dim valorEncriptado As Object
        Dim fso As Object
        ' Late-bound COM FileSystemObject; mode 1 in OpenTextFile opens the file for reading only.
        ' The stream is opened before the Try, so a missing file raises from Load without reaching
        ' the Finally.
        fso = CreateObject("Scripting.FileSystemObject")
        Dim stream = fso.OpenTextFile(archivo, 1)
        Dim username As String
        Dim adminLogon As String
        Dim pass As String
        Dim adminPass As String
        Dim servername As String
        Dim ldapServerName As String
        Dim dnsdomainpc As String
        Dim userDNSDomain As String
        Dim domain As String
        Dim userDomain As String
        Dim adRootCifrado As String
        Dim ADRoot As String
        Dim externalAddressSufixCifrado As String
        Dim ExternalAddressSufix As String

        Try
            Do While stream.AtEndOfStream <> True
                valor = stream.ReadLine
                ' Blank or whitespace-only lines are skipped before splitting.
                If Len(Trim(valor)) = 0 Then Continue Do
                ' Only the first two fields are used, so a value containing a colon is cut off at
                ' it. A non-blank line with no colon has no element 1 and throws, which ends the
                ' loop while the Finally still closes the stream.
                arrayVar = Split(valor, ":")
                var = arrayVar(0)

                'En cada iteraccion cojo el par valor:variable (ej. Usuario:client)
                valorEncriptado = arrayVar(1)
                ' Keys match case-insensitively, so "Usuario:xyz" gives USUARIO. Unknown keys are
                ' ignored, and a repeated key overwrites the setting taken from an earlier line.
                Select Case UCase(var)
                    Case "USUARIO"
                        username = valorEncriptado
                        ' Each value is stored encrypted and is decrypted by
                        ' EncriptClass.DesEncripta before it is written to the matching setting.
                        adminLogon = EncriptClass.DesEncripta(username)
                        My.Settings.adminLogon = adminLogon

                    Case "PASSWORD"
                        pass = valorEncriptado
                        adminPass = EncriptClass.DesEncripta(pass)
                        My.Settings.adminPassword = adminPass

                    Case "SERVERNAME"
                        servername = valorEncriptado
                        ldapServerName = EncriptClass.DesEncripta(servername)
                        My.Settings.ldapServerName = ldapServerName

                    Case "DNSDOMAIN"
                        dnsdomainpc = valorEncriptado
                        userDNSDomain = EncriptClass.DesEncripta(dnsdomainpc)
                        My.Settings.userDNSDomain = userDNSDomain

                    Case "USERDOMAIN"
                        domain = valorEncriptado
                        userDomain = EncriptClass.DesEncripta(domain)
                        My.Settings.userDomain = userDomain

                    Case "ADROOT"
                        adRootCifrado = valorEncriptado
                        ADRoot = EncriptClass.DesEncripta(adRootCifrado)
                        My.Settings.ADRoot = ADRoot

                    Case "EXTERNALADDRESSSUFIX"
                        externalAddressSufixCifrado = valorEncriptado
                        ExternalAddressSufix = EncriptClass.DesEncripta(externalAddressSufixCifrado)
                        My.Settings.ExternalAddressSufix = ExternalAddressSufix

                End Select
            Loop

        Finally
            ' Runs whether the loop ends normally or throws, so the file handle is released in
            ' both cases.
            stream.Close()
        End Try

    End Sub

End Class
