Imports System.DirectoryServices


Partial Public Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

    'Variables


    ''' <summary>
    ''' Fills every tab from directory reads on Equipo. Each read after the name has its own Try, so
    ''' one failure shows a message, adds a log line and lets the remaining reads go on. Each catch
    ''' also switches the visible panel to the tab that owns the failed value, so the panel left
    ''' showing is the one for the last read that failed.
    ''' </summary>
    Private Sub PropiedadesEquipo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GeneralPanel.Visible = True
        GeneralPanel.Dock = DockStyle.Fill
        MemberOfPanel.Visible = False
        OSPanel.Visible = False
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False

        ' Both flags are raised before any control is filled, so they are already True when the
        ' text boxes and list view change below.
        primera = True
        PrimeraSeguridad = True
        'Vars
        'Siempre se habre el cuadro General
        Dim error_carga As Boolean = False
        ' Starts as Nothing; VB concatenation treats it as an empty string, so the first logged
        ' error begins with a newline.
        Dim error_mensaje As String
        Dim Nombre As String
        'Sacamos Nombre y lo metemos en el cuadro
        Nombre = GenericClass.GetComputerProperty(Equipo, "cn")
        NameLabel.Text = Nombre
        NameTextBox.Text = Nombre
        'Sacamos descripcion del equipo
        Try
            DescriptionTextBox.Text = GenericClass.GetComputerProperty(Equipo, "description")

        Catch ex As Exception
            'Avisamos de que no se ha podido obtener el dato y seguimos
            MsgBox("Error al obtener la descripción del equipo " & ex.Message)
            'Añadimos una linea mas al log general
            error_mensaje = error_mensaje & vbNewLine & "Error al obtener la descripción del equipo " & Equipo & ex.Message
            error_carga = True
            'Visibilidad del panel inicial, el General
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            'Visibilidad de los paneles del resto de pestañas
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try
        'Sacamos el nombre DNS Host del Equipo y lo metemos en el cuadro
        Try
            DNSTextBox.Text = GenericClass.GetComputerProperty(Equipo, "dNSHostName")

        Catch ex As Exception
            'Avisamos de que no se ha podido obtener el dato y seguimos
            MsgBox("Error al obtener el nombre de Host del DNS del equipo " & ex.Message)
            'Añadimos una linea mas al log general
            error_mensaje = error_mensaje & vbNewLine & "Error al obtener el nombre de Host del DNS del equipo " & Equipo & ex.Message
            error_carga = True
            'Visibilidad del panel inicial, el General
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            'Visibilidad de los paneles del resto de pestañas
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            'Sacamos Rol del Equipo
            If GenericClass.GetComputerProperty(Equipo, "serverReferenceBL") = "" Then
                RoleTextBox.Text = "Estación de trabajo o servidor"
            Else
                RoleTextBox.Text = "Controlador de dominio"
            End If
        Catch ex As Exception
            'Avisamos de que no se ha podido obtener el dato y seguimos
            MsgBox("Error al obtener el dato que establece el rol del equipo " & ex.Message)
            'Añadimos una linea mas al log general
            error_mensaje = error_mensaje & vbNewLine & "Error al obtener el dato que establece el rol del equipo " & Equipo & ex.Message
            error_carga = True
            'Visibilidad del panel inicial, el General
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            'Visibilidad de los paneles del resto de pestañas
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try
        'Sacamos SO del Equipo
        Try
            OSTextBox.Text = GenericClass.GetComputerProperty(Equipo, "operatingSystem")
        Catch ex As Exception
            'Avisamos de que no se ha podido obtener el dato y seguimos
            MsgBox("Error al obtener el dato que establece el SO del equipo " & ex.Message)
            'Añadimos una linea mas al log general
            error_mensaje = error_mensaje & vbNewLine & "Error al obtener el dato que establece el SO del equipo " & Equipo & ex.Message
            error_carga = True
            'Visibilidad del panel inicial, el General
            GeneralPanel.Visible = False
            ' The operating system reads fail over to the OS tab rather than General.
            OSPanel.Dock = DockStyle.Fill
            'Visibilidad de los paneles del resto de pestañas
            MemberOfPanel.Visible = False
            OSPanel.Visible = True
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try
        'Sacamos versión de SO del Equipo
        Try
            VersionTextBox.Text = GenericClass.GetComputerProperty(Equipo, "operatingSystemVersion")
        Catch ex As Exception
            'Avisamos de que no se ha podido obtener el dato y seguimos
            MsgBox("Error al obtener el dato que establece la versión de SO del equipo " & ex.Message)
            'Añadimos una linea mas al log general
            error_mensaje = error_mensaje & vbNewLine & "Error al obtener el dato que establece el versión de SO del equipo " & Equipo & ex.Message
            error_carga = True
            'Visibilidad del panel inicial, el General
            GeneralPanel.Visible = False
            OSPanel.Dock = DockStyle.Fill
            'Visibilidad de los paneles del resto de pestañas
            MemberOfPanel.Visible = False
            OSPanel.Visible = True
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try
        'Sacamos versión de SP de SO del Equipo
        Try
            ServicePackTextBox.Text = GenericClass.GetComputerProperty(Equipo, "operatingSystemServicePack")
        Catch ex As Exception
            'Avisamos de que no se ha podido obtener el dato y seguimos
            MsgBox("Error al obtener el dato que establece la versión de service pack de el SO del equipo " & ex.Message)
            'Añadimos una linea mas al log general
            error_mensaje = error_mensaje & vbNewLine & "Error al obtener el dato que establece el versión de service pack de el SO del equipo " & Equipo & ex.Message
            error_carga = True
            'Visibilidad del panel inicial, el General
            GeneralPanel.Visible = False
            OSPanel.Dock = DockStyle.Fill
            'Visibilidad de los paneles del resto de pestañas
            MemberOfPanel.Visible = False
            OSPanel.Visible = True
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try
        'Pestaña Miembro de
        Dim gr As New ListViewItem
        'GroupsListView propiedades
        GroupsListView.ShowItemToolTips = True
        ' ListView.Clear removes the columns as well as the items, so the two columns are added
        ' again after it.
        GroupsListView.View = System.Windows.Forms.View.Details

        'Limpiamos el ListView
        GroupsListView.Clear()

        'Se añaden dos columnas
        GroupsListView.Columns.Add("Name", 150)
        GroupsListView.Columns.Add("Active Directory Folder", 250)

        ' limpiamos todos los items del ListView
        GroupsListView.Items.Clear()

        Try

            Dim primario As String
            Dim grupos As List(Of String)
            Dim linea_primario() As String
            Dim path As String
            Dim idgprimario As String
            Dim line() As String
            Dim i As Integer
            ' The primary group is resolved before the other groups are read, so a failure here
            ' jumps to the catch with the list still empty.
            idgprimario = GenericClass.GetComputerPropertyRefresh(Equipo, "primaryGroupID")


            primario = UserClass.GetPrimaryGroup(idgprimario, Equipo)

            grupos = New List(Of String)

            grupos = GenericClass.GetComputerGroups(Equipo)
            If grupos.Count > 0 Then
                For i = 0 To grupos.Count - 1

                    ' Two elements, index 0 and 1, one for each column added above.
                    ReDim line(1)

                    line(0) = grupos.Item(i)

                    path = groupClass.getGroupadress(grupos.Item(i))

                    ' Removes the group's own segment to leave its containing folder. For example,
                    ' "dominio/Grupos/Ventas" for group "Ventas" becomes "dominio/Grupos".
                    line(1) = If(path.EndsWith("/" & grupos.Item(i), StringComparison.Ordinal), path.Substring(0, path.Length - grupos.Item(i).Length - 1), path)
                    gr = New ListViewItem(line)

                    GroupsListView.Items.Add(gr)

                Next
            End If
            ' The primary group is added after the loop, so it is always the last row, even when
            ' grupos is empty.
            ReDim linea_primario(1)
            linea_primario(0) = primario
            path = groupClass.getGroupadress(primario)
            linea_primario(1) = If(path.EndsWith("/" & primario, StringComparison.Ordinal), path.Substring(0, path.Length - primario.Length - 1), path)
            gr = New ListViewItem(linea_primario)
            GroupsListView.Items.Add(gr)
            ' Only the last row, the primary group, gets this colour, which sets it apart from the
            ' other memberships.
            GroupsListView.Items(GroupsListView.Items.Count - 1).ForeColor = Color.MediumTurquoise
        Catch ex As Exception
            'Avisamos de que no se ha podido obtener el dato y seguimos
            MsgBox("Error al obtener los grupos de los que es miembro el equipo " & ex.Message)
            'Añadimos una linea mas al log general
            error_mensaje = error_mensaje & vbNewLine & "Error al obtener los grupos de los que es miembro el equipo " & Equipo & ex.Message
            ' A failure anywhere in the block keeps whatever rows were already added and shows the
            ' Member Of tab.
            error_carga = True
            'Visibilidad del panel inicial
            MemberOfPanel.Visible = True
            MemberOfPanel.Dock = DockStyle.Fill
            'Visibilidad de los paneles del resto de pestañas
            ManagedByPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            'Saca el administrador del ordenador

            If GenericClass.GetComputerProperty(Equipo, "managedBy") = "" Then
                ' With no manager, only Change stays usable, since there is nothing to open or
                ' clear.
                changeButton.Enabled = True
                PropertiesButton.Enabled = False
                ClearButton.Enabled = False
            Else

                ' managedBy is read a second time here, and the text box is filled only when it is
                ' not empty.
                ManagerTextBox.Text = GenericClass.GetComputerProperty(Equipo, "managedBy")
                changeButton.Enabled = True
                PropertiesButton.Enabled = True
                ClearButton.Enabled = True
            End If

        Catch ex As Exception
            'Avisamos de que no se ha podido obtener el dato y seguimos
            MsgBox("Error al obtener el administrador del equipo " & ex.Message)
            'Añadimos una linea mas al log general
            error_mensaje = error_mensaje & vbNewLine & "Error al obtener el administrador del equipo " & Equipo & ex.Message
            error_carga = True
            ' A manager read failure shows the Managed By tab.
            ManagedByPanel.Visible = True
            ManagedByPanel.Dock = DockStyle.Fill
            'Visibilidad de los paneles del resto de pestañas
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False

        End Try

        Try
            'Obtienes dominio
            canonicoTextBox.Text = GenericClass.GetComputerPropertyRefresh(Equipo, "canonicalName")
        Catch ex As Exception
            'Avisamos de que no se ha podido obtener el dato y seguimos
            MsgBox("Error al obtener el nombre canónico del equipo " & ex.Message)
            'Añadimos una linea mas al log general
            error_mensaje = error_mensaje & vbNewLine & "Error al obtener el nombre canónico del equipo " & Equipo & ex.Message
            error_carga = True
            ManagedByPanel.Visible = False
            ' The canonical name, object class, dates and USN reads all fail over to the Object
            ' tab.
            ObjectPanel.Dock = DockStyle.Fill
            'Visibilidad de los paneles del resto de pestañas
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try
        Try
            ObjClassLabel.Text = GenericClass.GetComputerPropertyOIdentifier(Equipo, "objectClass")
        Catch ex As Exception
            'Avisamos de que no se ha podido obtener el dato y seguimos
            MsgBox("Error al obtener el tipo de clase de objeto del equipo " & ex.Message)
            'Añadimos una linea mas al log general
            error_mensaje = error_mensaje & vbNewLine & "Error al obtener el tipo de clase de objeto del equipo " & Equipo & ex.Message
            error_carga = True
            ManagedByPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            'Visibilidad de los paneles del resto de pestañas
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try

        Try
            'Cuándo se ha creado el objeto
            Dim date_objeto As Date
            ' The stored UTC time is converted to the local time of the machine running the form,
            ' with its daylight saving offset for that date.
            date_objeto = GenericClass.GetDateProperty(Equipo, "WhenCreated")
            Dim zone As TimeZone = TimeZone.CurrentTimeZone
            date_objeto = zone.ToLocalTime(DateTime.SpecifyKind(date_objeto, DateTimeKind.Utc))
            ' Date to String conversion uses the current culture's date and time format.
            WhenCreatedLabel.Text = date_objeto
        Catch ex As Exception
            'Avisamos de que no se ha podido obtener el dato y seguimos
            MsgBox("Error al obtener la fecha de creación del equipo " & ex.Message)

            'Añadimos una linea mas al log general
            error_mensaje = error_mensaje & vbNewLine & "Error al obtener la fecha de creación del equipo " & Equipo & ex.Message
            error_carga = True
            ManagedByPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            'Visibilidad de los paneles del resto de pestañas
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try

        Try
            'Cuándo se ha modificado el objeto
            Dim date_objeto As Date
            ' The same conversion to local time as for the creation date.
            date_objeto = GenericClass.GetDateProperty(Equipo, "WhenChanged")
            Dim zone As TimeZone = TimeZone.CurrentTimeZone
            date_objeto = zone.ToLocalTime(DateTime.SpecifyKind(date_objeto, DateTimeKind.Utc))
            WhenChangedLabel.Text = date_objeto


        Catch ex As Exception
            'Avisamos de que no se ha podido obtener el dato y seguimos
            MsgBox("Error al obtener la fecha de modificación del equipo " & ex.Message)
            'Añadimos una linea mas al log general
            error_mensaje = error_mensaje & vbNewLine & "Error al obtener la fecha de modificación del equipo " & Equipo & ex.Message
            error_carga = True
            ManagedByPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            'Visibilidad de los paneles del resto de pestañas
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try

        'Sacamos fecha de última modificación USN
        Try
            ' Shown as returned by GetComputerPropertyLargeInterval, without the date offset used
            ' for the two dates above.
            uSNChangedLabel.Text = GenericClass.GetComputerPropertyLargeInterval(Equipo, "uSNChanged")

        Catch ex As Exception
            'Avisamos de que no se ha podido obtener el dato y seguimos
            MsgBox("Error al obtener la fecha de creación USN del equipo " & ex.Message)
            'Añadimos una linea mas al log general
            error_mensaje = error_mensaje & vbNewLine & "Error al obtener la fecha de creación USN del equipo " & Equipo & ex.Message
            error_carga = True
            ManagedByPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            'Visibilidad de los paneles del resto de pestañas
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try
        Try
            uSNCreatedLabel.Text = GenericClass.GetComputerPropertyLargeInterval(Equipo, "usNCreated")
        Catch ex As Exception
            'Avisamos de que no se ha podido obtener el dato y seguimos
            MsgBox("Error al obtener la fecha de modificación USN del equipo " & ex.Message)
            'Añadimos una linea mas al log general
            error_mensaje = error_mensaje & vbNewLine & "Error al obtener la fecha de modificación USN del equipo " & Equipo & ex.Message
            error_carga = True
            ManagedByPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            'Visibilidad de los paneles del resto de pestañas
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try


        ' The log is written once, with every collected error, and only if at least one read
        ' failed.
        If error_carga Then
            ' Written under a Log folder beside the application's own directory.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", error_mensaje, False, MessageBoxIcon.Asterisk)
        End If

        ' Cleared only after every read and the log write have finished.
        primera = False

        'Se quita la posibilidad de pulsar el boton de guardar los cambios hasta que no se haga alguno
        AcceptButton.Enabled = False
        ' Cancel is the only one of the three left enabled after loading.
        CancelButton.Enabled = True
        ApplyButton.Enabled = False

    End Sub
    End Class
