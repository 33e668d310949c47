Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.IO
Imports System.ComponentModel
Imports AjaxPro

Namespace ASP
''' <summary>
''' Page class for ~/Document/DocumentRejectionApproval.aspx. It builds every control of the content
''' area in code and writes the markup through two render delegates, one for the content area and
''' one for the status panel. The control fields it assigns through Me are inherited from
''' Document_DocumentRejectionApproval. The DOC_STATUS, ParamModeType, DocHasBLOBData and
''' DocsInDocReviewBlob values that the delegates test are not declared in this class, so they
''' decide what each request shows.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScopeAttribute()> _
Public Class document_documentrejectionapproval_aspx
    Inherits Global.Document_DocumentRejectionApproval

    ''' <summary>
    ''' True once the shared resource and dependency list below have been filled.
    ''' </summary>
    Private Shared __initialized As Boolean

    ''' <summary>
    ''' Holds the page's static markup, read once by the constructor and shared by all instances.
    ''' FrameworkInitialize points each instance at it, and every WriteUTF8ResourceString call reads
    ''' an (offset, length) slice from it. The render methods therefore depend on its exact layout.
    ''' </summary>
    Private Shared __stringResource As Object

    ''' <summary>
    ''' Wrapped form of the 36 paths listed in the constructor. It is built once and handed to
    ''' AddWrappedFileDependencies for each instance in FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub New()
        ' The base constructor runs first, so whatever the inherited class sets up exists before
        ' the path and the shared values are filled in.
        MyBase.New()
        ' This path is the base for resolving relative URLs on the page. Examples are
        ' ../MasterPage/MasterPage.master in __BuildControlTree and ../images/btn_checkin.jpg on
        ' the check-in button, both of which resolve from ~/Document.
        Me.AppRelativeVirtualPath = "~/Document/DocumentRejectionApproval.aspx"
        ' This shared setup runs once for the type and is then reused by every instance. The flag
        ' is assigned last, after the string resource and dependency list are filled.
        If Not document_documentrejectionapproval_aspx.__initialized Then
            ' The resource has to be loaded before any instance reaches FrameworkInitialize,
            ' because SetStringResourcePointer there hands this shared object to the instance.
            ' Constructing the first instance is what loads it.
            document_documentrejectionapproval_aspx.__stringResource = Me.ReadStringResource()
            ' Dim dependencies(35) gives 36 slots, indexes 0 to 35. Adding a file needs the bound
            ' raised to match.
            Dim dependencies(35) As String
            ' The list holds both markup and code-behind files for the master page, for controls
            ' under Main Controls, Controls and Nodal Display, and for the page itself at indexes
            ' 13 and 21. Adding a path without raising the array bound throws
            ' IndexOutOfRangeException here.
            dependencies(0) = "~/Main Controls/navigationbar.ascx.vb"
            dependencies(1) = "~/Controls/Metrics.ascx"
            dependencies(2) = "~/Main Controls/NodalDisplayArea.ascx"
            dependencies(3) = "~/Nodal Display/MyData.ascx.vb"
            dependencies(4) = "~/Main Controls/header.ascx.vb"
            dependencies(5) = "~/Main Controls/DocumentArea.ascx.vb"
            dependencies(6) = "~/Controls/favourites.ascx"
            dependencies(7) = "~/Controls/MyData.ascx.vb"
            dependencies(8) = "~/Controls/Documents.ascx"
            dependencies(9) = "~/Main Controls/footer.ascx"
            dependencies(10) = "~/Controls/Nodes.ascx.vb"
            dependencies(11) = "~/Nodal Display/MyData.ascx"
            dependencies(12) = "~/Main Controls/NodalDisplayArea.ascx.vb"
            dependencies(13) = "~/Document/DocumentRejectionApproval.aspx.vb"
            dependencies(14) = "~/Controls/Documents.ascx.vb"
            dependencies(15) = "~/Nodal Display/Alerts.ascx"
            dependencies(16) = "~/Controls/favourites.ascx.vb"
            dependencies(17) = "~/Nodal Display/Alerts.ascx.vb"
            dependencies(18) = "~/Nodal Display/Documents.ascx.vb"
            dependencies(19) = "~/Nodal Display/Metrics.ascx"
            dependencies(20) = "~/Controls/Alerts.ascx.vb"
            dependencies(21) = "~/Document/DocumentRejectionApproval.aspx"
            dependencies(22) = "~/Controls/Alerts.ascx"
            dependencies(23) = "~/Controls/MyData.ascx"
            dependencies(24) = "~/Main Controls/navigationbar.ascx"
            dependencies(25) = "~/Nodal Display/Nodes.ascx"
            dependencies(26) = "~/Main Controls/DocumentArea.ascx"
            dependencies(27) = "~/Nodal Display/Metrics.ascx.vb"
            dependencies(28) = "~/Main Controls/header.ascx"
            dependencies(29) = "~/MasterPage/MasterPage.master.vb"
            dependencies(30) = "~/Nodal Display/Nodes.ascx.vb"
            dependencies(31) = "~/MasterPage/MasterPage.master"
            dependencies(32) = "~/Main Controls/footer.ascx.vb"
            dependencies(33) = "~/Controls/Nodes.ascx"
            dependencies(34) = "~/Controls/Metrics.ascx.vb"
            dependencies(35) = "~/Nodal Display/Documents.ascx"
            ' The listed files are wrapped once and shared, then attached to each instance in
            ' FrameworkInitialize.
            document_documentrejectionapproval_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            ' The flag is set only here. If anything earlier in this block throws, the flag stays
            ' False and the whole setup is tried again on the next construction.
            document_documentrejectionapproval_aspx.__initialized = True
        End If
        ' ScriptTimeout is in seconds, so 30000000 is about 347 days per request.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False turns off automatic wiring of handlers by name, such as Page_Load. Event
    ''' handlers must be attached explicitly.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Each HtmlInputHidden builder follows the same steps: create the control, store it in the
    ''' inherited field so page code can reach it by name, tie it to this page as its template
    ''' control, force type="hidden", then set the ID. __BuildControlContentID calls these builders
    ''' in order and adds each result to the content area.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnCommentNo() As HtmlInputHidden
        Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
        ' The field is assigned before anything else, so the field and the tree hold the very same
        ' instance. Server code that later changes hdnCommentNo.Value changes what is rendered.
        Me.hdnCommentNo = __ctrl
        __ctrl.TemplateControl = Me
        ' The type attribute is set explicitly so the control renders as an input of type hidden.
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ' Inside the master page's content area, the rendered id and name carry the
        ' naming-container prefixes. Client script therefore has to find the field by its rendered
        ' ClientID, not by this bare ID.
        __ctrl.ID = "hdnCommentNo"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnPageTaskSection() As HtmlInputHidden
        Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdnPageTaskSection = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnPageTaskSection"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnType() As HtmlInputHidden
        Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdnType = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnType"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnReviewComment() As HtmlInputHidden
        Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdnReviewComment = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnReviewComment"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnStatus() As HtmlInputHidden
        Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdnStatus = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnStatus"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnResponseBy() As HtmlInputHidden
        Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdnResponseBy = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnResponseBy"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnAcceptRejectChange() As HtmlInputHidden
        Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdnAcceptRejectChange = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnAcceptRejectChange"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnFileReferer() As HtmlInputHidden
        Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdnFileReferer = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnFileReferer"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnDocRef() As HtmlInputHidden
        Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdnDocRef = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnDocRef"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnDocDesc() As HtmlInputHidden
        Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdnDocDesc = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnDocDesc"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnDOC_STATUS() As HtmlInputHidden
        Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
        Me.hdnDOC_STATUS = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnDOC_STATUS"
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 11 of the content area. It renders as an empty span unless Text is assigned later in
    ''' the request, and __RenderContentID writes it just before the first closing &lt;/td&gt;.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControllblTitle() As Label
        Dim __ctrl As Label = New Label()
        Me.lblTitle = __ctrl
        __ctrl.TemplateControl = Me
        ' The skin is applied before the properties below, so the values set here override any
        ' skin values.
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblTitle"
        __ctrl.Text = ""
        Return __ctrl
    End Function

    ''' <summary>
    ''' HiddenField is a web control that writes a hidden input by itself, so, unlike the
    ''' HtmlInputHidden builders above, no type attribute is set. The eight HiddenField builders
    ''' from here to hdnMaxCommentNo fill content-area children 12 to 19.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnDOC_NO() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hdnDOC_NO = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "hdnDOC_NO"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnUserID() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hdnUserID = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "hdnUserID"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnVersion() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hdnVersion = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "hdnVersion"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnGridModeType() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hdnGridModeType = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "hdnGridModeType"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnStatus_Date() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hdnStatus_Date = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "hdnStatus_Date"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnStatus_By() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hdnStatus_By = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "hdnStatus_By"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnUser_Name() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hdnUser_Name = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "hdnUser_Name"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnMaxCommentNo() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hdnMaxCommentNo = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "hdnMaxCommentNo"
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 20 of the content area, written between two resource chunks.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControllblWindowTitle() As Label
        Dim __ctrl As Label = New Label()
        Me.lblWindowTitle = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblWindowTitle"
        ' The 100% width is relative to whatever contains the span. Width and ForeColor are
        ' written as inline style, which outranks the same properties from a CSS class.
        __ctrl.Width = New Unit(100.0R, UnitType.Percentage)
        __ctrl.ForeColor = System.Drawing.Color.Black
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControllblError() As Label
        Dim __ctrl As Label = New Label()
        Me.lblError = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblError"
        __ctrl.Text = ""
        ' An invisible label writes no markup at all until server code makes it visible.
        __ctrl.Visible = False
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 22 of the content area. Its cell is closed by the literal that then opens the cell for
    ''' the status panel.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControllblDocuementReference() As Label
        Dim __ctrl As Label = New Label()
        Me.lblDocuementReference = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        ' CssClass supplies the text-field look. The border and 150px width set below are written
        ' as inline style on the span and take precedence over the same properties in gTextField.
        __ctrl.CssClass = "gTextField"
        __ctrl.ID = "lblDocuementReference"
        __ctrl.BorderStyle = BorderStyle.Solid
        __ctrl.BorderColor = System.Drawing.Color.Gray
        __ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
        __ctrl.Width = New Unit(150.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Built as child 0 of pnlStatusAndActions rather than of the content area.
    ''' __RenderpnlStatusAndActions writes it first, inside the first cell of the panel's table.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControllblDocumentAlertAction() As Label
        Dim __ctrl As Label = New Label()
        Me.lblDocumentAlertAction = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblDocumentAlertAction"
        __ctrl.CssClass = "gBoldText"
        __ctrl.Text = ""
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 1 of the panel, written on every render right after the first cell, with no status or
    ''' mode condition.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlImgForWatch() As ImageButton
        Dim __ctrl As ImageButton = New ImageButton()
        Me.ImgForWatch = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "ImgForWatch"
        __ctrl.Height = New Unit(20.0R, UnitType.Pixel)
        __ctrl.Width = New Unit(50.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 2 of the panel, written only for statuses "N" and "O".
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlImgForCheckIn() As ImageButton
        Dim __ctrl As ImageButton = New ImageButton()
        Me.ImgForCheckIn = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "ImgForCheckIn"
        __ctrl.Height = New Unit(20.0R, UnitType.Pixel)
        __ctrl.Width = New Unit(70.0R, UnitType.Pixel)
        __ctrl.ImageUrl = "../images/btn_checkin.jpg"
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 3 of the panel, written only in mode "C" with status "A", "R" or "I".
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlImgForCheckOut() As ImageButton
        Dim __ctrl As ImageButton = New ImageButton()
        Me.ImgForCheckOut = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "ImgForCheckOut"
        __ctrl.Height = New Unit(20.0R, UnitType.Pixel)
        __ctrl.Width = New Unit(70.0R, UnitType.Pixel)
        __ctrl.ImageUrl = "~/images/btn_checkout.jpg"
        ' checkDownload runs first. The postback goes ahead only when ShowAlertForCheckOut does
        ' not return false.
        __ctrl.OnClientClick = "javascript:checkDownload();javascript:return ShowAlertForCheckOut();"
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 4 of the panel. Whether its whole table cell is written depends on DocHasBLOBData.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlImgForReadDoc() As ImageButton
        Dim __ctrl As ImageButton = New ImageButton()
        Me.ImgForReadDoc = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "ImgForReadDoc"
        __ctrl.Height = New Unit(20.0R, UnitType.Pixel)
        __ctrl.Width = New Unit(50.0R, UnitType.Pixel)
        __ctrl.ImageUrl = "~/images/btn_read.jpg"
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 5 of the panel, written on every render in the single cell of the panel's second row.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControllblLastStatusDetail() As Label
        Dim __ctrl As Label = New Label()
        Me.lblLastStatusDetail = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblLastStatusDetail"
        __ctrl.CssClass = "gNormalTextGroup"
        __ctrl.Width = New Unit(300.0R, UnitType.Pixel)
        __ctrl.Text = ""
        __ctrl.ForeColor = System.Drawing.Color.Gray
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 23 of the content area. With GroupingText set, the panel renders as a fieldset whose
    ''' legend is the caption below, and its children are written by the render delegate instead of
    ''' the default child rendering.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlpnlStatusAndActions() As Panel
        Dim __ctrl As Panel = New Panel()
        Me.pnlStatusAndActions = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "pnlStatusAndActions"
        __ctrl.CssClass = "gNormalTextGroup"
        ' ChrW(160) is a non-breaking space, used so the padding around the group caption is not
        ' collapsed by the browser.
        __ctrl.GroupingText = ChrW(160) & "Status And Actions: " & ChrW(160) & " "
        Dim __ctrl1 As Label = Me.__BuildControllblDocumentAlertAction()
        ' Children added through IParserAccessor go into the panel's own Controls collection,
        ' which is what parameterContainer.Controls indexes in the panel's render delegate.
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As ImageButton = Me.__BuildControlImgForWatch()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As ImageButton = Me.__BuildControlImgForCheckIn()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As ImageButton = Me.__BuildControlImgForCheckOut()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As ImageButton = Me.__BuildControlImgForReadDoc()
        __parser.AddParsedSubObject(__ctrl5)
        Dim __ctrl6 As Label = Me.__BuildControllblLastStatusDetail()
        __parser.AddParsedSubObject(__ctrl6)
        ' Rendering goes through this delegate, which picks child controls by position in
        ' Controls. The order of the AddParsedSubObject calls above is therefore fixed: 0
        ' lblDocumentAlertAction, 1 ImgForWatch, 2 ImgForCheckIn, 3 ImgForCheckOut, 4
        ' ImgForReadDoc, 5 lblLastStatusDetail. Inserting, removing or reordering a child shifts
        ' every later index in __RenderpnlStatusAndActions.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderpnlStatusAndActions))
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child controls that are skipped here still exist on the server for this request. They simply
    ''' emit no markup, so the cell layout varies with DOC_STATUS, ParamModeType and DocHasBLOBData.
    ''' </summary>
    Private Sub __RenderpnlStatusAndActions(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        ' Static markup comes from the shared string resource as (offset, length) chunks that tile
        ' it in order without gaps. Here 0 + 260 = 260 feeds the next call, and 260 + 268 = 528 is
        ' where __RenderContentID starts. Editing one chunk's length moves every later offset.
        Me.WriteUTF8ResourceString(__w, 0, 260, True)
        ' The label comes right after the first resource chunk, inside the first cell of the
        ' panel's table. The literal below closes that cell and opens the one holding the watch
        ' button.
        parameterContainer.Controls(0).RenderControl(__w)
        __w.Write(vbCrLf & "                                        </td>" & vbCrLf & "                                        <td>" & vbCrLf & "                                        ")
        parameterContainer.Controls(1).RenderControl(__w)
        ' Chunk 260 to 528 closes the watch cell and opens the check-in cell, so that cell is
        ' written even when its button is not.
        Me.WriteUTF8ResourceString(__w, 260, 268, True)
        ' The check-in button is written only while DOC_STATUS is "N" or "O". Any other status,
        ' including an empty one, leaves the cell empty.
        If DOC_STATUS = "N" Or DOC_STATUS = "O" Then
            parameterContainer.Controls(2).RenderControl(__w)
            __w.Write("                                               " & vbCrLf & "                                            ")
        End If
        ' This literal closes the check-in cell and opens the check-out cell in every case, so the
        ' two cells before the optional read cell are always present.
        __w.Write(vbCrLf & "                                        </td>" & vbCrLf & "                                        <td>" & vbCrLf & "                                            ")
        ' Check-out needs both mode "C" and a status of "A", "R" or "I". AndAlso skips the status
        ' test when the mode differs.
        If ParamModeType = "C" AndAlso (DOC_STATUS = "A" Or DOC_STATUS = "R" Or DOC_STATUS = "I") Then
            parameterContainer.Controls(3).RenderControl(__w)
            __w.Write("&nbsp;" & vbCrLf & "                                                " & vbCrLf & "                                            ")
        End If
        ' For example, with status "A", mode "C" and stored data present, the check-in cell is
        ' empty, the check-out cell holds its button followed by a non-breaking space, and a read
        ' cell follows. With status "N" in mode "R", the check-in cell holds its button and the
        ' check-out cell stays empty.
        __w.Write(vbCrLf & "                                        </td>" & vbCrLf & "                                        ")
        ' The whole read cell, not just the button, is left out when there is no stored document
        ' data, so that row then has one cell fewer.
        If DocHasBLOBData Then
            __w.Write(vbCrLf & "                                        <td>" & vbCrLf & "                                        ")
            parameterContainer.Controls(4).RenderControl(__w)
            __w.Write("                                                                                    " & vbCrLf & "                                        </td>" & vbCrLf & "                                        ")
        End If
        ' The second row has one cell, 171px wide, holding the status-detail label, however many
        ' cells the first row ended up with.
        __w.Write(vbCrLf & "                                    </tr>" & vbCrLf & "                                    <tr>" & vbCrLf & "                                        <td align=""center"" class=""gBoldText"" style=""width: 171px"">" & vbCrLf & "                                            ")
        parameterContainer.Controls(5).RenderControl(__w)
        __w.Write("&nbsp;&nbsp;" & vbCrLf & "                                        </td>" & vbCrLf & "                                    </tr>" & vbCrLf & "                                </table>" & vbCrLf & "                            ")
    End Sub

    ''' <summary>
    ''' Child 24 of the content area, written between two resource chunks after the status panel. It
    ''' has the same bordered look as the reference label but is 350px wide.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControllblDocumentDescription() As Label
        Dim __ctrl As Label = New Label()
        Me.lblDocumentDescription = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.CssClass = "gTextField"
        __ctrl.ID = "lblDocumentDescription"
        __ctrl.BorderStyle = BorderStyle.Solid
        __ctrl.BorderColor = System.Drawing.Color.Gray
        __ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
        __ctrl.Width = New Unit(350.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 25. It is the last control written before the literal that opens the row holding the
    ''' Action dropdown.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControllblDocumentVersion() As Label
        Dim __ctrl As Label = New Label()
        Me.lblDocumentVersion = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.CssClass = "gTextField"
        __ctrl.ID = "lblDocumentVersion"
        __ctrl.BorderStyle = BorderStyle.Solid
        __ctrl.BorderColor = System.Drawing.Color.Gray
        __ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
        __ctrl.Width = New Unit(50.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 26, written only in modes "R" and "A". No items are added here, so the list is empty
    ''' until items are added later in the request. View state is not turned off for it, so items
    ''' added on a first request are kept across postbacks.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControldrpAction() As DropDownList
        Dim __ctrl As DropDownList = New DropDownList()
        Me.drpAction = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "drpAction"
        __ctrl.CssClass = "gDropDownList"
        __ctrl.Width = New Unit(150.0R, UnitType.Pixel)
        ' The change handler runs only SetGrid on the client. AutoPostBack is not set, so picking
        ' an action does not post back by itself.
        CType(__ctrl, IAttributeAccessor).SetAttribute("onChange", "Javascript:return SetGrid();")
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 27. Its click returns whatever OpenNewWindowUploadedDocument returns, so a false
    ''' result keeps the button from posting back.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlbtnViewDocument() As Button
        Dim __ctrl As Button = New Button()
        Me.btnViewDocument = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnViewDocument"
        __ctrl.CssClass = "gButton"
        __ctrl.Text = "View Document"
        __ctrl.Width = New Unit(150.0R, UnitType.Pixel)
        __ctrl.OnClientClick = "javascript:return OpenNewWindowUploadedDocument();"
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 28, written between two resource chunks just above the grid.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControllblColumnSetting() As Label
        Dim __ctrl As Label = New Label()
        Me.lblColumnSetting = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblColumnSetting"
        ' Non-breaking spaces pad the caption so the padding survives HTML whitespace collapsing.
        __ctrl.Text = " " & ChrW(160) & " Reviewer / Approval List: " & ChrW(160) & " "
        ' The absolute position and -10px top margin pull the caption up over the top edge of the
        ' content that follows. The white background hides whatever it covers.
        CType(__ctrl, IAttributeAccessor).SetAttribute("Style", "position: absolute; margin-top: -10px; background-color:White")
        __ctrl.CssClass = "gNormalText"
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 29, written after the caption label and followed by the closing &lt;/div&gt; literal
    ''' in __RenderContentID.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlMMDocRejectionApprovGrd() As Global.ZenleVan.MMDocumentRejectionApprovalGrid
        Dim __ctrl As Global.ZenleVan.MMDocumentRejectionApprovalGrid = New Global.ZenleVan.MMDocumentRejectionApprovalGrid()
        Me.MMDocRejectionApprovGrd = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "MMDocRejectionApprovGrd"
        ' With view state off, the grid's data is not restored on postback and must be supplied
        ' again on every request.
        __ctrl.EnableViewState = False
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 30, the first of the seven new-row editors written only in modes "A" and "R". Unlike
    ''' the other six, it keeps view state, so a Text value set on the server survives postbacks.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControltxtNewRowCommentNo() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.txtNewRowCommentNo = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtNewRowCommentNo"
        __ctrl.CssClass = "gTextField"
        ' A ReadOnly TextBox ignores its posted value on postback. Values that client script
        ' writes here are not read back into Text.
        __ctrl.ReadOnly = True
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 31. With view state off, Text set on the server is not kept, but the posted value is
    ''' still loaded. On postback, Text holds what the browser sent.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControltxtNewRowPageTaskSection() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.txtNewRowPageTaskSection = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtNewRowPageTaskSection"
        __ctrl.BorderStyle = BorderStyle.Solid
        __ctrl.CssClass = "gTextField"
        __ctrl.EnableViewState = False
        ' MaxLength limits typing in the browser only. The posted value can still be longer.
        __ctrl.MaxLength = 10
        ' Every new-row editor calls the same client function on change and passes the changed
        ' element itself.
        CType(__ctrl, IAttributeAccessor).SetAttribute("OnChange", "Javascript:SaveToShareTableForNewRow(this);")
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 32. With view state off, its items are not kept between requests. They must be added
    ''' again on every request, postbacks included, or the list renders empty.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControldrpNewRowType() As DropDownList
        Dim __ctrl As DropDownList = New DropDownList()
        Me.drpNewRowType = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "drpNewRowType"
        __ctrl.BorderStyle = BorderStyle.Solid
        __ctrl.CssClass = "gDropDownList"
        __ctrl.EnableViewState = False
        ' Changing the type starts the new row on the client through CreateNewRow. No server
        ' postback is tied to this dropdown.
        CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "Javascript:CreateNewRow(this);")
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 33. MultiLine renders a textarea, and its posted text is still read into Text on
    ''' postback although view state is off.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControltxtNewRowReviewComment() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.txtNewRowReviewComment = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtNewRowReviewComment"
        __ctrl.EnableViewState = False
        __ctrl.TextMode = TextBoxMode.MultiLine
        CType(__ctrl, IAttributeAccessor).SetAttribute("onChange", "javascript:SaveToShareTableForNewRow(this);")
        ' FontUnit.Smaller is relative to the font size the element inherits, not a fixed size.
        __ctrl.Font.Size = FontUnit.Smaller
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 34. Like the type list, its items are not kept without view state and must be supplied
    ''' again on each request.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControldrpNewRowStatus() As DropDownList
        Dim __ctrl As DropDownList = New DropDownList()
        Me.drpNewRowStatus = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "drpNewRowStatus"
        __ctrl.CssClass = "gDropDownList"
        __ctrl.EnableViewState = False
        CType(__ctrl, IAttributeAccessor).SetAttribute("OnChange", "Javascript:SaveToShareTableForNewRow(this);")
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 35. It is both ReadOnly and without view state, so a Text value set on the server is
    ''' not kept across postbacks either and must be set again on each request.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControltxtNewRowResponseBy() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.txtNewRowResponseBy = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtNewRowResponseBy"
        __ctrl.CssClass = "gTextField"
        __ctrl.EnableViewState = False
        ' Same as above: response-by text set in the browser does not reach the server through
        ' this box.
        __ctrl.ReadOnly = True
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 36, the last editor inside the new-row block. As with the review comment box, posted
    ''' text reaches Text on postback.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControltxtNewRowAcceptRejectChange() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.txtNewRowAcceptRejectChange = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtNewRowAcceptRejectChange"
        __ctrl.EnableViewState = False
        __ctrl.TextMode = TextBoxMode.MultiLine
        CType(__ctrl, IAttributeAccessor).SetAttribute("OnChange", "Javascript:SaveToShareTableForNewRow(this);")
        __ctrl.Font.Size = FontUnit.Smaller
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 37. The type attribute makes it a file picker, and the style and class are written
    ''' straight through as HTML attributes.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlFileUpd() As HtmlInputFile
        Dim __ctrl As HtmlInputFile = New HtmlInputFile()
        Me.FileUpd = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "file")
        __ctrl.ID = "FileUpd"
        CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width: 300px")
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gText")
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 38, written in every mode, right after the last resource chunk that __RenderContentID
    ''' reads.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlbtnSave() As Button
        Dim __ctrl As Button = New Button()
        Me.btnSave = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnSave"
        __ctrl.Text = "Save"
        ' With validation off for this button, page validators do not block the save postback.
        __ctrl.CausesValidation = False
        __ctrl.CssClass = "gButton"
        __ctrl.ToolTip = "Click to save."
        ' The click returns RejectWithComment's result, and a false result stops the postback.
        __ctrl.OnClientClick = "javascript:return RejectWithComment();javascript:return ValidateSave();"
        Return __ctrl
    End Function

    ''' <summary>
    ''' Child 39, written last, just before the closing table markup and the doLoad() script.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlbtnCancel() As Button
        Dim __ctrl As Button = New Button()
        Me.btnCancel = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnCancel"
        __ctrl.Text = "Cancel"
        __ctrl.CssClass = "gButton"
        ' Returning false after history.back() suppresses the postback, so Cancel fires no server
        ' event.
        __ctrl.OnClientClick = "javascript:history.back();return false;"
        Return __ctrl
    End Function

    ''' <summary>
    ''' Called through the content template that __BuildControlTree registers for
    ''' ContentPlaceHolder1. __ctrl is the container the master page supplies, and every control
    ''' built here becomes one of its children, in the order added.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControlContentID(ByVal __ctrl As Control)
        ' The eleven HtmlInputHidden fields come first, at indexes 0 to 10. __RenderContentID
        ' writes them one after another right after the opening resource chunk.
        Dim __ctrl1 As HtmlInputHidden = Me.__BuildControlhdnCommentNo()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As HtmlInputHidden = Me.__BuildControlhdnPageTaskSection()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As HtmlInputHidden = Me.__BuildControlhdnType()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As HtmlInputHidden = Me.__BuildControlhdnReviewComment()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As HtmlInputHidden = Me.__BuildControlhdnStatus()
        __parser.AddParsedSubObject(__ctrl5)
        Dim __ctrl6 As HtmlInputHidden = Me.__BuildControlhdnResponseBy()
        __parser.AddParsedSubObject(__ctrl6)
        Dim __ctrl7 As HtmlInputHidden = Me.__BuildControlhdnAcceptRejectChange()
        __parser.AddParsedSubObject(__ctrl7)
        Dim __ctrl8 As HtmlInputHidden = Me.__BuildControlhdnFileReferer()
        __parser.AddParsedSubObject(__ctrl8)
        Dim __ctrl9 As HtmlInputHidden = Me.__BuildControlhdnDocRef()
        __parser.AddParsedSubObject(__ctrl9)
        Dim __ctrl10 As HtmlInputHidden = Me.__BuildControlhdnDocDesc()
        __parser.AddParsedSubObject(__ctrl10)
        Dim __ctrl11 As HtmlInputHidden = Me.__BuildControlhdnDOC_STATUS()
        __parser.AddParsedSubObject(__ctrl11)
        Dim __ctrl12 As Label = Me.__BuildControllblTitle()
        __parser.AddParsedSubObject(__ctrl12)
        Dim __ctrl13 As HiddenField = Me.__BuildControlhdnDOC_NO()
        __parser.AddParsedSubObject(__ctrl13)
        Dim __ctrl14 As HiddenField = Me.__BuildControlhdnUserID()
        __parser.AddParsedSubObject(__ctrl14)
        Dim __ctrl15 As HiddenField = Me.__BuildControlhdnVersion()
        __parser.AddParsedSubObject(__ctrl15)
        Dim __ctrl16 As HiddenField = Me.__BuildControlhdnGridModeType()
        __parser.AddParsedSubObject(__ctrl16)
        Dim __ctrl17 As HiddenField = Me.__BuildControlhdnStatus_Date()
        __parser.AddParsedSubObject(__ctrl17)
        Dim __ctrl18 As HiddenField = Me.__BuildControlhdnStatus_By()
        __parser.AddParsedSubObject(__ctrl18)
        Dim __ctrl19 As HiddenField = Me.__BuildControlhdnUser_Name()
        __parser.AddParsedSubObject(__ctrl19)
        Dim __ctrl20 As HiddenField = Me.__BuildControlhdnMaxCommentNo()
        __parser.AddParsedSubObject(__ctrl20)
        Dim __ctrl21 As Label = Me.__BuildControllblWindowTitle()
        __parser.AddParsedSubObject(__ctrl21)
        Dim __ctrl22 As Label = Me.__BuildControllblError()
        __parser.AddParsedSubObject(__ctrl22)
        Dim __ctrl23 As Label = Me.__BuildControllblDocuementReference()
        __parser.AddParsedSubObject(__ctrl23)
        ' The panel takes a single index, 23, in this list. Its six children were added to the
        ' panel itself and are written by __RenderpnlStatusAndActions, not by __RenderContentID.
        Dim __ctrl24 As Panel = Me.__BuildControlpnlStatusAndActions()
        __parser.AddParsedSubObject(__ctrl24)
        Dim __ctrl25 As Label = Me.__BuildControllblDocumentDescription()
        __parser.AddParsedSubObject(__ctrl25)
        Dim __ctrl26 As Label = Me.__BuildControllblDocumentVersion()
        __parser.AddParsedSubObject(__ctrl26)
        Dim __ctrl27 As DropDownList = Me.__BuildControldrpAction()
        __parser.AddParsedSubObject(__ctrl27)
        Dim __ctrl28 As Button = Me.__BuildControlbtnViewDocument()
        __parser.AddParsedSubObject(__ctrl28)
        Dim __ctrl29 As Label = Me.__BuildControllblColumnSetting()
        __parser.AddParsedSubObject(__ctrl29)
        Dim __ctrl30 As Global.ZenleVan.MMDocumentRejectionApprovalGrid = Me.__BuildControlMMDocRejectionApprovGrd()
        __parser.AddParsedSubObject(__ctrl30)
        Dim __ctrl31 As TextBox = Me.__BuildControltxtNewRowCommentNo()
        __parser.AddParsedSubObject(__ctrl31)
        Dim __ctrl32 As TextBox = Me.__BuildControltxtNewRowPageTaskSection()
        __parser.AddParsedSubObject(__ctrl32)
        Dim __ctrl33 As DropDownList = Me.__BuildControldrpNewRowType()
        __parser.AddParsedSubObject(__ctrl33)
        Dim __ctrl34 As TextBox = Me.__BuildControltxtNewRowReviewComment()
        __parser.AddParsedSubObject(__ctrl34)
        Dim __ctrl35 As DropDownList = Me.__BuildControldrpNewRowStatus()
        __parser.AddParsedSubObject(__ctrl35)
        Dim __ctrl36 As TextBox = Me.__BuildControltxtNewRowResponseBy()
        __parser.AddParsedSubObject(__ctrl36)
        Dim __ctrl37 As TextBox = Me.__BuildControltxtNewRowAcceptRejectChange()
        __parser.AddParsedSubObject(__ctrl37)
        Dim __ctrl38 As HtmlInputFile = Me.__BuildControlFileUpd()
        __parser.AddParsedSubObject(__ctrl38)
        Dim __ctrl39 As Button = Me.__BuildControlbtnSave()
        __parser.AddParsedSubObject(__ctrl39)
        Dim __ctrl40 As Button = Me.__BuildControlbtnCancel()
        __parser.AddParsedSubObject(__ctrl40)
        ' Same rule for the content area: __RenderContentID addresses children 0 to 39 by index.
        ' Examples are 11 lblTitle, 23 pnlStatusAndActions, 26 drpAction, 27 btnViewDocument, 29
        ' the review grid, 30 to 36 the new-row editors, 37 FileUpd, 38 btnSave and 39 btnCancel.
        ' A change to this list must be mirrored in the render method.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderContentID))
    End Sub

    ''' <summary>
    ''' Writes the whole content area in one pass, alternating slices of the shared resource, inline
    ''' literals and children picked by index. Mode "C", for example, gets spacer cells in place of
    ''' the Action dropdown and View Document button and skips the new-row block and file row. Mode
    ''' "A" with DocsInDocReviewBlob False shows the dropdown, a 60% spacer, the new-row block and
    ''' the file input. Skipped children stay in the tree but, not being rendered, post no values
    ''' back.
    ''' </summary>
    Private Sub __RenderContentID(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        ' The chunks continue from 528: 528 + 18171 = 18699, 18699 + 778 = 19477, and so on up to
        ' 25895 + 721 = 26616 and 26616 + 419 = 27035. Each offset must equal the previous offset
        ' plus its length.
        Me.WriteUTF8ResourceString(__w, 528, 18171, True)
        ' Indexes 0 to 10 are the HtmlInputHidden fields. Only line breaks and spaces separate
        ' them, so none of them adds visible layout.
        parameterContainer.Controls(0).RenderControl(__w)
        __w.Write(vbCrLf & "                 ")
        parameterContainer.Controls(1).RenderControl(__w)
        __w.Write(vbCrLf & "                 ")
        parameterContainer.Controls(2).RenderControl(__w)
        __w.Write(vbCrLf & "                 ")
        parameterContainer.Controls(3).RenderControl(__w)
        __w.Write(vbCrLf & "                 ")
        parameterContainer.Controls(4).RenderControl(__w)
        __w.Write("                 " & vbCrLf & "                 ")
        parameterContainer.Controls(5).RenderControl(__w)
        __w.Write("  " & vbCrLf & "                 ")
        parameterContainer.Controls(6).RenderControl(__w)
        __w.Write(" " & vbCrLf & "                 ")
        parameterContainer.Controls(7).RenderControl(__w)
        __w.Write("             " & vbCrLf & "                 ")
        parameterContainer.Controls(8).RenderControl(__w)
        __w.Write(vbCrLf & "                 ")
        parameterContainer.Controls(9).RenderControl(__w)
        __w.Write(vbCrLf & "                 ")
        parameterContainer.Controls(10).RenderControl(__w)
        __w.Write(vbCrLf & "                                  " & vbCrLf & "                 " & vbCrLf & "                ")
        ' lblTitle closes the cell opened inside the first chunk. Each HiddenField from 12 to 19
        ' then gets a <td> of its own in the same row.
        parameterContainer.Controls(11).RenderControl(__w)
        __w.Write("</td>" & vbCrLf & "                " & vbCrLf & "                <td>")
        parameterContainer.Controls(12).RenderControl(__w)
        __w.Write("</td>" & vbCrLf & "                <td>")
        parameterContainer.Controls(13).RenderControl(__w)
        __w.Write("</td>" & vbCrLf & "                <td>")
        parameterContainer.Controls(14).RenderControl(__w)
        __w.Write("</td>" & vbCrLf & "                <td>")
        parameterContainer.Controls(15).RenderControl(__w)
        __w.Write("</td>" & vbCrLf & "                <td>")
        parameterContainer.Controls(16).RenderControl(__w)
        __w.Write("</td>" & vbCrLf & "                <td>")
        parameterContainer.Controls(17).RenderControl(__w)
        __w.Write("</td>" & vbCrLf & "                <td>")
        parameterContainer.Controls(18).RenderControl(__w)
        __w.Write("</td>" & vbCrLf & "                <td>")
        parameterContainer.Controls(19).RenderControl(__w)
        ' Chunk 18699 to 19477 sits between the last HiddenField, hdnMaxCommentNo, and the window
        ' title label.
        Me.WriteUTF8ResourceString(__w, 18699, 778, True)
        parameterContainer.Controls(20).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 19477, 558, True)
        parameterContainer.Controls(21).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 20035, 279, True)
        parameterContainer.Controls(22).RenderControl(__w)
        __w.Write(vbCrLf & "                        </td>" & vbCrLf & "                        " & vbCrLf & "                        <td>" & vbCrLf & "                            ")
        ' Rendering the panel runs its own delegate, which writes the status table and its buttons
        ' before control returns here.
        parameterContainer.Controls(23).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 20314, 300, True)
        parameterContainer.Controls(24).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 20614, 296, True)
        parameterContainer.Controls(25).RenderControl(__w)
        __w.Write(vbCrLf & "                        </td>" & vbCrLf & "                    </tr>" & vbCrLf & "                    <tr>" & vbCrLf & "                       <td colspan=""3"">" & vbCrLf & "                            <table width=""100%"">" & vbCrLf & "                                <tr>" & vbCrLf & "                                     ")
        ' The Action label and dropdown appear only in modes "R" and "A". Otherwise a single 55%
        ' spacer cell keeps the row width.
        If ParamModeType = "R" Or ParamModeType = "A" Then
            __w.Write(vbCrLf & "                                    <td align=""right"" class=""gBoldText"" style=""width: 25%"">Action:</td>" & vbCrLf & "                                    <td style=""width: 20%"">&nbsp;" & vbCrLf & "                                        ")
            parameterContainer.Controls(26).RenderControl(__w)
            __w.Write(vbCrLf & "                                    </td>" & vbCrLf & "                                    ")
        Else
            __w.Write(vbCrLf & "                                        <td style=""width: 55%""></td>" & vbCrLf & "                                    ")
        End If
        ' View Document needs both a reviewing or approving mode and DocsInDocReviewBlob.
        ' Otherwise a 60% spacer cell is written instead.
        If (ParamModeType = "R" Or ParamModeType = "A") And DocsInDocReviewBlob Then
            __w.Write(vbCrLf & "                                        <td>")
            parameterContainer.Controls(27).RenderControl(__w)
            __w.Write("</td>" & vbCrLf & "                                   ")
        Else
            __w.Write("     " & vbCrLf & "                                        <td style=""width: 60%""></td>" & vbCrLf & "                                   ")
        End If
        ' Chunk 20910 to 21493 follows the View Document cell and leads into the caption label.
        ' The next chunk, 21493 to 22198, leads into the grid.
        Me.WriteUTF8ResourceString(__w, 20910, 583, True)
        parameterContainer.Controls(28).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 21493, 705, True)
        parameterContainer.Controls(29).RenderControl(__w)
        ' This closing </div> is written in every mode, right after the grid.
        __w.Write(vbCrLf & "                                   </div>" & vbCrLf & "                                             ")
        ' The new-comment row, with its number, section, type, comment, status, response-by and
        ' accept/reject editors, is written only in modes "A" and "R". Chunks 22198 to 26616 of
        ' the resource belong to this block and are skipped with it.
        If ParamModeType = "A" Or ParamModeType = "R" Then
            ' Each chunk in this block opens the markup around one editor, from the comment number
            ' at index 30 to the accept/reject box at 36. The chunk after the last editor closes
            ' the new-row markup.
            Me.WriteUTF8ResourceString(__w, 22198, 1058, True)
            parameterContainer.Controls(30).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 23256, 407, True)
            parameterContainer.Controls(31).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 23663, 479, True)
            parameterContainer.Controls(32).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 24142, 491, True)
            parameterContainer.Controls(33).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 24633, 397, True)
            parameterContainer.Controls(34).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 25030, 455, True)
            parameterContainer.Controls(35).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 25485, 410, True)
            parameterContainer.Controls(36).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 25895, 721, True)
        End If
        __w.Write(vbCrLf & "                                            </div>   " & vbCrLf & "                                     </div>" & vbCrLf & "                                    </td>" & vbCrLf & "                                    " & vbCrLf & "                                </tr>" & vbCrLf & "                                ")
        ' The file input is written only in modes "A" and "R", so no file can be posted from other
        ' modes.
        If ParamModeType = "R" Or ParamModeType = "A" Then
            __w.Write(vbCrLf & "                                    <tr>" & vbCrLf & "                                       <td align=""center"">" & vbCrLf & "                                             ")
            parameterContainer.Controls(37).RenderControl(__w)
            __w.Write(vbCrLf & "                                        </td>" & vbCrLf & "                                     </tr>" & vbCrLf & "                                ")
        End If
        ' Chunk 26616 to 27035 is the last slice the render methods read from the resource, and it
        ' leads into the Save button.
        Me.WriteUTF8ResourceString(__w, 26616, 419, True)
        parameterContainer.Controls(38).RenderControl(__w)
        __w.Write(" &nbsp;                           " & vbCrLf & "                            ")
        ' Cancel follows Save with a non-breaking space between them.
        parameterContainer.Controls(39).RenderControl(__w)
        ' doLoad() is placed after all of the page's content markup. An inline script runs when
        ' parsed, so every element written above already exists when it runs.
        __w.Write("&nbsp;" & vbCrLf & "                        </td>" & vbCrLf & "                    </tr>" & vbCrLf & "                </table>" & vbCrLf & "            </td>" & vbCrLf & "        </tr>" & vbCrLf & "    </table>" & vbCrLf & "    <script language=""javascript"" type=""text/javascript"">" & vbCrLf & "             doLoad();" & vbCrLf & "     </script>" & vbCrLf)
    End Sub

    ''' <summary>
    ''' Runs from FrameworkInitialize. It sets page-level options, registers the content template
    ''' and adds one literal to the page itself. The content controls are built when the master page
    ''' instantiates the template into its placeholder, not here.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControlTree(ByVal __ctrl As document_documentrejectionapproval_aspx)
        ' The path is relative to this page's folder, ~/Document.
        __ctrl.MasterPageFile = "../MasterPage/MasterPage.master"
        ' With event validation off, posted values that were not registered at render time are not
        ' rejected. This includes dropdown values the browser adds or changes.
        __ctrl.EnableEventValidation = False
        ' Culture is set before the content template and its controls are built.
        Me.InitializeCulture()
        ' The name must match a ContentPlaceHolder ID in the master page, or the content area
        ' cannot be placed.
        Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContentID)))
        Dim __parser As IParserAccessor = __ctrl
        ' A page with a master page may hold only content templates and whitespace at its top
        ' level, so this line break is the only child added to the page directly.
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Protected Overrides Sub FrameworkInitialize()
        ' The base runs first. The resource pointer, the control tree and the dependencies are
        ' then set up on top of it, in that order.
        MyBase.FrameworkInitialize()
        ' Must be set before any rendering, because WriteUTF8ResourceString reads from this shared
        ' resource.
        Me.SetStringResourcePointer(document_documentrejectionapproval_aspx.__stringResource, 0)
        ' This only builds the tree. No markup is written until the render delegates run later in
        ' the request, by which time the resource pointer above is in place.
        Me.__BuildControlTree(Me)
        ' These are the dependencies wrapped once in the constructor. The shared setup has
        ' finished before this call, because it runs while the instance is being created.
        Me.AddWrappedFileDependencies(document_documentrejectionapproval_aspx.__fileDependencies)
        ' This turns on request validation for the incoming collections. Posted text that looks
        ' like markup, for example in the comment boxes, raises an exception when the collection
        ' is first read.
        Me.Request.ValidateInput()
    End Sub

    ''' <summary>
    ''' The platform uses this value as part of checking that posted view state belongs to this page
    ''' type. Changing it makes view state rendered under the old value fail that check.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Overrides Function GetTypeHashCode() As Integer
        ' A fixed value returned for this page type.
        Return 48305970
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Only forwards to the base, which runs the page life cycle for this request, including
        ' FrameworkInitialize and rendering through the delegates above.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
