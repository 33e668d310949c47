' Builds this user control's fixed child controls in code and writes its table layout through a
' custom render method. FrameworkInitialize first hands the shared UTF-8 string resource to the
' base control, then __BuildControlTree creates ten top-level controls and registers
' __Render__control1 as the render delegate. The renderer mixes slices of that resource with
' literal HTML and renders the child controls by their position in the Controls collection. The
' "FEV" query-string value and the session "UserType" value decide which of those controls and
' markup variants are written.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
''' <summary>
''' Every __BuildControl function stores its new control in a same-named field that this class does
''' not declare, so the base type's members work with the same instances that end up in the tree.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class nodal_display_documents_ascx
    Inherits Global.Nodal_Display_Documents

    ''' <summary>
    ''' Shared across all instances, so the string resource is read only by the first instance
    ''' constructed and then reused.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds the result of ReadStringResource and is passed to SetStringResourcePointer in
    ''' FrameworkInitialize, so it must be set before any instance builds its tree.
    ''' </summary>
    Private Shared __stringResource As Object

    ''' <summary>
    ''' Sets the app-relative path before reading the string resource. The If guard makes later
    ''' constructions skip ReadStringResource and rely on the shared copy.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Nodal Display/Documents.ascx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            __initialized = True
        End If
    End Sub

    ''' <summary>
    ''' Returning False means handlers such as Page_Load are not wired by name, so any page event
    ''' handling has to be attached explicitly.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            SupportAutoEvents = False
        End Get
    End Property

    ''' <summary>
    ''' Creates the tick-box option, unchecked at first. AutoPostBack makes each change post back at
    ''' once. It becomes Controls(0) and is written only in the "FEV" layout.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControlchkOption() As CheckBox
        Dim __ctrl As New CheckBox()
        chkOption = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "chkOption"
        __ctrl.Checked = False
        __ctrl.AutoPostBack = True
        __ctrl.ToolTip = "Click to put tick box selectors against each listed document."
        Return __ctrl
    End Function

    ''' <summary>
    ''' Creates the access filter list with no items, so it is empty unless items are added at run
    ''' time. It becomes Controls(1), and AutoPostBack makes a new selection post back right away.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpDocumentAccess() As DropDownList
        Dim __ctrl As New DropDownList()
        drpDocumentAccess = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "drpDocumentAccess"
        __ctrl.CssClass = "gDropDownList"
        __ctrl.Width = New Unit(200.0R, UnitType.Pixel)
        __ctrl.EnableViewState = True
        __ctrl.AutoPostBack = True
        Return __ctrl
    End Function

    ''' <summary>
    ''' Default entry of the type filter. Value "-1" is the only negative value in the list, and
    ''' Selected=True makes it the choice on first load.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control3() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "All"
        __ctrl.Value = "-1"
        __ctrl.Selected = True
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control4() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "Access Database"
        __ctrl.Value = "6"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control5() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "Autocad Images"
        __ctrl.Value = "18"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control6() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "CSV/Text"
        __ctrl.Value = "10"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control7() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "Database Backups"
        __ctrl.Value = "17"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control8() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "Excel"
        __ctrl.Value = "2"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control9() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "Graphics"
        __ctrl.Value = "4"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control10() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "HTML"
        __ctrl.Value = "12"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control11() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "MindMaps"
        __ctrl.Value = "9"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control12() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "Movie Files"
        __ctrl.Value = "15"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control13() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "PDF"
        __ctrl.Value = "14"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control14() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "PowerPoint"
        __ctrl.Value = "3"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control15() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "Projet Plans"
        __ctrl.Value = "5"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control16() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "Scripts"
        __ctrl.Value = "7"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control17() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "Sound Files"
        __ctrl.Value = "16"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control18() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "Visios"
        __ctrl.Value = "8"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control19() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "Word"
        __ctrl.Value = "1"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control20() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "XML"
        __ctrl.Value = "11"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control21() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "ZIP"
        __ctrl.Value = "13"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control22() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Text = "Other"
        __ctrl.Value = "99"
        Return __ctrl
    End Function

    ''' <summary>
    ''' Fills the type list in a fixed order: "All" first, the named types sorted alphabetically by
    ''' text, then "Other" last. Values are not in sequence (for example "Word" is "1", "Excel" is
    ''' "2" and "Other" is "99"), so code should read the Value rather than the item's index.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control2(ByVal __ctrl As ListItemCollection)
        Dim item As ListItem
        item = Me.__BuildControl__control3()
        __ctrl.Add(item)
        item = Me.__BuildControl__control4()
        __ctrl.Add(item)
        item = Me.__BuildControl__control5()
        __ctrl.Add(item)
        item = Me.__BuildControl__control6()
        __ctrl.Add(item)
        item = Me.__BuildControl__control7()
        __ctrl.Add(item)
        item = Me.__BuildControl__control8()
        __ctrl.Add(item)
        item = Me.__BuildControl__control9()
        __ctrl.Add(item)
        item = Me.__BuildControl__control10()
        __ctrl.Add(item)
        item = Me.__BuildControl__control11()
        __ctrl.Add(item)
        item = Me.__BuildControl__control12()
        __ctrl.Add(item)
        item = Me.__BuildControl__control13()
        __ctrl.Add(item)
        item = Me.__BuildControl__control14()
        __ctrl.Add(item)
        item = Me.__BuildControl__control15()
        __ctrl.Add(item)
        item = Me.__BuildControl__control16()
        __ctrl.Add(item)
        item = Me.__BuildControl__control17()
        __ctrl.Add(item)
        item = Me.__BuildControl__control18()
        __ctrl.Add(item)
        item = Me.__BuildControl__control19()
        __ctrl.Add(item)
        item = Me.__BuildControl__control20()
        __ctrl.Add(item)
        item = Me.__BuildControl__control21()
        __ctrl.Add(item)
        item = Me.__BuildControl__control22()
        __ctrl.Add(item)
    End Sub

    ''' <summary>
    ''' Creates the 100-pixel type filter, Controls(2). The items are added after the properties are
    ''' set, so "All" is the selected item until view state or a user choice replaces it.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpDocumentType() As DropDownList
        Dim __ctrl As New DropDownList()
        drpDocumentType = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "drpDocumentType"
        __ctrl.CssClass = "gDropDownList"
        __ctrl.Width = New Unit(100.0R, UnitType.Pixel)
        __ctrl.AutoPostBack = True
        __ctrl.EnableViewState = True
        Me.__BuildControl__control2(__ctrl.Items)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Creates the class list with no items. It is reachable only inside the TDdrpDocumentClass
    ''' cell, not as a direct child of the user control.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpDocumentClass() As DropDownList
        Dim __ctrl As New DropDownList()
        drpDocumentClass = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "drpDocumentClass"
        __ctrl.Width = New Unit(130.0R, UnitType.Pixel)
        __ctrl.CssClass = "gDropDownList"
        __ctrl.AutoPostBack = True
        __ctrl.EnableViewState = True
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds a server-side td that holds the "Class:" caption and the class list. It becomes
    ''' Controls(3), and the renderer always calls RenderControl on it.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControlTDdrpDocumentClass() As HtmlTableCell
        Dim __ctrl As New HtmlTableCell("td")
        TDdrpDocumentClass = __ctrl
        __ctrl.VAlign = "middle"
        __ctrl.ID = "TDdrpDocumentClass"
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gNormalText")
        ' Hidden at first, so RenderControl writes nothing for the cell, caption or list until
        ' Visible is set to True.
        __ctrl.Visible = False
        Dim classList As DropDownList
        Dim __parser As IParserAccessor = __ctrl
        ' The caption literal is added before the list so "Class:" appears to its left, and both
        ' are parsed children of the cell.
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        Class:&nbsp;" & vbCrLf & "                        "))
        classList = Me.__BuildControldrpDocumentClass()
        __parser.AddParsedSubObject(classList)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Creates the "Show Hidden" tick box, Controls(4). It is written only in the "FEV" layout but
    ''' is always part of the tree.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControlchkShowHiddenDoc() As CheckBox
        Dim __ctrl As New CheckBox()
        chkShowHiddenDoc = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "chkShowHiddenDoc"
        __ctrl.AutoPostBack = True
        Return __ctrl
    End Function

    ''' <summary>
    ''' Creates a message label that starts invisible. It is Controls(5) and renders just before the
    ''' data panel inside the DIVData div.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControllblNoDocument() As Label
        Dim __ctrl As New Label()
        lblNoDocument = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "lblNoDocument"
        __ctrl.CssClass = "gNormalText"
        __ctrl.Text = "There are no action items to display"
        __ctrl.Visible = False
        Return __ctrl
    End Function

    ''' <summary>
    ''' Creates the container for the listed documents, Controls(6), set to 97% width through a raw
    ''' style attribute.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControlMMPanel() As Panel
        Dim __ctrl As New Panel()
        MMPanel = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "MMPanel"
        CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width:97%;")
        ' With view state off, anything placed in this panel is not kept across postbacks and has
        ' to be rebuilt on each request.
        __ctrl.EnableViewState = False
        Return __ctrl
    End Function

    ''' <summary>
    ''' Creates the "New" button, Controls(7). The renderer writes it only for session user types
    ''' "A", "C" or "W".
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControlNewNodeBtn() As Button
        Dim __ctrl As New Button()
        NewNodeBtn = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "NewNodeBtn"
        __ctrl.Text = "New"
        __ctrl.CssClass = "gButton"
        Return __ctrl
    End Function

    ''' <summary>
    ''' Creates an invisible label, Controls(8), that renders inside the td with the BadMsg class.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControllblNoDocChecked() As Label
        Dim __ctrl As New Label()
        lblNoDocChecked = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "lblNoDocChecked"
        __ctrl.Text = "Select document for status update"
        __ctrl.Visible = False
        Return __ctrl
    End Function

    ''' <summary>
    ''' Placeholder entry for the status list. Value "-1" separates "no choice" from the real codes
    ''' "A" and "H" added after it.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control24() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "-1"
        __ctrl.Text = "--select--"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control25() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "A"
        __ctrl.Text = "Active"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control26() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "H"
        __ctrl.Text = "Hidden"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control23(ByVal __ctrl As ListItemCollection)
        Dim item As ListItem
        item = Me.__BuildControl__control24()
        __ctrl.Add(item)
        item = Me.__BuildControl__control25()
        __ctrl.Add(item)
        item = Me.__BuildControl__control26()
        __ctrl.Add(item)
    End Sub

    ''' <summary>
    ''' Creates the bulk status list with "--select--", "Active" and "Hidden". AutoPostBack is not
    ''' set, so changing it does not post back on its own.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpStatus() As DropDownList
        Dim __ctrl As New DropDownList()
        drpStatus = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.CssClass = "gDropDownList"
        __ctrl.ID = "drpStatus"
        Me.__BuildControl__control23(__ctrl.Items)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control28() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "-1"
        __ctrl.Text = "--select--"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control27(ByVal __ctrl As ListItemCollection)
        Dim item As ListItem
        item = Me.__BuildControl__control28()
        __ctrl.Add(item)
    End Sub

    ''' <summary>
    ''' Creates the owning-node list with only the "--select--" placeholder (value "-1"). Any other
    ''' entries must be added at run time, and view state keeps them across postbacks.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpOwningNode() As DropDownList
        Dim __ctrl As New DropDownList()
        drpOwningNode = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "drpOwningNode"
        __ctrl.CssClass = "gDropDownList"
        __ctrl.Width = New Unit(245.0R, UnitType.Pixel)
        __ctrl.EnableViewState = True
        Me.__BuildControl__control27(__ctrl.Items)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Creates the bulk update button. CausesValidation is False, so clicking it does not run page
    ''' validators.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControlbtnUpdateDocument() As Button
        Dim __ctrl As New Button()
        btnUpdateDocument = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "btnUpdateDocument"
        __ctrl.CausesValidation = False
        __ctrl.Text = "Update Document"
        __ctrl.CssClass = "gButton"
        ' The browser submits the form only when CheckSelectedItem returns true. If it returns
        ' false, the click is cancelled on the client.
        __ctrl.OnClientClick = "javascript:return CheckSelectedItem();"
        Return __ctrl
    End Function

    ''' <summary>
    ''' Hidden field that keeps its value in view state and is placed next to the update button
    ''' inside the bulk-change panel.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControlIsDocumentSelected() As HiddenField
        Dim __ctrl As New HiddenField()
        IsDocumentSelected = __ctrl
        __ctrl.ID = "IsDocumentSelected"
        __ctrl.EnableViewState = True
        Return __ctrl
    End Function

    ''' <summary>
    ''' Hidden field that starts as "N" on each new build of the tree. Postback data can replace
    ''' that value.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControlUpdateStatus() As HiddenField
        Dim __ctrl As New HiddenField()
        UpdateStatus = __ctrl
        __ctrl.ID = "UpdateStatus"
        __ctrl.Value = "N"
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the bulk-change group, Controls(9), as a one-row table: status list, owning-node
    ''' list, then the button with the two hidden fields. It is rendered only in the "FEV" layout.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Function __BuildControlpnlStatusAndActions() As Panel
        Dim __ctrl As New Panel()
        pnlStatusAndActions = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "pnlStatusAndActions"
        __ctrl.CssClass = "gNormalTextGroup"
        ' GroupingText makes the panel render as a fieldset with this legend. ChrW(160) is a
        ' non-breaking space, so the four leading pads are not collapsed by the browser.
        __ctrl.GroupingText = ChrW(160) & ChrW(160) & ChrW(160) & ChrW(160) & "Bulk Changes(on selected documents)" & ChrW(160) & " "
        Dim statusList As DropDownList
        Dim owningNodeList As DropDownList
        Dim updateButton As Button
        Dim selectedField As HiddenField
        Dim statusField As HiddenField
        Dim __parser As IParserAccessor = __ctrl
        ' The opening table markup is added as a literal child. The panel's children are therefore
        ' literal, control, literal, and so on, so the table closes only with the final literal.
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <table border=""0"" width=""100%"">" & vbCrLf & "                       <tr>" & vbCrLf & "                            <td style=""height:22px"" align=""left"" class=""gNormalText"">Status: &nbsp;" & vbCrLf & "                                "))
        statusList = Me.__BuildControldrpStatus()
        __parser.AddParsedSubObject(statusList)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                            <td style=""height:22px"" align=""left""  class=""gNormalText"">Owning Node: &nbsp;" & vbCrLf & "                                "))
        owningNodeList = Me.__BuildControldrpOwningNode()
        __parser.AddParsedSubObject(owningNodeList)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                             </td>" & vbCrLf & "                             " & vbCrLf & "                             <td>"))
        updateButton = Me.__BuildControlbtnUpdateDocument()
        __parser.AddParsedSubObject(updateButton)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
        selectedField = Me.__BuildControlIsDocumentSelected()
        __parser.AddParsedSubObject(selectedField)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
        statusField = Me.__BuildControlUpdateStatus()
        __parser.AddParsedSubObject(statusField)
        __parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "                             </td>" & vbCrLf & "                           " & vbCrLf & "                      </tr>" & vbCrLf & "                    </table>                            " & vbCrLf & "                "))
        Return __ctrl
    End Function

    ''' <summary>
    ''' Adds the ten top-level controls in a fixed order, and that order sets the Controls indices 0
    ''' to 9 that __Render__control1 uses. Inserting, removing or reordering an AddParsedSubObject
    ''' call shifts those indices and makes the renderer write the wrong control in a slot.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As nodal_display_documents_ascx)
        Dim optionBox As CheckBox = Me.__BuildControlchkOption()
        Dim statusPanel As Panel
        Dim accessList As DropDownList
        Dim typeList As DropDownList
        Dim classCell As HtmlTableCell
        Dim hiddenBox As CheckBox
        Dim noDocumentLabel As Label
        Dim dataPanel As Panel
        Dim newButton As Button
        Dim noCheckedLabel As Label
        ' No literal controls are added between these children. All surrounding markup comes from
        ' the render delegate, which keeps the indices equal to the order below.
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(optionBox)
        accessList = Me.__BuildControldrpDocumentAccess()
        __parser.AddParsedSubObject(accessList)
        typeList = Me.__BuildControldrpDocumentType()
        __parser.AddParsedSubObject(typeList)
        classCell = Me.__BuildControlTDdrpDocumentClass()
        __parser.AddParsedSubObject(classCell)
        hiddenBox = Me.__BuildControlchkShowHiddenDoc()
        __parser.AddParsedSubObject(hiddenBox)
        noDocumentLabel = Me.__BuildControllblNoDocument()
        __parser.AddParsedSubObject(noDocumentLabel)
        dataPanel = Me.__BuildControlMMPanel()
        __parser.AddParsedSubObject(dataPanel)
        newButton = Me.__BuildControlNewNodeBtn()
        __parser.AddParsedSubObject(newButton)
        noCheckedLabel = Me.__BuildControllblNoDocChecked()
        __parser.AddParsedSubObject(noCheckedLabel)
        statusPanel = Me.__BuildControlpnlStatusAndActions()
        __parser.AddParsedSubObject(statusPanel)
        ' Replaces the default child rendering, so only the controls that __Render__control1
        ' renders by index reach the output.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__Render__control1))
    End Sub

    ''' <summary>
    ''' Writes the whole layout. Resource slices are given as offset and length and follow each
    ''' other with no gap: 0+2299=2299, 2299+337=2636, 2636+1182=3818, 3818+1974=5792,
    ''' 5792+436=6228, and 6228+476=6704.
    ''' </summary>
    Private Sub __Render__control1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        Me.WriteUTF8ResourceString(__w, 0, 2299, True)
        ' Any "FEV" value turns on the expanded layout. Only the key's presence is tested, so an
        ' empty value also counts.
        If Not IsNothing(Request.QueryString("FEV")) Then
            __w.Write(" " & vbCrLf & "                                        <td colspan=""2"">")
            parameterContainer.Controls(0).RenderControl(__w)
            ' In the expanded layout the slice from 2299 with length 337 follows the option box.
            ' The non-FEV branch instead writes from 2636 with length 1182, so each branch uses
            ' its own slice and both continue at 3818.
            Me.WriteUTF8ResourceString(__w, 2299, 337, True)
            ' The restore link goes back to NodalDisplay.aspx with only Nodal_ID, so the next
            ' request has no "FEV" and shows the normal layout.
            __w.Write("<a href=""NodalDisplay.aspx?Nodal_ID=")
            __w.Write(NodalID)
            __w.Write("""><img src=""images/Max_Icon.gif""   width=""16"" height=""13"" style=""border:0;""  alt=""Click to restore"" /></a></td>" & vbCrLf & "                                 ")
        Else
            Me.WriteUTF8ResourceString(__w, 2636, 1182, True)
            ' The maximize link adds FEV=DOC. Following it produces the expanded layout on
            ' MaxNodalDoc.aspx.
            __w.Write("<td><a href=""MaxNodalDoc.aspx?FEV=DOC&amp;Nodal_ID=")
            __w.Write(NodalID)
            __w.Write("""> <img src=""images/Close_Icon.gif"" id=""DataMaxImage"" width=""16"" height=""13"" style=""border:0;"" alt=""Click to maximize"" /></a></td>" & vbCrLf & "                                 ")
        End If
        Me.WriteUTF8ResourceString(__w, 3818, 1974, True)
        ' Indices 1, 2 and 3 are the access list, the type list and the class cell, which are
        ' written in both layouts.
        parameterContainer.Controls(1).RenderControl(__w)
        __w.Write(vbCrLf & "             </td>" & vbCrLf & "            <td style=""height: 22px;"">&nbsp;</td>" & vbCrLf & "            <td align=""right"" valign=""middle"" class=""gNormalText"">Type:&nbsp;</td>" & vbCrLf & "            <td>" & vbCrLf & "               ")
        parameterContainer.Controls(2).RenderControl(__w)
        __w.Write(vbCrLf & "         </td>" & vbCrLf & "           ")
        parameterContainer.Controls(3).RenderControl(__w)
        __w.Write(vbCrLf & "                       " & vbCrLf & "          ")
        ' The "Show Hidden" tick box (index 4) gets its own cell only when "FEV" is present.
        If Not IsNothing(Request.QueryString("FEV")) Then
            __w.Write(" " & vbCrLf & "             <td align=""right"" valign=""middle"" class=""gNormalText"">Show Hidden:&nbsp;")
            parameterContainer.Controls(4).RenderControl(__w)
            __w.Write("</td>" & vbCrLf & "         ")
        End If
        Me.WriteUTF8ResourceString(__w, 5792, 436, True)
        ' Both branches write the same background cell, only with different whitespace before it.
        If Not IsNothing(Request.QueryString("FEV")) Then
            __w.Write(" " & vbCrLf & "                         <td style="" background-image:url(images/IPmLeftBg.gif)"">&nbsp;</td>" & vbCrLf & "                         ")
        Else
            __w.Write(vbCrLf & "                           <td style="" background-image:url(images/IPmLeftBg.gif)"">&nbsp;</td>" & vbCrLf & "                           ")
        End If
        __w.Write(vbCrLf & "                                <td  style=""width:100%;"" valign=""top"">" & vbCrLf & "                                <div id =""DIVData"">" & vbCrLf & "                                ")
        ' Index 5 is the no-document label and index 6 is the document panel, and both sit inside
        ' DIVData.
        parameterContainer.Controls(5).RenderControl(__w)
        __w.Write("                                " & vbCrLf & "                                ")
        parameterContainer.Controls(6).RenderControl(__w)
        __w.Write("                                " & vbCrLf & "                               " & vbCrLf & "                               </div>    " & vbCrLf & "                            </td>" & vbCrLf & "                             ")
        If Not IsNothing(Request.QueryString("FEV")) Then
            __w.Write(" " & vbCrLf & "                             <td style="" background-image:url(images/IPmLeftBg.gif)"">&nbsp;</td>                             " & vbCrLf & "                             ")
        Else
            __w.Write("            " & vbCrLf & "                             <td style="" background-image:url(images/IPmLeftBg.gif)"">&nbsp;</td>                             " & vbCrLf & "                             ")
        End If
        Me.WriteUTF8ResourceString(__w, 6228, 476, True)
        ' The New button is written only for these three session values. For any other value it
        ' stays in the tree but produces no output.
        If Session("UserType") = "A" Or Session("UserType") = "C" Or Session("UserType") = "W" Then
            parameterContainer.Controls(7).RenderControl(__w)
            __w.Write(vbCrLf & "        ")
        End If
        __w.Write(vbCrLf & "        </td>" & vbCrLf & "        <td style=""width: 67%"" align=""left"" >&nbsp;</td>" & vbCrLf & "        <td style=""width: 19%"">&nbsp;</td>" & vbCrLf & " </tr>" & vbCrLf & " " & vbCrLf & "</table>" & vbCrLf & "   " & vbCrLf & "</td>" & vbCrLf & "</tr>" & vbCrLf & " <tr><td class=""BadMsg"" align=""center"">")
        ' Index 8, the label that starts invisible, goes in the centered BadMsg cell in both
        ' layouts.
        parameterContainer.Controls(8).RenderControl(__w)
        __w.Write("</td></tr>" & vbCrLf & "<tr>" & vbCrLf & "     ")
        ' The bulk-change panel (index 9) spans four columns and appears only in the expanded
        ' layout.
        If Not IsNothing(Request.QueryString("FEV")) Then
            __w.Write(" " & vbCrLf & "    <td style=""width:100%"" colspan=""4"">" & vbCrLf & "      <table style=""width:100%"" cellpadding =""0"" cellspacing=""0"">" & vbCrLf & "            <tr>" & vbCrLf & "              <td>" & vbCrLf & "                  ")
            parameterContainer.Controls(9).RenderControl(__w)
            __w.Write(vbCrLf & "             </td>" & vbCrLf & "           </tr>" & vbCrLf & "       </table>" & vbCrLf & "   </td>" & vbCrLf & "  ")
        End If
        ' Closes the remaining rows and tables opened by the resource slices and earlier writes.
        __w.Write(vbCrLf & "  </tr>" & vbCrLf & "</table> " & vbCrLf & "</td>" & vbCrLf & "</tr>" & vbCrLf & vbCrLf & vbCrLf & "</table>" & vbCrLf & vbCrLf)
    End Sub

    ''' <summary>
    ''' Order matters here: the string resource pointer has to be set before the tree is built,
    ''' because the render delegate registered there reads the resource by offset.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
    End Sub
End Class
End Namespace
