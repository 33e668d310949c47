' Builds the class template maintenance page inside a master page. The constructor reads the
' shared string resource and file dependency list once and keeps them in shared fields.
' FrameworkInitialize then attaches both to each instance and calls __BuildControlTree, which
' registers __BuildControlContentID as the content for ContentPlaceHolder1. That method alternates
' slices of HTML with server controls, each made by its own __BuildControl function, which also
' stores the control in the matching base-class field so code-behind can use it. The two panels
' build their children the same way, and request handling is left to the base class.
Option Strict Off
Option Explicit On

Imports System.Web
Imports System.Web.Caching
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Namespace ASP
#Region "FileCreate"
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class document_addnewdocumentclasstemplate_aspx
    Inherits Global.Document_AddNewDocumentClassTemplate
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Shared by every instance, so the one-time setup in New runs only while this flag is still
    ''' False.
    ''' </summary>
    Private Shared __initialized As Boolean

    ''' <summary>
    ''' Read once and shared; FrameworkInitialize points each instance at it so
    ''' CreateResourceBasedLiteralControl can cut HTML out of it by offset and length.
    ''' </summary>
    Private Shared __stringResource As Object

    ''' <summary>
    ''' Wrapped once in New and attached to every instance in FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCodeAttribute> _
    Public Sub New()
        MyBase.New()
        ' Relative paths on the page resolve against this path, so
        ' "../MasterPage/MasterPage.master" set in __BuildControlTree resolves from ~/Document/ to
        ' ~/MasterPage/MasterPage.master, the same file as dependencies(30).
        Me.AppRelativeVirtualPath = "~/Document/AddNewDocumentClassTemplate.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' An upper bound of 35 gives 36 slots, indices 0 to 35, and all of them are filled
            ' below; adding a dependency means raising this bound as well.
            Dim dependencies(35) As String
            dependencies(0) = "~/Main Controls/navigationbar.ascx.vb"
            dependencies(1) = "~/Controls/Metrics.ascx"
            dependencies(2) = "~/Main Controls/NodalDisplayArea.ascx"
            dependencies(3) = "~/Nodal Display/MyData.ascx.vb"
            dependencies(4) = "~/Main Controls/header.ascx.vb"
            dependencies(5) = "~/Main Controls/DocumentArea.ascx.vb"
            dependencies(6) = "~/Controls/MyData.ascx.vb"
            dependencies(7) = "~/Controls/Documents.ascx"
            dependencies(8) = "~/Main Controls/footer.ascx"
            dependencies(9) = "~/Controls/Nodes.ascx.vb"
            dependencies(10) = "~/Nodal Display/MyData.ascx"
            dependencies(11) = "~/Main Controls/NodalDisplayArea.ascx.vb"
            dependencies(12) = "~/Controls/Documents.ascx.vb"
            dependencies(13) = "~/Nodal Display/Alerts.ascx"
            dependencies(14) = "~/Controls/favourites.ascx.vb"
            dependencies(15) = "~/Nodal Display/Alerts.ascx.vb"
            dependencies(16) = "~/Nodal Display/Documents.ascx.vb"
            dependencies(17) = "~/Nodal Display/Metrics.ascx"
            dependencies(18) = "~/Controls/Alerts.ascx.vb"
            dependencies(19) = "~/Controls/favourites.ascx"
            dependencies(20) = "~/Controls/Alerts.ascx"
            dependencies(21) = "~/Document/AddNewDocumentClassTemplate.aspx.vb"
            dependencies(22) = "~/Main Controls/navigationbar.ascx"
            dependencies(23) = "~/Controls/MyData.ascx"
            dependencies(24) = "~/Nodal Display/Nodes.ascx"
            dependencies(25) = "~/Main Controls/DocumentArea.ascx"
            dependencies(26) = "~/Nodal Display/Metrics.ascx.vb"
            dependencies(27) = "~/Main Controls/header.ascx"
            dependencies(28) = "~/MasterPage/MasterPage.master.vb"
            dependencies(29) = "~/Document/AddNewDocumentClassTemplate.aspx"
            dependencies(30) = "~/MasterPage/MasterPage.master"
            dependencies(31) = "~/Main Controls/footer.ascx.vb"
            dependencies(32) = "~/Controls/Nodes.ascx"
            dependencies(33) = "~/Controls/Metrics.ascx.vb"
            dependencies(34) = "~/Nodal Display/Nodes.ascx.vb"
            dependencies(35) = "~/Nodal Display/Documents.ascx"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            ' Set only after both shared fields are assigned, so if reading or wrapping throws,
            ' the flag stays False and the next construction tries the setup again.
            __initialized = True
        End If
        ' Outside the once-only block, so this runs for every page instance; ScriptTimeout is
        ' measured in seconds.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False stops ASP.NET from wiring page event handlers by method name, so handlers in
    ''' the base class must be attached explicitly.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return false
        End Get
    End Property

    ''' <summary>
    ''' Every builder uses the same order: create the control, store it in the base-class field, set
    ''' its template control, apply the skin, then set ID and properties. Values set after the skin
    ''' take precedence over values from the skin.
    ''' </summary>
    <DebuggerNonUserCodeAttribute> _
    Private Function __BuildControllblTitle() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label

        __ctrl = New System.Web.UI.WebControls.Label()

        Me.lblTitle = __ctrl

        __ctrl.TemplateControl = Me

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "lblTitle"
        __ctrl.Text = "Class Template Maintenance"

        Return __ctrl
    End Function

    <DebuggerNonUserCodeAttribute> _
    Private Function __BuildControllblError() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label

        __ctrl = New System.Web.UI.WebControls.Label()

        Me.lblError = __ctrl

        __ctrl.TemplateControl = Me

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "lblError"
        __ctrl.Text = ""
        ' Starts empty and hidden; code-behind has to set both Text and Visible before a message
        ' appears.
        __ctrl.Visible = false

        Return __ctrl
    End Function

    <DebuggerNonUserCodeAttribute> _
    Private Function __BuildControldrpNode() As System.Web.UI.WebControls.DropDownList
        Dim __ctrl As System.Web.UI.WebControls.DropDownList

        __ctrl = New System.Web.UI.WebControls.DropDownList()

        Me.drpNode = __ctrl

        __ctrl.TemplateControl = Me

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "drpNode"
        __ctrl.CssClass = "gDropDownList"
        __ctrl.Width = New System.Web.UI.WebControls.Unit(400, System.Web.UI.WebControls.UnitType.Pixel)

        Return __ctrl
    End Function

    <DebuggerNonUserCodeAttribute> _
    Private Function __BuildControldrpDocClass() As System.Web.UI.WebControls.DropDownList
        Dim __ctrl As System.Web.UI.WebControls.DropDownList

        __ctrl = New System.Web.UI.WebControls.DropDownList()

        Me.drpDocClass = __ctrl

        __ctrl.TemplateControl = Me

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "drpDocClass"
        __ctrl.CssClass = "gDropDownList"
        __ctrl.Width = New System.Web.UI.WebControls.Unit(150, System.Web.UI.WebControls.UnitType.Pixel)

        Return __ctrl
    End Function

    ''' <summary>
    ''' Despite its name, this builds a TextBox. ReadOnly keeps the user from editing the displayed
    ''' class in the browser.
    ''' </summary>
    <DebuggerNonUserCodeAttribute> _
    Private Function __BuildControllblDocClass() As System.Web.UI.WebControls.TextBox
        Dim __ctrl As System.Web.UI.WebControls.TextBox

        __ctrl = New System.Web.UI.WebControls.TextBox()

        Me.lblDocClass = __ctrl

        __ctrl.TemplateControl = Me

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "lblDocClass"
        __ctrl.Width = New System.Web.UI.WebControls.Unit(300, System.Web.UI.WebControls.UnitType.Pixel)
        __ctrl.CssClass = "gTextField"
        __ctrl.ReadOnly = true

        Return __ctrl
    End Function

    <DebuggerNonUserCodeAttribute> _
    Private Function __BuildControltxtDocumentRef() As System.Web.UI.WebControls.TextBox
        Dim __ctrl As System.Web.UI.WebControls.TextBox

        __ctrl = New System.Web.UI.WebControls.TextBox()

        Me.txtDocumentRef = __ctrl

        __ctrl.TemplateControl = Me

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "txtDocumentRef"
        __ctrl.CssClass = "gTextField"
        __ctrl.Width = New System.Web.UI.WebControls.Unit(454, System.Web.UI.WebControls.UnitType.Pixel)
        ' MaxLength only limits typing in the browser; nothing on this page checks the length of
        ' the value posted back.
        __ctrl.MaxLength = 20

        Return __ctrl
    End Function

    <DebuggerNonUserCodeAttribute> _
    Private Function __BuildControllblDocumentTemplate() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label

        __ctrl = New System.Web.UI.WebControls.Label()

        Me.lblDocumentTemplate = __ctrl

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "lblDocumentTemplate"
        ' Width is written as a raw style attribute rather than through the Width property used by
        ' the other controls.
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width:298px;")

        Return __ctrl
    End Function

    <DebuggerNonUserCodeAttribute> _
    Private Function __BuildControlFileUpd() As System.Web.UI.HtmlControls.HtmlInputFile
        Dim __ctrl As System.Web.UI.HtmlControls.HtmlInputFile

        __ctrl = New System.Web.UI.HtmlControls.HtmlInputFile()

        Me.FileUpd = __ctrl

        ' HtmlInputFile sets its type attribute explicitly, so the rendered input is a file
        ' picker.
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "file")
        __ctrl.ID = "FileUpd"
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width:298px;height:17px")
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "gTextField")

        Return __ctrl
    End Function

    <DebuggerNonUserCodeAttribute> _
    Private Function __BuildControlpnlDocumentTemplate() As System.Web.UI.WebControls.Panel
        Dim __ctrl As System.Web.UI.WebControls.Panel

        __ctrl = New System.Web.UI.WebControls.Panel()

        Me.pnlDocumentTemplate = __ctrl

        __ctrl.TemplateControl = Me

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "pnlDocumentTemplate"
        __ctrl.GroupingText = "Document Template"
        __ctrl.CssClass = "gNormalText"
        __ctrl.Width = New System.Web.UI.WebControls.Unit(60, System.Web.UI.WebControls.UnitType.Percentage)
        __ctrl.Height = New System.Web.UI.WebControls.Unit(100, System.Web.UI.WebControls.UnitType.Pixel)

        ' Children are added in render order: whitespace, the template label, two line breaks, the
        ' file input, then two more line breaks.
        Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)

        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf &
