' T1 and T8: the directory tree (Arbol) on the stand-in domain, as AdminTool opens it.
Public Class ArbolTests
    ''' <summary>
    ''' The DN is both the key of the Ventas node, which Nodes.Find looks up, and the text Label1
    ''' starts with while that container is open.
    ''' </summary>
    Private Const OuVentas As String = "OU=Ventas,DC=ejemplo,DC=test"

    Friend Shared Function Abrir() As Arbol
        Usuario.Iniciar()
        Dim a As New Arbol()
        ' Showing the form runs its Load, so the tree and the grid hold the domain root before the
        ' caller reads them.
        a.Show()
        Return a
    End Function

    ''' <summary>Selects the grid row of the object with that name, as a click on it does.</summary>
    Friend Shared Sub Seleccionar(ByVal a As Arbol, ByVal nombre As String)
        ' Rows are matched on the HiddenName column. Setting CurrentCell to a cell of the row
        ' moves the current row there, and that row is the one the menu commands act on.
        For Each fila As DataGridViewRow In a.DataGridView1.Rows
            If CStr(fila.Cells("HiddenName").Value) = nombre Then
                a.DataGridView1.CurrentCell = fila.Cells("distinguishedName")
                Return
            End If
        Next
        ' Reached only when no row has that name, so a missing object fails the test here instead
        ' of through a wrong selection later.
        Throw New ArgumentException("no está en la lista: " & nombre)
    End Sub

    ''' <summary>Selects the tree nodes one after the other, as clicks down the tree do.</summary>
    Friend Shared Sub AbrirContenedor(ByVal a As Arbol, ByVal ParamArray ruta As String())
        For Each dn In ruta
            ' Find searches every level by node key, which is the DN. A child node is only in the
            ' tree after its parent has been selected, so callers list the parent before the
            ' child. An unknown DN makes (0) throw.
            a.TreeView1.SelectedNode = a.TreeView1.Nodes.Find(dn, True)(0)
        Next
    End Sub

    Private Shared Function Nombres(ByVal a As Arbol) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For Each fila As DataGridViewRow In a.DataGridView1.Rows
            ' Maps each name to its objectCategory. A repeated name keeps the category of its last
            ' row.
            d(CStr(fila.Cells("HiddenName").Value)) = CStr(fila.Cells("objectCategory").Value)
        Next
        Return d
    End Function

    <Fact>
    Public Sub BrowsesTheDomainItsContainersAndTheirObjects()
        Dim a = Abrir()
        Try
            Dim raiz = Nombres(a)
            Assert.Equal("ORGANIZATIONAL-UNIT", raiz("Ventas"))
            Assert.Equal("CONTAINER", raiz("Users"))
            Assert.Equal("BUILTIN-DOMAIN", raiz("Builtin"))
            Assert.Equal("Name", a.DataGridView1.Columns(0).Name)

            AbrirContenedor(a, OuVentas)
            Dim ventas = Nombres(a)
            Assert.Equal("PERSON", ventas("Juan García"))
            Assert.Equal("GROUP", ventas("GG-Ventas"))
            Assert.Equal("ORGANIZATIONAL-UNIT", ventas("Madrid"))
            ' Label1 reads the container DN, a space and the row count, so five objects in Ventas
            ' would give "OU=Ventas,DC=ejemplo,DC=test 5".
            Assert.Equal(OuVentas & " " & a.DataGridView1.Rows.Count, a.Label1.Text)
            Assert.Equal("Madrid", a.TreeView1.SelectedNode.Nodes("OU=Madrid," & OuVentas).Text)
            Dim clic = GetType(Arbol).GetMethod("dataGridView1_ColumnHeaderMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' Column 0 with row -1 is the header of the Name column. The private handler is
            ' invoked directly and is expected to sort the rows by name.
            clic.Invoke(a, {a.DataGridView1, New DataGridViewCellMouseEventArgs(0, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))})
            Dim vistos = (From fila As DataGridViewRow In a.DataGridView1.Rows Select CStr(fila.Cells(0).FormattedValue)).ToList()
            ' The expected order is the container's names sorted by current-culture comparison,
            ' checked against the formatted text of the first column.
            Assert.Equal(ventas.Keys.OrderBy(Function(n) n, StringComparer.CurrentCulture), vistos)
            ' A double click on the header row opens nothing and leaves the container as it is.
            GetType(Arbol).GetMethod("DataGridView1_CellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(a, {a.DataGridView1, New DataGridViewCellEventArgs(0, -1)})
            ' The unchanged label shows the grid still lists Ventas with the same count.
            Assert.Equal(OuVentas & " " & a.DataGridView1.Rows.Count, a.Label1.Text)
        Finally
            a.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ResetsAUsersPassword()
        Using u As New Usuario()
            Dim a = Abrir()
            Try
                AbrirContenedor(a, OuVentas, "OU=Madrid," & OuVentas)
                Seleccionar(a, "María López")
                ' The tick count makes the password differ on each run.
                Dim clave = "Clave." & DateTime.Now.Ticks
                ' The answer is registered before the menu opens ResetPassword.
                u.Cuando("ResetPassword", Sub(f)
                                              Usuario.Control(f, "PasswordTextBox").Text = clave
                                              Usuario.Control(f, "ConfirmPasswordTextBox").Text = clave
                                              Usuario.Pulsar(f, "AceptarButton")
                                          End Sub)
                Usuario.Menu(a, "PasswordChange")
                Assert.Empty(u.Mensajes)
                Assert.True(Usuario.Entra("mlopez", clave))
            Finally
                a.Close()
            End Try
        End Using
    End Sub
End Class
