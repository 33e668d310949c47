Namespace ASP

    ''' <summary>
    ''' Page class built on Updater that assembles the updater window's control tree. It reads the
    ''' string resource and the dependency list once and keeps them in shared fields for every later
    ''' instance.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class updater_aspx
        Inherits Global.Updater

        ''' <summary>
        ''' The first constructor to run sets this flag. Later instances skip the resource read and
        ''' reuse the two shared fields below.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Updater.aspx"
            If Not __initialized Then
                ' The string resource holds the larger static markup.
                ' CreateResourceBasedLiteralControl later copies pieces of it out by offset and
                ' length.
                __stringResource = Me.ReadStringResource()
                ' Dim dependencies(1) gives two slots, indices 0 and 1: one for the markup file
                ' and one for its code file.
                Dim dependencies(1) As String
                dependencies(0) = "~/Updater.aspx"
                dependencies(1) = "~/Updater.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is counted in seconds, so a request may run for an extremely long time
            ' before the runtime aborts it.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False stops name-based wiring of Page_Load. The Handles Me.Load clause in
        ''' Updater already subscribes it, so turning this on would make it run twice per request.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control2() As System.Web.UI.HtmlControls.HtmlTitle
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlTitle()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("Lanmetec Updater"))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlHead1() As System.Web.UI.HtmlControls.HtmlHead
            ' The field is assigned as soon as the head exists, so Updater code can reach it
            ' through Head1.
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlHead("head")
            Me.Head1 = ctrl
            ctrl.ID = "Head1"
            Dim title As System.Web.UI.HtmlControls.HtmlTitle = Me.__BuildControl__control2()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(title)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlImage1() As System.Web.UI.WebControls.Image
            Dim ctrl As New System.Web.UI.WebControls.Image()
            Me.Image1 = ctrl
            ' Skin properties are applied before the explicit ones, so the ImageUrl set below
            ' overrides any value the skin supplies.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Image1"
            ctrl.ImageUrl = "~/images/popup-banner.jpg"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlTextBox1() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            Me.TextBox1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "TextBox1"
            ' A hidden control is not rendered to the browser. This box only carries, on the
            ' server, the path of the notes file that Page_Load reads.
            ctrl.Visible = False
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxtReleaseNotes() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            Me.txtReleaseNotes = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtReleaseNotes"
            ' Page_Load fills this box with the whole text of the chosen release-notes file.
            ' MultiLine renders a textarea, so the line breaks in that file survive.
            ctrl.Width = New System.Web.UI.WebControls.Unit(662.0R, System.Web.UI.WebControls.UnitType.Pixel)
            ctrl.Height = New System.Web.UI.WebControls.Unit(296.0R, System.Web.UI.WebControls.UnitType.Pixel)
            ctrl.Font.Names = New String() {"Verdana"}
            ctrl.TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlForm()
            Me.form1 = ctrl
            ctrl.ID = "form1"
            Dim image As System.Web.UI.WebControls.Image
            Dim pathBox As System.Web.UI.WebControls.TextBox
            Dim notesBox As System.Web.UI.WebControls.TextBox
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            ' Children are appended in render order: literal, image, hidden box, first static
            ' slice, notes box, buttons, then the closing slice.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("    " & vbCrLf & "    <div id=""Download"" visible =""true"" >" & vbCrLf & "        "))
            image = Me.__BuildControlImage1()
            parser.AddParsedSubObject(image)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "        "))
            pathBox = Me.__BuildControlTextBox1()
            parser.AddParsedSubObject(pathBox)
            ' Copies 457 characters starting at offset 0 of the shared string resource.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 457, True))
            notesBox = Me.__BuildControltxtReleaseNotes()
            parser.AddParsedSubObject(notesBox)
            ' The buttons that take or reject the waiting release (their markup is not in the repository).
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("<br /><input type=""button"" id=""btnDownload"" value=""Update"" onclick=""Updater.Downloader();window.close()"" /> <input type=""button"" id=""btnReject"" value=""Reject"" onclick=""Updater.Rejecter();window.close()"" />"))
            ' Offset 457 continues directly after the first slice and takes 529 characters, ending
            ' at 986, where the page-level slice begins.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(457, 529, True))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As updater_aspx)
            ' This is set before any child control exists, so it applies to every control built
            ' below.
            __ctrl.EnableEventValidation = False
            ' Culture is applied before the tree is built, so the controls created below see it.
            Me.InitializeCulture()
            Dim head As System.Web.UI.HtmlControls.HtmlHead
            Dim form As System.Web.UI.HtmlControls.HtmlForm
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            head = Me.__BuildControlHead1()
            parser.AddParsedSubObject(head)
            ' This slice starts at 986 and takes 1734 characters, following on from the two form
            ' slices (0 + 457, then 457 + 529).
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(986, 1734, True))
            form = Me.__BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Must run before the tree is built, because every CreateResourceBasedLiteralControl
            ' call reads from the pointer set here.
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            ' Ties the compiled page to Updater.aspx and Updater.aspx.vb, so a change to either
            ' file invalidates it.
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation, so form, query-string and cookie values are checked for
            ' markup-like input when they are first read.
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1309900563
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Delegates to Page, which runs the lifecycle, including FrameworkInitialize and
            ' Page_Load.
            MyBase.ProcessRequest(context)
        End Sub
    End Class

End Namespace
