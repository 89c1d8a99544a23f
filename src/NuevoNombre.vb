Imports System.Text.RegularExpressions

Public Class NuevoNombre

    'Esta variable semi-global indica si el nuevo objeto es grupo(GROUP) o equipo(COMPUTER)
    Dim tipoObjeto As String

    'El Arbol carga al objeto llamante el tipo de objeto que se va a crear(Equipo o Grupo)
    Friend Sub loadtipo(ByVal tipo As String)
        tipoObjeto = tipo
    End Sub

    'Este evento compara el nombre introducido con la expresión regular correspondiente al formato definido en AD
    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        If NombreTextBox.Text <> "" Then
            Dim nombre_OK As Boolean = True
            ' Any value other than exactly "GROUP" is checked against the computer rules.
            If tipoObjeto = "GROUP" Then
                If Not checkRejexUName(NombreTextBox.Text) Then
                    nombre_OK = False
                    MsgBox("El nombre de grupo incluye caracteres no permitidos, no puede contener \/[]:;|=,+*?<>" & Chr(34))
                End If
            Else
                If Not checkRejexCName(NombreTextBox.Text) Then
                    nombre_OK = False
                    MsgBox("El nombre de equipo incluye caracteres no permitidos, solo puede contener letras, números y guiónes")
                End If
            End If
            ' An invalid name keeps the dialog open for correction.
            If nombre_OK Then
                Arbol.loadNewName(NombreTextBox.Text)
                Me.Close()
            End If
        Else
            MsgBox("El nombre no puede ser un texto vacío")
        End If

    End Sub

    'Esta es la expresión regular para grupos
    Private Function checkRejexUName(ByVal strFindin As String) As Boolean
        ' Chr(34) puts the double quote inside the character class. The name's length is limited
        ' only by the text box's MaxLength of 20.
        Dim objOurRegex As New Regex("^([^\\/\[\]:;\|=,\+\*\?<>" & Chr(34) & "])+$") 'OJO EL STRANG DE LAS COMILLAS (EXPRESION REGULAR)
        If objOurRegex.IsMatch(strFindin) Then Return True
        Return False
    End Function

    'Esta es la expresión regular para nombres de equipo recomendada por Microsoft
    Private Function checkRejexCName(ByVal strFindin As String) As Boolean
        ' Only ASCII letters, digits and hyphens pass, so a name made only of hyphens is accepted.
        Dim objOurRegex As New Regex("^([0-9a-zA-Z]|-)+$")
        If objOurRegex.IsMatch(strFindin) Then Return True
        Return False
    End Function


End Class
