' Builds the advanced search page's control tree at run time on top of the Searches_AdvanceSearch
' base class. Each __BuildControl function creates one control, stores it in the page field of the
' same name and sets its fixed properties. The container builders then add those controls in
' render order, interleaved with literal markup chunks. FrameworkInitialize drives the whole build
' after pointing the page at a string resource that is read once and shared by every instance. The
' form itself is placed through a content template for the master page's ContentPlaceHolder1, so
' it renders inside that placeholder.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    ''' <summary>
    ''' Implementing IRequiresSessionState gives each request to this page read-write access to
    ''' session state, and ASP.NET holds the session lock for the length of the request.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class searches_advancesearch_aspx
        Inherits Searches_AdvanceSearch
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by all instances: the first constructor sets it to True, so the resource read and
        ''' the dependency list are built once per application domain and reused by every later
        ''' request.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the string resource read in the constructor; FrameworkInitialize hands it to
        ''' SetStringResourcePointer so that each CreateResourceBasedLiteralControl call can slice
        ''' literal markup out of it by offset and length.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped dependency list built once in the constructor and then registered on each
        ''' instance in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode>
        Public Sub New()
            ' Set on every instance, before the shared check, because the virtual path is
            ' per-instance state that ties this object to its own .aspx path.
            Me.AppRelativeVirtualPath = "~/Searches/AdvanceSearch.aspx"
            ' Only the first construction in the application domain reads the resource and builds
            ' the dependency list; later constructions skip the whole block.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' Dim (35) gives 36 slots, 0 through 35, and every one is filled below; adding a
                ' dependency means raising the bound as well, or the new index throws
                ' IndexOutOfRangeException.
                Dim dependencies(35) As String
                ' The list covers this page's own markup and code file, the master page, and the
                ' user control markup and code files it relies on.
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
                dependencies(13) = "~/Nodal Display/Metrics.ascx.vb"
                dependencies(14) = "~/Nodal Display/Alerts.ascx"
                dependencies(15) = "~/Controls/favourites.ascx.vb"
                dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(17) = "~/Searches/AdvanceSearch.aspx"
                dependencies(18) = "~/MasterPage.master.vb"
                dependencies(19) = "~/Nodal Display/Metrics.ascx"
                dependencies(20) = "~/Controls/Alerts.ascx.vb"
                dependencies(21) = "~/Controls/favourites.ascx"
                dependencies(22) = "~/Controls/Alerts.ascx"
                dependencies(23) = "~/Nodal Display/Documents.ascx"
                dependencies(24) = "~/Main Controls/navigationbar.ascx"
                dependencies(25) = "~/Controls/MyData.ascx"
                dependencies(26) = "~/Nodal Display/Nodes.ascx"
                dependencies(27) = "~/Main Controls/DocumentArea.ascx"
                dependencies(28) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(29) = "~/Main Controls/header.ascx"
                dependencies(30) = "~/Nodal Display/Nodes.ascx.vb"
                dependencies(31) = "~/Main Controls/footer.ascx.vb"
                dependencies(32) = "~/Controls/Nodes.ascx"
                dependencies(33) = "~/Controls/Metrics.ascx.vb"
                dependencies(34) = "~/Searches/AdvanceSearch.aspx.vb"
                dependencies(35) = "~/MasterPage.master"
                ' The paths are wrapped once here, so FrameworkInitialize only has to attach the
                ' ready-made object to each new instance.
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' Runs on every construction, outside the shared block, so each request gets this
            ' ScriptTimeout; the value is in seconds, and ASP.NET applies it only when the
            ' application is not running in debug mode.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off name-based wiring of handlers such as Page_Load, so page
        ''' events reach only handlers that are attached explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Every builder follows the same order: assign the page field, apply the theme skin, then
        ''' set explicit properties, so values set here win over any skin value for the same
        ''' property.
        ''' </summary>
        <DebuggerNonUserCode>
        Private Function __BuildControllblWindowTitle() As Label
            Dim ctrl As New Label()
            lblWindowTitle = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblWindowTitle"
            ' A 100 percent width lets the title stretch across whatever cell contains it.
            ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ctrl.Text = "Advanced Search"
            ctrl.ForeColor = System.Drawing.Color.Black
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtSearchString() As TextBox
            Dim ctrl As New TextBox()
            txtSearchString = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtSearchString"
            ' Fixed at 500 pixels, unlike the date boxes, which are 80 pixels wide.
            ctrl.Width = New Unit(500.0R, UnitType.Pixel)
            ctrl.CssClass = "gTextField"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlchkSynopsis() As CheckBox
            Dim ctrl As New CheckBox()
            chkSynopsis = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkSynopsis"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlchkDeleted() As CheckBox
            Dim ctrl As New CheckBox()
            chkDeleted = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkDeleted"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControldrpOwner() As DropDownList
            Dim ctrl As New DropDownList()
            drpOwner = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "drpOwner"
            ctrl.CssClass = "gDropDownList"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtFDate() As TextBox
            Dim ctrl As New TextBox()
            txtFDate = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtFDate"
            ' Attributes set through IAttributeAccessor are written unchanged onto the rendered
            ' input, so these strings must be valid client script calls.
            CType(ctrl, IAttributeAccessor).SetAttribute("onmouseover", "Closeit();")
            ctrl.Width = New Unit(80.0R, UnitType.Pixel)
            ctrl.CssClass = "gTextField"
            ctrl.ReadOnly = False
            ' The argument is the rendered client ID ctl00_ContentPlaceHolder1_txtFDate, which
            ' comes from the master page and content placeholder naming; renaming the control or
            ' the placeholder, or changing the master nesting, changes the real ID so that this
            ' string no longer matches.
            CType(ctrl, IAttributeAccessor).SetAttribute("onchange", "showDates('ctl00_ContentPlaceHolder1_txtFDate')")
            ' ReadOnly is False so the user can type a date, and onblur passes the element itself
            ' to CheckDate each time focus leaves the box.
            CType(ctrl, IAttributeAccessor).SetAttribute("onblur", "CheckDate(this);")
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControltxtSDate() As TextBox
            Dim ctrl As New TextBox()
            txtSDate = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtSDate"
            ctrl.Width = New Unit(80.0R, UnitType.Pixel)
            CType(ctrl, IAttributeAccessor).SetAttribute("onmouseover", "Closeit();")
            ctrl.CssClass = "gTextField"
            ctrl.ReadOnly = False
            ' The same client-ID rule as for the from-date box applies here, this time for
            ' txtSDate.
            CType(ctrl, IAttributeAccessor).SetAttribute("onchange", "showDates('ctl00_ContentPlaceHolder1_txtSDate')")
            CType(ctrl, IAttributeAccessor).SetAttribute("onblur", "CheckDate(this);")
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlchkDocuments() As CheckBox
            Dim ctrl As New CheckBox()
            chkDocuments = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkDocuments"
            ' chkDocuments, chkNodes, chkTables and chkDocData start checked, while synopsis,
            ' deleted, tables-data and full-document start unchecked; these are only first-render
            ' defaults, because on postback the posted values replace them.
            ctrl.Checked = True
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlchkNodes() As CheckBox
            Dim ctrl As New CheckBox()
            chkNodes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkNodes"
            ctrl.Checked = True
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlchkTables() As CheckBox
            Dim ctrl As New CheckBox()
            chkTables = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkTables"
            ctrl.Checked = True
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlchkTablesData() As CheckBox
            Dim ctrl As New CheckBox()
            chkTablesData = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkTablesData"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlchkDocData() As CheckBox
            Dim ctrl As New CheckBox()
            chkDocData = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkDocData"
            ctrl.Checked = True
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlchkFullDocument() As CheckBox
            Dim ctrl As New CheckBox()
            chkFullDocument = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkFullDocument"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlAdvancedSearchdiv() As HtmlGenericControl
            ' The outer div is created with TemplateControl set, and its children are added
            ' through the parser accessor, so they become its child controls in the order added.
            Dim ctrl As New HtmlGenericControl("div")
            AdvancedSearchdiv = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "AdvancedSearchdiv"
            ' The fixed 400 by 750 pixel size with overflow:auto makes the long option table
            ' scroll inside the div instead of stretching the page.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "height:400px;width:750px; overflow:auto; vertical-align:top; text-align:left;")
            Dim searchStringBox As TextBox
            Dim tablesDataCheck, docDataCheck, fullDocumentCheck, synopsisCheck, deletedCheck As CheckBox
            Dim ownerList As DropDownList
            Dim fromDateBox, toDateBox As TextBox
            Dim documentsCheck, nodesCheck, tablesCheck As CheckBox
            Dim parser As IParserAccessor = ctrl
            ' The order of AddParsedSubObject calls is the render order: each literal supplies the
            ' table markup around the next control. Moving a control call without its neighbouring
            ' literals breaks the table rows. Resource-based literals take their text from the
            ' shared resource by offset and length rather than holding it inline.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 256, True))
            searchStringBox = __BuildControltxtSearchString()
            parser.AddParsedSubObject(searchStringBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(256, 372, True))
            synopsisCheck = __BuildControlchkSynopsis()
            parser.AddParsedSubObject(synopsisCheck)
            ' Closes the synopsis row and opens the row and cell for the deleted/hidden checkbox;
            ' each row's onmouseover calls Closeit.
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "                         <tr  onmouseover=""Closeit();""><td class=""gText"" style=""width:17%"">Include Deleted/hidden?:</td><td >"))
            deletedCheck = __BuildControlchkDeleted()
            parser.AddParsedSubObject(deletedCheck)
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "                         <tr  onmouseover=""Closeit();""><td class=""gText"" style=""width:17%"">Owner:</td>" & vbCrLf & "                           <td >"))
            ownerList = __BuildControldrpOwner()
            parser.AddParsedSubObject(ownerList)
            ' The Created Between row holds both date boxes, separated by the resource-based
            ' literal that follows the from-date box.
            parser.AddParsedSubObject(New LiteralControl(" </td></tr>                                                          " & vbCrLf & "                         <tr><td class=""gText"" style=""width:17%"">Created Between:</td>" & vbCrLf & "                             <td class=""gText"">" & vbCrLf & "                               "))
            fromDateBox = __BuildControltxtFDate()
            parser.AddParsedSubObject(fromDateBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(628, 1053, True))
            toDateBox = __BuildControltxtSDate()
            parser.AddParsedSubObject(toDateBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1681, 1550, True))
            documentsCheck = __BuildControlchkDocuments()
            parser.AddParsedSubObject(documentsCheck)
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "                         <tr onmouseover=""Closeit();""><td class=""gText"" style=""width:17%"">Search Nodes?:</td><td >"))
            nodesCheck = __BuildControlchkNodes()
            parser.AddParsedSubObject(nodesCheck)
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "                         <tr onmouseover=""Closeit();""><td class=""gText"" style=""width:17%"">Search Tables?:</td><td >"))
            tablesCheck = __BuildControlchkTables()
            parser.AddParsedSubObject(tablesCheck)
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "                         <tr onmouseover=""Closeit();""><td class=""gText"" style=""width:17%"">Search Tables Data?:</td><td >"))
            tablesDataCheck = __BuildControlchkTablesData()
            parser.AddParsedSubObject(tablesDataCheck)
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "                         <tr onmouseover=""Closeit();""><td class=""gText"" style=""width:17%"">Search Document against data items?:</td><td >"))
            docDataCheck = __BuildControlchkDocData()
            parser.AddParsedSubObject(docDataCheck)
            ' This resource slice sits between the document-data checkbox and the full-document
            ' checkbox, which is the last control in the table.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3231, 520, True))
            fullDocumentCheck = __BuildControlchkFullDocument()
            parser.AddParsedSubObject(fullDocumentCheck)
            ' Closes the last cell, row and table that were opened by earlier literals, so it must
            ' stay after the final checkbox.
            parser.AddParsedSubObject(New LiteralControl("<br />" & vbCrLf & "                                </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                        </table>" & vbCrLf & "                                                  " & vbCrLf & "                  "))
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnSearch() As Button
            Dim ctrl As New Button()
            btnSearch = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSearch"
            ctrl.CssClass = "gButton"
            ctrl.Text = "Search"
            ' The browser uses the result of ValidSearchString, so a false result stops the
            ' postback before the server ever sees the click.
            ctrl.OnClientClick = "return ValidSearchString()"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtnCancel() As Button
            Dim ctrl As New Button()
            btnCancel = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnCancel"
            ctrl.CssClass = "gButton"
            ' Unlike Search, Cancel has no client click script, so it always posts back.
            ctrl.Text = "Cancel"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhdnCancel() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnCancel = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.Name = "hdnCancel"
            ' Starts at "0"; as a hidden input it is posted with the form, so the server reads
            ' whatever value the page holds at submit time.
            ctrl.Value = "0"
            ctrl.ID = "hdnCancel"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhdnSDate() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnSDate = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.Name = "hdnSDate"
            ctrl.ID = "hdnSDate"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhdnFDate() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnFDate = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.Name = "hdnFDate"
            ctrl.ID = "hdnFDate"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim titleLabel As Label
            Dim searchDiv As HtmlGenericControl
            Dim searchButton, cancelButton As Button
            Dim cancelHidden, toDateHidden, fromDateHidden As HtmlInputHidden
            Dim parser As IParserAccessor = __ctrl
            ' The opening resource slice supplies the markup that comes before the title label.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3751, 13552, True))
            titleLabel = __BuildControllblWindowTitle()
            parser.AddParsedSubObject(titleLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(17303, 618, True))
            searchDiv = __BuildControlAdvancedSearchdiv()
            parser.AddParsedSubObject(searchDiv)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "               </tr> " & vbCrLf & "               " & vbCrLf & "               <tr>                      " & vbCrLf & "                 <td align=""center""  style=""height: 30px;background-color:#EDE6D5;"" >" & vbCrLf & "                  "))
            searchButton = __BuildControlbtnSearch()
            parser.AddParsedSubObject(searchButton)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;&nbsp;&nbsp;&nbsp;"))
            cancelButton = __BuildControlbtnCancel()
            parser.AddParsedSubObject(cancelButton)
            ' The hidden inputs come after the closing table markup, so they render outside the
            ' visible layout but still inside the form.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "               </tr> " & vbCrLf & "               " & vbCrLf & "          </table>" & vbCrLf & "         </td> " & vbCrLf & "      </tr> " & vbCrLf & "      " & vbCrLf & "</table> " & vbCrLf & vbCrLf & "    "))
            cancelHidden = __BuildControlhdnCancel()
            parser.AddParsedSubObject(cancelHidden)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            toDateHidden = __BuildControlhdnSDate()
            parser.AddParsedSubObject(toDateHidden)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            fromDateHidden = __BuildControlhdnFDate()
            parser.AddParsedSubObject(fromDateHidden)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "    " & vbCrLf))
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(ByVal __ctrl As searches_advancesearch_aspx)
            ' MasterPageFile must be set before the master page is applied during initialization;
            ' setting it after that point throws, which is why it is set while the tree is being
            ' built.
            __ctrl.MasterPageFile = "~/MasterPage.master"
            __ctrl.Title = "Lanmetec - AdvanceSearch...."
            ' With event validation off, posted values and event arguments are not checked against
            ' what was rendered; for example, a drpOwner value that was not among the rendered
            ' items is still accepted.
            __ctrl.EnableEventValidation = False
            InitializeCulture()
            ' This only registers the content builder; __BuildControlContent1 runs when the master
            ' page instantiates ContentPlaceHolder1, not during this call.
            AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Dim parser As IParserAccessor = __ctrl
            ' Added directly to the page rather than to any content template.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & vbCrLf & vbCrLf))
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            ' Order matters: the resource pointer must be set before __BuildControlTree, because
            ' the resource-based literals read from it, and the shared dependencies are attached
            ' once the tree exists.
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed constant, so the framework gets the same value for every instance of
            ' this type.
            Return -229843797
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
