' Renders the search-results page for "~/Searches/SpecificItemSearch.aspx" on top of the logic in
' Searches_SpecificItemSearch, and requires session state. The first instance reads the page's
' string resource and its file-dependency list into shared fields, and later instances reuse them.
' FrameworkInitialize then points the page at that resource, builds the control tree and registers
' the dependencies. The tree places a title label, a scrolling results div and a Cancel button
' into ContentPlaceHolder1 of the master page, wrapped in table markup.
#Region " Imports "

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

#End Region

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class searches_specificitemsearch_aspx
    Inherits Global.Searches_SpecificItemSearch
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Set only after both shared values below are filled, so later constructors skip rereading the
    ''' resource and the dependency list.
    ''' </summary>
    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Searches/SpecificItemSearch.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' An upper bound of 35 gives 36 slots, indexes 0 to 35, each filled below.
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
            dependencies(12) = "~/Searches/SpecificItemSearch.aspx"
            dependencies(13) = "~/Controls/Documents.ascx.vb"
            dependencies(14) = "~/Searches/SpecificItemSearch.aspx.vb"
            dependencies(15) = "~/Nodal Display/Alerts.ascx"
            dependencies(16) = "~/Controls/favourites.ascx.vb"
            dependencies(17) = "~/Nodal Display/Alerts.ascx.vb"
            dependencies(18) = "~/MasterPage.master.vb"
            dependencies(19) = "~/Nodal Display/Metrics.ascx"
            dependencies(20) = "~/Controls/Alerts.ascx.vb"
            dependencies(21) = "~/Controls/favourites.ascx"
            dependencies(22) = "~/Controls/Alerts.ascx"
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
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' This runs on every instance, outside the one-time block. The value is in seconds.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False turns off automatic wiring of handlers by method name, so page events reach
    ''' only handlers attached explicitly.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblWindowTitle() As Label
        Dim ctrl As Label = New Label()
        Me.lblWindowTitle = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblWindowTitle"
        ctrl.Width = New Unit(100.0R, UnitType.Percentage)
        ctrl.Text = "Search Results"
        ctrl.ForeColor = System.Drawing.Color.Black
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSearchResultdiv() As HtmlGenericControl
        Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.SearchResultdiv = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "SearchResultdiv"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "height:400px;width:750px; overflow:auto; vertical-align:top; text-align:left;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        " & vbCrLf & "                                                  " & vbCrLf & "                  "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbtnCancel() As HtmlInputButton
        Dim ctrl As HtmlInputButton = New HtmlInputButton()
        Me.btnCancel = ctrl
        ctrl.TemplateControl = Me
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ctrl.ID = "btnCancel"
        ctrl.Value = "Cancel"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlContent1(ByVal __ctrl As Control)
        Dim titleLabel As Label
        Dim resultDiv As HtmlGenericControl
        Dim cancelButton As HtmlInputButton
        Dim parser As IParserAccessor = __ctrl
        ' The two resource slices are contiguous. The first covers offsets 0 to 1807, and the
        ' second starts at 1808 and runs 631 characters, ending at 2438.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 1808, True))
        titleLabel = Me.__BuildControllblWindowTitle()
        parser.AddParsedSubObject(titleLabel)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1808, 631, True))
        resultDiv = Me.__BuildControlSearchResultdiv()
        parser.AddParsedSubObject(resultDiv)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "               </tr> " & vbCrLf & "               " & vbCrLf & "               <tr>                      " & vbCrLf & "                 <td align=""center""  style=""height: 30px;background-color:#EDE6D5;"" >" & vbCrLf & "                  "))
        cancelButton = Me.__BuildControlbtnCancel()
        parser.AddParsedSubObject(cancelButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "               </tr> " & vbCrLf & "               " & vbCrLf & "          </table>" & vbCrLf & "         </td> " & vbCrLf & "      </tr> " & vbCrLf & "      " & vbCrLf & "</table> " & vbCrLf & vbCrLf & vbCrLf & "    " & vbCrLf & "    " & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As searches_specificitemsearch_aspx)
        __ctrl.MasterPageFile = "~/MasterPage.master"
        __ctrl.Title = "Lanmetec - Specific ItemSearches...."
        __ctrl.EnableEventValidation = False
        Me.InitializeCulture()
        Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        ' The resource pointer must be set before the tree is built, because the resource-based
        ' literals read their slices from it.
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return 1156167246
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
