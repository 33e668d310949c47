' Builds and renders the shared page header as a user control whose layout is assembled in code.
' FrameworkInitialize binds the shared string resource, then BuildControlTree creates 21 child
' controls through one builder each, adds them in a fixed order and installs RenderHeader as the
' render delegate. RenderHeader interleaves resource text, literal HTML and those children, and it
' picks each child by its position in that order, so the two methods must change together. The
' logo and help icon paths switch between "./" and "../" depending on which page hosts the header.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class main_controls_header_ascx
    Inherits Global.includes_header

    ''' <summary>
    ''' Set by the first constructor to run, so the resource is read only once and reused by every
    ''' later instance in the application domain.
    ''' </summary>
    Private Shared initialized As Boolean
    ''' <summary>
    ''' Holds the resource block that SetStringResourcePointer binds and that
    ''' WriteUTF8ResourceString slices by offset and length during rendering.
    ''' </summary>
    Private Shared stringResource As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' Gives the control its application-relative path, which the framework uses as the base
        ' when it resolves relative URLs for this control.
        Me.AppRelativeVirtualPath = "~/Main Controls/header.ascx"
        ' Only the first instance reads the resource; later instances skip the read and use the
        ' cached value.
        If Not initialized Then
            stringResource = Me.ReadStringResource()
            initialized = True
        End If
    End Sub

    ''' <summary>
    ''' Returning False stops handlers named like Page_Load from being bound by name, so any event
    ''' handling has to be wired explicitly.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Each builder follows the same steps: store the new control in its field so code-behind can
    ''' reach it, apply the page's stylesheet skin before setting properties so the explicit values
    ''' below override the skin, then return the control to BuildControlTree.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlTxtSearch() As TextBox
        Dim result As TextBox
        Dim ctl As New TextBox()
        txtSearch = ctl
        ctl.ApplyStyleSheetSkin(Me.Page)
        ctl.ID = "txtSearch"
        ctl.CssClass = "gTextField"
        ' Columns sets the box's visible width in characters, not a limit on input length.
        ctl.Columns = 35
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlBtnSubmit() As Button
        Dim result As Button
        Dim ctl As New Button()
        btnSubmit = ctl
        ctl.ApplyStyleSheetSkin(Me.Page)
        ctl.ID = "btnSubmit"
        ctl.CssClass = "gButton"
        ctl.Text = "Search"
        result = ctl
        Return result
    End Function

    ''' <summary>
    ''' The click script returns the value of PromptMyIvew, so a false result cancels the postback
    ''' and any other result lets the image button post back.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlImgStoreMyView() As ImageButton
        Dim result As ImageButton
        Dim ctl As New ImageButton()
        ImgStoreMyView = ctl
        ctl.ApplyStyleSheetSkin(Me.Page)
        ctl.ID = "ImgStoreMyView"
        ctl.ImageUrl = "../images/PIN1_ICON.GIF"
        ' SetAttribute writes this style string verbatim onto the rendered tag, which fixes the
        ' icon's size in pixels.
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "border:0; height:16px;width:12px")
        ctl.ToolTip = "Save current view"
        ctl.OnClientClick = "javascript:return PromptMyIvew();"
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlImgLogIssue() As ImageButton
        Dim result As ImageButton
        Dim ctl As New ImageButton()
        ImgLogIssue = ctl
        ctl.ApplyStyleSheetSkin(Me.Page)
        ctl.ID = "ImgLogIssue"
        ctl.ImageUrl = "../images/support-icon.gif"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "border:0; height:16px;width:15px")
        ctl.ToolTip = "Log issue or change request"
        ' Same contract as the save-view icon: LogIssue returning false keeps the click on the
        ' client.
        ctl.OnClientClick = "javascript:return LogIssue();"
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlLogout() As ImageButton
        Dim result As ImageButton
        Dim ctl As New ImageButton()
        Logout = ctl
        ctl.ApplyStyleSheetSkin(Me.Page)
        ctl.ID = "Logout"
        ctl.ImageUrl = "../images/close.gif"
        ' This script has no return, so its result is ignored: OnLogout runs and the postback then
        ' always proceeds.
        ctl.OnClientClick = "javascript:OnLogout();"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "border:0")
        ctl.ToolTip = "Click to logout"
        result = ctl
        Return result
    End Function

    ''' <summary>
    ''' Each hidden input is only created and given an ID here; no value is set, so whatever it
    ''' holds comes from the browser on postback or from other code.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHndAlertStatus() As HtmlInputHidden
        Dim result As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hndAlertStatus = ctl
        ' Writes the type attribute explicitly onto the hidden input's tag.
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hndAlertStatus"
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHnddrpAlertType() As HtmlInputHidden
        Dim result As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hnddrpAlertType = ctl
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hnddrpAlertType"
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHndMyDocsStatus() As HtmlInputHidden
        Dim result As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hndMyDocsStatus = ctl
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hndMyDocsStatus"
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHnddrpDocumentAccess() As HtmlInputHidden
        Dim result As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hnddrpDocumentAccess = ctl
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hnddrpDocumentAccess"
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHnddrpDocumentTypes() As HtmlInputHidden
        Dim result As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hnddrpDocumentTypes = ctl
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hnddrpDocumentTypes"
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHndMyDataStatus() As HtmlInputHidden
        Dim result As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hndMyDataStatus = ctl
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hndMyDataStatus"
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHnddrpTableAccess() As HtmlInputHidden
        Dim result As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hnddrpTableAccess = ctl
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hnddrpTableAccess"
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHnddrpTableTypes() As HtmlInputHidden
        Dim result As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hnddrpTableTypes = ctl
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hnddrpTableTypes"
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHndNodesStatus() As HtmlInputHidden
        Dim result As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hndNodesStatus = ctl
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hndNodesStatus"
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHnddrpNodesAccess() As HtmlInputHidden
        Dim result As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hnddrpNodesAccess = ctl
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hnddrpNodesAccess"
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHnddrpNodeTypes() As HtmlInputHidden
        Dim result As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hnddrpNodeTypes = ctl
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hnddrpNodeTypes"
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHnddrpNodeLevel() As HtmlInputHidden
        Dim result As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hnddrpNodeLevel = ctl
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hnddrpNodeLevel"
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHndMetricsStatus() As HtmlInputHidden
        Dim result As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hndMetricsStatus = ctl
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hndMetricsStatus"
        result = ctl
        Return result
    End Function

    ''' <summary>
    ''' Starting from an empty Value means the field renders empty unless a posted value or other
    ''' code fills it later in the request.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHdnVersion() As HiddenField
        Dim result As HiddenField
        Dim ctl As New HiddenField()
        hdnVersion = ctl
        ctl.ID = "hdnVersion"
        ctl.Value = ""
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHdnVer() As HiddenField
        Dim result As HiddenField
        Dim ctl As New HiddenField()
        hdnVer = ctl
        ctl.ID = "hdnVer"
        ctl.Value = ""
        result = ctl
        Return result
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHdnUserId() As HiddenField
        Dim result As HiddenField
        Dim ctl As New HiddenField()
        hdnUserId = ctl
        ctl.ID = "hdnUserId"
        ctl.Value = ""
        result = ctl
        Return result
    End Function

    ''' <summary>
    ''' Adds the children in a fixed order, and that order defines the indices RenderHeader uses.
    ''' For example, the logout button is added fifth, so it is Controls(4). Inserting or reordering
    ''' a control here shifts every later index in RenderHeader.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildControlTree(ctrl As main_controls_header_ascx)
        Dim searchControl As TextBox = BuildControlTxtSearch()
        Dim docTypesControl, myDataStatusControl, tableAccessControl, tableTypesControl, nodesStatusControl, nodesAccessControl, nodeTypesControl, nodeLevelControl, metricsStatusControl As HtmlInputHidden
        Dim versionControl As HiddenField
        Dim submitControl As Button
        Dim verControl, userIdControl As HiddenField
        Dim storeViewControl, logIssueControl, logoutControl As ImageButton
        Dim alertStatusControl, alertTypeControl, myDocsStatusControl, docAccessControl As HtmlInputHidden
        ' Adding through IParserAccessor appends each child to Controls just as the markup parser
        ' would, so order of calls equals order in the collection.
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(searchControl)
        submitControl = BuildControlBtnSubmit()
        parser.AddParsedSubObject(submitControl)
        storeViewControl = BuildControlImgStoreMyView()
        parser.AddParsedSubObject(storeViewControl)
        logIssueControl = BuildControlImgLogIssue()
        parser.AddParsedSubObject(logIssueControl)
        logoutControl = BuildControlLogout()
        parser.AddParsedSubObject(logoutControl)
        alertStatusControl = BuildControlHndAlertStatus()
        parser.AddParsedSubObject(alertStatusControl)
        alertTypeControl = BuildControlHnddrpAlertType()
        parser.AddParsedSubObject(alertTypeControl)
        myDocsStatusControl = BuildControlHndMyDocsStatus()
        parser.AddParsedSubObject(myDocsStatusControl)
        docAccessControl = BuildControlHnddrpDocumentAccess()
        parser.AddParsedSubObject(docAccessControl)
        docTypesControl = BuildControlHnddrpDocumentTypes()
        parser.AddParsedSubObject(docTypesControl)
        myDataStatusControl = BuildControlHndMyDataStatus()
        parser.AddParsedSubObject(myDataStatusControl)
        tableAccessControl = BuildControlHnddrpTableAccess()
        parser.AddParsedSubObject(tableAccessControl)
        tableTypesControl = BuildControlHnddrpTableTypes()
        parser.AddParsedSubObject(tableTypesControl)
        nodesStatusControl = BuildControlHndNodesStatus()
        parser.AddParsedSubObject(nodesStatusControl)
        nodesAccessControl = BuildControlHnddrpNodesAccess()
        parser.AddParsedSubObject(nodesAccessControl)
        nodeTypesControl = BuildControlHnddrpNodeTypes()
        parser.AddParsedSubObject(nodeTypesControl)
        nodeLevelControl = BuildControlHnddrpNodeLevel()
        parser.AddParsedSubObject(nodeLevelControl)
        metricsStatusControl = BuildControlHndMetricsStatus()
        parser.AddParsedSubObject(metricsStatusControl)
        versionControl = BuildControlHdnVersion()
        parser.AddParsedSubObject(versionControl)
        verControl = BuildControlHdnVer()
        parser.AddParsedSubObject(verControl)
        userIdControl = BuildControlHdnUserId()
        parser.AddParsedSubObject(userIdControl)
        ' With a render delegate set, the children are not rendered in a simple loop; they appear
        ' only where RenderHeader places them.
        ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderHeader))
    End Sub

    ''' <summary>
    ''' Writes the header markup in one pass. parameterContainer is this control, so Controls(i) are
    ''' the 21 children added by BuildControlTree.
    ''' </summary>
    Private Sub RenderHeader(writer As HtmlTextWriter, parameterContainer As Control)
        ' Writes the resource bytes from offset 0 with length 16142, which ends where the logo
        ' image goes; the True flag declares the slice ASCII-only.
        Me.WriteUTF8ResourceString(writer, 0, 16142, True)
        ' InStr returns a 1-based position or 0, so each test is true when the page's path
        ' contains that name anywhere. These six pages get "./" image paths and every other page
        ' gets "../". Or evaluates every InStr call even after one matches.
        If InStr(Me.Page.AppRelativeVirtualPath, "home.aspx") > 0 Or InStr(Me.Page.AppRelativeVirtualPath, "MyAlert.aspx") > 0 Or InStr(Me.Page.AppRelativeVirtualPath, "NodalDisplay.aspx") > 0 Or InStr(Me.Page.AppRelativeVirtualPath, "MyDoc.aspx") > 0 Or InStr(Me.Page.AppRelativeVirtualPath, "MaxNodalDoc.aspx") > 0 Or InStr(Me.Page.AppRelativeVirtualPath, "MyFevDocs.aspx") > 0 Then
            writer.Write(" " & vbCrLf & "                <img src=""./images/IPLogo.gif"" width=""239"" height=""40"" alt="""" />" & vbCrLf & "        ")
        Else
            writer.Write(vbCrLf & "                <img src=""../images/IPLogo.gif"" width=""239"" height=""40"" alt="""" />" & vbCrLf & "        ")
        End If
        ' Resumes at offset 16142, exactly where the first slice stopped, and writes the next 311
        ' bytes before the search controls.
        Me.WriteUTF8ResourceString(writer, 16142, 311, True)
        ' Index 0 is the search box and index 1 the Search button, each closed off in its own
        ' table cell by the literal markup that follows.
        parameterContainer.Controls(0).RenderControl(writer)
        writer.Write("</td>" & vbCrLf & "                <td style=""width: 69%; height: 24px;"" align=""left"">")
        parameterContainer.Controls(1).RenderControl(writer)
        writer.Write("</td>" & vbCrLf & "              </tr>" & vbCrLf & "        </table></td>" & vbCrLf & "        <td style=""width: 10%; height: 40px;"" align=""right"">" & vbCrLf & "       ")
        ' Indices 2 and 3 are the save-view and log-issue icons, separated by non-breaking spaces
        ' in the right-aligned cell.
        parameterContainer.Controls(2).RenderControl(writer)
        writer.Write("&nbsp;" & vbCrLf & "       ")
        parameterContainer.Controls(3).RenderControl(writer)
        writer.Write("&nbsp;" & vbCrLf & "      " & vbCrLf & "        ")
        ' Tests the same six page names as the logo check, in a different order, so the help icon
        ' uses the same path prefix as the logo. The matching pages also call Show_Help1 instead
        ' of Show_Help.
        If InStr(Me.Page.AppRelativeVirtualPath, "home.aspx") > 0 Or InStr(Me.Page.AppRelativeVirtualPath, "NodalDisplay.aspx") > 0 Or InStr(Me.Page.AppRelativeVirtualPath, "MyDoc.aspx") > 0 Or InStr(Me.Page.AppRelativeVirtualPath, "MaxNodalDoc.aspx") > 0 Or InStr(Me.Page.AppRelativeVirtualPath, "MyAlert.aspx") > 0 Or InStr(Me.Page.AppRelativeVirtualPath, "MyFevDocs.aspx") > 0 Then
            writer.Write(" " & vbCrLf & "            " & vbCrLf & "              <img src=""./images/help.gif"" style=""border:0"" alt=""Click to view help""  OnClick=""javascript:Show_Help1();""  />" & vbCrLf & "           " & vbCrLf & "        ")
        Else
            writer.Write("    " & vbCrLf & "               <img src=""../images/help.gif"" style=""border:0"" alt=""Click to view help"" OnClick=""javascript:Show_Help();"" />" & vbCrLf & "        ")
        End If
        ' The logout markup inside this literal is sent as an HTML comment, so the browser
        ' receives it but does not display it.
        writer.Write("&nbsp;" & vbCrLf & "       <!--<img src=""images/close.gif"" style=""border:0"" alt="""" onclick=""javascript:parent.window.location.href='login.aspx'"" alt=""Click to close Lanmetec""/>&nbsp;&nbsp;-->" & vbCrLf & "       ")
        ' Index 4 is the logout button, placed after the help icon and before the table closes.
        parameterContainer.Controls(4).RenderControl(writer)
        writer.Write("&nbsp;&nbsp;" & vbCrLf & "            " & vbCrLf & "        </td>" & vbCrLf & "      </tr>" & vbCrLf & "             " & vbCrLf & " </table>" & vbCrLf & vbCrLf & "<!--Alert-->" & vbCrLf)
        ' From here the hidden fields follow in the order they were added: 5 and 6 under the Alert
        ' marker, 7 to 9 under Docs, 10 to 12 under MyData, 13 to 16 under Nodes, then 17 to 20
        ' after the Metrices marker.
        parameterContainer.Controls(5).RenderControl(writer)
        writer.Write(vbCrLf)
        parameterContainer.Controls(6).RenderControl(writer)
        writer.Write(vbCrLf & vbCrLf & "<!--Docs-->" & vbCrLf)
        parameterContainer.Controls(7).RenderControl(writer)
        writer.Write(vbCrLf)
        parameterContainer.Controls(8).RenderControl(writer)
        writer.Write(vbCrLf)
        parameterContainer.Controls(9).RenderControl(writer)
        writer.Write(vbCrLf & vbCrLf & "<!--MyData-->" & vbCrLf)
        parameterContainer.Controls(10).RenderControl(writer)
        writer.Write(vbCrLf)
        parameterContainer.Controls(11).RenderControl(writer)
        writer.Write(vbCrLf)
        parameterContainer.Controls(12).RenderControl(writer)
        writer.Write(vbCrLf & vbCrLf & "<!--Nodes-->" & vbCrLf)
        parameterContainer.Controls(13).RenderControl(writer)
        writer.Write(vbCrLf)
        parameterContainer.Controls(14).RenderControl(writer)
        writer.Write(vbCrLf)
        parameterContainer.Controls(15).RenderControl(writer)
        writer.Write(vbCrLf)
        parameterContainer.Controls(16).RenderControl(writer)
        writer.Write(vbCrLf & "  " & vbCrLf & "  <!--Metrices-->" & vbCrLf & "    ")
        ' Index 17 is hndMetricsStatus, followed by the version, ver and user-id hidden fields at
        ' 18, 19 and 20.
        parameterContainer.Controls(17).RenderControl(writer)
        writer.Write(vbCrLf & "    ")
        parameterContainer.Controls(18).RenderControl(writer)
        writer.Write(vbCrLf & "    ")
        parameterContainer.Controls(19).RenderControl(writer)
        writer.Write(vbCrLf & "    ")
        ' Index 20 is the last child. A control added at the end of BuildControlTree renders only
        ' if a matching call is added after this line.
        parameterContainer.Controls(20).RenderControl(writer)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        ' The base class initializes first. The resource pointer is then bound at offset 0, so the
        ' WriteUTF8ResourceString offsets in RenderHeader count from the start of the block.
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(stringResource, 0)
        ' The tree is built during FrameworkInitialize, so every child and field exists before
        ' later lifecycle stages and the code that uses them run.
        BuildControlTree(Me)
    End Sub
End Class
End Namespace
