' Test support: starts the program as its start does, plays the user on the windows the program
' opens (message boxes included, closed with the button a user would press), and reads the
' stand-in directory with ldapsearch, apart from the code under test.
Imports System.Linq
Imports System.Reflection

Public Class Usuario
    Implements IDisposable

    ''' <summary>The texts of the message boxes the program showed, in order.</summary>
    Public ReadOnly Mensajes As New List(Of String)
    ''' <summary>The button pressed on a message box: "Yes", "No", "OK"... (OK where it is missing).</summary>
    Public Property Respuesta As String = "Yes"

    Private ReadOnly acciones As New Dictionary(Of String, Action(Of Form))
    Private ReadOnly vistos As New HashSet(Of Form)
    Private WithEvents reloj As New Timer With {.Interval = 50}

    Public Sub New()
        Iniciar()
        reloj.Start()
    End Sub

    ''' <summary>AdminTool's Load reads Conf\Conf.txt into the settings, as at the program's start.</summary>
    Public Shared Sub Iniciar()
        If String.IsNullOrEmpty(Settings.adminLogon) Then
            Dim inicio As New AdminTool()
            inicio.Show()
            inicio.Close()
        End If
    End Sub

    ''' <summary>Each time a form of that name opens, the user does this on it.</summary>
    Public Sub Cuando(ByVal nombreForm As String, ByVal accion As Action(Of Form))
        acciones(nombreForm) = accion
    End Sub

    Private Sub reloj_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles reloj.Tick
        Dim abiertos = Application.OpenForms.Cast(Of Form)().ToList()
        vistos.RemoveWhere(Function(f) Not abiertos.Contains(f) OrElse Not f.Visible)
        ' While a message box is open the user answers it first (one raised in a Load comes before its form is ready).
        Dim hayMensaje = abiertos.Any(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm")
        For Each f In abiertos
            If vistos.Contains(f) OrElse Not f.Visible Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                vistos.Add(f)
                Mensajes.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                Dim botones = f.Controls.OfType(Of Button)().ToList()
                Dim boton = If(botones.FirstOrDefault(Function(b) b.Text = Respuesta), If(botones.FirstOrDefault(Function(b) b.Text = "OK"), botones(0)))
                f.BeginInvoke(New Action(AddressOf boton.PerformClick))
            ElseIf Not hayMensaje AndAlso acciones.ContainsKey(f.Name) Then
                vistos.Add(f)
                ' A dialog shown again (a default instance) is acted on again, even with no tick between.
                RemoveHandler f.VisibleChanged, AddressOf Oculto
                AddHandler f.VisibleChanged, AddressOf Oculto
                Dim accion = acciones(f.Name)
                f.BeginInvoke(New Action(Sub() accion(f)))
            End If
        Next
    End Sub

    Private Sub Oculto(ByVal sender As Object, ByVal e As EventArgs)
        If Not CType(sender, Form).Visible Then vistos.Remove(CType(sender, Form))
    End Sub

    ''' <summary>Clicks a control of the form by name, as the user would.</summary>
    Public Shared Sub Pulsar(ByVal f As Form, ByVal nombre As String)
        CType(f.Controls.Find(nombre, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>Clicks a menu or toolbar item of the form by name.</summary>
    Public Shared Sub Menu(ByVal f As Form, ByVal nombre As String)
        Dim p = f.GetType().GetProperty(nombre, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        CType(p.GetValue(f), ToolStripItem).PerformClick()
    End Sub

    Public Shared Function Control(ByVal f As Form, ByVal nombre As String) As Control
        Return f.Controls.Find(nombre, True)(0)
    End Function

    ''' <summary>The values of one attribute of the entries that match the filter, under the domain.</summary>
    Public Shared Function Directorio(ByVal filtro As String, ByVal atributo As String, Optional ByVal base As String = "DC=ejemplo,DC=test") As List(Of String)
        Dim p As New Process()
        p.StartInfo = New ProcessStartInfo("ldapsearch", String.Format("-x -LLL -o ldif-wrap=no -H ldap://localhost -D Administrator@ejemplo.test -w Admin.Pass1 -b ""{0}"" ""{1}"" {2}", base, filtro, atributo)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        p.Start()
        Dim valores As New List(Of String)
        Dim linea As String = p.StandardOutput.ReadLine()
        Do While linea IsNot Nothing
            If linea.StartsWith(atributo & ":: ", StringComparison.OrdinalIgnoreCase) Then
                valores.Add(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(linea.Substring(atributo.Length + 3))))
            ElseIf linea.StartsWith(atributo & ": ", StringComparison.OrdinalIgnoreCase) Then
                valores.Add(linea.Substring(atributo.Length + 2))
            End If
            linea = p.StandardOutput.ReadLine()
        Loop
        p.WaitForExit()
        Return valores
    End Function

    ''' <summary>Whether the account signs in to the directory with that password.</summary>
    Public Shared Function Entra(ByVal cuenta As String, ByVal clave As String) As Boolean
        Dim p = Process.Start(New ProcessStartInfo("ldapsearch", String.Format("-x -H ldap://localhost -D {0}@ejemplo.test -w {1} -b """" -s base dn", cuenta, clave)) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        p.WaitForExit()
        Return p.ExitCode = 0
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        reloj.Stop()
    End Sub
End Class
