Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Botonera menu general"

    ''' <summary>
    ''' Shows the account page. Like every page handler here, it sets Visible on all ten panels
    ''' instead of tracking the current one, so a panel added to the form must also be hidden in
    ''' every handler, or it keeps whatever visibility it had when another page is chosen.
    ''' </summary>
    Private Sub AccountToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AccountToolStripButton.Click
        GeneralPanel.Visible = False
        AccountPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = True
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    Private Sub ProfileToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileToolStripButton.Click
        GeneralPanel.Visible = False
        ProfilePanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = True
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    ''' <summary>
    ''' GeneralPanel is made visible before its Dock is set, the reverse of the other handlers; both
    ''' orders end in the same layout.
    ''' </summary>
    Private Sub GeneralStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GeneralStripButton.Click
        GeneralPanel.Visible = True
        GeneralPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub
    Private Sub MemberOfToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MemberOfToolStripButton.Click
        GeneralPanel.Visible = False
        MemberOfPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = True
        SecurityPanel.Visible = False
    End Sub

    Private Sub ObjectToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjectToolStripButton.Click
        GeneralPanel.Visible = False
        ObjectPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = True
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    Private Sub SecurityToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecurityToolStripButton.Click
        ' primera is True while the loading block below runs and is set back to False when that
        ' block finishes; if PrimeraSeguridad is already False, primera stays True after this
        ' handler.
        primera = True
        ' The loading block runs only once because PrimeraSeguridad is cleared at its end, so
        ' later clicks just switch to the security panel and keep the columns and rows already
        ' added.
        If PrimeraSeguridad Then
            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            Dim DN As String = GenericClass.GetDN(Usuario)
            Dim localItem As ListViewItem
            UsersGroupsListView.ShowItemToolTips = True
            UsersGroupsListView.View = View.Details
            ' Clear removes the columns as well as the items, which is why the single unnamed
            ' 380-pixel column is added back right after.
            UsersGroupsListView.Clear()
            UsersGroupsListView.Columns.Add("", 380, HorizontalAlignment.Left)
            Try
                Dim ObjetosRevisar As Collections.Generic.IList(Of String)
                ' Each string in the returned list becomes one row. If the call throws, the error
                ' is shown, appended to the Log file under the application directory, and the
                ' handler carries on with whatever rows were added.
                ObjetosRevisar = MailClass.GetDaclNamesNT(Usuario)
                For i As Integer = 0 To ObjetosRevisar.Count - 1
                    localItem = New ListViewItem(ObjetosRevisar(i).ToString)
                    UsersGroupsListView.Items.Add(localItem)
                Next
            Catch ex As Exception
                MsgBox("Error al obtener los objetos con permisos sobre el usuario " & ex.Message)
                Dim detalles_del_error As String = vbCrLf & _
                                        "Error al obtener los objetos con permisos sobre el usuario de " & Usuario & ex.Message
                GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", detalles_del_error, False, MessageBoxIcon.Asterisk)
                GeneralPanel.Visible = False
                SecurityPanel.Dock = DockStyle.Fill
                AccountPanel.Visible = False
                ProfilePanel.Visible = False
                ExchGneralPanel.Visible = False
                EchMailPanel.Visible = False
                EchGenFeaturesPanel.Visible = False
                ExchAdvFeaturesPanel.Visible = False
                ObjectPanel.Visible = False
                MemberOfPanel.Visible = False
                SecurityPanel.Visible = True
            End Try


            ' Setting Sorting after the rows exist re-sorts them in ascending order, so Items(0)
            ' used below is the alphabetically first name, not the first one returned.
            UsersGroupsListView.Sorting = SortOrder.Ascending
            ' The Allow and Deny cells are drawn in Wingdings, so the character codes written into
            ' them appear as symbols rather than letters.
            Dim fuente_objetos_bajos As New Font("Wingdings", 12, FontStyle.Regular)
            PermisListView.Columns.Add("Permiso", 280, HorizontalAlignment.Left)
            PermisListView.Columns.Add("Allow", 50, HorizontalAlignment.Center)
            PermisListView.Columns.Add("Deny", 50, HorizontalAlignment.Center)

            ' The 28 labels (indices 0 to 27) are both the visible row text and the permission
            ' name passed to GetAcePermissionUserNT, so editing a label also changes what is
            ' queried.
            Dim Permisos(27) As String
            Permisos(0) = "Control total"
            Permisos(1) = "Lectura"
            Permisos(2) = "Escritura"
            Permisos(3) = "Crear todos los objetos hijo"
            Permisos(4) = "Eliminar todos los objetos hijo"
            Permisos(5) = "Permiso de autenticarse"
            Permisos(6) = "cambio Password"
            Permisos(7) = "Recibir como"
            Permisos(8) = "Reset password"
            Permisos(9) = "Enviar como"
            Permisos(10) = "Lectura de restricciones de la cuenta"
            Permisos(11) = "Escritura de restricciones de la cuenta"
            Permisos(12) = "Lectura de información general"
            Permisos(13) = "Escritura de información general"
            Permisos(14) = "Lectura de miembros de grupo"
            Permisos(15) = "Escritura de miembros de grupo"
            Permisos(16) = "Lectura de información  de Logon"
            Permisos(17) = "Escritura de información  de Logon"
            Permisos(18) = "Lectura de información  personal"
            Permisos(19) = "Escritura de información  personal"
            Permisos(20) = "Lectura de opciones de teléfono y correo"
            Permisos(21) = "Escritura de opciones de teléfono y correo"
            Permisos(22) = "Lectura de información pública"
            Permisos(23) = "Escritura de información pública"
            Permisos(24) = "Lectura de información de acceso remoto"
            Permisos(25) = "Escritura de información de acceso remoto"
            Permisos(26) = "Lectura de información Web"
            Permisos(27) = "Escritura de información Web"

            With PermisListView
                For b = 0 To 27
                    .Items.Add(Permisos(b))
                    ' UseItemStyleForSubItems is turned off so the font and colour set on subitems
                    ' 1 and 2 take effect instead of the row's own style.
                    .Items(b).UseItemStyleForSubItems = False
                    ' The Allow cell starts as Chr(254) and the Deny cell as Chr(168); later the
                    ' same two codes mark a permission as set and unset.
                    .Items(b).SubItems.Add(Chr(254))
                    .Items(b).SubItems.Add(Chr(168))
                    .Items(b).SubItems(1).ForeColor = Color.Black
                    .Items(b).SubItems(1).Font = fuente_objetos_bajos
                    .Items(b).SubItems(2).ForeColor = Color.Black
                    .Items(b).SubItems(2).Font = fuente_objetos_bajos

                    ' Each ReDim without Preserve discards the previous array, so after the last
                    ' pass bOWCheck has 28 default-valued elements, one per permission row.
                    ReDim bOWCheck(b)
                Next
            End With

            ' Nothing is queried when the principal list is empty, for example after the first Try
            ' failed; PermisListView then keeps the initial marks set above.
            If UsersGroupsListView.Items.Count > 0 Then
                ' c is not assigned anywhere in this method, so it stays 0, and every query plus
                ' the stored P refer to the first row of UsersGroupsListView.
                Dim c As Integer
                ' pp holds one allowDeny per permission row; a row whose query throws keeps the
                ' structure's default values.
                Dim pp(27) As allowDeny
                Dim ppp() As Boolean
                Dim P As Permissions
                For b = 0 To 27
                    Try
                        ' The returned array is read by position: 0 sets allow, 1 sets deny, 2
                        ' sets fijoA and 3 sets fijoD. For example, {True, False, True, False}
                        ' gives an allowed, not denied row with fijoA set.
                        ppp = MailClass.GetAcePermissionUserNT(UsersGroupsListView.Items(c).Text, DN, PermisListView.Items(b).SubItems(0).Text)
                        pp(b).fijoA = ppp(2)
                        pp(b).fijoD = ppp(3)
                        If ppp(0) Then
                            pp(b).allow = True
                        Else
                            pp(b).allow = False
                        End If
                        If ppp(1) Then
                            pp(b).deny = True
                            ' Continue For skips the line that would reset deny, so deny ends True
                            ' exactly when ppp(1) is True.
                            Continue For
                        End If
                        pp(b).deny = False
                    Catch ex As Exception
                        ' The loop continues after the message, so a principal whose every query
                        ' fails produces up to 28 message boxes, one per row.
                        MsgBox("Error al obtener el permiso " & PermisListView.Items(b).SubItems(0).Text & "sobre el usuario " & DN & " de " & UsersGroupsListView.Items(c).Text & ex.Message)
                        GeneralPanel.Visible = False
                        SecurityPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = True
                    End Try
                Next

                P.perms = pp
                P.modificado = False
                P.usuario = UsersGroupsListView.Items(c).Text
                TodosPermisos.Add(P)
                UGNameLabel.Text = TodosPermisos(0).usuario
                For b = 0 To 27
                    ' Each cell shows Chr(254) when its flag is True and Chr(168) when it is
                    ' False. A set Allow cell turns dark grey when fijoA is True and a set Deny
                    ' cell when fijoD is True; all other cells are black.
                    If TodosPermisos(0).perms(b).allow Then
                        PermisListView.Items(b).SubItems(1).Text = Chr(254)
                        If TodosPermisos(0).perms(b).fijoA Then
                            PermisListView.Items(b).SubItems(1).ForeColor = System.Drawing.Color.DarkGray
                        Else
                            PermisListView.Items(b).SubItems(1).ForeColor = System.Drawing.Color.Black
                        End If
                    Else
                        PermisListView.Items(b).SubItems(1).Text = Chr(168)
                        PermisListView.Items(b).SubItems(1).ForeColor = System.Drawing.Color.Black
                    End If
                    If TodosPermisos(0).perms(b).deny Then
                        PermisListView.Items(b).SubItems(2).Text = Chr(254)
                        If TodosPermisos(0).perms(b).fijoD Then
                            PermisListView.Items(b).SubItems(2).ForeColor = System.Drawing.Color.DarkGray
                        Else
                            PermisListView.Items(b).SubItems(2).ForeColor = System.Drawing.Color.Black
                        End If
                    Else
                        PermisListView.Items(b).SubItems(2).Text = Chr(168)
                        PermisListView.Items(b).SubItems(2).ForeColor = System.Drawing.Color.Black
                    End If
                Next
            End If
            primera = False
            PrimeraSeguridad = False
            ' The default cursor is restored only at the end of the loading block; on later visits
            ' the cursor is never changed to the wait cursor.
            Me.Cursor = Windows.Forms.Cursors.Default
        End If
        ' This switch runs on every click, whether or not the loading block ran, so the security
        ' page is shown even after an error above.
        GeneralPanel.Visible = False
        SecurityPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = True
    End Sub
#End Region

#Region "Botonera menu de Exchange"
    ''' <summary>
    ''' The Exchange menu handlers use the same show-one-hide-the-rest pattern as the general
    ''' toolbar.
    ''' </summary>
    Private Sub CaracteristicasDeExchangeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CaracteristicasDeExchangeToolStripMenuItem.Click
        GeneralPanel.Visible = False
        ExchGneralPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = True
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    Private Sub DireccionesDeCorreoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DireccionesDeCorreoToolStripMenuItem.Click
        GeneralPanel.Visible = False
        EchMailPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = True
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    Private Sub OpcionesGeneralesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpcionesGeneralesToolStripMenuItem.Click
        GeneralPanel.Visible = False
        EchGenFeaturesPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = True
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    ''' <summary>
    ''' When several rows are selected, each pass overwrites the labels, so the last selected row
    ''' decides what is finally shown.
    ''' </summary>
    Private Sub ExchFeaturesListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExchFeaturesListView.SelectedIndexChanged
        Dim item As ListViewItem
        For Each item In ExchFeaturesListView.SelectedItems
            If item.SubItems(1).Text = "Enabled" Then
                If item.SubItems(0).Text = "  Up-To-Date Notifications" Then
                    If ExchFeaturesListView.Items(2).SubItems(1).Text = "Enabled" Then
                        ExchDisableLabel.Enabled = True
                        EchEnableLabel.Enabled = False
                    End If
                Else
                    ExchDisableLabel.Enabled = True
                    EchEnableLabel.Enabled = False
                End If
            End If
            ' This chain sets both labels for every row: "Disabled" enables only EchEnableLabel,
            ' "Enabled" enables only ExchDisableLabel, and any other status text disables both.
            If item.SubItems(1).Text = "Disabled" Then
                EchEnableLabel.Enabled = True
                ExchDisableLabel.Enabled = False
            ElseIf item.SubItems(1).Text = "Enabled" Then
                EchEnableLabel.Enabled = False
                ExchDisableLabel.Enabled = True
            Else
                EchEnableLabel.Enabled = False
                ExchDisableLabel.Enabled = False
            End If

            ' Row names are matched exactly, including their two leading spaces; a row whose text
            ' differs in any way gets the generic prompt from the final Else.
            If item.SubItems(0).Text = "  IMAP4" Then
                ExchDescriptionLabel.Text = "Autoriza al usuario a acceder al buzón con un cliente de email del tipo IMAP4"
            ElseIf item.SubItems(0).Text = "  POP3" Then
                ExchDescriptionLabel.Text = "Autoriza al usuario a acceder al buzón con un cliente de email del tipo POP3"
            ElseIf item.SubItems(0).Text = "  Outlook Web Access" Then
                ExchDescriptionLabel.Text = "Autoriza al usuario a acceder al buzón con un navegador web"
            ElseIf item.SubItems(0).Text = "  Outlook Mobile Access" Then
                ExchDescriptionLabel.Text = "Autoriza al usuario a navegar por el buzón por medio del teléfono movil o cualquier otro dispositivo inalámbrico"
            ElseIf item.SubItems(0).Text = "  User Initiated Synchronization" Then
                ExchDescriptionLabel.Text = "Autoriza al usuario a sincronizarse con el buzón por medio de dispositivos inalámbricos"
            ElseIf item.SubItems(0).Text = "  Up-To-Date Notifications" Then
                ExchDescriptionLabel.Text = "Mantiene los datos del buzón al día en los dispositivos inalámbricos. Requiere habilitar User initiated Synchronization"
            Else
                ExchDescriptionLabel.Text = "Haga click en cualquiera de los elementos para conocer su descripción"
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the advanced Exchange options panel and hides the other nine.
    ''' </summary>
    Private Sub OpcionesAvanzadasToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpcionesAvanzadasToolStripMenuItem.Click
        GeneralPanel.Visible = False
        ExchAdvFeaturesPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = True
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub
#End Region

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Closing the form is the only action in this handler; it calls nothing else in this
        ' class.
        Me.Close()
    End Sub

End Class
