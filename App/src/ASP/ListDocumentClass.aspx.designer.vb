Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class document_listdocumentclass_aspx
        Inherits Global.Document_ListDocumentClass

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Document/ListDocumentClass.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies() As String = New String(35) {}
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
                dependencies(12) = "~/Main Controls/DocumentArea.ascx"
                dependencies(13) = "~/Controls/Documents.ascx.vb"
                dependencies(14) = "~/Nodal Display/Alerts.ascx"
                dependencies(15) = "~/Controls/favourites.ascx.vb"
                dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(17) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(18) = "~/Nodal Display/Metrics.ascx"
                dependencies(19) = "~/Document/ListDocumentClass.aspx"
                dependencies(20) = "~/Controls/Alerts.ascx.vb"
                dependencies(21) = "~/Controls/favourites.ascx"
                dependencies(22) = "~/Controls/Alerts.ascx"
                dependencies(23) = "~/Controls/MyData.ascx"
                dependencies(24) = "~/Main Controls/navigationbar.ascx"
                dependencies(25) = "~/Nodal Display/Nodes.ascx"
                dependencies(26) = "~/Document/ListDocumentClass.aspx.vb"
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

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblNoDocClass() As Label
            Dim __ctrl As Label = New Label()
            Me.lblNoDocClass = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblNoDocClass"
            __ctrl.Visible = False
            __ctrl.Text = "No Document Class available to display. "
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control2(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "gGridText"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control3(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "gGridColorHeader"
            __ctrl.BorderStyle = BorderStyle.Solid
            __ctrl.BorderColor = System.Drawing.Color.Black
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
            target.Text = System.Convert.ToString(Container.DataItem("DOC_CLASS"), System.Globalization.CultureInfo.CurrentCulture)
            target.NavigateUrl = System.Convert.ToString("AddNewDocumentClass.aspx?DOC_CLASS=" & Server.UrlEncode(CStr(Container.DataItem("DOC_CLASS"))), System.Globalization.CultureInfo.CurrentCulture)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control6(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                              "))
            Dim link As HyperLink = Me.__BuildControl__control7()
            parser.AddParsedSubObject(link)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                              "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control5() As TemplateColumn
            Dim __ctrl As TemplateColumn = New TemplateColumn()
            __ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control6))
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            __ctrl.HeaderText = "Class Code"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control8() As BoundColumn
            Dim __ctrl As BoundColumn = New BoundColumn()
            __ctrl.DataField = "CLASS_DESC"
            __ctrl.HeaderText = "Description"
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control9() As BoundColumn
            Dim __ctrl As BoundColumn = New BoundColumn()
            __ctrl.DataField = "CLASS_ACTIVE"
            __ctrl.HeaderText = "Active?"
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control4(ByVal __ctrl As DataGridColumnCollection)
            Dim codeColumn As TemplateColumn = Me.__BuildControl__control5()
            __ctrl.Add(codeColumn)
            Dim descriptionColumn As BoundColumn = Me.__BuildControl__control8()
            __ctrl.Add(descriptionColumn)
            Dim activeColumn As BoundColumn = Me.__BuildControl__control9()
            __ctrl.Add(activeColumn)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlGrdDocumentClass() As DataGrid
            Dim __ctrl As DataGrid = New DataGrid()
            Me.GrdDocumentClass = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "GrdDocumentClass"
            __ctrl.AutoGenerateColumns = False
            __ctrl.BorderStyle = BorderStyle.Solid
            __ctrl.BorderColor = System.Drawing.Color.Black
            __ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            Me.__BuildControl__control2(__ctrl.ItemStyle)
            Me.__BuildControl__control3(__ctrl.HeaderStyle)
            Me.__BuildControl__control4(__ctrl.Columns)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlContentID(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 3562, True))
            parser.AddParsedSubObject(New LiteralControl("<a href=""AddNewDocumentClass.aspx"">Add New Document Class</a><br />"))
            Dim label As Label = Me.__BuildControllblNoDocClass()
            parser.AddParsedSubObject(label)
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                                </tr>" & vbCrLf & "                                <tr>" & vbCrLf & "                                    <td colspan=""2"" valign=""top"">" & vbCrLf & "                                        "))
            Dim grid As DataGrid = Me.__BuildControlGrdDocumentClass()
            parser.AddParsedSubObject(grid)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3562, 1690, True))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As document_listdocumentclass_aspx)
            __ctrl.MasterPageFile = "../MasterPage/MasterPage.master"
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContentID)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -2131799324
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
