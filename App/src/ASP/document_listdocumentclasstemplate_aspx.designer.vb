Option Strict On
Option Explicit On


Namespace ASP
<Global.System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class document_listdocumentclasstemplate_aspx
    Inherits Global.Document_ListDoumentClassTemplate

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Document/ListDocumentClassTemplate.aspx"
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
            dependencies(12) = "~/Document/ListDocumentClassTemplate.aspx"
            dependencies(13) = "~/Controls/Documents.ascx.vb"
            dependencies(14) = "~/Controls/Alerts.ascx"
            dependencies(15) = "~/Nodal Display/Alerts.ascx"
            dependencies(16) = "~/Controls/favourites.ascx.vb"
            dependencies(17) = "~/Nodal Display/Alerts.ascx.vb"
            dependencies(18) = "~/Nodal Display/Documents.ascx.vb"
            dependencies(19) = "~/Nodal Display/Metrics.ascx"
            dependencies(20) = "~/Controls/Alerts.ascx.vb"
            dependencies(21) = "~/Controls/favourites.ascx"
            dependencies(22) = "~/Document/ListDocumentClassTemplate.aspx.vb"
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

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControldrpForNode() As Global.System.Web.UI.WebControls.DropDownList
        Dim __ctrl As Global.System.Web.UI.WebControls.DropDownList
        __ctrl = New Global.System.Web.UI.WebControls.DropDownList()
        Me.drpForNode = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "drpForNode"
        __ctrl.CssClass = "gDropDownList"
        __ctrl.AutoPostBack = True
        __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(400.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblNoDocClassTemplate() As Global.System.Web.UI.WebControls.Label
        Dim __ctrl As Global.System.Web.UI.WebControls.Label
        __ctrl = New Global.System.Web.UI.WebControls.Label()
        Me.lblNoDocClassTemplate = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblNoDocClassTemplate"
        __ctrl.Visible = False
        __ctrl.Text = "No Document Class Template available to display. "
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control2(ByVal __ctrl As Global.System.Web.UI.WebControls.TableItemStyle)
        __ctrl.CssClass = "gGridText"
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control3(ByVal __ctrl As Global.System.Web.UI.WebControls.TableItemStyle)
        __ctrl.CssClass = "gGridColorHeader"
        __ctrl.BorderStyle = Global.System.Web.UI.WebControls.BorderStyle.Solid
        __ctrl.BorderColor = Global.System.Drawing.Color.Black
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control5() As Global.System.Web.UI.WebControls.BoundColumn
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundColumn
        __ctrl = New Global.System.Web.UI.WebControls.BoundColumn()
        __ctrl.DataField = "NODE_NUM"
        __ctrl.HeaderText = "Node Num"
        __ctrl.Visible = False
        __ctrl.ItemStyle.BackColor = Global.System.Drawing.Color.Black
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control9() As Global.System.Web.UI.DataBoundLiteralControl
        Dim __ctrl As Global.System.Web.UI.DataBoundLiteralControl
        __ctrl = New Global.System.Web.UI.DataBoundLiteralControl(1, 1)
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBind__control9
        Return __ctrl
    End Function

    Public Sub __DataBind__control9(ByVal sender As Object, ByVal e As Global.System.EventArgs)
        Dim Container As Global.System.Web.UI.WebControls.DataGridItem
        Dim target As Global.System.Web.UI.DataBoundLiteralControl = DirectCast(sender, Global.System.Web.UI.DataBoundLiteralControl)
        Container = DirectCast(target.BindingContainer, Global.System.Web.UI.WebControls.DataGridItem)
        target.SetDataBoundString(0, Global.System.Convert.ToString(Global.System.Web.UI.DataBinder.Eval(Container.DataItem, "NODE_DESC"), Global.System.Globalization.CultureInfo.CurrentCulture))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control8() As Global.System.Web.UI.WebControls.HyperLink
        Dim __ctrl As Global.System.Web.UI.WebControls.HyperLink
        __ctrl = New Global.System.Web.UI.WebControls.HyperLink()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.CssClass = "gGridText"
        __ctrl.ID = "hlnkNode"
        Dim literal As Global.System.Web.UI.DataBoundLiteralControl = Me.__BuildControl__control9()
        Dim __parser As Global.System.Web.UI.IParserAccessor = __ctrl
        __parser.AddParsedSubObject(literal)
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control8
        Return __ctrl
    End Function

    Public Sub __DataBinding__control8(ByVal sender As Object, ByVal e As Global.System.EventArgs)
        Dim Container As Global.System.Web.UI.WebControls.DataGridItem
        Dim dataBindingExpressionBuilderTarget As Global.System.Web.UI.WebControls.HyperLink = DirectCast(sender, Global.System.Web.UI.WebControls.HyperLink)
        Container = DirectCast(dataBindingExpressionBuilderTarget.BindingContainer, Global.System.Web.UI.WebControls.DataGridItem)
        dataBindingExpressionBuilderTarget.NavigateUrl = Global.System.Convert.ToString(Me.NavigateToDoc, Global.System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control7(ByVal __ctrl As Global.System.Web.UI.Control)
        Dim link As Global.System.Web.UI.WebControls.HyperLink
        Dim __parser As Global.System.Web.UI.IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                                      "))
        link = Me.__BuildControl__control8()
        __parser.AddParsedSubObject(link)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "                                                    "))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control6() As Global.System.Web.UI.WebControls.TemplateColumn
        Dim __ctrl As Global.System.Web.UI.WebControls.TemplateColumn
        __ctrl = New Global.System.Web.UI.WebControls.TemplateColumn()
        __ctrl.ItemTemplate = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control7))
        __ctrl.HeaderText = "Node"
        __ctrl.ItemStyle.BorderColor = Global.System.Drawing.Color.Black
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control10() As Global.System.Web.UI.WebControls.BoundColumn
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundColumn
        __ctrl = New Global.System.Web.UI.WebControls.BoundColumn()
        __ctrl.DataField = "DOC_CLASS"
        __ctrl.HeaderText = "Class Code"
        __ctrl.ItemStyle.BorderColor = Global.System.Drawing.Color.Black
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control11() As Global.System.Web.UI.WebControls.BoundColumn
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundColumn
        __ctrl = New Global.System.Web.UI.WebControls.BoundColumn()
        __ctrl.DataField = "CLASS_DESC"
        __ctrl.HeaderText = "Class Description"
        __ctrl.ItemStyle.BorderColor = Global.System.Drawing.Color.Black
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control12() As Global.System.Web.UI.WebControls.BoundColumn
        Dim __ctrl As Global.System.Web.UI.WebControls.BoundColumn
        __ctrl = New Global.System.Web.UI.WebControls.BoundColumn()
        __ctrl.DataField = "REF_FMT"
        __ctrl.HeaderText = "Ref Template"
        __ctrl.ItemStyle.BorderColor = Global.System.Drawing.Color.Black
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control4(ByVal __ctrl As Global.System.Web.UI.WebControls.DataGridColumnCollection)
        Dim nodeNumColumn As Global.System.Web.UI.WebControls.BoundColumn = Me.__BuildControl__control5()
        __ctrl.Add(nodeNumColumn)
        Dim nodeColumn As Global.System.Web.UI.WebControls.TemplateColumn = Me.__BuildControl__control6()
        __ctrl.Add(nodeColumn)
        Dim classCodeColumn As Global.System.Web.UI.WebControls.BoundColumn = Me.__BuildControl__control10()
        __ctrl.Add(classCodeColumn)
        Dim classDescColumn As Global.System.Web.UI.WebControls.BoundColumn = Me.__BuildControl__control11()
        __ctrl.Add(classDescColumn)
        Dim refTemplateColumn As Global.System.Web.UI.WebControls.BoundColumn = Me.__BuildControl__control12()
        __ctrl.Add(refTemplateColumn)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlGrdDocClassTemplate() As Global.System.Web.UI.WebControls.DataGrid
        Dim __ctrl As Global.System.Web.UI.WebControls.DataGrid
        __ctrl = New Global.System.Web.UI.WebControls.DataGrid()
        Me.GrdDocClassTemplate = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "GrdDocClassTemplate"
        __ctrl.AutoGenerateColumns = False
        __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(100.0R, Global.System.Web.UI.WebControls.UnitType.Percentage)
        __ctrl.BorderColor = Global.System.Drawing.Color.Black
        __ctrl.BorderStyle = Global.System.Web.UI.WebControls.BorderStyle.Solid
        Me.__BuildControl__control2(__ctrl.ItemStyle)
        Me.__BuildControl__control3(__ctrl.HeaderStyle)
        Me.__BuildControl__control4(__ctrl.Columns)
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlContentID(ByVal __ctrl As Global.System.Web.UI.Control)
        Dim dropDown As Global.System.Web.UI.WebControls.DropDownList
        Dim label As Global.System.Web.UI.WebControls.Label
        Dim grid As Global.System.Web.UI.WebControls.DataGrid
        Dim __parser As Global.System.Web.UI.IParserAccessor = __ctrl
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 3615, True))
        dropDown = Me.__BuildControldrpForNode()
        __parser.AddParsedSubObject(dropDown)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3615, 319, True))
        label = Me.__BuildControllblNoDocClassTemplate()
        __parser.AddParsedSubObject(label)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                </tr>" & vbCrLf & "                                <tr>" & vbCrLf & "                                    <td colspan=""2"" valign=""top"">" & vbCrLf & "                                        "))
        grid = Me.__BuildControlGrdDocClassTemplate()
        __parser.AddParsedSubObject(grid)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3934, 1656, True))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As document_listdocumentclasstemplate_aspx)
        __ctrl.MasterPageFile = "../MasterPage/MasterPage.master"
        __ctrl.EnableEventValidation = False
        Me.InitializeCulture()
        Me.AddContentTemplate("ContentPlaceHolder1", New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContentID)))
        Dim __parser As Global.System.Web.UI.IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "   " & vbCrLf & vbCrLf))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return 183161410
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As Global.System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
