Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class nodes_listnodetype_aspx
        Inherits Global.Nodes_ListNodeType

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Nodes/ListNodeType.aspx"
            If Not nodes_listnodetype_aspx.__initialized Then
                nodes_listnodetype_aspx.__stringResource = Me.ReadStringResource()
                Dim dependencies() As String = New String(35) {}
                dependencies(0) = "~/Main Controls/navigationbar.ascx.vb"
                dependencies(1) = "~/Controls/Metrics.ascx"
                dependencies(2) = "~/Nodal Display/MyData.ascx.vb"
                dependencies(3) = "~/Main Controls/header.ascx.vb"
                dependencies(4) = "~/Main Controls/DocumentArea.ascx.vb"
                dependencies(5) = "~/Controls/MyData.ascx.vb"
                dependencies(6) = "~/Controls/Documents.ascx"
                dependencies(7) = "~/Main Controls/footer.ascx"
                dependencies(8) = "~/Nodal Display/Metrics.ascx"
                dependencies(9) = "~/Nodal Display/MyData.ascx"
                dependencies(10) = "~/Main Controls/NodalDisplayArea.ascx.vb"
                dependencies(11) = "~/Controls/Documents.ascx.vb"
                dependencies(12) = "~/Nodes/ListNodeType.aspx.vb"
                dependencies(13) = "~/Nodes/ListNodeType.aspx"
                dependencies(14) = "~/Nodal Display/Alerts.ascx"
                dependencies(15) = "~/Controls/favourites.ascx.vb"
                dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(17) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(18) = "~/Main Controls/NodalDisplayArea.ascx"
                dependencies(19) = "~/Controls/favourites.ascx"
                dependencies(20) = "~/Controls/Alerts.ascx"
                dependencies(21) = "~/Controls/MyData.ascx"
                dependencies(22) = "~/Main Controls/navigationbar.ascx"
                dependencies(23) = "~/Nodal Display/Nodes.ascx"
                dependencies(24) = "~/Main Controls/DocumentArea.ascx"
                dependencies(25) = "~/Nodal Display/Metrics.ascx.vb"
                dependencies(26) = "~/Main Controls/header.ascx"
                dependencies(27) = "~/MasterPage/MasterPage.master.vb"
                dependencies(28) = "~/Nodal Display/Nodes.ascx.vb"
                dependencies(29) = "~/MasterPage/MasterPage.master"
                dependencies(30) = "~/Main Controls/footer.ascx.vb"
                dependencies(31) = "~/Controls/Nodes.ascx"
                dependencies(32) = "~/Controls/Metrics.ascx.vb"
                dependencies(33) = "~/Controls/Alerts.ascx.vb"
                dependencies(34) = "~/Nodal Display/Documents.ascx"
                dependencies(35) = "~/Controls/Nodes.ascx.vb"
                nodes_listnodetype_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                nodes_listnodetype_aspx.__initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblNoNodeType() As Label
            Dim __ctrl As Label = New Label()
            Me.lblNoNodeType = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblNoNodeType"
            __ctrl.Visible = False
            __ctrl.Text = "No Node Type  available to display. "
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control2(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "gGridText"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control3(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "gGridColorHeader"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control7() As HyperLink
            Dim __ctrl As HyperLink = New HyperLink()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "bk"
            AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control7
            Return __ctrl
        End Function

        Public Sub __DataBinding__control7(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim target As HyperLink = CType(sender, HyperLink)
            Dim Container As DataGridItem = CType(target.BindingContainer, DataGridItem)
            target.Text = System.Convert.ToString(Container.DataItem("TYPE_CODE"), System.Globalization.CultureInfo.CurrentCulture)
            target.NavigateUrl = System.Convert.ToString("AddNewNodeType.aspx?TypeCode=" & Server.UrlEncode(Container.DataItem("TYPE_CODE")), System.Globalization.CultureInfo.CurrentCulture)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control6(ByVal __ctrl As Control)
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "  "))
            Dim link As HyperLink = Me.__BuildControl__control7()
            __parser.AddParsedSubObject(link)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "  "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control5() As TemplateColumn
            Dim __ctrl As TemplateColumn = New TemplateColumn()
            __ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control6))
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            __ctrl.HeaderText = "Type Code"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control8() As BoundColumn
            Dim __ctrl As BoundColumn = New BoundColumn()
            __ctrl.DataField = "TYPE_DESC"
            __ctrl.HeaderText = "Description"
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control9() As BoundColumn
            Dim __ctrl As BoundColumn = New BoundColumn()
            __ctrl.DataField = "ACTIVE"
            __ctrl.HeaderText = "Active?"
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control10() As BoundColumn
            Dim __ctrl As BoundColumn = New BoundColumn()
            __ctrl.DataField = "TYPE_CLASS"
            __ctrl.HeaderText = "Class"
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control4(ByVal __ctrl As DataGridColumnCollection)
            Dim codeColumn As TemplateColumn = Me.__BuildControl__control5()
            __ctrl.Add(codeColumn)
            Dim descColumn As BoundColumn = Me.__BuildControl__control8()
            __ctrl.Add(descColumn)
            Dim activeColumn As BoundColumn = Me.__BuildControl__control9()
            __ctrl.Add(activeColumn)
            Dim classColumn As BoundColumn = Me.__BuildControl__control10()
            __ctrl.Add(classColumn)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlGrdNodeType() As DataGrid
            Dim __ctrl As DataGrid = New DataGrid()
            Me.GrdNodeType = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "GrdNodeType"
            __ctrl.AutoGenerateColumns = False
            __ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            __ctrl.BorderColor = System.Drawing.Color.Black
            __ctrl.BorderStyle = BorderStyle.Solid
            Me.__BuildControl__control2(__ctrl.ItemStyle)
            Me.__BuildControl__control3(__ctrl.HeaderStyle)
            Me.__BuildControl__control4(__ctrl.Columns)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim label As Label
            Dim grid As DataGrid
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 3559, True))
            __parser.AddParsedSubObject(New LiteralControl("<a href=""AddNewNodeType.aspx"">Add New Node Type</a><br />"))
            label = Me.__BuildControllblNoNodeType()
            __parser.AddParsedSubObject(label)
            __parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                                </tr>" & vbCrLf & "                                <tr>" & vbCrLf & "                                    <td colspan=""2"" valign=""top"">" & vbCrLf & "                                        "))
            grid = Me.__BuildControlGrdNodeType()
            __parser.AddParsedSubObject(grid)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3559, 1673, True))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As nodes_listnodetype_aspx)
            __ctrl.MasterPageFile = "../MasterPage/MasterPage.master"
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(nodes_listnodetype_aspx.__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(nodes_listnodetype_aspx.__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -2137310229
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
