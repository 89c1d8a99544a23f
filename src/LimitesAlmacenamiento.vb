''' <summary>
''' Shows one user's mailbox storage limits and writes any changes back through MailClass and
''' UserClass. LoadUser supplies the user name first. Load then reads the distinguished name, the
''' use-defaults flag and, when defaults are off, the three quotas (warning, send-denied and
''' send-and-receive-denied) into paired check boxes and numeric text boxes. The click handlers keep
''' four Boolean fields in step with the user's choices and enable Accept on any change.
''' AcceptButton_Click uses those fields to set or clear each quota and write a log entry, and
''' closes the form only when nothing failed.
''' </summary>
Public Class LimitesAlmacenamiento

    ''' <summary>
    ''' User name given to LoadUser; used for every UserClass read and clear.
    ''' </summary>
    Private Usuario As String
    ''' <summary>
    ''' True only while Load runs, so the handlers below ignore events raised by Load's own Text
    ''' assignments.
    ''' </summary>
    Private primero As Boolean
    ''' <summary>
    ''' Distinguished name read at Load; every MailClass setter is addressed by it rather than by
    ''' Usuario.
    ''' </summary>
    Private UDN As String
    ''' <summary>
    ''' defaultLimits marks that the default check box was clicked at all. The others start set for
    ''' each limit Load found and then follow the last click on their own check box.
    ''' AcceptButton_Click decides from them what to write or clear.
    ''' </summary>
    Private defaultLimits As Boolean = False
    Private deniedSendLimit As Boolean = False
    Private deniedSendRecieveLimit As Boolean = False
    Private warningIssue As Boolean = False

    ''' <summary>
    ''' Must run before the form is shown, because Load reads all its data through Usuario.
    ''' </summary>
    Friend Sub LoadUser(ByVal User As String)
        Usuario = User
    End Sub

    ''' <summary>
    ''' Each read sits in its own Try, so one failed property still lets the others load. Its
    ''' message is shown at once and added to LOG, and the log file is written only if at least one
    ''' read failed.
    ''' </summary>
    Private Sub LimitesAlmacenamiento_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ERROR_ As Boolean = False
        primero = True
        Dim LOG As String
        Try
            UDN = UserClass.GetUserProperty(Usuario, "distinguishedName")
        Catch ex As Exception
            MsgBox("Error al obtener el dato que establece la dirección del usuario " & ex.Message)
            LOG = LOG & vbNewLine & "Error al obtener el dato que establece la dirección del usuario " & Usuario & ex.Message
            ERROR_ = True
        End Try
        Try
            DefaultLimitsCheckBox.Checked = UserClass.GetUserPropertyBool(Usuario, "mDBUseDefaults")
        Catch ex As Exception
            MsgBox("Error al obtener el dato que establece si los límites para el buzón de correo utilizados son los establecidos por defecto para el usuario " & ex.Message)
            LOG = LOG & vbNewLine & "Error al obtener el dato que establece si los límites para el buzón de correo utilizados son los establecidos por defecto para el usuario " & Usuario & ex.Message
            ERROR_ = True
        End Try


        ' All text boxes start disabled; only limits found below are enabled again, so with
        ' defaults on every box stays empty and locked.
        WarningIssueTextBox.Enabled = False
        DeniedSendLimitTextBox.Enabled = False
        DeniedSendRecieveLimitTextBox.Enabled = False

        ' Defaults on: the three limit check boxes are locked, and their flags stay False as
        ' initialised.
        If DefaultLimitsCheckBox.Checked Then
            WarningIssueCheckBox.Enabled = False
            DeniedSendLimitCheckBox.Enabled = False
            DeniedSendReciveLimitCheckBox.Enabled = False
        Else
            Try
                ' A result equal to Nothing (zero for a numeric result) counts as no limit and
                ' leaves the pair off. For example, a stored 512000 checks the box, sets
                ' warningIssue and shows "512000", which Accept would write back unchanged.
                If UserClass.GetUserPropertyInteger(Usuario, "mDBStorageQuota") <> Nothing Then
                    WarningIssueCheckBox.Enabled = True
                    WarningIssueTextBox.Enabled = True
                    WarningIssueCheckBox.Checked = True
                    warningIssue = True
                    WarningIssueTextBox.Text = UserClass.GetUserPropertyInteger(Usuario, "mDBStorageQuota").ToString
                End If
            Catch ex As Exception
                MsgBox("Error al obtener el dato que establece el límite para el buzón de correo en el que salta la alarma por excesiva carga para el usuario " & ex.Message)
                LOG = LOG & vbNewLine & "Error al obtener el dato que establece el límite para el buzón de correo en el que salta la alarma por excesiva carga para el usuario " & Usuario & ex.Message
                ERROR_ = True
            End Try


            Try
                ' Same pattern for the send-denied quota, driving deniedSendLimit.
                If UserClass.GetUserPropertyInteger(Usuario, "mDBOverQuotaLimit") <> Nothing Then
                    DeniedSendLimitCheckBox.Enabled = True
                    DeniedSendLimitTextBox.Enabled = True
                    DeniedSendLimitCheckBox.Checked = True
                    deniedSendLimit = True
                    DeniedSendLimitTextBox.Text = UserClass.GetUserPropertyInteger(Usuario, "mDBOverQuotaLimit").ToString
                End If
            Catch ex As Exception
                MsgBox("Error al obtener el dato que establece el límite para el buzón de correo en el que se prohibe el envío por excesiva carga para el usuario " & ex.Message)
                LOG = LOG & vbNewLine & "Error al obtener el dato que establece el límite para el buzón de correo en el que se prohibe el envío por excesiva carga para el usuario " & Usuario & ex.Message
                ERROR_ = True
            End Try

            Try
                ' Same pattern for the send-and-receive-denied quota, driving
                ' deniedSendRecieveLimit.
                If UserClass.GetUserPropertyInteger(Usuario, "mDBOverHardQuotaLimit") <> Nothing Then
                    DeniedSendRecieveLimitTextBox.Enabled = True
                    DeniedSendReciveLimitCheckBox.Enabled = True
                    DeniedSendRecieveLimitTextBox.Text = UserClass.GetUserPropertyInteger(Usuario, "mDBOverHardQuotaLimit").ToString
                    DeniedSendReciveLimitCheckBox.Checked = True
                    deniedSendRecieveLimit = True
                End If
            Catch ex As Exception
                MsgBox("Error al obtener el dato que establece el límite para el buzón de correo en el que se prohibe el envío y recepción por excesiva carga para el usuario " & ex.Message)
                LOG = LOG & vbNewLine & "Error al obtener el dato que establece el límite para el buzón de correo en el que se prohibe el envío y recepción por excesiva carga para el usuario " & Usuario & ex.Message
                ERROR_ = True
            End Try
        End If

        ' Nothing is logged when every read succeeded.
        If ERROR_ Then
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", LOG, False, MessageBoxIcon.Information)
        End If
        ' From here on, TextChanged and Click events count as user edits.
        primero = False
        ' Accept starts disabled, so the form can only save after the user changes something.
        AcceptButton.Enabled = False
        CancelButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Checking the box empties and locks all three pairs; unchecking only unlocks the check boxes,
    ''' leaving them unchecked and the text boxes disabled. The limit flags are not reset here.
    ''' AcceptButton_Click clears them when the box is checked, so a limit found at Load still
    ''' counts as on after the box is checked and unchecked again.
    ''' </summary>
    Private Sub DefaultLimitsCheckBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefaultLimitsCheckBox.Click
        If primero = False Then
            If DefaultLimitsCheckBox.Checked Then

                WarningIssueTextBox.Enabled = False
                WarningIssueTextBox.Text = ""
                DeniedSendLimitTextBox.Enabled = False
                DeniedSendLimitTextBox.Text = ""
                DeniedSendRecieveLimitTextBox.Enabled = False
                DeniedSendRecieveLimitTextBox.Text = ""

                WarningIssueCheckBox.Enabled = False
                WarningIssueCheckBox.Checked = False
                DeniedSendLimitCheckBox.Enabled = False
                DeniedSendLimitCheckBox.Checked = False
                DeniedSendReciveLimitCheckBox.Enabled = False
                DeniedSendReciveLimitCheckBox.Checked = False

            Else
                WarningIssueCheckBox.Enabled = True
                DeniedSendLimitCheckBox.Enabled = True
                DeniedSendReciveLimitCheckBox.Enabled = True

            End If
            AcceptButton.Enabled = True
            ' Stays True once set, even if the box ends up back at its loaded state, so Accept
            ' then rewrites the use-defaults setting.
            defaultLimits = True
        End If
    End Sub

    ''' <summary>
    ''' Unchecking empties the text box. Checking only unlocks it, so the user must type a value or
    ''' Accept will refuse this limit.
    ''' </summary>
    Private Sub DeniedSendLimitCheckBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeniedSendLimitCheckBox.Click
        If primero = False Then
            If DeniedSendLimitCheckBox.Checked Then
                DeniedSendLimitTextBox.Enabled = True

                AcceptButton.Enabled = True
                deniedSendLimit = True
            Else
                DeniedSendLimitTextBox.Enabled = False
                DeniedSendLimitTextBox.Text = ""

                AcceptButton.Enabled = True
                deniedSendLimit = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same enable/clear behaviour as the send-limit pair, for the send-and-receive limit.
    ''' </summary>
    Private Sub DeniedSendReciveLimitCheckBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeniedSendReciveLimitCheckBox.Click
        If primero = False Then
            If DeniedSendReciveLimitCheckBox.Checked Then
                DeniedSendRecieveLimitTextBox.Enabled = True
                AcceptButton.Enabled = True
                deniedSendRecieveLimit = True
            Else
                DeniedSendRecieveLimitTextBox.Enabled = False
                DeniedSendRecieveLimitTextBox.Text = ""
                deniedSendRecieveLimit = False
                AcceptButton.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same enable/clear behaviour as the other pairs, for the warning limit.
    ''' </summary>
    Private Sub WarningIssueCheckBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WarningIssueCheckBox.Click
        If primero = False Then
            If WarningIssueCheckBox.Checked Then
                WarningIssueTextBox.Enabled = True
                AcceptButton.Enabled = True
                warningIssue = True
            Else
                warningIssue = False
                WarningIssueTextBox.Enabled = False
                WarningIssueTextBox.Text = ""
                AcceptButton.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clicking into the box enables Accept even when no text changes.
    ''' </summary>
    Private Sub WarningIssueTextBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WarningIssueTextBox.Click
        If primero = False Then
            AcceptButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Swallows every key that is neither a numeric character nor a control key such as Backspace.
    ''' The three text boxes share this rule, so CInt in AcceptButton_Click normally gets digits
    ''' only.
    ''' </summary>
    Private Sub WarningIssueTextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles WarningIssueTextBox.KeyPress
        If Not (Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike WarningIssueTextBox_Click, this has no primero check; Load raises no clicks, so the
    ''' result is the same.
    ''' </summary>
    Private Sub DeniedSendLimitTextBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeniedSendLimitTextBox.Click

        AcceptButton.Enabled = True
    End Sub

    Private Sub DeniedSendLimitTextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DeniedSendLimitTextBox.KeyPress
        If Not (Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub DeniedSendRecieveLimitTextBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeniedSendRecieveLimitTextBox.Click
        AcceptButton.Enabled = True
    End Sub

    Private Sub DeniedSendRecieveLimitTextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DeniedSendRecieveLimitTextBox.KeyPress
        If Not (Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs in a fixed order: the use-defaults setting first, then warning, send and
    ''' send-and-receive limits. A limit whose flag is set is written from its text box, and any
    ''' other limit has its property cleared. Each step is attempted even after an earlier one
    ''' failed, and nothing already written is rolled back.
    ''' </summary>
    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim ERROR_ As Boolean = False
            ' The log entry is always written at the end, whether or not any step failed.
            Dim LOG As String = "-------Límites Almacenamiento-------" & vbNewLine & "Dentro de Propiedades Usuario"
            LOG = LOG & vbNewLine & "Dueño del buzón:" & Usuario
            ' The use-defaults setting is written only when the user clicked its box. If the box
            ' was checked at Load and never clicked, the flags are still False from Load, so all
            ' three quotas are cleared below.
            If defaultLimits = True Then
                If DefaultLimitsCheckBox.Checked Then
                    LOG = LOG & vbNewLine & "Establecer límites por defecto" & Usuario
                    Try
                        MailClass.SetUseMDBDefaults(UDN, True)
                    Catch ex As Exception
                        MsgBox("Error al establecer los límites del buzón como los límites por defecto " & ex.Message)
                        LOG = LOG & vbNewLine & "Error: al establecer los límites del buzón como los límites por defecto " & ex.Message
                        ERROR_ = True
                    End Try
                    ' Turning defaults on forces all three limits into the clear branches below,
                    ' so no custom quota survives.
                    deniedSendLimit = False
                    warningIssue = False
                    deniedSendRecieveLimit = False
                Else
                    LOG = LOG & vbNewLine & "Quitar límites por defecto" & Usuario
                    Try
                        MailClass.SetUseMDBDefaults(UDN, False)
                    Catch ex As Exception
                        MsgBox("Error al establecer los límites del buzón como los límites por defecto " & ex.Message)
                        LOG = LOG & vbNewLine & "Error: al establecer los límites del buzón como los límites por defecto " & ex.Message
                        ERROR_ = True
                    End Try

                End If
            End If
            ' An enabled limit with an empty box shows a prompt and marks an error without writing
            ' anything, which keeps the form open. A disabled limit is cleared by user name
            ' through UserClass, not by UDN.
            If warningIssue Then
                If WarningIssueTextBox.Text = "" Then
                    MsgBox("Establece el tamaño en KB a partir del cual sonará la alarma")
                    ERROR_ = True

                Else
                    LOG = LOG & vbNewLine & "límite de KB que una vez superado provocara que suene la alarma" & WarningIssueTextBox.Text
                    Try
                        ' CInt accepts the digit-only text from KeyPress; a number too large for
                        ' Integer throws, and the Try catch records it like any other write error.
                        MailClass.SetWarningLimit(UDN, CInt(WarningIssueTextBox.Text))
                    Catch ex As Exception
                        MsgBox("Error al establecer el valor de almacenamiento del buzón que una vez sobrepasado hace saltar un aviso " & ex.Message)
                        LOG = LOG & vbNewLine & "Error: al establecer el valor de almacenamiento del buzón que una vez sobrepasado hace saltar un aviso " & ex.Message
                        ERROR_ = True
                    End Try

                End If
            Else
                ' Runs even if the property was never set, for example after turning defaults on.
                UserClass.ClearUserProperty(Usuario, "mDBStorageQuota")
            End If
            ' Same set-or-clear rule for the send-denied quota: for example, unchecking its box
            ' leaves deniedSendLimit False, so mDBOverQuotaLimit is cleared.
            If deniedSendLimit Then
                If DeniedSendLimitTextBox.Text = "" Then
                    MsgBox("Establece el máximo en KB para envío")
                    ERROR_ = True
                Else
                    LOG = LOG & vbNewLine & "límite de KB para envío" & DeniedSendLimitTextBox.Text
                    Try
                        MailClass.SetDeniedSendLimit(UDN, CInt(DeniedSendLimitTextBox.Text))
                    Catch ex As Exception
                        MsgBox("Error al establecer el valor de almacenamiento máximo, en el envío, del buzón : " & ex.Message)
                        LOG = LOG & vbNewLine & "Error: al establecer el valor de almacenamiento máximo, en el envío, del buzón : " & ex.Message
                        ERROR_ = True
                    End Try

                End If
            Else
                UserClass.ClearUserProperty(Usuario, "mDBOverQuotaLimit")
            End If
            ' Same set-or-clear rule for the send-and-receive-denied quota.
            If deniedSendRecieveLimit Then
                If DeniedSendRecieveLimitTextBox.Text = "" Then
                    MsgBox("Establece el máximo en KB para envío y recepción")
                    ERROR_ = True
                Else
                    LOG = LOG & vbNewLine & "límite de KB para envío y recepción" & DeniedSendRecieveLimitTextBox.Text
                    Try
                        MailClass.SetDeniedSendAndReceiveLimit(UDN, CInt(DeniedSendRecieveLimitTextBox.Text))
                    Catch ex As Exception
                        MsgBox("Error al establecer el valor de almacenamiento máximo, en el envío y la recepción, del buzón : " & ex.Message)
                        LOG = LOG & vbNewLine & "Error: al establecer el valor de almacenamiento máximo, en el envío y la recepción, del buzón : " & ex.Message
                        ERROR_ = True
                    End Try

                End If
            Else
                UserClass.ClearUserProperty(Usuario, "mDBOverHardQuotaLimit")
            End If
            ' The cursor is restored before logging, so it is back to normal while any error
            ' prompt is open.
            Me.Cursor = Cursors.Default
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", LOG, False, MessageBoxIcon.Information)
            ' On any error the form stays open with Accept still enabled; pressing it again
            ' replays every step, not just the one that failed.
            If ERROR_ = False Then
                Me.Close()
            End If
        Catch ex As Exception
            ' An exception outside the inner Try blocks is logged, and the following End statement
            ' then terminates the whole application.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try

    End Sub

    ''' <summary>
    ''' These TextChanged handlers enable Accept for typed edits; primero stops Load's own Text
    ''' assignments from doing so.
    ''' </summary>
    Private Sub DeniedSendLimitTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeniedSendLimitTextBox.TextChanged
        If primero = False Then
            AcceptButton.Enabled = True
        End If
    End Sub

    Private Sub DeniedSendRecieveLimitTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeniedSendRecieveLimitTextBox.TextChanged
        If primero = False Then
            AcceptButton.Enabled = True
        End If
    End Sub

    Private Sub WarningIssueTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WarningIssueTextBox.TextChanged
        If primero = False Then
            AcceptButton.Enabled = True
        End If
    End Sub
End Class
