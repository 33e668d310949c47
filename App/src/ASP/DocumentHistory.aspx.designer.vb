Imports System.Drawing
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class document_documenthistory_aspx
        Inherits Global.Document_DocumentHistory
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Document/DocumentHistory.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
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
                dependencies(12) = "~/Document/DocumentHistory.aspx"
                dependencies(13) = "~/Controls/Documents.ascx.vb"
                dependencies(14) = "~/Nodal Display/Alerts.ascx"
                dependencies(15) = "~/Controls/favourites.ascx.vb"
                dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(17) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(18) = "~/Nodal Display/Metrics.ascx"
                dependencies(19) = "~/Controls/Alerts.ascx.vb"
                dependencies(20) = "~/Controls/favourites.ascx"
                dependencies(21) = "~/Controls/Alerts.ascx"
                dependencies(22) = "~/Document/DocumentHistory.aspx.vb"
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
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControllblDocRefAndDescription() As Label
            Dim ctrl As New Label()
            Me.lblDocRefAndDescription = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblDocRefAndDescription"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gBoldText")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(ByVal ctrl As TableItemStyle)
            ctrl.CssClass = "gGridColorHeader"
            ctrl.BorderStyle = BorderStyle.Solid
            ctrl.BorderColor = Color.Black
            ctrl.HorizontalAlign = HorizontalAlign.Center
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control3(ByVal ctrl As TableItemStyle)
            ctrl.CssClass = "gGridText"
            ctrl.HorizontalAlign = HorizontalAlign.Center
            ctrl.Wrap = True
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control6(ByVal ctrl As TableItemStyle)
            ctrl.HorizontalAlign = HorizontalAlign.Center
            ctrl.BorderColor = Color.Black
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control7(ByVal ctrl As TableItemStyle)
            ctrl.HorizontalAlign = HorizontalAlign.Center
            ctrl.BorderColor = Color.Black
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As BoundColumn
            Dim column As New BoundColumn()
            column.DataField = "DOC_NO"
            column.HeaderText = "DOC_NO"
            column.Visible = False
            Me.__BuildControl__control6(column.ItemStyle)
            Me.__BuildControl__control7(column.HeaderStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(1, 1)
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control11
            Return literal
        End Function

        Public Sub __DataBind__control11(ByVal sender As Object, ByVal e As EventArgs)
            Dim container As DataGridItem
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            container = CType(target.BindingContainer, DataGridItem)
            target.SetDataBoundString(0, Me.Server.HtmlEncode(Convert.ToString(DataBinder.Eval(container.DataItem, "VERSION"), CultureInfo.CurrentCulture)))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As HyperLink
            Dim link As New HyperLink()
            link.TemplateControl = Me
            link.ApplyStyleSheetSkin(Me)
            link.CssClass = "gGridText"
            link.ID = "hlnkVersion"
            Dim literal As DataBoundLiteralControl = Me.__BuildControl__control11()
            Dim parser As IParserAccessor = link
            parser.AddParsedSubObject(literal)
            AddHandler link.DataBinding, AddressOf Me.__DataBinding__control10
            Return link
        End Function

        Public Sub __DataBinding__control10(ByVal sender As Object, ByVal e As EventArgs)
            Dim container As DataGridItem
            Dim target As HyperLink = CType(sender, HyperLink)
            container = CType(target.BindingContainer, DataGridItem)
            target.NavigateUrl = Convert.ToString(NavigateToDocHist, CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control9(ByVal ctrl As Control)
            Dim link As HyperLink
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                              "))
            link = Me.__BuildControl__control10()
            parser.AddParsedSubObject(link)
            parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "                                                                "))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control12(ByVal ctrl As TableItemStyle)
            ctrl.BorderColor = Color.Black
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control13(ByVal ctrl As TableItemStyle)
            ctrl.BorderColor = Color.Black
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As TemplateColumn
            Dim column As New TemplateColumn()
            column.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control9))
            column.HeaderText = "Version"
            Me.__BuildControl__control12(column.HeaderStyle)
            Me.__BuildControl__control13(column.ItemStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(1, 1)
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control17
            Return literal
        End Function

        Public Sub __DataBind__control17(ByVal sender As Object, ByVal e As EventArgs)
            Dim container As DataGridItem
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            container = CType(target.BindingContainer, DataGridItem)
            target.SetDataBoundString(0, Me.Server.HtmlEncode(Convert.ToString(DataBinder.Eval(container.DataItem, "VERSION_SAVED_ON_AND_BY"), CultureInfo.CurrentCulture)))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As HyperLink
            Dim link As New HyperLink()
            link.TemplateControl = Me
            link.ApplyStyleSheetSkin(Me)
            link.CssClass = "gGridText"
            link.ID = "hlnk"
            Dim literal As DataBoundLiteralControl = Me.__BuildControl__control17()
            Dim parser As IParserAccessor = link
            parser.AddParsedSubObject(literal)
            AddHandler link.DataBinding, AddressOf Me.__DataBinding__control16
            Return link
        End Function

        Public Sub __DataBinding__control16(ByVal sender As Object, ByVal e As EventArgs)
            Dim container As DataGridItem
            Dim target As HyperLink = CType(sender, HyperLink)
            container = CType(target.BindingContainer, DataGridItem)
            target.NavigateUrl = Convert.ToString(NavigateToDocHist, CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control15(ByVal ctrl As Control)
            Dim link As HyperLink
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                              "))
            link = Me.__BuildControl__control16()
            parser.AddParsedSubObject(link)
            parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "                                                                "))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control18(ByVal ctrl As TableItemStyle)
            ctrl.BorderColor = Color.Black
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control19(ByVal ctrl As TableItemStyle)
            ctrl.BorderColor = Color.Black
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As TemplateColumn
            Dim column As New TemplateColumn()
            column.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control15))
            column.HeaderText = "Version Saved On and By"
            Me.__BuildControl__control18(column.HeaderStyle)
            Me.__BuildControl__control19(column.ItemStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control21(ByVal ctrl As TableItemStyle)
            ctrl.HorizontalAlign = HorizontalAlign.Center
            ctrl.BorderColor = Color.Black
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control22(ByVal ctrl As TableItemStyle)
            ctrl.HorizontalAlign = HorizontalAlign.Center
            ctrl.BorderColor = Color.Black
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control30() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(1, 1)
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control30
            Return literal
        End Function

        Public Sub __DataBind__control30(ByVal sender As Object, ByVal e As EventArgs)
            Dim container As DataGridItem
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            container = CType(target.BindingContainer, DataGridItem)
            target.SetDataBoundString(0, Me.Server.HtmlEncode(Convert.ToString(DataBinder.Eval(container.DataItem, "VERSION_SUBMITTED_ON_AND_BY"), CultureInfo.CurrentCulture)))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control29(ByVal ctrl As Control)
            Dim literal As DataBoundLiteralControl = Me.__BuildControl__control30()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As TemplateColumn
            Dim column As New TemplateColumn()
            column.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control29))
            column.HeaderText = "Version Submitted On and By"
            Me.__BuildControl__control21(column.ItemStyle)
            Me.__BuildControl__control22(column.HeaderStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As DataBoundLiteralControl
            Dim literal As New DataBoundLiteralControl(1, 1)
            AddHandler literal.DataBinding, AddressOf Me.__DataBind__control26
            Return literal
        End Function

        Public Sub __DataBind__control26(ByVal sender As Object, ByVal e As EventArgs)
            Dim container As DataGridItem
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            container = CType(target.BindingContainer, DataGridItem)
            target.SetDataBoundString(0, Me.Server.HtmlEncode(Convert.ToString(DataBinder.Eval(container.DataItem, "ReviewComment"), CultureInfo.CurrentCulture)))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As HyperLink
            Dim link As New HyperLink()
            link.TemplateControl = Me
            link.ApplyStyleSheetSkin(Me)
            link.CssClass = "gGridText"
            link.ID = "hlnk"
            Dim literal As DataBoundLiteralControl = Me.__BuildControl__control26()
            Dim parser As IParserAccessor = link
            parser.AddParsedSubObject(literal)
            AddHandler link.DataBinding, AddressOf Me.__DataBinding__control25
            Return link
        End Function

        Public Sub __DataBinding__control25(ByVal sender As Object, ByVal e As EventArgs)
            Dim container As DataGridItem
            Dim target As HyperLink = CType(sender, HyperLink)
            container = CType(target.BindingContainer, DataGridItem)
            target.NavigateUrl = Convert.ToString(NavigateToComment, CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control24(ByVal ctrl As Control)
            Dim link As HyperLink
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                              "))
            link = Me.__BuildControl__control25()
            parser.AddParsedSubObject(link)
            parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "                                                                "))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control27(ByVal ctrl As TableItemStyle)
            ctrl.BorderColor = Color.Black
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control28(ByVal ctrl As TableItemStyle)
            ctrl.BorderColor = Color.Black
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As TemplateColumn
            Dim column As New TemplateColumn()
            column.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control24))
            column.HeaderText = "Review Comments"
            Me.__BuildControl__control27(column.HeaderStyle)
            Me.__BuildControl__control28(column.ItemStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control4(ByVal columns As DataGridColumnCollection)
            Dim docNoColumn As BoundColumn = Me.__BuildControl__control5()
            columns.Add(docNoColumn)
            Dim versionColumn As TemplateColumn = Me.__BuildControl__control8()
            columns.Add(versionColumn)
            Dim savedColumn As TemplateColumn = Me.__BuildControl__control14()
            columns.Add(savedColumn)
            Dim submittedColumn As TemplateColumn = Me.__BuildControl__control20()
            columns.Add(submittedColumn)
            Dim commentColumn As TemplateColumn = Me.__BuildControl__control23()
            columns.Add(commentColumn)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlGrdDocHist() As DataGrid
            Dim grid As New DataGrid()
            Me.GrdDocHist = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "GrdDocHist"
            grid.AutoGenerateColumns = False
            grid.BorderStyle = BorderStyle.Solid
            grid.BorderColor = Color.Black
            grid.HeaderStyle.BorderColor = Color.Black
            grid.Width = New Unit(100.0, UnitType.Percentage)
            grid.Height = New Unit(399.0, UnitType.Pixel)
            Me.__BuildControl__control2(grid.HeaderStyle)
            Me.__BuildControl__control3(grid.ItemStyle)
            Me.__BuildControl__control4(grid.Columns)
            Return grid
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnCancel() As Button
            Dim button As New Button()
            Me.btnCancel = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnCancel"
            button.ToolTip = "Click to cancel"
            button.Text = "Cancel"
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContentID(ByVal ctrl As Control)
            Dim label As Label
            Dim grid As DataGrid
            Dim button As Button
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 2183, True))
            label = Me.__BuildControllblDocRefAndDescription()
            parser.AddParsedSubObject(label)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2183, 960, True))
            grid = Me.__BuildControlGrdDocHist()
            parser.AddParsedSubObject(grid)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3143, 818, True))
            button = Me.__BuildControlbtnCancel()
            parser.AddParsedSubObject(button)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3961, 422, True))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal ctrl As document_documenthistory_aspx)
            ctrl.MasterPageFile = "../MasterPage/MasterPage.master"
            ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContentID)))
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1481558280
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class
End Namespace
