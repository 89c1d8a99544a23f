' Each Load method stores one caller-supplied string in a form field, so callers set these before
' the form reads them; closing the form calls Arbol.PropertiesClosed.
Imports System.DirectoryServices


Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form

    Friend Sub LoadUser(ByVal User As String)
        Usuario = User
    End Sub
    Friend Sub LoadObject(ByVal obj As String)
        Objeto = obj
    End Sub
    Friend Sub LoadGroup(ByVal Group As String)
        GrupoN = Group
    End Sub
    Friend Sub LoadAdress(ByVal Adress As String)
        GrupoA = Adress
    End Sub
    Friend Sub Loadtype(ByVal tipo As String)
        NType = tipo
    End Sub
    Friend Sub Loadmail(ByVal mail As String)
        ' Visual Basic ignores case, so Mail here is the mail parameter.
        Nmail = Mail
    End Sub


    Private Sub UserProperties_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' FormClosing fires before the close completes, so this runs on each close attempt.
        Arbol.PropertiesClosed()
    End Sub
End Class
