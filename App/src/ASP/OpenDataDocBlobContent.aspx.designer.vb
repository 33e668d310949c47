Option Strict On
Option Explicit On

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class document_opendatadocblobcontent_aspx
    Inherits Global.Document_OpenDataDocBlobContent

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Document/OpenDataDocBlobContent.aspx"
        If Not __initialized Then
            Dim dependencies(1) As String
            dependencies(0) = "~/Document/OpenDataDocBlobContent.aspx"
            dependencies(1) = "~/Document/OpenDataDocBlobContent.aspx.vb"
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
    Private Function __BuildControl__control2() As Global.System.Web.UI.HtmlControls.HtmlTitle
        Dim title As New Global.System.Web.UI.HtmlControls.HtmlTitle()
        Dim parser As Global.System.Web.UI.IParserAccessor = CType(title, Global.System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("Single "))
        Return title
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlHead1() As Global.System.Web.UI.HtmlControls.HtmlHead
        Dim head As New Global.System.Web.UI.HtmlControls.HtmlHead("head")
        Me.Head1 = head
        head.ID = "Head1"
        Dim title As Global.System.Web.UI.HtmlControls.HtmlTitle = Me.__BuildControl__control2()
        Dim parser As Global.System.Web.UI.IParserAccessor = CType(head, Global.System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(title)
        Return head
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblNoDocClass() As Global.System.Web.UI.WebControls.Label
        Dim label As New Global.System.Web.UI.WebControls.Label()
        Me.lblNoDocClass = label
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblNoDocClass"
        label.Visible = False
        label.Text = "No document tagged with this table document class."
        label.ForeColor = Global.System.Drawing.Color.Red
        label.Font.Size = Global.System.Web.UI.WebControls.FontUnit.Small
        Return label
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllblMsg() As Global.System.Web.UI.WebControls.Label
        Dim label As New Global.System.Web.UI.WebControls.Label()
        Me.lblMsg = label
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblMsg"
        label.Text = "Please click the under given file details to download the file."
        label.CssClass = "gText"
        label.ForeColor = Global.System.Drawing.Color.Red
        label.Font.Bold = True
        Return label
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllnkDoc() As Global.System.Web.UI.WebControls.LinkButton
        Dim link As New Global.System.Web.UI.WebControls.LinkButton()
        Me.lnkDoc = link
        link.ApplyStyleSheetSkin(Me)
        link.ID = "lnkDoc"
        link.CssClass = "gText"
        link.ForeColor = Global.System.Drawing.Color.Blue
        link.Font.Underline = False
        link.ToolTip = "Click here to view the attached document"
        Return link
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlDivDoc() As Global.System.Web.UI.HtmlControls.HtmlGenericControl
        Dim div As New Global.System.Web.UI.HtmlControls.HtmlGenericControl("div")
        Me.DivDoc = div
        div.ID = "DivDoc"
        CType(div, Global.System.Web.UI.IAttributeAccessor).SetAttribute("style", "position: relative; height: 200px; width: 400px;" & vbCrLf & "            overflow: auto; top:0px;")
        div.Visible = False
        Dim label As Global.System.Web.UI.WebControls.Label
        Dim link As Global.System.Web.UI.WebControls.LinkButton
        Dim parser As Global.System.Web.UI.IParserAccessor = CType(div, Global.System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "            <br />" & vbCrLf & "             "))
        label = Me.__BuildControllblMsg()
        parser.AddParsedSubObject(label)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("<br /><br />" & vbCrLf & "             "))
        link = Me.__BuildControllnkDoc()
        parser.AddParsedSubObject(link)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "          "))
        Return div
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlImageFromDB() As Global.System.Web.UI.WebControls.ImageMap
        Dim image As New Global.System.Web.UI.WebControls.ImageMap()
        Me.ImageFromDB = image
        image.ApplyStyleSheetSkin(Me)
        image.ID = "ImageFromDB"
        image.ImageAlign = Global.System.Web.UI.WebControls.ImageAlign.Middle
        image.Height = New Global.System.Web.UI.WebControls.Unit(270.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
        image.Width = New Global.System.Web.UI.WebControls.Unit(380.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
        Return image
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlPnlImage() As Global.System.Web.UI.WebControls.Panel
        Dim panel As New Global.System.Web.UI.WebControls.Panel()
        Me.PnlImage = panel
        panel.ApplyStyleSheetSkin(Me)
        panel.ID = "PnlImage"
        panel.Visible = False
        Dim image As Global.System.Web.UI.WebControls.ImageMap
        Dim parser As Global.System.Web.UI.IParserAccessor = CType(panel, Global.System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                "))
        image = Me.__BuildControlImageFromDB()
        parser.AddParsedSubObject(image)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "            "))
        Return panel
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlDivImage() As Global.System.Web.UI.HtmlControls.HtmlGenericControl
        Dim div As New Global.System.Web.UI.HtmlControls.HtmlGenericControl("div")
        Me.DivImage = div
        div.ID = "DivImage"
        CType(div, Global.System.Web.UI.IAttributeAccessor).SetAttribute("style", "position: relative; height: 300px; width: 400px;" & vbCrLf & "            overflow: auto;")
        Dim panel As Global.System.Web.UI.WebControls.Panel
        Dim parser As Global.System.Web.UI.IParserAccessor = CType(div, Global.System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "            " & vbCrLf & "           " & vbCrLf & "            "))
        panel = Me.__BuildControlPnlImage()
        parser.AddParsedSubObject(panel)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "             " & vbCrLf & "        "))
        Return div
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlform1() As Global.System.Web.UI.HtmlControls.HtmlForm
        Dim form As New Global.System.Web.UI.HtmlControls.HtmlForm()
        Me.form1 = form
        form.ID = "form1"
        Dim label As Global.System.Web.UI.WebControls.Label
        Dim divDocument As Global.System.Web.UI.HtmlControls.HtmlGenericControl
        Dim divPicture As Global.System.Web.UI.HtmlControls.HtmlGenericControl
        Dim parser As Global.System.Web.UI.IParserAccessor = CType(form, Global.System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "        <table>" & vbCrLf & "            <tr valign=""top"" align=""center"">" & vbCrLf & "                <td class=""BadMsg"" style=""width: 100%"" valign=""top"" align=""center"">" & vbCrLf & "                    "))
        label = Me.__BuildControllblNoDocClass()
        parser.AddParsedSubObject(label)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "     " & vbCrLf & "                   " & vbCrLf & "        </table>" & vbCrLf & "          "))
        divDocument = Me.__BuildControlDivDoc()
        parser.AddParsedSubObject(divDocument)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "        "))
        divPicture = Me.__BuildControlDivImage()
        parser.AddParsedSubObject(divPicture)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "           " & vbCrLf & "        <br />" & vbCrLf & "          &nbsp;&nbsp;<input type=""button"" size=""100px"" style=""vertical-align: bottom;"" id=""btnClose"" onclick=""javascript:window.close();""" & vbCrLf & "            value=""Close"" class=""gButton""/>" & vbCrLf & "    "))
        Return form
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As document_opendatadocblobcontent_aspx)
        __ctrl.EnableEventValidation = False
        Me.InitializeCulture()
        Dim head As Global.System.Web.UI.HtmlControls.HtmlHead
        Dim form As Global.System.Web.UI.HtmlControls.HtmlForm
        Dim parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<link rel=""stylesheet"" href=""../includes/style.css"" />" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf & vbCrLf))
        head = Me.__BuildControlHead1()
        parser.AddParsedSubObject(head)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "<body> " & vbCrLf & "    "))
        form = Me.__BuildControlform1()
        parser.AddParsedSubObject(form)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>"))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1122228602
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As Global.System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
