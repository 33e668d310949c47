Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class datagriddataentry_downloaddata_aspx
    Inherits Global.DataGridDataEntry_DownLoadData

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/DataGridDataEntry/DownLoadData.aspx"
        If Not __initialized Then
            Dim dependencies(1) As String
            dependencies(0) = "~/DataGridDataEntry/DownLoadData.aspx"
            dependencies(1) = "~/DataGridDataEntry/DownLoadData.aspx.vb"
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
    Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlTitle
        Dim titleControl As New System.Web.UI.HtmlControls.HtmlTitle()
        Dim parser As System.Web.UI.IParserAccessor = titleControl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("Untitled Page"))
        Return titleControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control2() As System.Web.UI.HtmlControls.HtmlHead
        Dim headControl As New System.Web.UI.HtmlControls.HtmlHead("head")
        Dim titleControl As System.Web.UI.HtmlControls.HtmlTitle = Me.__BuildControl__control3()
        Dim parser As System.Web.UI.IParserAccessor = headControl
        parser.AddParsedSubObject(titleControl)
        Return headControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
        Dim formControl As New System.Web.UI.HtmlControls.HtmlForm()
        Me.form1 = formControl
        formControl.ID = "form1"
        Dim parser As System.Web.UI.IParserAccessor = formControl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "    <div>" & vbCrLf & "        " & vbCrLf & "    </div>" & vbCrLf & "    "))
        Return formControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As datagriddataentry_downloaddata_aspx)
        __ctrl.EnableEventValidation = False
        Me.InitializeCulture()
        Dim headControl As System.Web.UI.HtmlControls.HtmlHead
        Dim formControl As System.Web.UI.HtmlControls.HtmlForm
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
        headControl = Me.__BuildControl__control2()
        parser.AddParsedSubObject(headControl)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        formControl = Me.__BuildControlform1()
        parser.AddParsedSubObject(formControl)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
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
        Return 783430533
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
