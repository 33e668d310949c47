Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class document_documenttempaltedownload_aspx
        Inherits Global.Document_DocumentTempalteDownload

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' The page's virtual path is set on every instance, before the shared dependency list
            ' is built, because that list is keyed on the same path.
            Me.AppRelativeVirtualPath = "~/Document/DocumentTempalteDownload.aspx"
            ' The two shared fields are common to all instances, so only the first instance builds
            ' the dependency list and later ones reuse it.
            If Not __initialized Then
                ' In Visual Basic, New String(1) declares an upper bound of 1, which gives exactly
                ' the two slots filled below.
                Dim dependencies As String() = New String(1) {}
                dependencies(0) = "~/Document/DocumentTempalteDownload.aspx"
                dependencies(1) = "~/Document/DocumentTempalteDownload.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds. It is raised here for every request so that
            ' long file transfers are not cut off by the default limit.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off name-based wiring of page events. The code-behind handlers
        ''' work only because they declare Handles clauses.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlTitle
            Dim titleControl As System.Web.UI.HtmlControls.HtmlTitle = New System.Web.UI.HtmlControls.HtmlTitle()
            Return titleControl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.HtmlControls.HtmlHead
            ' The head is created with the tag name "head". The title and an inline script block
            ' follow it in that order.
            Dim headControl As System.Web.UI.HtmlControls.HtmlHead = New System.Web.UI.HtmlControls.HtmlHead("head")
            Dim titleControl As System.Web.UI.HtmlControls.HtmlTitle = __BuildControl__control3()
            Dim parser As System.Web.UI.IParserAccessor = headControl
            parser.AddParsedSubObject(titleControl)
            ' Adds an inline script that defines a refresh() function with an empty body.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<script language=""javascript"" type=""text/javascript"">" & vbCrLf & "    function refresh()" & vbCrLf & "    {" & vbCrLf & "     " & vbCrLf & "    }" & vbCrLf & "</script>" & vbCrLf))
            Return headControl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
            Dim formControl As System.Web.UI.HtmlControls.HtmlForm = New System.Web.UI.HtmlControls.HtmlForm()
            ' The form is stored in the page's form1 member so that page code can reach it by
            ' name.
            form1 = formControl
            formControl.ID = "form1"
            Dim parser As System.Web.UI.IParserAccessor = formControl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "    <div>" & vbCrLf & "    " & vbCrLf & "    </div>" & vbCrLf & "    "))
            Return formControl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As document_documenttempaltedownload_aspx)
            ' Event validation is switched off for this page before any child control is added.
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            Dim headControl As System.Web.UI.HtmlControls.HtmlHead
            Dim formControl As System.Web.UI.HtmlControls.HtmlForm
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            ' Children are added in document order, and rendering follows that order. The DOCTYPE
            ' literal must come first, before the head, the body and the form.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            headControl = __BuildControl__control2()
            parser.AddParsedSubObject(headControl)
            ' The body's onload handler closes the browser window 5000 milliseconds after the page
            ' loads.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<body onload=""setTimeout('window.close()', 5000);"">" & vbCrLf & "    "))
            formControl = __BuildControlform1()
            parser.AddParsedSubObject(formControl)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialisation runs before the tree is built. File dependencies are added
            ' next, and request input validation is switched on last.
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            ' Registering the .aspx and .vb files ties this page to them, so a change to either
            ' file invalidates the page.
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1616687229
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Delegates directly to the base page pipeline, which raises Load and the other events
            ' handled in the code-behind.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
