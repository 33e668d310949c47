Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    Public Class test_aspx
        Inherits Global.Test

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Test.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(1) As String
                dependencies(0) = "~/Test.aspx"
                dependencies(1) = "~/Test.aspx.vb"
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

        Private Function __BuildControl__control3() As HtmlTitle
            Dim title As New HtmlTitle()
            Dim parser As IParserAccessor = title
            parser.AddParsedSubObject(New LiteralControl("Untitled Page"))
            Return title
        End Function

        Private Function __BuildControl__control2() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim title As HtmlTitle
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<!--" & vbCrLf & "    #tooltip {position: absolute; width: 150px; z-index: 100; visibility: hidden}" & vbCrLf & "-->" & vbCrLf & vbCrLf & "    "))
            title = __BuildControl__control3()
            parser.AddParsedSubObject(title)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 2150, True))
            Return head
        End Function

        Private Function __BuildControlButton1() As Button
            Dim ctrl As New Button()
            Button1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Button1"
            ctrl.Text = "Change Config File"
            Return ctrl
        End Function

        Private Function __BuildControlmyDiv() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            myDiv = ctrl
            ctrl.ID = "myDiv"
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "background:pale yellow; font-size:small; font-family:Arial Black; display:none;z-index:1000 ")
            Return ctrl
        End Function

        Private Function __BuildControlss() As HyperLink
            Dim ctrl As New HyperLink()
            ss = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.NavigateUrl = ""
            ctrl.Text = "Hyperlink"
            ctrl.ID = "ss"
            Return ctrl
        End Function

        Private Function __BuildControlhylnk() As HyperLink
            Dim ctrl As New HyperLink()
            hylnk = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "hylnk"
            ctrl.Text = "Document Review /Approve"
            ctrl.NavigateUrl = "~/Document/DocumentRejectionApproval.aspx?DOC_NO=70&MODE_TYPE=A"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("Document Approve / Review Process"))
            Return ctrl
        End Function

        Private Function __BuildControlbtnViewDocument() As Button
            Dim ctrl As New Button()
            btnViewDocument = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnViewDocument"
            ctrl.Text = "View Document"
            ctrl.OnClientClick = "javascript:poptastic('Document/UploadedDocumentReview.aspx');"
            Return ctrl
        End Function

        Private Function __BuildControllblCallerPage() As Label
            Dim ctrl As New Label()
            lblCallerPage = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblCallerPage"
            Return ctrl
        End Function

        Private Function __BuildControlhdnCallerPage() As HiddenField
            Dim ctrl As New HiddenField()
            hdnCallerPage = ctrl
            ctrl.ID = "hdnCallerPage"
            Return ctrl
        End Function

        Private Function __BuildControlbtnBackToCaller() As Button
            Dim ctrl As New Button()
            btnBackToCaller = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnBackToCaller"
            ctrl.Text = "Back To Caller"
            Return ctrl
        End Function

        Private Function __BuildControldrpTabNo() As DropDownList
            Dim ctrl As New DropDownList()
            drpTabNo = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "drpTabNo"
            Return ctrl
        End Function

        Private Function __BuildControlbtnDisplay() As Button
            Dim ctrl As New Button()
            btnDisplay = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnDisplay"
            ctrl.Text = "Display"
            Return ctrl
        End Function

        Private Function __BuildControlhlnkDataGird() As HyperLink
            Dim ctrl As New HyperLink()
            hlnkDataGird = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "hlnkDataGird"
            ctrl.Text = "Data Grid - Data Entry Panel"
            ctrl.NavigateUrl = "table/testfordatasheet.aspx?tableno=4"
            Return ctrl
        End Function

        Private Function __BuildControlhylnkTableDocClass() As HyperLink
            Dim ctrl As New HyperLink()
            hylnkTableDocClass = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "hylnkTableDocClass"
            ctrl.NavigateUrl = "~/user\OutofOffice.aspx"
            ctrl.Text = "NavigateTo Table Doc Class"
            Return ctrl
        End Function

        Private Function __BuildControltxtbk() As TextBox
            Dim ctrl As New TextBox()
            txtbk = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.TextMode = TextBoxMode.MultiLine
            ctrl.Height = New Unit(30.0R, UnitType.Pixel)
            ctrl.ID = "txtbk"
            ctrl.Enabled = False
            ctrl.Font.Size = FontUnit.Small
            Return ctrl
        End Function

        Private Function __BuildControlform1() As HtmlForm
            Dim frm As New HtmlForm()
            form1 = frm
            frm.ID = "form1"
            Dim parser As IParserAccessor = frm
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <!--" & vbCrLf & "    <div>" & vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControlButton1())
            parser.AddParsedSubObject(New LiteralControl("&nbsp;" & vbCrLf & "    </div>" & vbCrLf & "    "))
            parser.AddParsedSubObject(__BuildControlmyDiv())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2150, 517, True))
            parser.AddParsedSubObject(__BuildControlss())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <br />" & vbCrLf & "        <br />" & vbCrLf & "        " & vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControlhylnk())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControlbtnViewDocument())
            parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "        <br />" & vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControllblCallerPage())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControlhdnCallerPage())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControlbtnBackToCaller())
            parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "        This Page provide some links to see the progess for undergiven task.<br /><br />" & vbCrLf & "        <u>1. Data Grid Data Entry</u><br /><br />" & vbCrLf & "        Table Name : "))
            parser.AddParsedSubObject(__BuildControldrpTabNo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControlbtnDisplay())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <br />" & vbCrLf & "        <br />" & vbCrLf & "        2. "))
            parser.AddParsedSubObject(__BuildControlhlnkDataGird())
            parser.AddParsedSubObject(New LiteralControl("&nbsp;<br />" & vbCrLf & "        <br />" & vbCrLf & "        -->" & vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControlhylnkTableDocClass())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControltxtbk())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <input type =""button"" id=""hi"" onclick =""MetaData()"" value=""button""  />" & vbCrLf & "    "))
            Return frm
        End Function

        Private Sub __BuildControlTree(ByVal __ctrl As test_aspx)
            __ctrl.EnableEventValidation = False
            InitializeCulture()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf))
            parser.AddParsedSubObject(__BuildControl__control2())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            parser.AddParsedSubObject(__BuildControlform1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            Request.ValidateInput()
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return -339764933
        End Function

        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
