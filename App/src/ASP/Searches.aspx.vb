' Builds the search results page: the constructor sets the page's virtual path and, for the first
' instance only, loads the shared string resource and the list of files the page depends on.
' FrameworkInitialize then points the page at that resource, builds the control tree and registers
' the dependencies. The tree is a content template for the master page's ContentPlaceHolder1,
' placing a title label, a scrolling result div and a cancel button between literal markup slices
' read from the resource. Each built control is also stored in a field inherited from the base
' class, so that class's code can reach it.
Namespace ASP
    <Global.System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class searches_searches_aspx
        Inherits Global.Searches_Searches
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by all instances; it guards the one-time setup in the constructor, so later pages
        ''' reuse the loaded resource and dependency list.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the page's literal markup text, which the content builder reads in slices by
        ''' offset and length.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped form of the dependency paths, added to every instance in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <Global.System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Searches/Searches.aspx"
            ' The resource and the dependency list do not vary per request, so they are built only
            ' when the first instance is constructed.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' An upper bound of 35 gives 36 slots, indexes 0 through 35, one per path below:
                ' the page, the master page and several controls, most paired with their .vb code
                ' file.
                Dim dependencies(35) As String
                dependencies(0) = "~/Main Controls/navigationbar.ascx.vb"
                dependencies(1) = "~/Controls/Metrics.ascx"
                dependencies(2) = "~/Searches/Searches.aspx"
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
                dependencies(21) = "~/Main Controls/NodalDisplayArea.ascx"
                dependencies(22) = "~/Searches/Searches.aspx.vb"
                dependencies(23) = "~/Controls/MyData.ascx"
                dependencies(24) = "~/Main Controls/navigationbar.ascx"
                dependencies(25) = "~/Nodal Display/Nodes.ascx"
                dependencies(26) = "~/Main Controls/DocumentArea.ascx"
                dependencies(27) = "~/Nodal Display/Metrics.ascx.vb"
                dependencies(28) = "~/Main Controls/header.ascx"
                dependencies(29) = "~/Nodal Display/Nodes.ascx.vb"
                dependencies(30) = "~/Main Controls/footer.ascx.vb"
                dependencies(31) = "~/Controls/Nodes.ascx"
                dependencies(32) = "~/Controls/Metrics.ascx.vb"
                dependencies(33) = "~/Nodal Display/Documents.ascx"
                dependencies(34) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(35) = "~/MasterPage.master"
                ' Once these are registered, a change to any of these files invalidates the page.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' Set on each instance, outside the one-time block, so every request gets this
            ' timeout; the value is in seconds.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means handlers are not wired to page events by method name, so the base
        ''' class must attach its own.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblWindowTitle() As Global.System.Web.UI.WebControls.Label
            Dim titleLabel As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
            ' The label goes into the inherited field before it is configured, so base class code
            ' works with this same instance.
            Me.lblWindowTitle = titleLabel
            titleLabel.TemplateControl = Me
            ' The theme skin is applied first, so the width, text and colour set below take
            ' precedence over it.
            titleLabel.ApplyStyleSheetSkin(Me)
            titleLabel.ID = "lblWindowTitle"
            titleLabel.Width = New Global.System.Web.UI.WebControls.Unit(100.0R, Global.System.Web.UI.WebControls.UnitType.Percentage)
            titleLabel.Text = "Search Results"
            titleLabel.ForeColor = Global.System.Drawing.Color.Black
            Return titleLabel
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlSearchResultdiv() As Global.System.Web.UI.HtmlControls.HtmlGenericControl
            Dim resultDiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl = New Global.System.Web.UI.HtmlControls.HtmlGenericControl("div")
            Me.SearchResultdiv = resultDiv
            resultDiv.TemplateControl = Me
            resultDiv.ID = "SearchResultdiv"
            ' The fixed size and overflow:auto make the div scroll once its content exceeds 750 by
            ' 400 pixels.
            CType(resultDiv, Global.System.Web.UI.IAttributeAccessor).SetAttribute("style", "height:400px;width:750px; overflow:auto; vertical-align:top; text-align:left;")
            Dim parser As Global.System.Web.UI.IParserAccessor = resultDiv
            ' Only whitespace is parsed in, so the div starts empty and any results must be added
            ' to it at run time.
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                        " & vbCrLf & "                                                  " & vbCrLf & "                  "))
            Return resultDiv
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnCancel() As Global.System.Web.UI.WebControls.Button
            Dim cancelButton As Global.System.Web.UI.WebControls.Button = New Global.System.Web.UI.WebControls.Button()
            Me.btnCancel = cancelButton
            cancelButton.TemplateControl = Me
            cancelButton.ApplyStyleSheetSkin(Me)
            cancelButton.ID = "btnCancel"
            cancelButton.CssClass = "gButton"
            cancelButton.Text = "Cancel"
            Return cancelButton
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Global.System.Web.UI.Control)
            Dim titleLabel As Global.System.Web.UI.WebControls.Label
            Dim resultDiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl
            Dim cancelButton As Global.System.Web.UI.WebControls.Button
            Dim parser As Global.System.Web.UI.IParserAccessor = __ctrl
            ' The three resource slices are contiguous: 0 plus 1808 gives 1808, 1808 plus 631
            ' gives 2439, and the last slice ends at 2439 plus 332, which is 2771. Each control is
            ' inserted at the boundary between two slices, so the order of these calls fixes where
            ' it appears in the markup.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 1808, True))
            titleLabel = Me.__BuildControllblWindowTitle()
            parser.AddParsedSubObject(titleLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1808, 631, True))
            resultDiv = Me.__BuildControlSearchResultdiv()
            parser.AddParsedSubObject(resultDiv)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2439, 332, True))
            cancelButton = Me.__BuildControlbtnCancel()
            parser.AddParsedSubObject(cancelButton)
            ' This final literal is built inline rather than read from the resource, and it closes
            ' the surrounding table cells, rows and tables.
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("-->" & vbCrLf & "                </td>" & vbCrLf & "               </tr> " & vbCrLf & "               " & vbCrLf & "          </table>" & vbCrLf & "         </td> " & vbCrLf & "      </tr> " & vbCrLf & "      " & vbCrLf & "</table> " & vbCrLf & vbCrLf & vbCrLf & "    " & vbCrLf & "    " & vbCrLf))
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As searches_searches_aspx)
            ' The content for ContentPlaceHolder1 added below is shown inside this master page.
            __ctrl.MasterPageFile = "~/MasterPage.master"
            __ctrl.Title = "Lanmetec - Searches...."
            ' Turns off the validation of posted-back event arguments for this page.
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            ' The builder is not run here. It runs later, when the template is instantiated into
            ' the master page's placeholder, and is then passed that placeholder as its control.
            Me.AddContentTemplate("ContentPlaceHolder1", New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Dim parser As Global.System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbCrLf & vbCrLf))
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' This must run before the tree is built, because CreateResourceBasedLiteralControl
            ' reads its slices from this resource.
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            ' Registers the shared dependency list on this instance, so an edit to any listed file
            ' causes the page to be rebuilt.
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed value for the type; no per-instance data affects it.
            Return -805347726
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As Global.System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
