' Builds the control tree for the ~/test/Test.aspx page on top of the test_Test code-behind class,
' which owns the control fields that are filled in here. The constructor caches the page's string
' resource and its file-dependency list in shared fields, once per application domain.
' FrameworkInitialize then points the page at that resource, builds the tree and registers the
' dependencies. The tree is a master page plus one content template, whose builder creates each
' server control through its own factory method and places them between literal markup in render
' order.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP

    ''' <summary>
    ''' Session state is available to this page because it implements IRequiresSessionState.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class test_test_aspx
        Inherits Global.test_Test
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Guards the one-time setup in the constructor; once it is True, later instances reuse the
        ''' cached shared values instead of reading the resource again.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the page's string resource; CreateResourceBasedLiteralControl reads its static
        ''' markup from this through the pointer set in FrameworkInitialize.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped form of the 36 dependency paths; changing any of those files invalidates the
        ''' compiled page.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            ' The base constructor runs first, so test_Test's own initialization completes before
            ' the page path is set.
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/test/Test.aspx"
            ' Only the first instance pays for reading the resource and wrapping the dependency
            ' list; every later instance finds __initialized already True.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' In VB, Dim x(35) gives upper bound 35, so there are 36 slots (0 through 35),
                ' each filled below.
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
                dependencies(16) = "~/MasterPage.master.vb"
                dependencies(17) = "~/Nodal Display/Metrics.ascx"
                dependencies(18) = "~/Controls/Alerts.ascx.vb"
                dependencies(19) = "~/Controls/favourites.ascx"
                dependencies(20) = "~/Controls/Alerts.ascx"
                dependencies(21) = "~/test/Test.aspx"
                dependencies(22) = "~/Controls/MyData.ascx"
                dependencies(23) = "~/Main Controls/navigationbar.ascx"
                dependencies(24) = "~/Nodal Display/Nodes.ascx"
                dependencies(25) = "~/Main Controls/DocumentArea.ascx"
                dependencies(26) = "~/Nodal Display/Metrics.ascx.vb"
                dependencies(27) = "~/Main Controls/header.ascx"
                dependencies(28) = "~/Nodal Display/Nodes.ascx.vb"
                dependencies(29) = "~/test/Test.aspx.vb"
                dependencies(30) = "~/Main Controls/footer.ascx.vb"
                dependencies(31) = "~/Controls/Nodes.ascx"
                dependencies(32) = "~/Controls/Metrics.ascx.vb"
                dependencies(33) = "~/Nodal Display/Documents.ascx"
                dependencies(34) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(35) = "~/MasterPage.master"
                ' Wrapping happens once here; FrameworkInitialize hands the wrapped object to
                ' AddWrappedFileDependencies on every request.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' This is set only after both shared fields are filled, so a constructor that
                ' fails earlier leaves the setup to run again.
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds and is set on every construction, not only
            ' inside the one-time block.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False stops handlers such as Page_Load from being bound by method name, so the
        ''' code-behind must attach its handlers explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Each builder stores the new control in the code-behind field before configuring it, so
        ''' test_Test sees the same instance that is added to the tree.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblWindowTitle() As Label
            Dim ctrl As New Label()
            Me.lblWindowTitle = ctrl
            ctrl.TemplateControl = Me
            ' The theme skin is applied before the local properties, so the Width, Text and
            ' ForeColor set below override any skin values.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblWindowTitle"
            ctrl.Width = New Unit(100.0, UnitType.Percentage)
            ctrl.Text = "Companies to Target"
            ctrl.ForeColor = System.Drawing.Color.Black
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnSheetView() As Button
            Dim ctrl As New Button()
            Me.btnSheetView = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSheetView"
            ctrl.CssClass = "gButton"
            ctrl.Text = "Sheet View"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblTimePeriod() As Label
            Dim ctrl As New Label()
            Me.lblTimePeriod = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblTimePeriod"
            ctrl.Text = "Time Period : "
            ctrl.CssClass = "gText"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxtTimePeriod() As TextBox
            Dim ctrl As New TextBox()
            Me.txtTimePeriod = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtTimePeriod"
            ctrl.CssClass = "gTextField"
            ' Width goes through the raw style attribute rather than the Width property, so it is
            ' written into the rendered markup as given.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:50px")
            Return ctrl
        End Function

        ''' <summary>
        ''' The HTML input buttons skip ApplyStyleSheetSkin and get their class and style as plain
        ''' attributes.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnless() As HtmlInputButton
            Dim ctrl As New HtmlInputButton()
            Me.btnless = ctrl
            ctrl.TemplateControl = Me
            ' With type "button" a click does not submit the form; only the client function named
            ' in onclick runs.
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btnless"
            ctrl.Name = "btnless"
            ctrl.Value = "<"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "height:17px;")
            ' The click calls the client-side SubstractValue function from the page's script.
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "SubstractValue();")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtngreater() As HtmlInputButton
            Dim ctrl As New HtmlInputButton()
            Me.btngreater = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btngreater"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "height:17px;")
            ctrl.Name = "btngreater"
            ctrl.Value = ">"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            ' The click calls the client-side AddValue function, the counterpart of btnless.
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "AddValue();")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblDataNode() As Label
            Dim ctrl As New Label()
            Me.lblDataNode = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblDataNode"
            ctrl.Text = "Data Node :"
            ctrl.CssClass = "gText"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControldrpDataNode() As DropDownList
            Dim ctrl As New DropDownList()
            Me.drpDataNode = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "drpDataNode"
            ctrl.CssClass = "gDropDownList"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlchkCInclude() As CheckBox
            Dim ctrl As New CheckBox()
            Me.chkCInclude = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkCInclude"
            ' The CssClass here is "g", unlike the "gButton" and "gText" classes used by the
            ' neighbouring controls.
            ctrl.CssClass = "g"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnDownload() As Button
            Dim ctrl As New Button()
            Me.btnDownload = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnDownload"
            ctrl.CssClass = "gButton"
            ctrl.Text = "Download"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnSave() As Button
            Dim ctrl As New Button()
            Me.btnSave = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSave"
            ctrl.CssClass = "gButton"
            ctrl.Text = "Save"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnCancel() As Button
            Dim ctrl As New Button()
            Me.btnCancel = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnCancel"
            ctrl.CssClass = "gButton"
            ctrl.Text = "Cancel"
            Return ctrl
        End Function

        ''' <summary>
        ''' The three hidden inputs get no initial value here, so each renders empty until the
        ''' code-behind or client script sets it.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlhdnXmlString() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            Me.hdnXmlString = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnXmlString"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlhdnTimePeriod() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            Me.hdnTimePeriod = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnTimePeriod"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlhdnCurrentTPeriod() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            Me.hdnCurrentTPeriod = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnCurrentTPeriod"
            Return ctrl
        End Function

        ''' <summary>
        ''' Fills the ContentPlaceHolder1 template; __ctrl is the container the master page
        ''' supplies, and the order of AddParsedSubObject calls is the order in which the controls
        ''' render.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim titleLabel As Label
            Dim downloadButton, saveButton, cancelButton As Button
            Dim xmlStringHidden, timePeriodHidden, currentPeriodHidden As HtmlInputHidden
            Dim sheetViewButton As Button
            Dim timePeriodLabel As Label
            Dim timePeriodText As TextBox
            Dim lessButton, greaterButton As HtmlInputButton
            Dim dataNodeLabel As Label
            Dim dataNodeList As DropDownList
            Dim includeCheck As CheckBox
            ' Adding children through IParserAccessor follows the same path the page parser uses
            ' for declared content.
            Dim parser As IParserAccessor = __ctrl
            ' Emits the leading static markup as a slice of the cached string resource, taken by
            ' offset and length, so no literal copy is kept in code.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 16746, False))
            titleLabel = Me.__BuildControllblWindowTitle()
            parser.AddParsedSubObject(titleLabel)
            ' This slice begins where the previous one ended (0 + 16746), so the resource is read
            ' as one contiguous run with controls placed between slices.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(16746, 698, True))
            sheetViewButton = Me.__BuildControlbtnSheetView()
            parser.AddParsedSubObject(sheetViewButton)
            ' The short literals between controls carry only line breaks, indentation and
            ' non-breaking spaces that keep the toolbar items apart.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                     &nbsp;&nbsp; "))
            timePeriodLabel = Me.__BuildControllblTimePeriod()
            parser.AddParsedSubObject(timePeriodLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                     "))
            timePeriodText = Me.__BuildControltxtTimePeriod()
            parser.AddParsedSubObject(timePeriodText)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                     "))
            lessButton = Me.__BuildControlbtnless()
            parser.AddParsedSubObject(lessButton)
            parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "                     "))
            greaterButton = Me.__BuildControlbtngreater()
            parser.AddParsedSubObject(greaterButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                      &nbsp;&nbsp;"))
            dataNodeLabel = Me.__BuildControllblDataNode()
            parser.AddParsedSubObject(dataNodeLabel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                      &nbsp;"))
            dataNodeList = Me.__BuildControldrpDataNode()
            parser.AddParsedSubObject(dataNodeList)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                       &nbsp;"))
            includeCheck = Me.__BuildControlchkCInclude()
            parser.AddParsedSubObject(includeCheck)
            ' Starts at 17444, which is 16746 + 698, the end of the previous resource slice.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(17444, 548, True))
            downloadButton = Me.__BuildControlbtnDownload()
            parser.AddParsedSubObject(downloadButton)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;&nbsp;&nbsp;&nbsp;" & vbCrLf & "                  "))
            saveButton = Me.__BuildControlbtnSave()
            parser.AddParsedSubObject(saveButton)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;&nbsp;&nbsp;&nbsp;" & vbCrLf & "                  "))
            cancelButton = Me.__BuildControlbtnCancel()
            parser.AddParsedSubObject(cancelButton)
            ' This literal closes the table cells, rows and tables opened in the resource markup,
            ' so the hidden fields after it render outside the layout tables.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "               </tr> " & vbCrLf & "               " & vbCrLf & "          </table>" & vbCrLf & "         </td> " & vbCrLf & "      </tr> " & vbCrLf & "      " & vbCrLf & "</table> " & vbCrLf))
            xmlStringHidden = Me.__BuildControlhdnXmlString()
            parser.AddParsedSubObject(xmlStringHidden)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
            timePeriodHidden = Me.__BuildControlhdnTimePeriod()
            parser.AddParsedSubObject(timePeriodHidden)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
            currentPeriodHidden = Me.__BuildControlhdnCurrentTPeriod()
            parser.AddParsedSubObject(currentPeriodHidden)
            ' The inline script comes after the three hidden inputs, so when the browser runs
            ' doOnLoad while parsing, those elements already exist in the document.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<script type=""text/javascript"" language=""javascript"" >" & vbCrLf & " doOnLoad();" & vbCrLf & " " & vbCrLf & "</script>" & vbCrLf & vbCrLf))
        End Sub

        ''' <summary>
        ''' Sets page-level options and registers the content template; __ctrl is this same page
        ''' instance, passed in by FrameworkInitialize.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As test_test_aspx)
            ' The master page file must be set during initialization, before the master is applied
            ' to the page.
            __ctrl.MasterPageFile = "~/MasterPage.master"
            __ctrl.Title = "Lanmetec - Data Grid Data Entry...."
            ' With event validation off, posted values such as drpDataNode options added on the
            ' client are accepted without checking against what the server rendered.
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            ' The key "ContentPlaceHolder1" must match a ContentPlaceHolder ID in the master page,
            ' or the content cannot be placed.
            Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Dim parser As IParserAccessor = __ctrl
            ' Only whitespace sits at the top level of a content page; the visible markup comes
            ' from the template built in __BuildControlContent1.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "    " & vbCrLf & "   " & vbCrLf & "      " & vbCrLf & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' This must run before __BuildControlTree, because the template builder reads its
            ' literal markup through this pointer.
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            ' Dependencies are registered on every request from the shared object cached by the
            ' first constructor call.
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            ' A fixed value that the runtime compares to identify this page type; any change
            ' should come with a rebuild of the page.
            Return 666520041
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
