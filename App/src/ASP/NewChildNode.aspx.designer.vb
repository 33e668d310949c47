Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class nodes_newchildnode_aspx
        Inherits Global.Nodes_NewChildNode

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()> _
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Nodes/NewChildNode.aspx"
            If Not __initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/Nodes/NewChildNode.aspx"
                dependencies(1) = "~/Nodes/NewChildNode.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control3() As HtmlTitle
            Dim title As New HtmlTitle()
            Return title
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control4() As HtmlLink
            Dim link As New HtmlLink()
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            link.Href = "../includes/style.css"
            Return link
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control2() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim title As HtmlTitle = __BuildControl__control3()
            Dim link As HtmlLink
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            link = __BuildControl__control4()
            parser.AddParsedSubObject(link)
            Return head
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtDescription() As TextBox
            Dim textBox As New TextBox()
            txtDescription = textBox
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtDescription"
            textBox.MaxLength = 80
            textBox.CssClass = "gTextField"
            textBox.Width = New Unit(258.0R, UnitType.Pixel)
            Return textBox
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControldrpOwner() As DropDownList
            Dim dropDown As New DropDownList()
            drpOwner = dropDown
            dropDown.ApplyStyleSheetSkin(Me)
            dropDown.ID = "drpOwner"
            dropDown.CssClass = "gDropDownList"
            dropDown.Width = New Unit(169.0R, UnitType.Pixel)
            Return dropDown
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControldrpNodeType() As DropDownList
            Dim dropDown As New DropDownList()
            drpNodeType = dropDown
            dropDown.ApplyStyleSheetSkin(Me)
            dropDown.ID = "drpNodeType"
            dropDown.CssClass = "gDropDownList"
            dropDown.Width = New Unit(169.0R, UnitType.Pixel)
            Return dropDown
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnAccept() As Button
            Dim button As New Button()
            btnAccept = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnAccept"
            button.Text = "Accept"
            button.CssClass = "gButton"
            button.OnClientClick = "JavaScript:AjaxAddNewChild(window.parent.name); return false;"
            Return button
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnCancel() As Button
            Dim button As New Button()
            btnCancel = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnCancel"
            button.Text = "Cancel"
            button.CssClass = "gButton"
            button.OnClientClick = "javascript:window.close();"
            Return button
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim descriptionBox As TextBox
            Dim ownerList, nodeTypeList As DropDownList
            Dim acceptButton, cancelButton As Button
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "   <div style=""vertical-align:middle;"">" & vbCrLf & "   <table style=""width:100%""> " & vbCrLf & "   <tr><td class=""gBoldText"">Description</td><td> "))
            descriptionBox = __BuildControltxtDescription()
            parser.AddParsedSubObject(descriptionBox)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     <div id=""ErrorDiv"" style=""height:10px; width:258px; display:None; position:relative; ""><span class=""gText"" style=""color:Red "">  *Description Can't be left blank... </span> </div>" & vbCrLf & "  </td></tr>" & vbCrLf & "   <tr><td class=""gBoldText"">Owner</td><td>" & vbCrLf & "       "))
            ownerList = __BuildControldrpOwner()
            parser.AddParsedSubObject(ownerList)
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "       <tr><td class=""gBoldText"">Node Type</td><td>" & vbCrLf & "       "))
            nodeTypeList = __BuildControldrpNodeType()
            parser.AddParsedSubObject(nodeTypeList)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</td></tr> " & vbCrLf & "   <tr><td></td>&nbsp;<td ><table style="" width:100%; height:100%"" cellspacing=2 cellpadding=2><tr>" & vbCrLf & "   <td style=""text-align:center;"">" & vbCrLf & "       "))
            acceptButton = __BuildControlbtnAccept()
            parser.AddParsedSubObject(acceptButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            cancelButton = __BuildControlbtnCancel()
            parser.AddParsedSubObject(cancelButton)
            parser.AddParsedSubObject(New LiteralControl("</td></tr></table>" & vbCrLf & "     </td></tr>" & vbCrLf & "   </table> " & vbCrLf & "   </div> " & vbCrLf & "    "))
            Return form
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As nodes_newchildnode_aspx)
            __ctrl.EnableEventValidation = False
            InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            head = __BuildControl__control2()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & vbCrLf & "<script language=""javascript"" src=""../JavaScripts/Ajax_NewChild.js"" type=""text/javascript"">" & vbCrLf & "</script>  " & vbCrLf & vbCrLf & "    "))
            form = __BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return 608545408
        End Function

        <DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
