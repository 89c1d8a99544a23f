' Keeps the computer and element strings passed in through LoadComputer and loadObject in Equipo
' and Objeto, and calls Arbol.PropertiesClosed when the form starts closing.
Partial Public Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

    Friend Sub LoadComputer(ByVal PC As String)
        Equipo = PC
    End Sub

    Friend Sub loadObject(ByVal Elem As String)
        Objeto = Elem

    End Sub

    ''' <summary>
    ''' FormClosing is raised before the form closes, so Arbol is notified while this form still
    ''' exists.
    ''' </summary>
    Private Sub PropiedadesEquipo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Arbol.PropertiesClosed()
    End Sub
End Class
