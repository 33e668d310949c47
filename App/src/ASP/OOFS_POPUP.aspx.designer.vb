Imports System.Runtime.CompilerServices
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <CompilerGlobalScope()> _
    Public Class oofs_popup_aspx
        Inherits Global.OOFS_POPUP

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()> _
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/OOFS_POPUP.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(1) As String
                dependencies(0) = "~/OOFS_POPUP.aspx"
                dependencies(1) = "~/OOFS_POPUP.aspx.vb"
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
            Dim parser As IParserAccessor = title
            parser.AddParsedSubObject(New LiteralControl("Lanmetec-Out Of Office Setting"))
            Return title
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control2() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim title As HtmlTitle = __BuildControl__control3()
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 345, True))
            parser.AddParsedSubObject(New LiteralControl("<script type=""text/javascript"" src=""JavaScripts/Lanmetec.js""></script>"))
            Return head
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlImage1() As Image
            Dim img As New Image()
            Image1 = img
            img.ApplyStyleSheetSkin(Me)
            img.ID = "Image1"
            img.ImageUrl = "~/images/popup-banner.jpg"
            Return img
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlform1() As HtmlForm
            Dim frm As New HtmlForm()
            form1 = frm
            frm.ID = "form1"
            Dim img As Image
            Dim parser As IParserAccessor = frm
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div>" & vbCrLf & "        &nbsp;" & vbCrLf & "        "))
            img = __BuildControlImage1()
            parser.AddParsedSubObject(img)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(345, 621, True))
            ' The out-of-office question and its buttons (the form's markup is not in the repository).
            parser.AddParsedSubObject(New LiteralControl("<p class=""gBoldText"">You are set as out of office. Clear the setting?</p>" &
                "<input type=""button"" id=""btnClear"" value=""Clear"" class=""gButton"" onclick=""ClearOutOfOffice()"" /> <input type=""button"" value=""Close"" class=""gButton"" onclick=""window.close()"" /></div>"))
            Return frm
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As oofs_popup_aspx)
            __ctrl.EnableEventValidation = False
            InitializeCulture()
            Dim head As HtmlHead
            Dim frm As HtmlForm
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            head = __BuildControl__control2()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            frm = __BuildControlform1()
            parser.AddParsedSubObject(frm)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1973697566
        End Function

        <DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
