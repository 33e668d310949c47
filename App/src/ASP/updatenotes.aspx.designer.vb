Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class updatenotes_aspx
        Inherits Global.UpdateNotes

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/UpdateNotes.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(1) As String
                dependencies(0) = "~/UpdateNotes.aspx"
                dependencies(1) = "~/UpdateNotes.aspx.vb"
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
        Private Function __BuildControl__control2() As HtmlTitle
            Dim title As New HtmlTitle()
            Dim parser As IParserAccessor = title
            parser.AddParsedSubObject(New LiteralControl("Lanmetec Updater"))
            Return title
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlHead1() As HtmlHead
            Dim head As New HtmlHead("head")
            Head1 = head
            head.ID = "Head1"
            Dim title As HtmlTitle = __BuildControl__control2()
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlImage1() As Image
            Dim img As New Image()
            Image1 = img
            img.ApplyStyleSheetSkin(Me)
            img.ID = "Image1"
            img.ImageUrl = "~/images/popup-banner.jpg"
            img.Width = New Unit(666.0, UnitType.Pixel)
            Return img
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtReleaseNotes() As TextBox
            Dim box As New TextBox()
            txtReleaseNotes = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "txtReleaseNotes"
            box.Width = New Unit(662.0, UnitType.Pixel)
            box.Height = New Unit(296.0, UnitType.Pixel)
            Dim fontNames(0) As String
            fontNames(0) = "Verdana"
            box.Font.Names = fontNames
            box.TextMode = TextBoxMode.MultiLine
            Return box
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim frm As New HtmlForm()
            form1 = frm
            frm.ID = "form1"
            Dim img As Image
            Dim box As TextBox
            Dim parser As IParserAccessor = frm
            parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "    <div id=""Download"" visible =""true"" >" & vbCrLf & "        "))
            img = __BuildControlImage1()
            parser.AddParsedSubObject(img)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 387, True))
            box = __BuildControltxtReleaseNotes()
            parser.AddParsedSubObject(box)
            parser.AddParsedSubObject(New LiteralControl("</td></tr>   " & vbCrLf & "   <tr id=""DownloadRow"" align =""center"">" & vbCrLf & "       <td style=""font-family: verdana;font-weight: bold;color: #333333;height:5px;"" align=""center"">" & vbCrLf & "           &nbsp; &nbsp;" & vbCrLf & "       </td>  " & vbCrLf & "   </tr>   " & vbCrLf & "   </table> " & vbCrLf & "    </div> " & vbCrLf & "    "))
            Return frm
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As updatenotes_aspx)
            __ctrl.EnableEventValidation = False
            InitializeCulture()
            Dim head As HtmlHead
            Dim frm As HtmlForm
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            head = __BuildControlHead1()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(387, 1469, True))
            frm = __BuildControlform1()
            parser.AddParsedSubObject(frm)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -180961426
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