"                                                        "))

        Dim __ctrl1 As System.Web.UI.WebControls.Label
        __ctrl1 = Me.__BuildControllblDocumentTemplate
        __parser.AddParsedSubObject(__ctrl1)

        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(" <br /><br />" &
vbCrLf &
"                                                          "))

        Dim __ctrl2 As System.Web.UI.HtmlControls.HtmlInputFile
        __ctrl2 = Me.__BuildControlFileUpd
        __parser.AddParsedSubObject(__ctrl2)

        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl("<br /><br />" &
vbCrLf &
"                                                   "))

        Return __ctrl
    End Function

    <DebuggerNonUserCodeAttribute> _
    Private Function __BuildControllblCreationDetails() As System.Web.UI.WebControls.Label
        Dim __ctrl As System.Web.UI.WebControls.Label

        __ctrl = New System.Web.UI.WebControls.Label()

        Me.lblCreationDetails = __ctrl

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "lblCreationDetails"
        __ctrl.Text = ""

        Return __ctrl
    End Function

    ''' <summary>
    ''' Groups lblCreationDetails, which stays empty until code-behind fills it.
    ''' </summary>
    <DebuggerNonUserCodeAttribute> _
    Private Function __BuildControlCreationDetails() As System.Web.UI.WebControls.Panel
        Dim __ctrl As System.Web.UI.WebControls.Panel

        __ctrl = New System.Web.UI.WebControls.Panel()

        Me.CreationDetails = __ctrl

        __ctrl.TemplateControl = Me

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "CreationDetails"
        __ctrl.GroupingText = "Creation Details"
        __ctrl.CssClass = "gNormalText"
        __ctrl.Width = New System.Web.UI.WebControls.Unit(60, System.Web.UI.WebControls.UnitType.Percentage)
        __ctrl.Height = New System.Web.UI.WebControls.Unit(50, System.Web.UI.WebControls.UnitType.Pixel)

        Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)

        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf &
"                                                        "))

        Dim __ctrl1 As System.Web.UI.WebControls.Label
        __ctrl1 = Me.__BuildControllblCreationDetails
        __parser.AddParsedSubObject(__ctrl1)

        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf &
"                                                    "))

        Return __ctrl
    End Function

    <DebuggerNonUserCodeAttribute> _
    Private Function __BuildControlbtnSave() As System.Web.UI.WebControls.Button
        Dim __ctrl As System.Web.UI.WebControls.Button

        __ctrl = New System.Web.UI.WebControls.Button()

        Me.btnSave = __ctrl

        __ctrl.TemplateControl = Me

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "btnSave"
        __ctrl.Text = "Save"
        __ctrl.CssClass = "gButton"
        __ctrl.ToolTip = "Click to save."

        Return __ctrl
    End Function

    ''' <summary>
    ''' Runs only when the content template is instantiated for the master page's placeholder. The
    ''' resource slices chain end to end: 0+4327=4327, 4327+302=4629, 4629+387=5016, 5016+394=5410,
    ''' 5410+342=5752, 5752+338=6090, 6090+354=6444, and the last slice ends at 6444+441=6885. The
    ''' inline string literals between them take nothing from the resource, so changing one slice
    ''' length shifts every later offset.
    ''' </summary>
    <DebuggerNonUserCodeAttribute> _
    Private Sub __BuildControlContentID(ByVal __ctrl as System.Web.UI.Control)

        Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)

        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 4327, true))

        Dim __ctrl1 As System.Web.UI.WebControls.Label
        __ctrl1 = Me.__BuildControllblTitle
        __parser.AddParsedSubObject(__ctrl1)

        ' Closes the title cell and row, then opens a centred error cell with class BadMsg so that
        ' lblError renders inside it.
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl("</td>" &
vbCrLf &
"                                            </tr>" &
vbCrLf &
"                                             <tr>" &
vbCrLf &
"                                                <td colspan=""2"" class=""BadMsg"" align=""center"">"))

        Dim __ctrl2 As System.Web.UI.WebControls.Label
        __ctrl2 = Me.__BuildControllblError
        __parser.AddParsedSubObject(__ctrl2)

        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4327, 302, true))

        Dim __ctrl3 As System.Web.UI.WebControls.DropDownList
        __ctrl3 = Me.__BuildControldrpNode
        __parser.AddParsedSubObject(__ctrl3)

        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4629, 387, true))

        Dim __ctrl4 As System.Web.UI.WebControls.DropDownList
        __ctrl4 = Me.__BuildControldrpDocClass
        __parser.AddParsedSubObject(__ctrl4)

        ' Only whitespace separates the class drop-down from the read-only class box, so both
        ' render in the same cell.
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf &
"                                                    "))

        Dim __ctrl5 As System.Web.UI.WebControls.TextBox
        __ctrl5 = Me.__BuildControllblDocClass
        __parser.AddParsedSubObject(__ctrl5)

        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5016, 394, true))

        Dim __ctrl6 As System.Web.UI.WebControls.TextBox
        __ctrl6 = Me.__BuildControltxtDocumentRef
        __parser.AddParsedSubObject(__ctrl6)

        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5410, 342, true))

        Dim __ctrl7 As System.Web.UI.WebControls.Panel
        __ctrl7 = Me.__BuildControlpnlDocumentTemplate
        __parser.AddParsedSubObject(__ctrl7)

        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5752, 338, true))

        Dim __ctrl8 As System.Web.UI.WebControls.Panel
        __ctrl8 = Me.__BuildControlCreationDetails
        __parser.AddParsedSubObject(__ctrl8)

        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6090, 354, true))

        Dim __ctrl9 As System.Web.UI.WebControls.Button
        __ctrl9 = Me.__BuildControlbtnSave
        __parser.AddParsedSubObject(__ctrl9)

        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6444, 441, true))

    End Sub

    <DebuggerNonUserCodeAttribute> _
    Private Sub __BuildControlTree(ByVal __ctrl As document_addnewdocumentclasstemplate_aspx)

        ' Must be set while the control tree is being built, before the master page is applied to
        ' the page.
        __ctrl.MasterPageFile = "../MasterPage/MasterPage.master"
        __ctrl.EnableEventValidation = false

        ' Culture is set up before the content template is registered.
        Me.InitializeCulture()

        ' The content is not built here: CompiledTemplateBuilder delays the call to
        ' __BuildControlContentID until the template is instantiated. The name
        ' "ContentPlaceHolder1" must match the placeholder ID in the master page.
        Me.AddContentTemplate("ContentPlaceHolder1", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContentID)))

        Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)

        ' Only whitespace is added directly to the page; all visible markup comes from the content
        ' template.
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf &
"    "))

    End Sub

    <DebuggerNonUserCodeAttribute> _
    Protected Overrides Sub FrameworkInitialize()
        ' The base setup runs first so the page is ready before resources and controls are
        ' attached.
        MyBase.FrameworkInitialize()

        ' Must come before __BuildControlTree, because the resource-based literals in the content
        ' template read their text through this pointer.
        Me.SetStringResourcePointer(__stringResource, 0)

        Me.__BuildControlTree(Me)

        ' Attaches the dependency list built once in New to this instance.
        Me.AddWrappedFileDependencies(__fileDependencies)

        ' Turns on request validation, so form, query string and cookie values are checked when
        ' they are first read.
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCodeAttribute> _
    Public Overrides Function GetTypeHashCode() As Integer
        ' Returns a fixed value, so every instance reports the same type hash.
        Return 440278198
    End Function

    <DebuggerNonUserCodeAttribute> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Adds nothing; the base class handles the whole request pipeline.
        MyBase.ProcessRequest(context)
    End Sub

End Class
#End Region
End Namespace
