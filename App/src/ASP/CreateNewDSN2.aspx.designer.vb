Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class table_createnewdsn2_aspx
    Inherits Global.Table_CreateNewDSN2

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Table/CreateNewDSN2.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies As String() = New String(1) {}
            dependencies(0) = "~/Table/CreateNewDSN2.aspx"
            dependencies(1) = "~/Table/CreateNewDSN2.aspx.vb"
            __fileDependencies = GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As HtmlTitle
        Dim ctrl As New HtmlTitle()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("Create new DSN"))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As HtmlLink
        Dim ctrl As New HtmlLink()
        ctrl.Href = "../includes/style.css"
        CType(ctrl, IAttributeAccessor).SetAttribute("rel", "Stylesheet")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlHead1() As HtmlHead
        Dim ctrl As New HtmlHead("head")
        Head1 = ctrl
        ctrl.ID = "Head1"
        Dim title As HtmlTitle = __BuildControl__control2()
        Dim link As HtmlLink
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(title)
        link = __BuildControl__control3()
        parser.AddParsedSubObject(link)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 2276, True))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlImage1() As WebControls.Image
        Dim ctrl As New WebControls.Image()
        Image1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Image1"
        ctrl.ImageUrl = "~/images/Dsnimg.GIF"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlLabel1() As Label
        Dim ctrl As New Label()
        Label1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Label1"
        ctrl.Text = "DSN Name: "
        ctrl.Font.Bold = True
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtDSNname() As TextBox
        Dim ctrl As New TextBox()
        txtDSNname = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtDSNname"
        ctrl.CssClass = "gTextField"
        ctrl.Width = New Unit(185.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlLabel2() As Label
        Dim ctrl As New Label()
        Label2 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Label2"
        ctrl.Text = "Data Source: "
        ctrl.Font.Bold = True
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtDSNDesc() As TextBox
        Dim ctrl As New TextBox()
        txtDSNDesc = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtDSNDesc"
        ctrl.CssClass = "gTextField"
        ctrl.Width = New Unit(185.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlLabel3() As Label
        Dim ctrl As New Label()
        Label3 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Label3"
        ctrl.Text = "Server:"
        ctrl.Font.Bold = True
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtserver() As TextBox
        Dim ctrl As New TextBox()
        txtserver = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtserver"
        ctrl.CssClass = "gTextField"
        ctrl.Width = New Unit(185.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnback() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        btnback = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ctrl.ID = "btnback"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
        CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:history.go(-1);")
        ctrl.Value = " Back"
        ctrl.Visible = False
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnok() As Button
        Dim ctrl As New Button()
        btnok = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnok"
        ctrl.Text = "OK"
        ctrl.Width = New Unit(49.0R, UnitType.Pixel)
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtncancel() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        btncancel = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ctrl.ID = "btncancel"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
        CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:window.close();")
        ctrl.Value = "Cancel"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblmsg() As Label
        Dim ctrl As New Label()
        lblmsg = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblmsg"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "gBoldBlackText")
        ctrl.Visible = False
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnclose() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        btnclose = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ctrl.ID = "btnclose"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
        ctrl.Visible = False
        CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:window.close();")
        ctrl.Value = "Close"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlNDSN1() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        NDSN1 = ctrl
        ctrl.ID = "NDSN1"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "background-color:#F0F0F0; height:310px; width:550px; border-style:ridge; border-width:1px;border-color:Gray;")
        Dim image As WebControls.Image = __BuildControlImage1()
        Dim cancelButton As HtmlInputButton
        Dim messageLabel As Label
        Dim closeButton As HtmlInputButton
        Dim nameLabel As Label
        Dim nameBox As TextBox
        Dim sourceLabel As Label
        Dim sourceBox As TextBox
        Dim serverLabel As Label
        Dim serverBox As TextBox
        Dim backButton As HtmlInputButton
        Dim okButton As Button
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(image)
        nameLabel = __BuildControlLabel1()
        parser.AddParsedSubObject(nameLabel)
        nameBox = __BuildControltxtDSNname()
        parser.AddParsedSubObject(nameBox)
        sourceLabel = __BuildControlLabel2()
        parser.AddParsedSubObject(sourceLabel)
        sourceBox = __BuildControltxtDSNDesc()
        parser.AddParsedSubObject(sourceBox)
        serverLabel = __BuildControlLabel3()
        parser.AddParsedSubObject(serverLabel)
        serverBox = __BuildControltxtserver()
        parser.AddParsedSubObject(serverBox)
        backButton = __BuildControlbtnback()
        parser.AddParsedSubObject(backButton)
        okButton = __BuildControlbtnok()
        parser.AddParsedSubObject(okButton)
        cancelButton = __BuildControlbtncancel()
        parser.AddParsedSubObject(cancelButton)
        messageLabel = __BuildControllblmsg()
        parser.AddParsedSubObject(messageLabel)
        closeButton = __BuildControlbtnclose()
        parser.AddParsedSubObject(closeButton)
        ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderNDSN1))
        Return ctrl
    End Function

    Private Sub __RenderNDSN1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        __w.Write(vbCrLf & "            <table  border=""0"">            " & vbCrLf & "              <tr>" & vbCrLf & "                    <td width=""30%"">&nbsp;")
        parameterContainer.Controls(0).RenderControl(__w)
        __w.Write("</td>" & vbCrLf & "                    <td align=""center"" style=""height: 257px"" >" & vbCrLf & "                      <table border=""0"">" & vbCrLf & "                     " & vbCrLf & "                      <tr><td id=""tblmain"" style=""")
        __w.Write(tablmainid)
        __w.Write("""><table><tr><td>")
        Me.WriteUTF8ResourceString(__w, 2276, 365, True)
        parameterContainer.Controls(1).RenderControl(__w)
        __w.Write("&nbsp;&nbsp;")
        parameterContainer.Controls(2).RenderControl(__w)
        __w.Write("</td></tr>" & vbCrLf & "                       <tr><td valign=""top"" align=""left""  class=""gBoldBlackText"" style=""width: 275px; height: 26px"">")
        parameterContainer.Controls(3).RenderControl(__w)
        __w.Write("&nbsp;" & vbCrLf & "                         ")
        parameterContainer.Controls(4).RenderControl(__w)
        __w.Write("</td></tr>" & vbCrLf & "                       <tr><td align=""left"" style=""height: 21px; width: 287px;"" class=""gBoldBlackText"">" & vbCrLf & "                           &nbsp; &nbsp; &nbsp; &nbsp; &nbsp;&nbsp;" & vbCrLf & "                            ")
        parameterContainer.Controls(5).RenderControl(__w)
        __w.Write(vbCrLf & "                           &nbsp;")
        parameterContainer.Controls(6).RenderControl(__w)
        __w.Write("</td></tr>" & vbCrLf & "                       <tr><td valign=""middle"" class=""gBoldBlackText"" style=""height: 26px; width: 275px;"">" & vbCrLf & "                           &nbsp; &nbsp; &nbsp; &nbsp; &nbsp;")
        parameterContainer.Controls(7).RenderControl(__w)
        __w.Write("&nbsp;" & vbCrLf & "                        ")
        parameterContainer.Controls(8).RenderControl(__w)
        __w.Write(" ")
        parameterContainer.Controls(9).RenderControl(__w)
        __w.Write(vbCrLf & "                       </td></tr></table></td></tr>" & vbCrLf & "                      " & vbCrLf & "                       <tr><td id=""tblmsg"" style=")
        __w.Write(tablemsgid)
        __w.Write("><table><tr><td>")
        Me.WriteUTF8ResourceString(__w, 2641, 418, True)
        parameterContainer.Controls(10).RenderControl(__w)
        __w.Write(" </td></tr>" & vbCrLf & "                         <tr><td style=""height: 28px"">")
        parameterContainer.Controls(11).RenderControl(__w)
        __w.Write("</td></tr>" & vbCrLf & "                       </table>" & vbCrLf & "                       </td></tr>" & vbCrLf & "                                    " & vbCrLf & "                    </table>          " & vbCrLf & "                    </td>" & vbCrLf & "              </tr>" & vbCrLf & "              </table>  " & vbCrLf & "           ")
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlCreatNewDsn2() As HtmlForm
        Dim ctrl As New HtmlForm()
        CreatNewDsn2 = ctrl
        ctrl.ID = "CreatNewDsn2"
        ctrl.Name = "CreatNewDsn2"
        CType(ctrl, IAttributeAccessor).SetAttribute("onsubmit", "return validate();")
        Dim panel As HtmlGenericControl
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     "))
        panel = __BuildControlNDSN1()
        parser.AddParsedSubObject(panel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As table_createnewdsn2_aspx)
        __ctrl.EnableEventValidation = False
        InitializeCulture()
        Dim head As HtmlHead
        Dim form As HtmlForm
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
        head = __BuildControlHead1()
        parser.AddParsedSubObject(head)
        parser.AddParsedSubObject(New LiteralControl("<script type=""text/javascript"" src=""../JavaScripts/Lanmetec.js""></script>"))
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body style=""margin-top:0px; margin-left:10px"" id=""btnCatalogs"" topmargin=""5"" bottommargin=""5"" leftmargin=""5"" rightmargin=""5"" >" & vbCrLf & "    "))
        form = __BuildControlCreatNewDsn2()
        parser.AddParsedSubObject(form)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>"))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        AddWrappedFileDependencies(__fileDependencies)
        Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -2020146567
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
