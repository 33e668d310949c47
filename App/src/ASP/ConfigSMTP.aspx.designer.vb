Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class admin_configsmtp_aspx
        Inherits Global.Admin_ConfigSMTP
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean

        Private Shared __stringResource As Object

        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Admin/ConfigSMTP.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(35) As String
                dependencies(0) = "~/Main Controls/navigationbar.ascx.vb"
                dependencies(1) = "~/Controls/Metrics.ascx"
                dependencies(2) = "~/Main Controls/NodalDisplayArea.ascx"
                dependencies(3) = "~/Nodal Display/MyData.ascx.vb"
                dependencies(4) = "~/Main Controls/header.ascx.vb"
                dependencies(5) = "~/Main Controls/DocumentArea.ascx.vb"
                dependencies(6) = "~/Controls/MyData.ascx.vb"
                dependencies(7) = "~/Controls/Documents.ascx"
                dependencies(8) = "~/Main Controls/footer.ascx"
                dependencies(9) = "~/Controls/Nodes.ascx.vb"
                dependencies(10) = "~/Nodal Display/MyData.ascx"
                dependencies(11) = "~/Main Controls/NodalDisplayArea.ascx.vb"
                dependencies(12) = "~/Controls/Documents.ascx.vb"
                dependencies(13) = "~/Admin/ConfigSMTP.aspx"
                dependencies(14) = "~/Nodal Display/Alerts.ascx"
                dependencies(15) = "~/Controls/favourites.ascx.vb"
                dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(17) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(18) = "~/Nodal Display/Metrics.ascx"
                dependencies(19) = "~/Controls/Alerts.ascx.vb"
                dependencies(20) = "~/Controls/favourites.ascx"
                dependencies(21) = "~/Controls/Alerts.ascx"
                dependencies(22) = "~/Controls/MyData.ascx"
                dependencies(23) = "~/Main Controls/navigationbar.ascx"
                dependencies(24) = "~/Nodal Display/Nodes.ascx"
                dependencies(25) = "~/Main Controls/DocumentArea.ascx"
                dependencies(26) = "~/Nodal Display/Metrics.ascx.vb"
                dependencies(27) = "~/Main Controls/header.ascx"
                dependencies(28) = "~/MasterPage/MasterPage.master.vb"
                dependencies(29) = "~/Nodal Display/Nodes.ascx.vb"
                dependencies(30) = "~/MasterPage/MasterPage.master"
                dependencies(31) = "~/Main Controls/footer.ascx.vb"
                dependencies(32) = "~/Controls/Nodes.ascx"
                dependencies(33) = "~/Controls/Metrics.ascx.vb"
                dependencies(34) = "~/Nodal Display/Documents.ascx"
                dependencies(35) = "~/Admin/ConfigSMTP.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                Global.ASP.admin_configsmtp_aspx.__initialized = True
            End If
            Server.ScriptTimeout = 30000000

        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControllblMessage() As Global.System.Web.UI.WebControls.Label
            Dim __ctrl As Global.System.Web.UI.WebControls.Label
            __ctrl = New Global.System.Web.UI.WebControls.Label()
            Me.lblMessage = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblMessage"
            __ctrl.Text = "Use this page to add a new SMTP mail server. This server will be used to send all outgoing mail from Lanmetec."
            __ctrl.Font.Bold = False
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControllblError() As Global.System.Web.UI.WebControls.Label
            Dim __ctrl As Global.System.Web.UI.WebControls.Label
            __ctrl = New Global.System.Web.UI.WebControls.Label()
            Me.lblError = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblError"
            __ctrl.Visible = False
            __ctrl.CssClass = "gNormalText"
            __ctrl.ForeColor = Global.System.Drawing.Color.Red
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControltxtName() As Global.System.Web.UI.WebControls.TextBox
            Dim __ctrl As Global.System.Web.UI.WebControls.TextBox
            __ctrl = New Global.System.Web.UI.WebControls.TextBox()
            Me.txtName = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtName"
            CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gTextField"
            __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(217.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControltxtDescription() As Global.System.Web.UI.WebControls.TextBox
            Dim __ctrl As Global.System.Web.UI.WebControls.TextBox
            __ctrl = New Global.System.Web.UI.WebControls.TextBox()
            Me.txtDescription = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtDescription"
            CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gTextField"
            __ctrl.MaxLength = 40
            __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(300.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControltxtFromAddress() As Global.System.Web.UI.WebControls.TextBox
            Dim __ctrl As Global.System.Web.UI.WebControls.TextBox
            __ctrl = New Global.System.Web.UI.WebControls.TextBox()
            Me.txtFromAddress = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtFromAddress"
            CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gTextField"
            __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(217.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControltxtEmailPrefix() As Global.System.Web.UI.WebControls.TextBox
            Dim __ctrl As Global.System.Web.UI.WebControls.TextBox
            __ctrl = New Global.System.Web.UI.WebControls.TextBox()
            Me.txtEmailPrefix = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtEmailPrefix"
            CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gTextField"
            __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(217.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControllblServerDetail() As Global.System.Web.UI.WebControls.Label
            Dim __ctrl As Global.System.Web.UI.WebControls.Label
            __ctrl = New Global.System.Web.UI.WebControls.Label()
            Me.lblServerDetail = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblServerDetail"
            __ctrl.Text = "Server Details"
            __ctrl.Font.Bold = True
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControllblServerDetailMessage() As Global.System.Web.UI.WebControls.Label
            Dim __ctrl As Global.System.Web.UI.WebControls.Label
            __ctrl = New Global.System.Web.UI.WebControls.Label()
            Me.lblServerDetailMessage = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblServerDetailMessage"
            __ctrl.Text = "Enter the host name of your SMTP server object to use."
            __ctrl.Font.Bold = False
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControltxtHostName() As Global.System.Web.UI.WebControls.TextBox
            Dim __ctrl As Global.System.Web.UI.WebControls.TextBox
            __ctrl = New Global.System.Web.UI.WebControls.TextBox()
            Me.txtHostName = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtHostName"
            CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gTextField"
            __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(217.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControltxtSMTPPort() As Global.System.Web.UI.WebControls.TextBox
            Dim __ctrl As Global.System.Web.UI.WebControls.TextBox
            __ctrl = New Global.System.Web.UI.WebControls.TextBox()
            Me.txtSMTPPort = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtSMTPPort"
            CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gTextField"
            __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(217.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControltxtUserName() As Global.System.Web.UI.WebControls.TextBox
            Dim __ctrl As Global.System.Web.UI.WebControls.TextBox
            __ctrl = New Global.System.Web.UI.WebControls.TextBox()
            Me.txtUserName = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtUserName"
            CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gTextField"
            __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(217.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControltxtPassword() As Global.System.Web.UI.WebControls.TextBox
            Dim __ctrl As Global.System.Web.UI.WebControls.TextBox
            __ctrl = New Global.System.Web.UI.WebControls.TextBox()
            Me.txtPassword = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtPassword"
            CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gTextField"
            __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(217.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            __ctrl.EnableViewState = True
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControlbtnAdd() As Global.System.Web.UI.WebControls.Button
            Dim __ctrl As Global.System.Web.UI.WebControls.Button
            __ctrl = New Global.System.Web.UI.WebControls.Button()
            Me.btnAdd = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnAdd"
            __ctrl.Text = "Add"
            __ctrl.CssClass = "gButton"
            __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(75.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            __ctrl.ToolTip = "Click to save."
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Sub __BuildControlContentID(ByVal __ctrl As Global.System.Web.UI.Control)
            Dim messageLabel As Global.System.Web.UI.WebControls.Label
            Dim smtpPortBox, userNameBox, passwordBox As Global.System.Web.UI.WebControls.TextBox
            Dim addButton As Global.System.Web.UI.WebControls.Button
            Dim errorLabel As Global.System.Web.UI.WebControls.Label
            Dim nameBox, descriptionBox, fromAddressBox, emailPrefixBox As Global.System.Web.UI.WebControls.TextBox
            Dim serverDetailLabel, serverDetailMessageLabel As Global.System.Web.UI.WebControls.Label
            Dim hostNameBox As Global.System.Web.UI.WebControls.TextBox
            Dim __parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 3821, True))
            messageLabel = Me.__BuildControllblMessage()
            __parser.AddParsedSubObject(messageLabel)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                            </tr>" & vbCrLf & "                                             <tr>" & vbCrLf & "                                                <td colspan=""2"" class=""BadMsg"" align=""center"">"))
            errorLabel = Me.__BuildControllblError()
            __parser.AddParsedSubObject(errorLabel)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3821, 339, True))
            nameBox = Me.__BuildControltxtName()
            __parser.AddParsedSubObject(nameBox)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4160, 521, True))
            descriptionBox = Me.__BuildControltxtDescription()
            __parser.AddParsedSubObject(descriptionBox)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4681, 336, True))
            fromAddressBox = Me.__BuildControltxtFromAddress()
            __parser.AddParsedSubObject(fromAddressBox)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5017, 588, True))
            emailPrefixBox = Me.__BuildControltxtEmailPrefix()
            __parser.AddParsedSubObject(emailPrefixBox)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5605, 2810, True))
            serverDetailLabel = Me.__BuildControllblServerDetail()
            __parser.AddParsedSubObject(serverDetailLabel)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("<br />" & vbCrLf & "                                                "))
            serverDetailMessageLabel = Me.__BuildControllblServerDetailMessage()
            __parser.AddParsedSubObject(serverDetailMessageLabel)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(8415, 496, True))
            hostNameBox = Me.__BuildControltxtHostName()
            __parser.AddParsedSubObject(hostNameBox)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(8911, 561, True))
            smtpPortBox = Me.__BuildControltxtSMTPPort()
            __parser.AddParsedSubObject(smtpPortBox)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(9472, 594, True))
            userNameBox = Me.__BuildControltxtUserName()
            __parser.AddParsedSubObject(userNameBox)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(10066, 599, True))
            passwordBox = Me.__BuildControltxtPassword()
            __parser.AddParsedSubObject(passwordBox)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(10665, 638, True))
            addButton = Me.__BuildControlbtnAdd()
            __parser.AddParsedSubObject(addButton)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(11303, 549, True))
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Sub __BuildControlTree(ByVal __ctrl As admin_configsmtp_aspx)
            __ctrl.MasterPageFile = "~/MasterPage/MasterPage.master"
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            Me.AddContentTemplate("ContentPlaceHolder1", New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContentID)))
            Dim __parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1126433060
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Overrides Sub ProcessRequest(ByVal context As Global.System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
