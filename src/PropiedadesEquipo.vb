' Defines a partial Windows Forms dialog class whose controls are held as WithEvents fields:
' several panels, toolstrip buttons, list views, text boxes and Visual Basic Power Packs line
' shapes. Beside the controls it keeps per-instance state: strings, Boolean flags that start
' False, and lists created along with the form. The constructor hands all control setup to
' InitializeComponent, so control fields are Nothing until that call assigns them. Dispose
' releases the components container before the base form tears itself down.
Imports System.DirectoryServices
Imports System.Security.Principal

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in this class bind to these controls' events, and assigning
    ''' a new control to a field moves those handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents FondoPanel As System.Windows.Forms.Panel
    Friend WithEvents ManagedByPanel As System.Windows.Forms.Panel
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents PropertiesButton As System.Windows.Forms.Button
    Friend WithEvents changeButton As System.Windows.Forms.Button
    Friend WithEvents ManagerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GeneralPanel As System.Windows.Forms.Panel
    Friend WithEvents RoleTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Power Packs line shapes are hosted by a ShapeContainer rather than placed directly on a
    ''' panel, so each LineShape is paired with a container field.
    ''' </summary>
    Friend WithEvents ShapeContainer3 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents MemberOfPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupsListView As System.Windows.Forms.ListView
    Friend WithEvents PrimaryGroupMemberOfLabel As System.Windows.Forms.Label
    Friend WithEvents RemoveMemberOfButton As System.Windows.Forms.Button
    Friend WithEvents AddMemberOfButton As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents GeneralStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents OPSToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents MemberOfToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ManagedByToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ObjectToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    ''' <summary>
    ''' These names match the Form's own CancelButton and AcceptButton properties, so inside this
    ''' class they refer to these button fields, not to the form's default-button settings.
    ''' </summary>
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents AcceptButton As System.Windows.Forms.Button
    Friend WithEvents DNSTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OSPanel As System.Windows.Forms.Panel
    Friend WithEvents ServicePackTextBox As System.Windows.Forms.TextBox
    Friend WithEvents VersionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OSTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SecurityStripButton As System.Windows.Forms.ToolStripButton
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
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents PermisListView As System.Windows.Forms.ListView
    Friend WithEvents AddPButton As System.Windows.Forms.Button
    Friend WithEvents RemovePButton As System.Windows.Forms.Button
    Friend WithEvents UsersGroupsListView As System.Windows.Forms.ListView
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label

    ''' <summary>
    ''' Plain Dim fields are Private to this class, so this state is shared only among the form's
    ''' own members.
    ''' </summary>
    Dim Equipo As String
    Dim primera As Boolean
    ''' <summary>
    ''' Declared as String, so the Boolean True is converted at initialization and the field starts
    ''' with the text "True" rather than a Boolean value.
    ''' </summary>
    Dim sinsec As String = True
    ''' <summary>
    ''' Declared without a size, so the array is Nothing until something assigns it and must not be
    ''' indexed before that.
    ''' </summary>
    Dim bOWCheck() As Boolean
    ''' <summary>
    ''' Created at declaration, so these lists exist as soon as the form is constructed and start
    ''' empty, never Nothing.
    ''' </summary>
    Dim TodosPermisos As New List(Of Permissions)
    Dim UsuarioToGrant As String
    Dim UsersToRemove As New List(Of String)
    ''' <summary>
    ''' Starts at 0 for every new form instance.
    ''' </summary>
    Dim seleccionado As Integer = 0
    ''' <summary>
    ''' These change flags all begin False, so nothing counts as modified until code sets one of
    ''' them.
    ''' </summary>
    Dim usersremove As Boolean = False
    Dim usersadd As Boolean = False
    Dim permisChange As Boolean = False
    Dim groupsToRemove As Boolean = False
    Dim Objeto As String
    Dim groupslviewchanged As Boolean = False
    Dim removeGroups As New List(Of String)
    Dim managerchange As Boolean = False
    Dim descriptionchanged As Boolean = False
    Dim Namechanged As Boolean = False
    Dim PrimeraSeguridad As Boolean = False

    ''' <summary>
    ''' InitializeComponent runs first, so any code added after it can rely on the designer controls
    ''' being assigned.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block guarantees the base Form still disposes its handle and child controls
        ' even if disposing the components container throws.
        Try
            ' When disposing is False the call comes from finalization, so the managed components
            ' container is left alone; it is also skipped if it was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
