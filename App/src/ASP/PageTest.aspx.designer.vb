Option Strict On
Option Explicit On


Namespace ASP
<Global.System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class pagetest_aspx
    Inherits Global.PageTest

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/PageTest.aspx"
        If Not __initialized Then
            Dim dependencies(1) As String
            dependencies(0) = "~/PageTest.aspx"
            dependencies(1) = "~/PageTest.aspx.vb"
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
    Private Function __BuildControl__control3() As Global.System.Web.UI.HtmlControls.HtmlTitle
        Dim title As New Global.System.Web.UI.HtmlControls.HtmlTitle()
        Dim parser As Global.System.Web.UI.IParserAccessor = title
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("Untitled Page"))
        Return title
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control2() As Global.System.Web.UI.HtmlControls.HtmlHead
        Dim head As New Global.System.Web.UI.HtmlControls.HtmlHead("head")
        Dim title As Global.System.Web.UI.HtmlControls.HtmlTitle = Me.__BuildControl__control3()
        Dim parser As Global.System.Web.UI.IParserAccessor = head
        parser.AddParsedSubObject(title)
        Return head
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlReportViewer1() As Global.Microsoft.Reporting.WebForms.ReportViewer
        Dim viewer As New Global.Microsoft.Reporting.WebForms.ReportViewer()
        Me.ReportViewer1 = viewer
        viewer.ApplyStyleSheetSkin(Me)
        viewer.ID = "ReportViewer1"
        Return viewer
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlhlnDocApprovReviw() As Global.System.Web.UI.WebControls.HyperLink
        Dim link As New Global.System.Web.UI.WebControls.HyperLink()
        Me.hlnDocApprovReviw = link
        link.ApplyStyleSheetSkin(Me)
        link.ID = "hlnDocApprovReviw"
        link.Text = "Document Approval Reveiw"
        link.NavigateUrl = "Document/DocumentReviewApproval.aspx?DOC_NO=1&ACTION=A"
        Return link
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlHyperLink1() As Global.System.Web.UI.WebControls.HyperLink
        Dim link As New Global.System.Web.UI.WebControls.HyperLink()
        Me.HyperLink1 = link
        link.ApplyStyleSheetSkin(Me)
        link.ID = "HyperLink1"
        link.Text = "Tab Strip Test"
        link.NavigateUrl = "javascript:;"
        Return link
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlform1() As Global.System.Web.UI.HtmlControls.HtmlForm
        Dim form As New Global.System.Web.UI.HtmlControls.HtmlForm()
        Me.form1 = form
        form.ID = "form1"
        Dim viewer As Global.Microsoft.Reporting.WebForms.ReportViewer
        Dim reviewLink As Global.System.Web.UI.WebControls.HyperLink
        Dim tabLink As Global.System.Web.UI.WebControls.HyperLink
        Dim parser As Global.System.Web.UI.IParserAccessor = form
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "    <div>" & vbCrLf & "        "))
        viewer = Me.__BuildControlReportViewer1()
        parser.AddParsedSubObject(viewer)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "       " & vbCrLf & "    </div>" & vbCrLf & "    "))
        reviewLink = Me.__BuildControlhlnDocApprovReviw()
        parser.AddParsedSubObject(reviewLink)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "   <br />" & vbCrLf & "   <br />" & vbCrLf & "    "))
        tabLink = Me.__BuildControlHyperLink1()
        parser.AddParsedSubObject(tabLink)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "    " & vbCrLf & "    "))
        Return form
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As pagetest_aspx)
        __ctrl.EnableEventValidation = False
        Me.InitializeCulture()
        Dim head As Global.System.Web.UI.HtmlControls.HtmlHead
        Dim form As Global.System.Web.UI.HtmlControls.HtmlForm
        Dim parser As Global.System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
        head = Me.__BuildControl__control2()
        parser.AddParsedSubObject(head)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        form = Me.__BuildControlform1()
        parser.AddParsedSubObject(form)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return -723618297
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As Global.System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
