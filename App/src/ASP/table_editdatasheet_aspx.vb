Namespace ASP
    ''' <summary>
    ''' Builds and renders a data-sheet editing page inside the site master page, under
    ''' ContentPlaceHolder1. The constructor loads the stored markup and the file-dependency list
    ''' once into shared fields. FrameworkInitialize then sets the master, title and content
    ''' template. When the master instantiates that template, __BuildControlContent1 creates a
    ''' label, a dropdown, two scrolling divs, a Cancel button and six hidden fields in a fixed
    ''' order. __RenderContent1 then writes stored markup and literal HTML between those controls by
    ''' child index, so its indexes depend on that add order.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class table_editdatasheet_aspx
        Inherits Global.Table_Editdatasheet

        ''' <summary>
        ''' Shared by every instance in the application domain. It stays false until the first
        ''' constructor run fills the resource and dependency fields, and later constructions reuse
        ''' them.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Stored markup text, read once. FrameworkInitialize passes it to SetStringResourcePointer
        ''' so WriteUTF8ResourceString in __RenderContent1 can copy slices of it.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped dependency list built once in the constructor and registered on each instance by
        ''' FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            ' Identifies which .aspx this class serves, as an app-relative path, and is set on
            ' every construction.
            Me.AppRelativeVirtualPath = "~/Table/Editdatasheet.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' VB array bounds are inclusive, so dependencies(37) holds 38 entries, indexes 0
                ' to 37, each filled exactly once below. Adding a file means raising the bound.
                Dim dependencies(37) As String
                dependencies(0) = "~/Main Controls/navigationbar.ascx.vb"
                dependencies(1) = "~/Controls/Metrics.ascx"
                dependencies(2) = "~/Nodal Display/MyData.ascx.vb"
                dependencies(3) = "~/Main Controls/header.ascx.vb"
                dependencies(4) = "~/Main Controls/DocumentArea.ascx.vb"
                dependencies(5) = "~/Controls/MyData.ascx.vb"
                dependencies(6) = "~/Controls/Documents.ascx"
                dependencies(7) = "~/Main Controls/footer.ascx"
                dependencies(8) = "~/Table/Editdatasheet.aspx"
                dependencies(9) = "~/Nodal Display/MyData.ascx"
                dependencies(10) = "~/Main Controls/NodalDisplayArea.ascx.vb"
                dependencies(11) = "~/Controls/Documents.ascx.vb"
                dependencies(12) = "~/Nodal Display/Metrics.ascx.vb"
                dependencies(13) = "~/Controls/EditSheetDataDocTab.ascx"
                dependencies(14) = "~/Nodal Display/Alerts.ascx"
                dependencies(15) = "~/Controls/favourites.ascx.vb"
                dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(17) = "~/MasterPage.master.vb"
                dependencies(18) = "~/Nodal Display/Metrics.ascx"
                dependencies(19) = "~/Table/Editdatasheet.aspx.vb"
                dependencies(20) = "~/Main Controls/NodalDisplayArea.ascx"
                dependencies(21) = "~/Controls/favourites.ascx"
                dependencies(22) = "~/Controls/Alerts.ascx"
                dependencies(23) = "~/Controls/MyData.ascx"
                dependencies(24) = "~/Main Controls/navigationbar.ascx"
                dependencies(25) = "~/Nodal Display/Nodes.ascx"
                dependencies(26) = "~/Main Controls/DocumentArea.ascx"
                dependencies(27) = "~/Controls/EditSheetDataDocTab.ascx.vb"
                dependencies(28) = "~/Main Controls/header.ascx"
                dependencies(29) = "~/Nodal Display/Nodes.ascx.vb"
                dependencies(30) = "~/Main Controls/footer.ascx.vb"
                dependencies(31) = "~/Controls/Nodes.ascx"
                dependencies(32) = "~/Controls/Metrics.ascx.vb"
                dependencies(33) = "~/Controls/Alerts.ascx.vb"
                dependencies(34) = "~/Nodal Display/Documents.ascx"
                dependencies(35) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(36) = "~/Controls/Nodes.ascx.vb"
                dependencies(37) = "~/MasterPage.master"
                ' Converted once and kept in the shared field rather than rebuilt per request.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' Set only after both shared fields are assigned, so this branch runs on the first
                ' construction only.
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds. It is assigned on every construction, not only
            ' the first.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means the framework does not bind handlers by method name, such as
        ''' Page_Load. Any handlers in the base class have to be attached explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblWindowTitle() As System.Web.UI.WebControls.Label
            ' Each builder creates one control and stores it in the matching base-class field so
            ' code there can reach it. It then sets skin, ID and attributes, and returns the
            ' control to the caller, which adds it to the tree.
            Dim ctrl As New System.Web.UI.WebControls.Label()
            Me.lblWindowTitle = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblWindowTitle"
            ' Written through IAttributeAccessor, so the style is emitted as a raw attribute
            ' string rather than going through the Style properties.
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width:100%")
            ctrl.ForeColor = System.Drawing.Color.Black
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlDrpDataNode() As System.Web.UI.WebControls.DropDownList
            Dim ctrl As New System.Web.UI.WebControls.DropDownList()
            Me.DrpDataNode = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "DrpDataNode"
            ctrl.CssClass = "gDropDownList"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlEditDataSheetDataEntry1() As ZenleVan.EditDataSheetDataEntry
            Dim ctrl As New ZenleVan.EditDataSheetDataEntry()
            ' The field is assigned before the control is nested in controldiv, so the base class
            ' holds the same instance that renders inside that div.
            Me.EditDataSheetDataEntry1 = ctrl
            CType(ctrl, System.Web.UI.Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, System.Web.UI.Control).ID = "EditDataSheetDataEntry1"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlcontroldiv() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            Me.controldiv = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "controldiv"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "position:Relative;height:200px;width:100%;overflow:auto;border:solid 1px #cccccc;background-color:#E6E6E6;")
            Dim dataEntry As ZenleVan.EditDataSheetDataEntry
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            ' The div has no render delegate. Its three children render in the order added here:
            ' whitespace, the data-entry control, then whitespace.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                    "))
            dataEntry = __BuildControlEditDataSheetDataEntry1()
            parser.AddParsedSubObject(dataEntry)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlMMDocTab() As controls_editsheetdatadoctab_ascx
            Dim ctrl As New controls_editsheetdatadoctab_ascx()
            Me.MMDocTab = ctrl
            ' The control is created with New rather than loaded from its file, so
            ' InitializeAsUserControl ties it to the current Page and lets it run its own
            ' initialization with the page.
            CType(ctrl, System.Web.UI.UserControl).InitializeAsUserControl(Me.Page)
            CType(ctrl, System.Web.UI.Control).ID = "MMDocTab"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlDocDataDiv() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            Me.DocDataDiv = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "DocDataDiv"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "position:absolute;height:180px;width:100%;overflow:auto;border:solid 1px #cccccc;")
            ' The pattern mirrors controldiv: whitespace, the MMDocTab user control, whitespace,
            ' all rendered by the div's default rendering.
            Dim docTab As controls_editsheetdatadoctab_ascx
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "                       "))
            docTab = __BuildControlMMDocTab()
            parser.AddParsedSubObject(docTab)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "             "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnCancel() As System.Web.UI.WebControls.Button
            Dim ctrl As New System.Web.UI.WebControls.Button()
            Me.btnCancel = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Text = "Cancel"
            ctrl.ID = "btnCancel"
            ctrl.CssClass = "gButton"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlhdnTableNo() As System.Web.UI.HtmlControls.HtmlInputHidden
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlInputHidden()
            ' Each hidden field starts at "0", except hdnProtected, which starts empty. Values
            ' posted back from the browser replace these defaults on postback.
            Me.hdnTableNo = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnTableNo"
            ctrl.Value = "0"
            ctrl.Name = "hdnTableNo"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlhdnProtected() As System.Web.UI.HtmlControls.HtmlInputHidden
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlInputHidden()
            Me.hdnProtected = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnProtected"
            ctrl.Value = ""
            ctrl.Name = "hdnProtected"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlhdntimeperiod() As System.Web.UI.HtmlControls.HtmlInputHidden
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlInputHidden()
            Me.hdntimeperiod = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdntimeperiod"
            ctrl.Value = "0"
            ctrl.Name = "hdntimeperiod"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlhdnid() As System.Web.UI.HtmlControls.HtmlInputHidden
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlInputHidden()
            Me.hdnid = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnid"
            ctrl.Value = "0"
            ctrl.Name = "hdnid"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlhdnAssignUserId() As System.Web.UI.HtmlControls.HtmlInputHidden
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlInputHidden()
            Me.hdnAssignUserId = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnAssignUserId"
            ctrl.Value = "0"
            ctrl.Name = "hdnAssignUserId"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlhdnDataChangedInDataSheet() As System.Web.UI.HtmlControls.HtmlInputHidden
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlInputHidden()
            Me.hdnDataChangedInDataSheet = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnDataChangedInDataSheet"
            ctrl.Value = "0"
            ctrl.Name = "hdnDataChangedInDataSheet"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlContent1(ByVal __ctrl As System.Web.UI.Control)
            ' Children are added in this order: title 0, dropdown 1, controldiv 2, DocDataDiv 3,
            ' Cancel 4, hdnTableNo 5, hdnProtected 6, hdntimeperiod 7, hdnid 8, hdnAssignUserId 9,
            ' hdnDataChangedInDataSheet 10. __RenderContent1 renders by these indexes, so
            ' inserting or reordering here shifts every later index there.
            Dim windowTitle As System.Web.UI.WebControls.Label = __BuildControllblWindowTitle()
            Dim assignUserId, dataChanged As System.Web.UI.HtmlControls.HtmlInputHidden
            Dim dataNode As System.Web.UI.WebControls.DropDownList
            Dim controlDivision, docDataDivision As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim cancelButton As System.Web.UI.WebControls.Button
            Dim tableNo, protectedField, timePeriod, idField As System.Web.UI.HtmlControls.HtmlInputHidden
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(windowTitle)
            dataNode = __BuildControlDrpDataNode()
            parser.AddParsedSubObject(dataNode)
            controlDivision = __BuildControlcontroldiv()
            parser.AddParsedSubObject(controlDivision)
            docDataDivision = __BuildControlDocDataDiv()
            parser.AddParsedSubObject(docDataDivision)
            cancelButton = __BuildControlbtnCancel()
            parser.AddParsedSubObject(cancelButton)
            tableNo = __BuildControlhdnTableNo()
            parser.AddParsedSubObject(tableNo)
            protectedField = __BuildControlhdnProtected()
            parser.AddParsedSubObject(protectedField)
            timePeriod = __BuildControlhdntimeperiod()
            parser.AddParsedSubObject(timePeriod)
            idField = __BuildControlhdnid()
            parser.AddParsedSubObject(idField)
            assignUserId = __BuildControlhdnAssignUserId()
            parser.AddParsedSubObject(assignUserId)
            dataChanged = __BuildControlhdnDataChangedInDataSheet()
            parser.AddParsedSubObject(dataChanged)
            ' Replaces the container's default child rendering with __RenderContent1, which draws
            ' each child itself between pieces of literal markup.
            __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf __RenderContent1))
        End Sub

        Private Sub __RenderContent1(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
            ' Copies 14175 bytes from offset 0 of the stored markup, and the next call copies 566
            ' bytes from offset 14175, so the two slices are contiguous. These offsets must match
            ' the resource text loaded in the constructor.
            Me.WriteUTF8ResourceString(__w, 0, 14175, True)
            ' Index 0 is the window title label, and index 1 below is the DrpDataNode dropdown.
            parameterContainer.Controls(0).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 14175, 566, True)
            parameterContainer.Controls(1).RenderControl(__w)
            __w.Write(vbCrLf & "                    &nbsp;" & vbCrLf & "                </div>    " & vbCrLf & "                ")
            ' Index 2 is controldiv holding the data-entry control. Index 3, rendered next, is
            ' DocDataDiv with the document tab.
            parameterContainer.Controls(2).RenderControl(__w)
            __w.Write(" " & vbCrLf & "            </div>" & vbCrLf & "             ")
            parameterContainer.Controls(3).RenderControl(__w)
            ' Opens an absolutely positioned div that holds the optional Save button and the
            ' Cancel button, closed after Cancel renders.
            __w.Write(vbCrLf & "         <div style=""position:absolute;top:420px;left:280px;""> " & vbCrLf & "            ")
            ' Only session user types "A" and "C" get the Save Data button, which runs client-side
            ' SaveAllData. Because it is written as plain HTML, there is no server control or
            ' server click event for it. Other users see only Cancel.
            If Session("UserType") = "A" Or Session("UserType") = "C" Then
                __w.Write(vbCrLf & "               <input type=""button""  class=""gButton"" id=""btnSave"" value=""Save Data""  onclick=""return SaveAllData();""/> " & vbCrLf & "            ")
            End If
            ' Index 4 is the Cancel button, which renders whether or not Save was written.
            parameterContainer.Controls(4).RenderControl(__w)
            __w.Write("&nbsp;" & vbCrLf & "        </div>" & vbCrLf & "    ")
            ' Indexes 5 through 10 are the six hidden fields, each followed by a line break, in
            ' the order they were added.
            parameterContainer.Controls(5).RenderControl(__w)
            __w.Write(vbCrLf & "    ")
            parameterContainer.Controls(6).RenderControl(__w)
            __w.Write(vbCrLf & "    ")
            parameterContainer.Controls(7).RenderControl(__w)
            __w.Write(vbCrLf & "    ")
            parameterContainer.Controls(8).RenderControl(__w)
            __w.Write(vbCrLf & "    ")
            parameterContainer.Controls(9).RenderControl(__w)
            __w.Write(vbCrLf & "    ")
            parameterContainer.Controls(10).RenderControl(__w)
            __w.Write(vbCrLf)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As table_editdatasheet_aspx)
            ' Set while the tree is built, before the master page is applied to this page.
            __ctrl.MasterPageFile = "~/MasterPage.master"
            __ctrl.Title = "DatasheetDataEntryPanel"
            ' With event validation off, postbacks are accepted even when a posted value, such as
            ' a dropdown option added on the client, was not registered at render time.
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            ' The template is only stored here. The master's ContentPlaceHolder1 calls
            ' __BuildControlContent1 when it instantiates it.
            Me.AddContentTemplate("ContentPlaceHolder1", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            ' The base runs first, then the resource pointer is set, then the tree is built.
            ' __RenderContent1 reads the resource through that pointer, so the pointer must be set
            ' before any rendering.
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' Registers the shared dependency list built in the constructor with this instance.
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed value for this class that does not depend on instance state.
            Return 1944946051
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Adds no behavior of its own; the whole request lifecycle runs in the base
            ' implementation.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
