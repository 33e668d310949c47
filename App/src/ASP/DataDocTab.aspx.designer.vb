Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls


Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class document_datadoctab_aspx
    Inherits Global.Document_DataDocTab

    Private Shared initialized As Boolean
    Private Shared fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Document/DataDocTab.aspx"
        If Not initialized Then
            Dim dependencies(3) As String
            dependencies(0) = "~/Document/DataDocTab.aspx"
            dependencies(1) = "~/Document/DataDocTab.aspx.vb"
            dependencies(2) = "~/Controls/DataDocTabStrip.ascx"
            dependencies(3) = "~/Controls/DataDocTabStrip.ascx.vb"
            fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlTitle() As HtmlTitle
        Dim title As New HtmlTitle()
        Dim accessor As IParserAccessor = title
        accessor.AddParsedSubObject(New LiteralControl("Multiple Data document"))
        Return title
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlHead1() As HtmlHead
        Dim head As New HtmlHead("head")
        Me.Head1 = head
        head.ID = "Head1"
        Dim title As HtmlTitle = BuildControlTitle()
        Dim accessor As IParserAccessor = head
        accessor.AddParsedSubObject(title)
        Return head
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlDataDocTabStrip1() As controls_datadoctabstrip_ascx
        Dim strip As New controls_datadoctabstrip_ascx()
        Me.DataDocTabStrip1 = strip
        strip.InitializeAsUserControl(Me.Page)
        strip.ID = "DataDocTabStrip1"
        Return strip
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function BuildControlForm1() As HtmlForm
        Dim form As New HtmlForm()
        Me.form1 = form
        form.ID = "form1"
        Dim strip As controls_datadoctabstrip_ascx
        Dim accessor As IParserAccessor = form
        accessor.AddParsedSubObject(New LiteralControl(vbCrLf & "           "))
        strip = BuildControlDataDocTabStrip1()
        accessor.AddParsedSubObject(strip)
        accessor.AddParsedSubObject(New LiteralControl(vbCrLf))
        Return form
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildControlTree(ByVal ctrl As document_datadoctab_aspx)
        ctrl.EnableEventValidation = False
        Me.InitializeCulture()
        Dim head As HtmlHead
        Dim form As HtmlForm
        Dim accessor As IParserAccessor = ctrl
        accessor.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
        head = BuildControlHead1()
        accessor.AddParsedSubObject(head)
        accessor.AddParsedSubObject(New LiteralControl("<script type=""text/javascript"" src=""../JavaScripts/Lanmetec.js""></script>"))
        accessor.AddParsedSubObject(New LiteralControl(vbCrLf & "<body >" & vbCrLf & "    "))
        form = BuildControlForm1()
        accessor.AddParsedSubObject(form)
        accessor.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree(Me)
        Me.AddWrappedFileDependencies(fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -836369600
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
