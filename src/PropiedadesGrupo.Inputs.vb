' Keeps the group, object, type and mail strings that callers pass in through its Friend loaders,
' and calls Arbol.PropertiesClosed whenever the form closes.
Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

    'Variables
    'Funciones Publicas
    Friend Sub LoadGroup(ByVal group As String)
        ' Each loader only assigns its field without any checks, so Nothing or an empty string is
        ' stored as given.
        Me.Grupo = group
    End Sub
    Friend Sub LoadObject(ByVal obj As String)
        Me.Objeto = obj
    End Sub
    Friend Sub Loadtype(ByVal tipo As String)
        Me.NType = tipo
    End Sub
    Friend Sub Loadmail(ByVal mail As String)
        Me.Nmail = mail
    End Sub
    'Formulario
    Private Sub PropiedadesGrupo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'cerramos el formulario
        Arbol.PropertiesClosed()
    End Sub

End Class
