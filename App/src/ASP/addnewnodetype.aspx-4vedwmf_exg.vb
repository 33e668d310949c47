' Builds the node type maintenance page by filling in the controls that the base class
' Nodes_AddNewNodeType declares, and places them inside the master page's ContentPlaceHolder1.
' FrameworkInitialize sets the shared string resource, builds the control tree, registers file
' dependencies and turns on request validation. The content template then interleaves literal
' markup with labels, text boxes, drop-downs, a panel and a save button in render order. Shared
' fields are filled by the first instance and reused by every later one. A small factory class in
' the __ASP namespace creates page instances.
Imports System.Web
Imports System.Web.Caching
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
''' <summary>
''' Page class for ~/Nodes/AddNewNodeType.aspx. Each build method stores its control in the matching
''' field inherited from Nodes_AddNewNodeType, so the base class code works on these same instances.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScopeAttribute()>  _
Public Class nodes_addnewnodetype_aspx
    Inherits Global.Nodes_AddNewNodeType

    ''' <summary>
    ''' Set after the first constructor run, so later instances skip reading the resource and
    ''' building the dependency list again.
    ''' </summary>
    Private Shared __initialized As Boolean = False

    ''' <summary>
    ''' Holds the page's string resource. Content literals take their markup from it as slices given
    ''' by start and length.
    ''' </summary>
    Private Shared __stringResource As Object

    ''' <summary>
    ''' Wrapped list of the files this page depends on. FrameworkInitialize attaches it to each
    ''' instance.
    ''' </summary>
    Private Shared __fileDependencies As Object

    ''' <summary>
    ''' Sets the page's virtual path and the one-time shared state, then sets the script timeout for
    ''' every instance.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Nodes/AddNewNodeType.aspx"
        ' Only the first construction reaches this block. All later instances reuse the cached
        ' resource and dependency list.
        If Not (__initialized) Then
            __stringResource = Me.ReadStringResource()
            __fileDependencies = GetWrappedFileDependencies(New String() {"~/Main Controls/navigationbar.ascx.vb", "~/Controls/Metrics.ascx", "~/Main Controls/NodalDisplayArea.ascx", "~/Nodal Display/MyData.ascx.vb", "~/Main Controls/header.ascx.vb", "~/Main Controls/DocumentArea.ascx.vb", "~/Controls/MyData.ascx.vb", "~/Controls/Documents.ascx", "~/Main Controls/footer.ascx", "~/Controls/Nodes.ascx.vb", "~/Nodal Display/MyData.ascx", "~/Main Controls/NodalDisplayArea.ascx.vb", "~/Controls/Documents.ascx.vb", "~/Nodes/AddNewNodeType.aspx", "~/Nodal Display/Alerts.ascx", "~/Controls/favourites.ascx.vb", "~/Nodal Display/Alerts.ascx.vb", "~/Nodal Display/Documents.ascx.vb", "~/Nodal Display/Metrics.ascx", "~/Controls/Alerts.ascx.vb", "~/Controls/favourites.ascx", "~/Controls/Alerts.ascx", "~/Controls/MyData.ascx", "~/Main Controls/navigationbar.ascx", "~/Nodal Display/Nodes.ascx", "~/Main Controls/DocumentArea.ascx", "~/Nodal Display/Metrics.ascx.vb", "~/Main Controls/header.ascx", "~/MasterPage/MasterPage.master.vb", "~/Nodal Display/Nodes.ascx.vb", "~/MasterPage/MasterPage.master", "~/Main Controls/footer.ascx.vb", "~/Nodes/AddNewNodeType.aspx.vb", "~/Controls/Nodes.ascx", "~/Controls/Metrics.ascx.vb", "~/Nodal Display/Documents.ascx"})
            __initialized = True
        End If
        ' ScriptTimeout is measured in seconds and is assigned on every construction, not just the
        ' first.
        Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False means handlers are not bound by method name, such as Page_Load. The base
    ''' class must attach its own event handlers.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Creates the title label with fixed text and stores it in lblTitle.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblTitle() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label

        __ctrl = New System.Web.UI.WebControls.Label

        Me.lblTitle = __ctrl
        ' Setting TemplateControl and applying the skin before the other properties lets the
        ' explicit values below override theme settings.
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "lblTitle"

        __ctrl.Text = "Node Type Maintenance"

        Return __ctrl
    End Function

    ''' <summary>
    ''' The error label starts hidden and empty. The base class has to set Text and Visible to show
    ''' a message.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblError() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label

        __ctrl = New System.Web.UI.WebControls.Label

        Me.lblError = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "lblError"

        __ctrl.Text = ""

        __ctrl.Visible = False

        Return __ctrl
    End Function

    ''' <summary>
    ''' The node type code box is limited to 10 characters by the rendered maxlength. Its onchange
    ''' runs the client function change_Text.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControltxtNodeTypeCode() As System.Web.UI.WebControls.TextBox
        Dim __ctrl As System.Web.UI.WebControls.TextBox

        __ctrl = New System.Web.UI.WebControls.TextBox

        Me.txtNodeTypeCode = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "txtNodeTypeCode"

        __ctrl.CssClass = "gTextField"

        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")

        __ctrl.MaxLength = 10

        Return __ctrl
    End Function

    ''' <summary>
    ''' The description box accepts up to 80 characters and is 340 pixels wide. It also calls
    ''' change_Text on change.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControltxtDescription() As System.Web.UI.WebControls.TextBox
        Dim __ctrl As System.Web.UI.WebControls.TextBox

        __ctrl = New System.Web.UI.WebControls.TextBox

        Me.txtDescription = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "txtDescription"

        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")

        __ctrl.CssClass = "gTextField"

        __ctrl.MaxLength = 80

        __ctrl.Width = New System.Web.UI.WebControls.Unit(340.0R, System.Web.UI.WebControls.UnitType.Pixel)

        Return __ctrl
    End Function

    ''' <summary>
    ''' The class text box accepts up to 40 characters and is rendered directly before
    ''' drpNodeTypeClass, with no markup between them.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControltxtNodeTypeClass() As System.Web.UI.WebControls.TextBox
        Dim __ctrl As System.Web.UI.WebControls.TextBox

        __ctrl = New System.Web.UI.WebControls.TextBox

        Me.txtNodeTypeClass = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.CssClass = "gTextField"

        __ctrl.ID = "txtNodeTypeClass"

        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")

        __ctrl.MaxLength = 40

        __ctrl.Width = New System.Web.UI.WebControls.Unit(200.0R, System.Web.UI.WebControls.UnitType.Pixel)

        Return __ctrl
    End Function

    ''' <summary>
    ''' Drop-down for the node type class. It is created with no items.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControldrpNodeTypeClass() As System.Web.UI.WebControls.DropDownList
        Dim __ctrl As System.Web.UI.WebControls.DropDownList

        __ctrl = New System.Web.UI.WebControls.DropDownList

        Me.drpNodeTypeClass = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "drpNodeTypeClass"

        __ctrl.CssClass = "gDropDownList"

        __ctrl.Width = New System.Web.UI.WebControls.Unit(142.0R, System.Web.UI.WebControls.UnitType.Pixel)

        Return __ctrl
    End Function

    ''' <summary>
    ''' The "Active" option, with value "Y".
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control3() As System.Web.UI.WebControls.ListItem
        Dim __ctrl As System.Web.UI.WebControls.ListItem

        __ctrl = New System.Web.UI.WebControls.ListItem

        __ctrl.Value = "Y"

        __ctrl.Text = "Active"

        Return __ctrl
    End Function

    ''' <summary>
    ''' The "Deactivated" option, with value "N".
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControl__control4() As System.Web.UI.WebControls.ListItem
        Dim __ctrl As System.Web.UI.WebControls.ListItem

        __ctrl = New System.Web.UI.WebControls.ListItem

        __ctrl.Value = "N"

        __ctrl.Text = "Deactivated"

        Return __ctrl
    End Function

    ''' <summary>
    ''' Adds the two status options in order. Because Active is first, it is the selection when
    ''' nothing else is chosen.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub __BuildControl__control2(ByVal __ctrl As System.Web.UI.WebControls.ListItemCollection)
        Dim listItem1 As System.Web.UI.WebControls.ListItem

        listItem1 = Me.__BuildControl__control3()

        __ctrl.Add(listItem1)

        Dim listItem2 As System.Web.UI.WebControls.ListItem

        listItem2 = Me.__BuildControl__control4()

        __ctrl.Add(listItem2)

    End Sub

    ''' <summary>
    ''' Status drop-down whose items are filled by __BuildControl__control2 right before it is
    ''' returned.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControldrpNodeActive() As System.Web.UI.WebControls.DropDownList
        Dim __ctrl As System.Web.UI.WebControls.DropDownList

        __ctrl = New System.Web.UI.WebControls.DropDownList

        Me.drpNodeActive = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "drpNodeActive"

        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")

        __ctrl.CssClass = "gDropDownList"

        __ctrl.Width = New System.Web.UI.WebControls.Unit(200.0R, System.Web.UI.WebControls.UnitType.Pixel)

        Me.__BuildControl__control2(__ctrl.Items)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Empty label inside the CreationDetails panel. It is the only build method here that does not
    ''' set TemplateControl.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControllblCreationDetails() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label

        __ctrl = New System.Web.UI.WebControls.Label

        Me.lblCreationDetails = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "lblCreationDetails"

        __ctrl.Text = ""

        Return __ctrl
    End Function

    ''' <summary>
    ''' GroupingText makes the panel render as a fieldset with the legend "Creation Details". Its
    ''' width is half of its container.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlCreationDetails() As System.Web.UI.WebControls.Panel
        Dim __ctrl As System.Web.UI.WebControls.Panel

        __ctrl = New System.Web.UI.WebControls.Panel

        Me.CreationDetails = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "CreationDetails"

        __ctrl.GroupingText = "Creation Details"

        __ctrl.CssClass = "gNormalText"

        __ctrl.Width = New System.Web.UI.WebControls.Unit(50.0R, System.Web.UI.WebControls.UnitType.Percentage)

        ' Children are added in this order: whitespace literal, then the label, then whitespace.
        ' The same order is used when rendering.
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                                                       "))

        Dim __ctrl2 As System.Web.UI.WebControls.Label

        __ctrl2 = Me.__BuildControllblCreationDetails()
        parser.AddParsedSubObject(__ctrl2)

        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                                                    "))
        Return __ctrl
    End Function

    ''' <summary>
    ''' The Save button runs ValidateFormInput on the client. If that function returns false, the
    ''' postback is cancelled.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function __BuildControlbtnSave() As System.Web.UI.WebControls.Button
        Dim __ctrl As System.Web.UI.WebControls.Button

        __ctrl = New System.Web.UI.WebControls.Button

        Me.btnSave = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "btnSave"

        __ctrl.Text = "Save"

        __ctrl.CssClass = "gButton"

        __ctrl.ToolTip = "Click to save."

        __ctrl.OnClientClick = "javascript:return ValidateFormInput();"

        Return __ctrl
    End Function

    ''' <summary>
    ''' Fills ContentPlaceHolder1. Each resource literal is a consecutive slice of the string
    ''' resource: 0 plus 3263 gives the next start, 3263; 3263 plus 435 gives 3698; and so on up to
    ''' 6413 plus 452. Reordering these calls, or changing an offset, would misplace markup around
    ''' the controls.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub __BuildControlcphAddNewNodeType(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 3263, True))

        Dim __ctrl2 As System.Web.UI.WebControls.Label

        __ctrl2 = Me.__BuildControllblTitle()
        parser.AddParsedSubObject(__ctrl2)

        ' Closes the title cell and opens the centered error row that holds lblError.
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                            </tr>" & vbCrLf & "                                             <tr>" & vbCrLf & "                                                <td colspan=""2"" class=""BadMsg"" align=""center"" style=""height: 18px"">"))

        Dim __ctrl3 As System.Web.UI.WebControls.Label

        __ctrl3 = Me.__BuildControllblError()
        parser.AddParsedSubObject(__ctrl3)

        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3263, 435, True))

        Dim __ctrl4 As System.Web.UI.WebControls.TextBox

        __ctrl4 = Me.__BuildControltxtNodeTypeCode()
        parser.AddParsedSubObject(__ctrl4)

        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3698, 621, True))

        Dim __ctrl5 As System.Web.UI.WebControls.TextBox

        __ctrl5 = Me.__BuildControltxtDescription()
        parser.AddParsedSubObject(__ctrl5)

        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4319, 673, True))

        Dim __ctrl6 As System.Web.UI.WebControls.TextBox

        __ctrl6 = Me.__BuildControltxtNodeTypeClass()
        parser.AddParsedSubObject(__ctrl6)

        ' No literal separates the class text box from the class drop-down, so they render side by
        ' side.
        Dim __ctrl7 As System.Web.UI.WebControls.DropDownList

        __ctrl7 = Me.__BuildControldrpNodeTypeClass()
        parser.AddParsedSubObject(__ctrl7)

        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4992, 430, True))

        Dim __ctrl8 As System.Web.UI.WebControls.DropDownList

        __ctrl8 = Me.__BuildControldrpNodeActive()
        parser.AddParsedSubObject(__ctrl8)

        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5422, 553, True))

        Dim __ctrl9 As System.Web.UI.WebControls.Panel

        __ctrl9 = Me.__BuildControlCreationDetails()
        parser.AddParsedSubObject(__ctrl9)

        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5975, 438, True))

        Dim __ctrl10 As System.Web.UI.WebControls.Button

        __ctrl10 = Me.__BuildControlbtnSave()
        parser.AddParsedSubObject(__ctrl10)

        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6413, 452, True))
    End Sub

    ''' <summary>
    ''' Sets up the page itself: the master page, event validation, culture, and the content
    ''' template.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub __BuildControlTree(ByVal __ctrl As nodes_addnewnodetype_aspx)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl

        ' The master page must be set before content templates are added. The path is relative to
        ' the page's folder.
        __ctrl.MasterPageFile = "../MasterPage/MasterPage.master"

        ' With event validation off, posted values are not checked against the options that were
        ' rendered. For example, a drop-down value added on the client is accepted.
        __ctrl.EnableEventValidation = False

        Me.InitializeCulture()

        Dim contentBuilder1 As System.Web.UI.CompiledTemplateBuilder
        ' The template builder delays the call to __BuildControlcphAddNewNodeType until the master
        ' page instantiates ContentPlaceHolder1.
        contentBuilder1 = New System.Web.UI.CompiledTemplateBuilder(AddressOf Me.__BuildControlcphAddNewNodeType)
        Me.AddContentTemplate("ContentPlaceHolder1", contentBuilder1)

        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    ''' <summary>
    ''' The string resource pointer must be set before any resource literal is created. Building the
    ''' tree comes next, then the dependencies and request validation.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' Turns on request validation for form, query string and cookie values when they are later
        ' read.
        Me.Request.ValidateInput()
    End Sub

    ''' <summary>
    ''' Returns a fixed constant for this page type.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Overrides Function GetTypeHashCode() As Integer
        Return -240437827
    End Function

    ''' <summary>
    ''' Passes the request straight to the base page pipeline.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace

Namespace __ASP
''' <summary>
''' The private constructor prevents instances. Callers use only the shared Create method.
''' </summary>
Friend Class FastObjectFactory_app_web_addnewnodetype_aspx_fd587e67

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns a new page instance as Object, so callers can create the page without reflection.
    ''' </summary>
    Public Shared Function Create_ASP_nodes_addnewnodetype_aspx() As Object
        Return New ASP.nodes_addnewnodetype_aspx
    End Function

End Class
End Namespace
