Imports System.DirectoryServices
Public Class Añadir
    ''' <summary>
    ''' Holds the name last confirmed with the accept button: a group's sAMAccountName, the part of
    ''' a user's principal name before "@", or the part of a computer entry before the first "(".
    ''' </summary>
    Public logU As String
    ''' <summary>
    ''' Row index of the selected result, or -1 when no row is selected. It is reset on every search
    ''' and every selection change, so it never points at a row from an earlier search.
    ''' </summary>
    Dim seleccionado As Integer = -1
    ''' <summary>
    ''' Filter that decides which object kinds a search queries. "vacio" is the default and queries
    ''' users, groups and computers. "user", "usergroup", "userExch" and "userGroupExch" include
    ''' users; "group", "usergroup" and "userGroupExch" include groups; only "vacio" and "computer"
    ''' include computers.
    ''' </summary>
    Dim tipo As String = "vacio"
    Dim padreF As String

    ''' <summary>
    ''' Sets the search filter. It must be called before a search runs, or the form searches every
    ''' kind.
    ''' </summary>
    Friend Sub Solo(ByVal type As String)
        tipo = type
    End Sub
    Friend Sub Padre(ByVal parent As String)
        padreF = parent
    End Sub
    Private Sub Buscador_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.ResultsListView.ShowItemToolTips = True
        'Establece como vista la de detalles
        ResultsListView.View = View.Details
        'Borra el listview
        ResultsListView.Columns.Clear()
        'Y crea las columnas
        ResultsListView.Columns.Add("Nombre", 100, HorizontalAlignment.Left)
        ' The second column holds "user", "group" or "computer". AcceptButton_Click reads it to
        ' decide how to cut the name out of the first column.
        ResultsListView.Columns.Add("Tipo", 60, HorizontalAlignment.Center)
        'Y borra sus items
        ResultsListView.Items.Clear()
    End Sub
    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        ' The button stays disabled for the whole search. Both branches fall through to the end,
        ' where it is enabled again.
        SearchButton.Enabled = False
        'Comprobación de que algo ha sido escrito.
        If ToSearchTextBox.Text <> "" Then
            'si es página vacia lo comprobamos todo.
            ResultsListView.Items.Clear()
            ' Clearing the items makes any stored index stale, so the selection is reset as well.
            seleccionado = -1
            Me.Cursor = Cursors.WaitCursor
            Dim userList As New List(Of String)
            Dim groupList As New List(Of String)
            Dim computerList As New List(Of String)
            If tipo = "vacio" Or tipo = "user" Or tipo = "usergroup" Or tipo = "userExch" Or tipo = "userGroupExch" Then
                userList = GenericClass.SearchByNamePrefix(ToSearchTextBox.Text, "user")
                If userList.Count > 0 Then
                    For i = 0 To userList.Count - 1
                        'Primero hay que buscar el userPrincipal
                        Dim stringUser As String = UserClass.GetUserProperty(userList(i), "userPrincipalName")
                        'Despues hay que buscar el homeMDB
                        If stringUser <> "" Then
                            ' The Exchange filters keep only users with a non-empty homeMDB. That
                            ' value is looked up by the user's sAMAccountName, not by the search
                            ' result itself.
                            If tipo = "userExch" Or tipo = "userGroupExch" Then
                                Dim stringHome As String = UserClass.GetUserProperty(UserClass.GetUserProperty(userList(i), "sAMAccountName"), "homeMDB")
                                If stringHome <> "" Then
                                    Dim itemUserL(1) As String
                                    ' A user row reads "cn(userPrincipalName)", for example
                                    ' "Name(name@domain)". The accept handler later takes the
                                    ' principal name back out of the parentheses.
                                    itemUserL(0) = UserClass.GetUserProperty(userList(i), "cn") & "(" & stringUser & ")"
                                    itemUserL(1) = "user"
                                    Dim itemLU As New ListViewItem(itemUserL)
                                    ResultsListView.Items.Add(itemLU)
                                End If
                            Else
                                Dim itemUserL(1) As String
                                itemUserL(0) = UserClass.GetUserProperty(userList(i), "cn") & "(" & stringUser & ")"
                                itemUserL(1) = "user"
                                Dim itemLU As New ListViewItem(itemUserL)
                                ResultsListView.Items.Add(itemLU)
                            End If
                        End If
                    Next
                End If
            End If
            If tipo = "vacio" Or tipo = "group" Or tipo = "usergroup" Or tipo = "userGroupExch" Then
                groupList = GenericClass.SearchByNamePrefix(ToSearchTextBox.Text, "group")
                If groupList.Count > 0 Then
                    For i = 0 To groupList.Count - 1
                        ' Under "userGroupExch" a group is listed only when its legacyExchangeDN
                        ' is non-empty. Other group filters list every match.
                        If tipo <> "userGroupExch" Then
                            Dim itemG(1) As String
                            itemG(0) = groupClass.GetGroupProperty(groupList(i), "sAMAccountName")
                            itemG(1) = "group"
                            Dim itemLG As New ListViewItem(itemG)
                            ResultsListView.Items.Add(itemLG)
                        Else
                            Dim correoGroup As String = groupClass.GetGroupProperty(groupClass.GetGroupProperty(groupList(i), "sAMAccountName"), "legacyExchangeDN")
                            If correoGroup <> "" Then
                                Dim itemG(1) As String
                                itemG(0) = groupClass.GetGroupProperty(groupList(i), "sAMAccountName")
                                itemG(1) = "group"
                                Dim itemLG As New ListViewItem(itemG)
                                ResultsListView.Items.Add(itemLG)
                            End If
                        End If
                    Next
                End If
            End If
            If tipo = "vacio" Or tipo = "computer" Then
                computerList = GenericClass.SearchByNamePrefix(ToSearchTextBox.Text, "computer")
                If computerList.Count > 0 Then
                    For i = 0 To computerList.Count - 1
                        Dim itemC(1) As String
                        ' A computer row reads "sAMAccountName(dNSHostName)". On accept, only the
                        ' text before the first "(" is kept.
                        itemC(0) = GenericClass.GetComputerProperty(computerList(i), "sAMAccountName") & "(" & GenericClass.GetComputerProperty(computerList(i), "dNSHostName") & ")"
                        itemC(1) = "computer"
                        Dim itemLC As New ListViewItem(itemC)
                        ResultsListView.Items.Add(itemLC)
                    Next
                End If
            End If
        Else
            ' An empty search leaves the list unchanged. The cursor and button are still reset
            ' below.
            MsgBox("No se ha introducido la cadena a buscar")
        End If
        Me.Cursor = Cursors.Default
        SearchButton.Enabled = True
    End Sub
    'Cada vez que se selecciona un valor, se almacenan los valores del grupo/Usuario/Equipo seleccionado.
    Private Sub ResultsListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResultsListView.SelectedIndexChanged
        Dim itemDetail As ListViewItem
        Dim selectedItems As ListView.SelectedListViewItemCollection
        selectedItems = Me.ResultsListView.SelectedItems
        ' With several rows selected, the loop leaves the index of the last one in the collection.
        ' With none selected it stays -1.
        seleccionado = -1
        For Each itemDetail In selectedItems
            seleccionado = itemDetail.Index()
        Next
    End Sub
    'En funcion del padre buscaremos unos datos u otros.
    Private Sub AcceptButton_Click(sender As System.Object, e As System.EventArgs) Handles AcceptButton.Click
        'Si lo que se ha insertado existe en el AD
        If seleccionado <> -1 Then
            Dim usuario As String
            If ResultsListView.Items(seleccionado).SubItems(1).Text = "group" Then
                usuario = ResultsListView.Items(seleccionado).SubItems(0).Text
            ElseIf ResultsListView.Items(seleccionado).SubItems(1).Text = "user" Then
                ' For "Name(name@domain)", splitting on "(" and taking the last piece gives
                ' "name@domain)". Splitting that on "@" gives "name". Using the last piece means a
                ' "(" inside the cn does not change the result.
                Dim separar() As String = ResultsListView.Items(seleccionado).SubItems(0).Text.Split(CChar("("))
                Dim busca() As String = separar(separar.Length - 1).Split(CChar("@"))
                usuario = busca(0)
            Else
                ' Computer rows keep everything before the first "(", which is the sAMAccountName.
                Dim separar() As String = ResultsListView.Items(seleccionado).SubItems(0).Text.Split(CChar("("))
                usuario = separar(0)
            End If
            logU = usuario
            'si tenemos el padre, la selección ha servido para algo.
            For Each Formular As Form In Arbol.OwnedForms
                If Formular.Visible = True Then
                    'Si es el padre, introducimos el usuario y/o grupo en el listview
                    If Formular.Name = "PropiedadesGrupo" Then
                        Dim formGrupo As PropiedadesGrupo = CType(Formular, PropiedadesGrupo)
                        formGrupo.LoadObject(usuario)
                    ElseIf Formular.Name = "Mover" Then
                        Dim formMover As Mover = CType(Formular, Mover)
                        formMover.LoadObject(usuario)
                    ElseIf Formular.Name = "NuevoEquipo" Then
                        Dim formNuevoEquipo As NuevoEquipo = CType(Formular, NuevoEquipo)
                        formNuevoEquipo.loadObjectAdmin(usuario)
                    ElseIf Formular.Name = "PropiedadesEquipo" Then
                        Dim formEquipo As PropiedadesEquipo = CType(Formular, PropiedadesEquipo)
                        formEquipo.loadObject(usuario)
                    ElseIf Formular.Name = "UserProperties" Then
                        Dim formUsuario As UserProperties = CType(Formular, UserProperties)
                        formUsuario.LoadObject(usuario)
                    End If
                End If
            Next
            'Si no es el padre cargamos igual usando otras propiedades.
            SeguridadCarpeta.LoadObjeto(usuario)
            PermisosBuzon.LoadObjeto(usuario)
            OpcionesEnvio.LoadU(usuario)
            RestriccionesEnvio.LoadU(usuario)
        End If
        ' The form closes whether or not a row was selected. With nothing selected, logU keeps its
        ' previous value and no other form is loaded.
        Me.Close()
    End Sub
End Class
