' Partial Windows Forms dialog class that owns its designer component container, declares the
' dialog's controls, and holds per-instance state: strings, pending-removal lists, Boolean change
' flags and group-type constants. Field initializers run first when an instance is created, then
' the constructor calls InitializeComponent to build the controls. Dispose releases the component
' container before handing off to the base form.
Imports System.DirectoryServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' When disposing is False the call comes from finalization, so the managed container
            ' is left alone; it can also be Nothing if no designer components were added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers declared with Handles clauses bind to these controls; they
    ''' stay Nothing until InitializeComponent assigns them.
    ''' </summary>
    Friend WithEvents EditmailButton As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ExchAdvFeaturesPanel As System.Windows.Forms.Panel
    Friend WithEvents DontReportRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ReportOriginatorRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ReportOwnerRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ServerComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents AdministrativeGroupLabel As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents OutOfOfficeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents HideEchCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SimpleDisplayNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ManagedByPanel As System.Windows.Forms.Panel
    Friend WithEvents ChangelistCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents PropertiesButton As System.Windows.Forms.Button
    Friend WithEvents changeButton As System.Windows.Forms.Button
    Friend WithEvents ManagerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ObjectPanel As System.Windows.Forms.Panel
    Friend WithEvents uSNCreatedLabel As System.Windows.Forms.Label
    Friend WithEvents uSNChangedLabel As System.Windows.Forms.Label
    Friend WithEvents WhenChangedLabel As System.Windows.Forms.Label
    Friend WithEvents WhenCreatedLabel As System.Windows.Forms.Label
    Friend WithEvents ObjUSNOriginalLabel As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents ObjUSNActualLabel As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents ObjModifiedLabel As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents ObjCrateLabel As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ObjClassLabel As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents canonicoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents SecurityPanel As System.Windows.Forms.Panel
    Friend WithEvents UGNameLabel As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents PermisListView As System.Windows.Forms.ListView
    Friend WithEvents AddPButton As System.Windows.Forms.Button
    Friend WithEvents RemovePButton As System.Windows.Forms.Button
    Friend WithEvents UsersGroupsListView As System.Windows.Forms.ListView
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents CopyMembersButton As System.Windows.Forms.Button

    ''' <summary>
    ''' These strings start as Nothing, unlike NType and Nmail, which start as empty strings.
    ''' </summary>
    Dim Grupo As String
    Dim Objeto As String
    ''' <summary>
    ''' One list item is created per form instance and is shared by any code that reuses it.
    ''' </summary>
    Dim TempNode As New ListViewItem
    Dim NType As String = ""
    Dim Nmail As String = ""
    ''' <summary>
    ''' Base group-type values are distinct powers of two, so they can be combined with Or without
    ''' overlapping.
    ''' </summary>
    Const Globalgroup As Integer = 2
    Const Domainlocalgroup As Integer = 4
    Const Universalgroup As Integer = 8
    ''' <summary>
    ''' Or with &amp;H80000000 sets the high bit, which makes the Integer negative; for example, 8
    ''' Or &amp;H80000000 gives -2147483640, and SecurityGlobalgroup becomes -2147483646.
    ''' </summary>
    Const SecurityUniversalgroup As Integer = Universalgroup Or &H80000000
    Const SecurityGlobalgroup As Integer = Globalgroup Or &H80000000
    Const SecurityLocalgroup As Integer = Domainlocalgroup Or &H80000000
    ''' <summary>
    ''' Each List is created empty per instance, so adding items never hits a null reference.
    ''' </summary>
    Dim ToRemove As New List(Of String)
    Dim groupsToRemove As Boolean = False
    Dim removeGroups As New List(Of String)
    Dim ObjectsExchGToRemove As Boolean = False
    ''' <summary>
    ''' These arrays are Nothing until assigned or ReDim'd, so indexing them before that throws.
    ''' </summary>
    Dim removeObjExch() As String
    Dim tieneMAilbox As Boolean = False
    Dim bOWCheck() As Boolean
    Dim TodosPermisos As New List(Of Permissions)
    Dim UsuarioToGrant As String
    Dim UsersToRemove As New List(Of String)
    ''' <summary>
    ''' Selection index starts at 0, the first item position, not a "none selected" marker.
    ''' </summary>
    Dim seleccionado As Integer = 0
    Dim usersremove As Boolean = False
    Dim usersadd As Boolean = False
    Dim permisChange As Boolean = False
    ''' <summary>
    ''' Flags without an initializer default to False, the same as the explicitly initialized flags
    ''' above.
    ''' </summary>
    Dim primera As Boolean
    Dim generalchange As Boolean
    Dim descriptionchange As Boolean
    Dim memberchange As Boolean
    Dim memberofchange As Boolean
    Dim exchgeneralatr As Boolean
    Dim exchgeneralres As Boolean
    Dim elementsToRemove As New List(Of String)
    Dim ElToRemove As Boolean
    Dim emaillistchange As Boolean
    Dim exchAdvance As Boolean
    Dim managedbychanged As Boolean

    ''' <summary>
    ''' InitializeComponent runs after field initializers, so the controls exist only once the
    ''' constructor finishes.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
