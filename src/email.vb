' Asks for an email address and rejects it when it is empty or MailClass.EmailAddressExists
' reports it as already used. Otherwise it hands the address to the visible group or user
' properties forms owned by Arbol, then closes.
Imports System.DirectoryServices
Public Class email

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        ' Empty and duplicate input both keep the dialog open so the user can correct the address.
        If mailTextBox.Text = "" Then
            MsgBox("Hay que rellenar el campo")
        ElseIf MailClass.EmailAddressExists(mailTextBox.Text) = True Then
            MsgBox("El email ya está siendo utilizado")
        Else
            Dim FormObj As Form
            ' Forms are matched by their Name string. Every visible match receives the address. If
            ' none matches, the address is dropped but the dialog still closes.
            For Each FormObj In Arbol.OwnedForms
                If FormObj.Visible Then
                    If FormObj.Name = "PropiedadesGrupo" Then
                        Dim formGrupo As PropiedadesGrupo = FormObj
                        formGrupo.Loadtype("smtp")
                        formGrupo.Loadmail(mailTextBox.Text)
                    ElseIf FormObj.Name = "UserProperties" Then
                        Dim form2 As UserProperties = FormObj
                        form2.Loadtype("smtp")
                        form2.Loadmail(mailTextBox.Text)
                    End If
                End If
            Next
            Me.Close()
        End If
    End Sub
End Class
