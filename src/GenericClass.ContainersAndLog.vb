' Reads the direct children of an LDAP object, named by its distinguished name, and reports them
' in three shapes: a DataTable of name, category and DN; a count as a string; and a list of child
' container DNs. Each query binds to the server in Settings with the admin credentials, runs a
' one-level search that hides entries flagged showInAdvancedViewOnly, and then disposes its
' results, searcher and entry. In the per-entry loops, each caught exception type shows a message
' box and skips only that entry. ErrorLog appends a record to a daily text file, and Log calls it
' before optionally showing the message.
Imports System.DirectoryServices
Imports System.Net
Imports System.IO

Partial Public Class GenericClass


    ''' <summary>
    ''' Returns one row per direct child of dname. The objectCategory column is cut down to the
    ''' uppercased value of its first RDN, and each value is read from the bound child entry.
    ''' </summary>
    Public Shared Function ContenedorDataTable(ByVal dname As String) As DataTable


        Dim dir = New DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & dname, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure)
        dir.Username = Settings.adminLogon
        dir.Password = Settings.adminPassword
        ' Setting the property replaces the flags passed to the constructor, so Secure is set
        ' again here together with Delegation.
        dir.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim ds As DirectorySearcher = Nothing

        ds = New DirectorySearcher(dir)

        With ds
            .PropertiesToLoad.Add("objectCategory")
            .PropertiesToLoad.Add("distinguishedName")
            .PropertiesToLoad.Add("Name")
            ' Results carry property names only, so every value below is read through the
            ' entry that GetDirectoryEntry returns, which binds to the object.
            .PropertyNamesOnly = True
            ' objectClass=* matches every object, so the only thing this filter removes is entries
            ' marked showInAdvancedViewOnly=TRUE.
            .Filter = "(&(objectClass=*)(!showInAdvancedViewOnly=TRUE))"
            ' OneLevel returns the immediate children only and never the dname object itself.
            .SearchScope = SearchScope.OneLevel
        End With

        Dim myTable As DataTable = New DataTable
        Dim myRow As DataRow = Nothing


        ' HiddenName stores the child's Name attribute.
        myTable.Columns.Add("HiddenName")
        myTable.Columns.Add("objectCategory")
        myTable.Columns.Add("distinguishedName")

        Dim searchResultCollection As SearchResultCollection = Nothing
        searchResultCollection = ds.FindAll

        For Each searchResult As SearchResult In searchResultCollection

            ' The row is created before the Try but added only at the end of it, so a child whose
            ' reads throw leaves no partial row in the table.
            myRow = myTable.NewRow


            ' Only the listed exception types are caught here. Any other exception, such as the
            ' NullReferenceException raised when an attribute has no value and Value is Nothing,
            ' leaves the whole function.
            Try
                Using entrada As DirectoryEntry = searchResult.GetDirectoryEntry
                    Dim contenedor As String = entrada.Properties("objectCategory").Value.ToString


                    ' The comma position is taken before ToUpper, which keeps the length of ASCII
                    ' text, so the index still fits. For "CN=Organizational-Unit,CN=Schema,..."
                    ' the comma sits at index 22, Substring(0, 22) gives "CN=ORGANIZATIONAL-UNIT",
                    ' and the Replace leaves "ORGANIZATIONAL-UNIT".
                    Dim posicion As Integer = contenedor.IndexOf(",")
                    Dim tamano As Integer = contenedor.Length

                    contenedor = contenedor.ToUpper()
                    ' A category with no comma gives posicion -1, so Substring throws
                    ' ArgumentOutOfRangeException. That is caught below, reported, and the child
                    ' is skipped.
                    contenedor = contenedor.Substring(0, posicion)
                    contenedor = contenedor.Replace("CN=", "")
                    Dim contenedorParaLaTabla As String = contenedor
                    myRow("HiddenName") = entrada.Properties("Name").Value.ToString
                    myRow("objectCategory") = contenedorParaLaTabla
                    myRow("distinguishedName") = entrada.Properties("distinguishedName").Value.ToString
                    myTable.Rows.Add(myRow)
                End Using

            Catch ex As FormatException
                MsgBox("Error datatable, Error de formato al obtener los datos del objeto a incluir en el contenedor  " & dname & ex.Message)
            Catch ex As AccessViolationException
                MsgBox("Error datatable, No tienes permisos para acceder a los datos del objeto a incluir en el contenedor " & dname & ex.Message)
            Catch ex As ArgumentOutOfRangeException
                MsgBox("Error datatable, Se ha intentado obtener un dato con un índice fuera de rango " & dname & ex.Message)
            Catch ex As OperationCanceledException
                MsgBox("Error datatable, Se está intentando obtener un dato involucrado en una operación cancelada " & dname & ex.Message)
            Catch ex As OperationAbortedException
                MsgBox("Error datatable, Se está intentando obtener un dato involucrado en una operación abortada " & dname & ex.Message)
            Catch ex As OutOfMemoryException
                MsgBox("Error datatable, La memoria está totalmente ocupada " & dname & ex.Message)
            Catch ex As FieldAccessException
                MsgBox("Error datatable, Error al acceder a al ubicación física del dato " & dname & ex.Message)
            Catch ex As MissingFieldException
                MsgBox("Error datatable, Error al acceder a al ubicación física del dato, no existe " & dname & ex.Message)
            End Try

        Next

        ' Disposal goes from the result collection, to the searcher, to the root entry the
        ' searcher was built on.
        searchResultCollection.Dispose()
        ds.Dispose()
        dir.Dispose()

        Return myTable

    End Function
    ''' <summary>
    ''' Returns the number of direct children of dname as text. If one of the caught exceptions
    ''' occurs, NumElementos is never assigned, so the function returns Nothing.
    ''' </summary>
    Public Shared Function InfoContenedor(ByVal dname As String) As String

        Dim NumElementos As String
        Dim servername As String = Settings.ldapServerName
        Dim dir = New DirectoryEntry("LDAP://" & servername & "/" & dname, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure)
        dir.Username = Settings.adminLogon
        dir.Password = Settings.adminPassword
        dir.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Try
            Dim ds As DirectorySearcher = Nothing

            ds = New DirectorySearcher(dir)

            With ds
                ' With no objectClass term, this filter only excludes advanced-view objects, so it
                ' counts the same set that ContenedorDataTable lists.
                .Filter = "(!showInAdvancedViewOnly=TRUE)"
                .SearchScope = SearchScope.OneLevel
            End With


            Dim searchResultCollection As SearchResultCollection = Nothing
            searchResultCollection = ds.FindAll


            ' Reading Count makes the searcher retrieve the whole result set before the number is
            ' known.
            NumElementos = searchResultCollection.Count.ToString
            searchResultCollection.Dispose()
            ds.Dispose()
        Catch ex As FormatException
            MsgBox("Error info contenedor, Error de formato al obtener el número de objetos en el contenedor  " & dname & ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error info contenedor, No tienes permisos para acceder al número de objetos en el contenedor " & dname & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error info contenedor, Se ha intentado obtener un dato con un índice fuera de rango " & dname & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error info contenedor, Se está intentando obtener un dato involucrado en una operación cancelada " & dname & ex.Message)
        Catch ex As OperationAbortedException
            MsgBox("Error info contenedor, Se está intentando obtener un dato involucrado en una operación abortada " & dname & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error info contenedor, La memoria está totalmente ocupada " & dname & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error info contenedor, Error al acceder a al ubicación física del dato " & dname & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error info contenedor, Error al acceder a al ubicación física del dato, no existe " & dname & ex.Message)
        End Try

        dir.Dispose()
        Return NumElementos

    End Function
    ''' <summary>
    ''' Returns the DNs of the direct children of dn that are builtin domains, or that are
    ''' containers or organizational units not hidden by showInAdvancedViewOnly. The list keeps the
    ''' order in which the search returned them.
    ''' </summary>
    Public Shared Function ElementosNodo(ByVal dn As String) As List(Of String)
        Dim servername As String = Settings.ldapServerName

        '//////Busqueda de nodos
        Dim dir2 As New DirectoryEntry("LDAP://" & servername & "/" & dn, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure)
        dir2.Username = Settings.adminLogon
        dir2.Password = Settings.adminPassword
        dir2.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim searcher2 As New DirectorySearcher(dir2)
        searcher2.PropertiesToLoad.Add("distinguishedName")
        searcher2.PropertiesToLoad.Add("Name")
        ' The BuiltinDomain branch has no showInAdvancedViewOnly test, so builtin domains are
        ' always included whatever that flag holds. Containers and OUs are included only when the
        ' flag is not TRUE.
        searcher2.Filter = "(|(objectClass=BuiltinDomain)(&(objectClass=Container)(!showInAdvancedViewOnly=TRUE))(&(objectClass=OrganizationalUnit)(!showInAdvancedViewOnly=TRUE)))"
        searcher2.SearchScope = SearchScope.OneLevel ' alcance de la busqueda solo hijos

        Dim searchResultCollection2 As SearchResultCollection = Nothing

        searchResultCollection2 = searcher2.FindAll
        Dim Todoslosnodos As New List(Of String)


        For Each searchResult As SearchResult In searchResultCollection2
            Try
                Using entradaNodo As DirectoryEntry = searchResult.GetDirectoryEntry()
                    ' Each DN is read from the bound entry rather than from the result's loaded
                    ' properties. A child whose read throws a caught exception is left out of the
                    ' list.
                    Dim nododelistado As String = entradaNodo.Properties("distinguishedName").Value.ToString

                    Todoslosnodos.Add(nododelistado)
                End Using
            Catch ex As FormatException
                MsgBox("Error info nodo, Error de formato al obtener un nodo para el árbol general  " & dn & ex.Message)
            Catch ex As AccessViolationException
                MsgBox("Error info nodo, No tienes permisos para acceder al nodo para el árbol general " & dn & ex.Message)
            Catch ex As ArgumentOutOfRangeException
                MsgBox("Error info nodo, Se ha intentado obtener un dato con un índice fuera de rango " & dn & ex.Message)
            Catch ex As OperationCanceledException
                MsgBox("Error info nodo, Se está intentando obtener un dato involucrado en una operación cancelada " & dn & ex.Message)
            Catch ex As OperationAbortedException
                MsgBox("Error info nodo, Se está intentando obtener un dato involucrado en una operación abortada " & dn & ex.Message)
            Catch ex As OutOfMemoryException
                MsgBox("Error info nodo, La memoria está totalmente ocupada " & dn & ex.Message)
            Catch ex As FieldAccessException
                MsgBox("Error info nodo, Error al acceder a al ubicación física del dato " & dn & ex.Message)
            Catch ex As MissingFieldException
                MsgBox("Error info nodo, Error al acceder a al ubicación física del dato, no existe " & dn & ex.Message)
            End Try


        Next

        searchResultCollection2.Dispose()
        searcher2.Dispose()
        dir2.Dispose()

        Return Todoslosnodos

    End Function
    ' funciones de gestion de errores
    Public Shared Sub Log(ByVal sPathName As String, ByVal sMsg As String, Optional ByVal MostrarMsgBox As Boolean = True, _
            Optional ByVal TipoDeMsgBox As MessageBoxIcon = MessageBoxIcon.Information)
        ' The message is written to the log before any box is shown, so it is recorded even when
        ' MostrarMsgBox is False. The box title is fixed and its icon defaults to Information.
        Call ErrorLog(sPathName, sMsg)
        If MostrarMsgBox Then MessageBox.Show(sMsg, "Cuadro de Mensajes", MessageBoxButtons.OK, TipoDeMsgBox)
    End Sub
    ''' <summary>
    ''' Writes one record to AdmintoolLog(&lt;year&gt;&lt;month&gt;&lt;day&gt;).txt inside
    ''' sPathName.
    ''' </summary>
    Public Shared Sub ErrorLog(ByVal sPathName As String, ByVal sErrMsg As String)

        Try
            Dim Hora, Minuto As Integer
            Dim Año, Mes, Dia, sDay As String
            Dim Usuario, EquipoNombre, SO, fecha, DirecIP, IPEquipoPCName As String
            Dim sw As StreamWriter
            Dim sw1 As StreamWriter

            Año = DateTime.Now.Year.ToString
            Mes = DateTime.Now.Month.ToString
            Dia = DateTime.Now.Day.ToString
            ' Month and day are not zero-padded. For the same year, month 1 day 12 and month 11
            ' day 2 both give the suffix "112" and therefore share one file.
            sDay = Año & Mes & Dia


            Usuario = WMIClass.getWinUser(".")
            EquipoNombre = Environment.MachineName
            SO = Environment.OSVersion.ToString
            IPEquipoPCName = Dns.GetHostName()
            ' Uses the first address that the local host name resolves to. Any failure here lands
            ' in the Catch below, and no record is written.
            DirecIP = System.Net.Dns.GetHostByName(IPEquipoPCName).AddressList(0).ToString
            Hora = DateTime.Now.Hour
            Minuto = DateTime.Now.Minute
            ' Chr(32) is a space, so fecha is the short date and long time in the current
            ' culture's formats.
            fecha = DateTime.Now.ToShortDateString & Chr(32) & DateTime.Now.ToLongTimeString

            ' Both branches write the same six-line record: timestamp, user, "IP machine OS", the
            ' message, and two separator lines. The only difference is whether the day's file is
            ' appended to or newly created.
            If (System.IO.File.Exists(sPathName & "\AdmintoolLog(" & sDay & ").txt")) Then
                sw = File.AppendText(sPathName & "\AdmintoolLog(" & sDay & ").txt")

                sw.WriteLine(fecha)
                sw.WriteLine(Usuario)
                sw.WriteLine(DirecIP & " " & EquipoNombre & " " & SO)
                sw.WriteLine(sErrMsg)
                sw.WriteLine("-------------------------------------------------------")
                sw.WriteLine("-------------------------------------------------------")

                sw.Close()

            Else
                sw1 = File.CreateText(sPathName & "\AdmintoolLog(" & sDay & ").txt")
                sw1.WriteLine(fecha)
                sw1.WriteLine(Usuario)
                sw1.WriteLine(DirecIP & " " & EquipoNombre & " " & SO)
                sw1.WriteLine(sErrMsg)
                sw1.WriteLine("-------------------------------------------------------")
                sw1.WriteLine("-------------------------------------------------------")

                sw1.Close()
            End If
        Catch ex As Exception
            ' Every exception is swallowed. The write is retried only when the folder was missing
            ' and has just been created, and because the folder then exists, a second failure ends
            ' without recursing again.
            If Not Directory.Exists(sPathName) Then
                Directory.CreateDirectory(sPathName)

                ErrorLog(sPathName, sErrMsg)
            End If
        End Try

    End Sub

End Class
