Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The body is the same as the KeyUp handler, so one key press runs it twice. The second run
    ''' finds the trustee already cached and only repaints.
    ''' </summary>
    Private Sub UsersGroupsListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UsersGroupsListView.KeyDown
        Me.Cursor = Cursors.WaitCursor
        Dim UsersGroupSelItems As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        ' The DN is resolved once before the loop and passed as the second argument of every
        ' permission query.
        Dim u As String = UserClass.GetUserDN(Usuario)
        For Each Item As ListViewItem In UsersGroupSelItems
            ' With several items selected, each pass overwrites seleccionado and the label, so the
            ' last selected item is the one left on screen.
            seleccionado = Item.Index
            UGNameLabel.Text = Item.Text
            Dim existe As Boolean = False
            Dim posi As Integer = 0
            ' This is a linear search keyed on the item's display text, and the first match wins.
            ' Two list items with the same text therefore share one cached entry.
            For x As Integer = 0 To TodosPermisos.Count - 1
                If TodosPermisos(x).usuario = Item.Text Then
                    existe = True
                    posi = x
                    Exit For
                End If
            Next
            ' On a cache miss all 28 permissions are read from MailClass once and stored.
            If Not existe Then
                Dim indice As Integer = Item.Index
                ' vectorBool(27) has 28 elements, 0 to 27, matched by index to PermisListView
                ' rows. That list must hold at least 28 rows, each with at least three subitems.
                Dim vectorBool(27) As allowDeny
                For i = 0 To 27
                    Try
                        Dim vector() As Boolean
                        ' Row i's first column supplies the permission name. The returned array is
                        ' read as: 0 allow, 1 deny, 2 fixed-allow, 3 fixed-deny. It must therefore
                        ' have at least four elements.
                        vector = MailClass.GetAcePermissionUserNT(UsersGroupsListView.Items(indice).Text, u, PermisListView.Items(i).SubItems(0).Text)
                        ' fijoA and fijoD do not change whether a box is set. They only choose the
                        ' grey colour when the matching flag is drawn below.
                        vectorBool(i).fijoA = vector(2)
                        vectorBool(i).fijoD = vector(3)
                        If vector(0) = True Then
                            vectorBool(i).allow = True
                        Else
                            vectorBool(i).allow = False
                        End If
                        If vector(1) = True Then
                            vectorBool(i).deny = True

                        Else
                            vectorBool(i).deny = False
                        End If
                    Catch ex As Exception
                        ' After a failure, row i keeps the default structure with all four flags
                        ' False, so it shows as neither allowed nor denied. The loop then goes on
                        ' to the next permission. Each failure also resets the layout so that only
                        ' SecurityPanel is visible, filling the form.
                        MsgBox("Error al obtener el permiso " & PermisListView.Items(i).SubItems(0).Text & "sobre el usuario " & u & " de " & UsersGroupsListView.Items(indice).Text & ex.Message)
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
                ' The entry is cached even when some rows failed. Later selections of this trustee
                ' reuse those False flags without querying again.
                Dim Permiso As New Permissions

                Permiso.perms = vectorBool
                ' modificado starts False for a freshly loaded entry.
                Permiso.modificado = False
                Permiso.usuario = UsersGroupsListView.Items(Item.Index).Text

                TodosPermisos.Add(Permiso)
                ' The new entry was appended, so its position is the last index.
                posi = TodosPermisos.Count - 1
                UGNameLabel.Text = TodosPermisos(posi).usuario
                ' Column 1 shows allow and column 2 shows deny. A set flag gets the Chr(254)
                ' glyph, an unset flag gets Chr(168). A set flag marked fixed is drawn DarkGray,
                ' and everything else is drawn Black. For example, allow True with fijoA True
                ' gives Chr(254) in DarkGray, while allow False with fijoA True gives Chr(168) in
                ' Black.
                For j = 0 To 27
                    If TodosPermisos(posi).perms(j).allow = True Then
                        PermisListView.Items(j).SubItems(1).Text = Chr(254)
                        If TodosPermisos(posi).perms(j).fijoA = True Then
                            PermisListView.Items(j).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(j).SubItems(1).ForeColor = Color.Black
                        End If

                    Else
                        PermisListView.Items(j).SubItems(1).Text = Chr(168)
                        PermisListView.Items(j).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(posi).perms(j).deny = True Then
                        PermisListView.Items(j).SubItems(2).Text = Chr(254)
                        If TodosPermisos(posi).perms(j).fijoD = True Then
                            PermisListView.Items(j).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(j).SubItems(2).ForeColor = Color.Black
                        End If

                    Else
                        PermisListView.Items(j).SubItems(2).Text = Chr(168)
                        PermisListView.Items(j).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            Else
                ' On a cache hit the same painting runs from the stored flags, with no directory
                ' query.
                For j = 0 To 27
                    If TodosPermisos(posi).perms(j).allow = True Then
                        PermisListView.Items(j).SubItems(1).Text = Chr(254)
                        If TodosPermisos(posi).perms(j).fijoA = True Then
                            PermisListView.Items(j).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(j).SubItems(1).ForeColor = Color.Black
                        End If

                    Else
                        PermisListView.Items(j).SubItems(1).Text = Chr(168)
                        PermisListView.Items(j).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(posi).perms(j).deny = True Then
                        PermisListView.Items(j).SubItems(2).Text = Chr(254)
                        If TodosPermisos(posi).perms(j).fijoD = True Then
                            PermisListView.Items(j).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(j).SubItems(2).ForeColor = Color.Black
                        End If

                    Else
                        PermisListView.Items(j).SubItems(2).Text = Chr(168)
                        PermisListView.Items(j).SubItems(2).ForeColor = Color.Black
                    End If
                Next

            End If
        Next
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' This handler mirrors KeyDown line for line. A change to the loading or painting logic has to
    ''' be made in both handlers, or they will disagree.
    ''' </summary>
    Private Sub UsersGroupsListView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UsersGroupsListView.KeyUp
        Me.Cursor = Cursors.WaitCursor
        Dim UsersGroupSelItems As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        Dim u As String = UserClass.GetUserDN(Usuario)
        For Each Item As ListViewItem In UsersGroupSelItems
            seleccionado = Item.Index
            UGNameLabel.Text = Item.Text
            Dim existe As Boolean = False
            Dim posi As Integer = 0
            For x As Integer = 0 To TodosPermisos.Count - 1
                If TodosPermisos(x).usuario = Item.Text Then
                    existe = True
                    posi = x
                    Exit For
                End If
            Next
            ' Same cache-miss path as in KeyDown, and a trustee already loaded by KeyDown is found
            ' here and only repainted.
            If Not existe Then
                Dim indice As Integer = Item.Index
                Dim vectorBool(27) As allowDeny
                For i = 0 To 27
                    Try
                        Dim vector() As Boolean
                        vector = MailClass.GetAcePermissionUserNT(UsersGroupsListView.Items(indice).Text, u, PermisListView.Items(i).SubItems(0).Text)
                        vectorBool(i).fijoA = vector(2)
                        vectorBool(i).fijoD = vector(3)
                        If vector(0) = True Then
                            vectorBool(i).allow = True
                        Else
                            vectorBool(i).allow = False
                        End If
                        If vector(1) = True Then
                            vectorBool(i).deny = True

                        Else
                            vectorBool(i).deny = False
                        End If
                    Catch ex As Exception
                        MsgBox("Error al obtener el permiso " & PermisListView.Items(i).SubItems(0).Text & "sobre el usuario " & u & " de " & UsersGroupsListView.Items(indice).Text & ex.Message)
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
                Dim Permiso As New Permissions

                Permiso.perms = vectorBool
                Permiso.modificado = False
                Permiso.usuario = UsersGroupsListView.Items(Item.Index).Text

                TodosPermisos.Add(Permiso)
                posi = TodosPermisos.Count - 1
                UGNameLabel.Text = TodosPermisos(posi).usuario
                For j = 0 To 27
                    If TodosPermisos(posi).perms(j).allow = True Then
                        PermisListView.Items(j).SubItems(1).Text = Chr(254)
                        If TodosPermisos(posi).perms(j).fijoA = True Then
                            PermisListView.Items(j).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(j).SubItems(1).ForeColor = Color.Black
                        End If

                    Else
                        PermisListView.Items(j).SubItems(1).Text = Chr(168)
                        PermisListView.Items(j).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(posi).perms(j).deny = True Then
                        PermisListView.Items(j).SubItems(2).Text = Chr(254)
                        If TodosPermisos(posi).perms(j).fijoD = True Then
                            PermisListView.Items(j).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(j).SubItems(2).ForeColor = Color.Black
                        End If

                    Else
                        PermisListView.Items(j).SubItems(2).Text = Chr(168)
                        PermisListView.Items(j).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            Else
                For j = 0 To 27
                    If TodosPermisos(posi).perms(j).allow = True Then
                        PermisListView.Items(j).SubItems(1).Text = Chr(254)
                        If TodosPermisos(posi).perms(j).fijoA = True Then
                            PermisListView.Items(j).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(j).SubItems(1).ForeColor = Color.Black
                        End If

                    Else
                        PermisListView.Items(j).SubItems(1).Text = Chr(168)
                        PermisListView.Items(j).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(posi).perms(j).deny = True Then
                        PermisListView.Items(j).SubItems(2).Text = Chr(254)
                        If TodosPermisos(posi).perms(j).fijoD = True Then
                            PermisListView.Items(j).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(j).SubItems(2).ForeColor = Color.Black
                        End If

                    Else
                        PermisListView.Items(j).SubItems(2).Text = Chr(168)
                        PermisListView.Items(j).SubItems(2).ForeColor = Color.Black
                    End If
                Next

            End If
        Next
        Me.Cursor = Cursors.Default

    End Sub

    Private Structure MyCell
        Public Row As Integer
        Public Col As Integer
    End Structure
    ''' <summary>
    ''' Each Permissions value is one trustee's cached entry. perms holds 28 allowDeny values
    ''' indexed like the PermisListView rows, and usuario is the lookup key compared against list
    ''' item text.
    ''' </summary>
    Private Structure Permissions
        Public perms() As allowDeny
        Public usuario As String
        Public modificado As Boolean
    End Structure
    ''' <summary>
    ''' allow and deny give the displayed state. fijoA and fijoD mark a set allow or deny as fixed,
    ''' which only affects its colour.
    ''' </summary>
    Private Structure allowDeny
        Public allow As Boolean
        Public deny As Boolean
        Public fijoA As Boolean
        Public fijoD As Boolean
    End Structure

    ''' <summary>
    ''' ComImport with this GUID lets an ADSI 64-bit value be cast to this interface and read as two
    ''' signed 32-bit halves. The full value is HighPart × 2^32 plus LowPart taken as unsigned. For
    ''' example, HighPart 1 and LowPart -1 give 4294967296 + 4294967295 = 8589934591.
    ''' </summary>
    <System.Runtime.InteropServices.ComImportAttribute(), _
    System.Runtime.InteropServices.GuidAttribute("9068270b-0939-11D1-8be1-00c04fd8d503")> _
    Public Interface IADsLargeInteger
        Property HighPart() As Integer
        Property LowPart() As Integer
    End Interface

    ''' <summary>
    ''' Only the checked transition switches to the local path. When this button becomes unchecked,
    ''' the handler just enables the three buttons.
    ''' </summary>
    Private Sub LocalPathRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LocalPathRadioButton.CheckedChanged
        If Not primera Then
            If LocalPathRadioButton.Checked = True Then
                HlocPathTextBox.Enabled = True
                HConnectPath = False
                Hlocpath = True
                ' The connect-path controls are emptied and disabled so only the local path box
                ' can be edited.
                HConnComboBox1.Text = ""
                HConnComboBox1.Enabled = False
                TextBox3.Enabled = False
                ' If TextBox3 held text, clearing it raises TextBox3_TextChanged, and that handler
                ' sets HConnectPath to True, so the flag is cleared again afterwards.
                TextBox3.Text = ""
                HConnectPath = False

            End If
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Any text change sets the flag, including a change to an empty string.
    ''' </summary>
    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        If Not primera Then
            HConnectPath = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the whole string matches the pattern. tipo "local" picks the first
    ''' pattern, and any other value, including Nothing, picks the second.
    ''' </summary>
    Private Function AddressCheck(ByVal Address As String, ByVal tipo As String) As Boolean
        Dim coincidencia As System.Text.RegularExpressions.Match
        Dim patron As String
        If tipo = "local" Then
            ' The string must be an uppercase drive letter and a colon, then one or more segments.
            ' Each segment is a backslash followed by letters and digits, where a single space is
            ' allowed only just before a letter or digit. "C:\Users\Docs" and "D:\My Docs" match.
            ' "c:\x", "C:\", "C:\a.b", "C:\a\" and "C:\a  b" do not.
            patron = "^[A-Z]:(\\([A-Za-z0-9]|\ [A-Za-z0-9])+)+$"
        Else
            ' The same segments are required, but after an extra backslash right after the colon.
            ' "Z:\\srv\share" matches, while "Z:\srv" fails.
            patron = "^[A-Z]:\\(\\([A-Za-z0-9]|\ [A-Za-z0-9])+)+$"
        End If


        ' If Address is Nothing, Regex.Match throws ArgumentNullException instead of returning
        ' False.
        coincidencia = System.Text.RegularExpressions.Regex.Match(Address, patron)
        If coincidencia.Success Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Like the other field handlers, this ignores changes while primera is True and otherwise
    ''' marks the form as edited by enabling Accept, Cancel and Apply.
    ''' </summary>
    Private Sub DescriptionTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescriptionTextBox.TextChanged
        If Not primera Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub OfficeTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OfficeTextBox.TextChanged
        If Not primera Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Setting Handled drops the typed character. Control characters such as Backspace get through
    ''' so editing keys still work. Char.IsNumber accepts any Unicode numeric character, not only 0
    ''' to 9.
    ''' </summary>
    Private Sub TelephoneTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TelephoneTextBox.KeyPress
        If Not (Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Fires for every accepted keystroke, so each digit re-enables the buttons.
    ''' </summary>
    Private Sub TelephoneTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TelephoneTextBox.TextChanged
        If Not primera Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike the telephone box, the web box has no key filter, so any text is accepted.
    ''' </summary>
    Private Sub WebTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebTextBox.TextChanged
        If Not primera Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

End Class
