' Builds the server control tree for the serial key request page on top of the GetSerialKey base
' class, and registers its source files as dependencies. FrameworkInitialize points the page at a
' shared string resource. It then calls __BuildControlTree, which adds the page's leading markup,
' the form from __BuildControlaspnetForm and the closing tags. The form interleaves slices of that
' resource with controls made by the __BuildControl functions, and each of those functions stores
' its control in the matching base-class field before styling it. The first instance constructed
' fills the shared resource and dependency list, and every later instance reuses them.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP

    ''' <summary>
    ''' The control fields assigned below, such as lblError and btnSUBMIT, are inherited from
    ''' GetSerialKey rather than declared in this class.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class getserialkey_aspx
        Inherits Global.GetSerialKey

        ''' <summary>
        ''' Set by the first constructor to run, so the resource read and the dependency wrapping
        ''' happen once per type instead of once per request.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Markup text shared by all instances. FrameworkInitialize hands it to
        ''' SetStringResourcePointer, and every CreateResourceBasedLiteralControl call takes a slice
        ''' of it by offset and length.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped form of the two source paths. FrameworkInitialize registers it on each instance
        ''' so that changes to either file count as dependencies of the page.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.New()
            ' The same path is also listed first among the file dependencies below.
            Me.AppRelativeVirtualPath = "~/GetSerialKey.aspx"
            ' Only the first instance takes this branch, and later instances rely on the shared
            ' fields it filled.
            If Not getserialkey_aspx.__initialized Then
                getserialkey_aspx.__stringResource = Me.ReadStringResource()
                ' Dim dependencies(1) makes a two-element array with indexes 0 and 1, holding the
                ' markup file and its code-behind.
                Dim dependencies(1) As String
                dependencies(0) = "~/GetSerialKey.aspx"
                dependencies(1) = "~/GetSerialKey.aspx.vb"
                getserialkey_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' The flag is raised last, after both shared fields have values.
                getserialkey_aspx.__initialized = True
            End If
            ' ScriptTimeout is in seconds, so 30000000 allows roughly 347 days (30000000 / 86400)
            ' before the request times out. It is reassigned on every construction, not just the
            ' first.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means handlers are not hooked up by method name, such as Page_Load, so
        ''' they must be attached another way.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Every builder below follows one pattern: create the control, store it in the inherited
        ''' field, apply the stylesheet skin, then set ID and properties. Because the properties
        ''' come after the skin, the values set here win over any skin values.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControllblError() As Label
            Dim ctrl As Label = New Label()
            Me.lblError = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblError"
            ctrl.Visible = False
            ' Starts hidden and renders nothing until Visible is set to True.
            ctrl.Width = New Unit(250.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtResponseCode() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtResponseCode = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtResponseCode"
            ctrl.CssClass = "gTextField"
            ' Read-only and capped at 23 characters, so the user sees the response code but cannot
            ' type into it.
            ctrl.MaxLength = 23
            ctrl.Width = New Unit(296.0R, UnitType.Pixel)
            ctrl.ReadOnly = True
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtNoofUsers() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtNoofUsers = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtNoofUsers"
            ctrl.CssClass = "gTextField"
            ' MaxLength 4 caps the count at four characters, for example 9999, though nothing here
            ' limits the input to digits.
            ctrl.MaxLength = 4
            ctrl.Width = New Unit(32.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtFDate() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtFDate = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtFDate"
            ctrl.Width = New Unit(80.0R, UnitType.Pixel)
            ctrl.CssClass = "gTextField"
            ' Unlike txtResponseCode, this box stays editable and has no MaxLength, so text of any
            ' length is accepted. It follows the "Trial/Licence up to" label in the form.
            ctrl.ReadOnly = False
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtFirstName() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtFirstName = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtFirstName"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 30
            ctrl.Width = New Unit(200.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtLastName() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtLastName = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtLastName"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 30
            ctrl.Width = New Unit(200.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtEmailAddress() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtEmailAddress = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtEmailAddress"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 80
            ctrl.Width = New Unit(300.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtReEmailAddress() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtReEmailAddress = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtReEmailAddress"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 80
            ctrl.Width = New Unit(300.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlTxtCompany() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.TxtCompany = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "TxtCompany"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 80
            ctrl.Width = New Unit(300.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtAddress1() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtAddress1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtAddress1"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 80
            ctrl.Width = New Unit(300.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtAddress2() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtAddress2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtAddress2"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 80
            ctrl.Width = New Unit(304.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtCity() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtCity = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtCity"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 30
            ctrl.Width = New Unit(184.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtState() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtState = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtState"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 30
            ctrl.Width = New Unit(184.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtZipCode() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtZipCode = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtZipCode"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 15
            ctrl.Width = New Unit(136.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlDropDownLstCountry() As DropDownList
            Dim ctrl As DropDownList = New DropDownList()
            Me.DropDownLstCountry = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "DropDownLstCountry"
            ctrl.CssClass = "gTextField"
            ' The country list starts with no items, and none are added in this file.
            ctrl.Width = New Unit(136.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtPhone() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtPhone = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtPhone"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 15
            ctrl.Width = New Unit(136.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnSUBMIT() As Button
            Dim ctrl As Button = New Button()
            Me.btnSUBMIT = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSUBMIT"
            ctrl.Text = "Submit"
            ctrl.CssClass = "gButton"
            ctrl.ToolTip = "Click to save."
            ctrl.Width = New Unit(64.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnCancel() As Button
            Dim ctrl As Button = New Button()
            Me.btnCancel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnCancel"
            ctrl.Text = "Cancel"
            ctrl.CssClass = "gButton"
            ctrl.ToolTip = "Click to cancel"
            ctrl.Width = New Unit(64.0R, UnitType.Pixel)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the form's children in render order, placing a slice of the string resource
        ''' before each control. The slices are contiguous, so each offset equals the previous
        ''' offset plus its length, for example 0 + 575 = 575 and 575 + 382 = 957.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlaspnetForm() As HtmlForm
            Dim form As HtmlForm = New HtmlForm()
            Me.aspnetForm = form
            form.ID = "aspnetForm"
            form.Name = "aspnetForm"
            Dim errorLabel As Label
            Dim address1Box, address2Box, cityBox, stateBox, zipCodeBox As TextBox
            Dim countryList As DropDownList
            Dim phoneBox As TextBox
            Dim submitButton, cancelButton As Button
            Dim responseCodeBox, noOfUsersBox, fDateBox, firstNameBox, lastNameBox, emailBox, reEmailBox, companyBox As TextBox
            ' AddParsedSubObject is reached through IParserAccessor and appends each object to the
            ' form's children in call order, so the order of these calls is the order of the
            ' rendered markup.
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 575, True))
            errorLabel = Me.__BuildControllblError()
            parser.AddParsedSubObject(errorLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(575, 382, True))
            responseCodeBox = Me.__BuildControltxtResponseCode()
            parser.AddParsedSubObject(responseCodeBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(957, 303, True))
            noOfUsersBox = Me.__BuildControltxtNoofUsers()
            parser.AddParsedSubObject(noOfUsersBox)
            ' This literal is inline rather than in the resource, so the next slice resumes at
            ' 1260, where the previous one (957 + 303) ended.
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                          </tr>" & vbCrLf & "                           <tr>" & vbCrLf & "                               <td align=""right"" class=""gBoldText"" style=""width: 244px"">  Trial/Licence up to: &nbsp;</td>" & vbCrLf & "                               <td style=""width: 383px""> "))
            fDateBox = Me.__BuildControltxtFDate()
            parser.AddParsedSubObject(fDateBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1260, 1022, True))
            firstNameBox = Me.__BuildControltxtFirstName()
            parser.AddParsedSubObject(firstNameBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2282, 344, True))
            lastNameBox = Me.__BuildControltxtLastName()
            parser.AddParsedSubObject(lastNameBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2626, 362, True))
            emailBox = Me.__BuildControltxtEmailAddress()
            parser.AddParsedSubObject(emailBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2988, 371, True))
            reEmailBox = Me.__BuildControltxtReEmailAddress()
            parser.AddParsedSubObject(reEmailBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3359, 356, True))
            companyBox = Me.__BuildControlTxtCompany()
            parser.AddParsedSubObject(companyBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3715, 312, True))
            address1Box = Me.__BuildControltxtAddress1()
            parser.AddParsedSubObject(address1Box)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4027, 358, True))
            address2Box = Me.__BuildControltxtAddress2()
            parser.AddParsedSubObject(address2Box)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4385, 305, True))
            cityBox = Me.__BuildControltxtCity()
            parser.AddParsedSubObject(cityBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4690, 394, True))
            stateBox = Me.__BuildControltxtState()
            parser.AddParsedSubObject(stateBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5084, 364, True))
            zipCodeBox = Me.__BuildControltxtZipCode()
            parser.AddParsedSubObject(zipCodeBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5448, 357, True))
            countryList = Me.__BuildControlDropDownLstCountry()
            parser.AddParsedSubObject(countryList)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5805, 355, True))
            phoneBox = Me.__BuildControltxtPhone()
            parser.AddParsedSubObject(phoneBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6160, 377, True))
            submitButton = Me.__BuildControlbtnSUBMIT()
            parser.AddParsedSubObject(submitButton)
            ' A literal non-breaking space separates the two buttons. The final slice that
            ' follows, 6537 + 275, ends at 6812, where the page's leading markup begins.
            parser.AddParsedSubObject(New LiteralControl("&nbsp;"))
            cancelButton = Me.__BuildControlbtnCancel()
            parser.AddParsedSubObject(cancelButton)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6537, 275, True))
            Return form
        End Function

        ''' <summary>
        ''' Receives the page itself and builds its top-level children: the markup before the form,
        ''' the form, and the closing body and html tags.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As getserialkey_aspx)
            ' Event validation is switched off for this page before any control is added.
            __ctrl.EnableEventValidation = False
            ' InitializeCulture runs before any control is created, so culture settings are in
            ' place while the tree is built.
            Me.InitializeCulture()
            Dim form As HtmlForm
            Dim parser As IParserAccessor = __ctrl
            ' Although this slice is added first, it is stored after all of the form's slices, at
            ' 6812 for 2290 characters, ending at 9102.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6812, 2290, True))
            form = Me.__BuildControlaspnetForm()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & " " & vbCrLf & "</html>"))
        End Sub

        <DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The resource pointer must be set before __BuildControlTree runs, because every
            ' CreateResourceBasedLiteralControl call reads from it.
            Me.SetStringResourcePointer(getserialkey_aspx.__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(getserialkey_aspx.__fileDependencies)
            ' Turns on request validation, so the request collections are checked when code reads
            ' them.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed value for this page type that does not vary per instance.
            Return 2055581419
        End Function

        <DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            ' Only forwards to the base Page, which runs the page lifecycle.
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
