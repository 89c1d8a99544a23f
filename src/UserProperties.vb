' Holds one part of a Windows Forms dialog class: the references to its controls, the fields that
' keep its working state, and its construction and disposal. Disposal releases the designer's
' component container first and then always hands off to the base form. Most controls are declared
' WithEvents, so their events can be wired to handlers through Handles clauses. Most fields are
' private, but a few are Friend or Public. Fields start as Nothing, False, zero, an empty string
' or a new empty list, depending on their initializers.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form is disposed even when disposing the container
        ' throws.
        Try
            ' A false disposing argument means the call came from finalization, so managed
            ' components are left alone. The container can also be Nothing when no component
            ' needed one.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This runs on every path, so the form's own handle and child controls are always
            ' released.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These fields are Friend, so any code in the same assembly can reach these controls directly.
    ''' They hold Nothing until InitializeComponent assigns them.
    ''' </summary>
    Friend WithEvents NewmailButton As System.Windows.Forms.Button
    Friend WithEvents EditmailButton As System.Windows.Forms.Button
    Friend WithEvents EchGenFeaturesPanel As System.Windows.Forms.Panel
    Friend WithEvents DescrGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ExchDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents ObjectPanel As System.Windows.Forms.Panel
    Friend WithEvents ObjModifiedLabel As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents ObjCrateLabel As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ObjClassLabel As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents canonicoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents MemberOfPanel As System.Windows.Forms.Panel
    Friend WithEvents PrimaryGroupMemberOfLabel As System.Windows.Forms.Label
    Friend WithEvents RemoveMemberOfButton As System.Windows.Forms.Button
    Friend WithEvents AddMemberOfButton As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    ''' <summary>
    ''' The line shapes are drawn inside their shape container rather than directly on a panel, so
    ''' each LineShape needs its matching container.
    ''' </summary>
    Friend WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents ExchAdvFeaturesPanel As System.Windows.Forms.Panel
    Friend WithEvents AdministrativeGroupLabel As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents MailboxRightsButton As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ALtaPX400CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents HideEchCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SimpleDisplayNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ObjUSNOriginalLabel As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents ObjUSNActualLabel As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents DNILabel As System.Windows.Forms.Label
    Friend WithEvents LogonDomainTextBox As System.Windows.Forms.TextBox
    Friend WithEvents emailListView As System.Windows.Forms.ListView
    Friend WithEvents ExchFeaturesListView As System.Windows.Forms.ListView
    Friend WithEvents GroupsListView As System.Windows.Forms.ListView
    Friend WithEvents WhenCreatedLabel As System.Windows.Forms.Label
    Friend WithEvents WhenChangedLabel As System.Windows.Forms.Label
    Friend WithEvents uSNChangedLabel As System.Windows.Forms.Label
    Friend WithEvents uSNCreatedLabel As System.Windows.Forms.Label
    Friend WithEvents SecurityToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SecurityPanel As System.Windows.Forms.Panel
    Friend WithEvents UGNameLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PermisListView As System.Windows.Forms.ListView
    Friend WithEvents AddPButton As System.Windows.Forms.Button
    Friend WithEvents RemovePButton As System.Windows.Forms.Button
    Friend WithEvents UsersGroupsListView As System.Windows.Forms.ListView
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ShapeContainer3 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape3 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents ExchDisableLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents EchEnableLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents DisplayNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WebTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents TelephoneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents OfficeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label

#Region "Declare variables"
    ''' <summary>
    ''' A Dim at class level is private to the class, the same as the Private fields around it. This
    ''' string starts as Nothing because it has no initializer.
    ''' </summary>
    Dim Usuario As String
    ''' <summary>
    ''' These four strings start as empty strings, so they can be compared or concatenated before
    ''' they are first assigned.
    ''' </summary>
    Private GrupoN As String = ""
    Private GrupoA As String = ""
    Private NType As String = ""
    Private Nmail As String = ""
    ''' <summary>
    ''' This array stays Nothing until it is assigned or sized with ReDim, so reading its Length
    ''' before then throws.
    ''' </summary>
    Private removeGroups() As String
    Private TempNode As ListViewItem


    Private tieneMAilbox As Boolean = False

    ''' <summary>
    ''' None of these strings has an initializer, so each one is Nothing rather than an empty string
    ''' until it is assigned.
    ''' </summary>
    Private firstname, lastname, fullname, displayname, emailG, logonname, domain, logonN, logonDom As String
    Private office, description, telephone, web As String
    ''' <summary>
    ''' These flags are set to False explicitly, which is also the Boolean default.
    ''' </summary>
    Private deshabilitada As Boolean = False
    Private passNoexpira As Boolean = False
    Private locked As Boolean = False
    Private chpassnextlog As Boolean = False
    Private denychpass As Boolean = False
    Private expira As Boolean = False
    Private datechange As Boolean = False
    Private perfilpath As Boolean = False
    Private scriptpath As Boolean = False
    Private Hlocpath As Boolean = False
    Private HConnectPath As Boolean = False
    Private aliasEx As String
    Private emaillistchange As Boolean = False
    Private ExchOpGchange As Boolean = False
    Private displayNameP As String
    Private downgradeX400 As Boolean = False
    Private hidefromadress As Boolean = False

    Private groupslviewchanged As Boolean = False
    ''' <summary>
    ''' Of the Boolean flags shown, this one and PrimeraSeguridad are the only ones whose start
    ''' value is not False.
    ''' </summary>
    Private primera As Boolean = True
    Private groupsToRemove As Boolean = False

    ''' <summary>
    ''' Like removeGroups, this array is Nothing until it is given a size.
    ''' </summary>
    Private bOWCheck() As Boolean
    ''' <summary>
    ''' The list is created together with the form, so it starts empty rather than Nothing. Its item
    ''' type is Permissions, nested inside this class.
    ''' </summary>
    Private TodosPermisos As New System.Collections.Generic.List(Of WindowsApplication1.UserProperties.Permissions)
    Private UsuarioToGrant As String
    Dim Objeto As String
    ''' <summary>
    ''' This list is also created eagerly and starts empty.
    ''' </summary>
    Dim UsersToRemove As New System.Collections.Generic.List(Of String)
    ''' <summary>
    ''' Starts at zero.
    ''' </summary>
    Dim seleccionado As Integer = 0
    Private usersremove As Boolean = False
    Private usersadd As Boolean = False

    Private permisChange As Boolean = False
    Private PrimeraSeguridad As Boolean = False

    ''' <summary>
    ''' This field is Public, so any caller can set it on the instance. It is Nothing until that
    ''' happens.
    ''' </summary>
    Public UserDname As String
#End Region

    ''' <summary>
    ''' Field initializers have already run by the time InitializeComponent is called. The controls
    ''' do not exist until InitializeComponent returns, so no control may be touched before this
    ''' call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
