''' <summary>
''' Confirmation dialog that deletes one directory object. loadObject stores the element name, type,
''' login and OU, and the Load handler shows the name in the prompt. Accept deletes the mailbox of a
''' PERSON that has a homeMDB, removes the login from the OU, builds a text log in salida, writes it
''' and closes the form.
''' </summary>
Public Class EliminarAviso
    Dim objeto, tipo, Nlogin, OU As String
    ''' <summary>
    ''' Holds the log text for one deletion; loadObject resets it so a reused form starts a fresh
    ''' log.
    ''' </summary>
    Dim salida As String = "-------Eliminando-------"
    ''' <summary>
    ''' Must be called before the form is shown, because the Load handler reads objeto for the
    ''' prompt.
    ''' </summary>
    Friend Sub loadObject(ByVal Elem As String, ByVal tipoobj As String, ByVal LogU As String, ByVal ActualOU As String)
        objeto = Elem
        salida = "-------Eliminando-------"
        tipo = tipoobj
        Nlogin = LogU
        OU = ActualOU
    End Sub
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub
    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        salida = salida & vbCrLf & "Eliminar: " & Nlogin & " tipo: " & tipo
        salida = salida & vbCrLf & "Eliminar..."
        Try
            Try
                ' Only PERSON objects with a non-empty homeMDB lose their mailbox, and this happens
                ' before the directory removal. A failure here is reported and removes nothing.
                If tipo = "PERSON" Then
                    If UserClass.GetUserProperty(Nlogin, "homeMDB") <> "" Then
                        MailClass.DeleteMailbox(Nlogin)
                    End If
                End If
                GenericClass.RemoveFromOU(Nlogin, OU)
                salida = salida & vbCrLf & "Se ha eliminado"
            Catch ex As Exception When Nlogin = ""
                MsgBox("Error al eliminar un objeto del directorio activo, el objeto no puede ser vacío " & ex.Message)
                salida = salida & vbCrLf & "Error: al eliminar un objeto del directorio activo, el objeto no puede ser vacío " & ex.Message
            Catch ex As Exception When OU = ""
                MsgBox("Error al eliminar un objeto del directorio activo, la dirección del objeto no puede ser vacía " & ex.Message)
                salida = salida & vbCrLf & "Error: aal eliminar un objeto del directorio activo, la dirección del objeto no puede ser vacía " & ex.Message
            Catch ex As Exception
                MsgBox("Error al eliminar un objeto del directorio activo " & ex.Message)
                salida = salida & vbCrLf & "Error: al eliminar un objeto del directorio activo " & ex.Message
            End Try

            ' Runs whether or not removal failed, because the inner catches swallow the error and
            ' only add it to salida.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", salida, False, MessageBoxIcon.Information)
            Me.Close()
        Catch ex As Exception
            ' Only failures while logging or closing reach here, and End then stops the whole
            ' application.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Sub

    Private Sub EliminarAviso_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Shows objeto, not Nlogin, so the prompt uses the element name given to loadObject.
        Label2.Text = objeto & " ?"
    End Sub
End Class
