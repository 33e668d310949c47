Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class alert_watchdocument_aspx
        Inherits Global.WatchDocument
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared initialized As Boolean
        Private Shared stringResource As Object
        Private Shared fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Alert/WatchDocument.aspx"
            If Not initialized Then
                stringResource = Me.ReadStringResource()
                Dim dependencies(35) As String
                dependencies(0) = "~/Main Controls/navigationbar.ascx.vb"
                dependencies(1) = "~/Controls/Metrics.ascx"
                dependencies(2) = "~/Main Controls/NodalDisplayArea.ascx"
                dependencies(3) = "~/Nodal Display/MyData.ascx.vb"
                dependencies(4) = "~/Main Controls/header.ascx.vb"
                dependencies(5) = "~/Main Controls/DocumentArea.ascx.vb"
                dependencies(6) = "~/Alert/WatchDocument.aspx"
                dependencies(7) = "~/Controls/MyData.ascx.vb"
                dependencies(8) = "~/Controls/Documents.ascx"
                dependencies(9) = "~/Main Controls/footer.ascx"
                dependencies(10) = "~/Nodal Display/Metrics.ascx"
                dependencies(11) = "~/Nodal Display/MyData.ascx"
                dependencies(12) = "~/Main Controls/NodalDisplayArea.ascx.vb"
                dependencies(13) = "~/Controls/Documents.ascx.vb"
                dependencies(14) = "~/Nodal Display/Alerts.ascx"
                dependencies(15) = "~/Controls/favourites.ascx.vb"
                dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(17) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(18) = "~/Controls/Alerts.ascx.vb"
                dependencies(19) = "~/Controls/favourites.ascx"
                dependencies(20) = "~/Controls/Alerts.ascx"
                dependencies(21) = "~/Controls/MyData.ascx"
                dependencies(22) = "~/Main Controls/navigationbar.ascx"
                dependencies(23) = "~/Nodal Display/Nodes.ascx"
                dependencies(24) = "~/Main Controls/DocumentArea.ascx"
                dependencies(25) = "~/Nodal Display/Metrics.ascx.vb"
                dependencies(26) = "~/Main Controls/header.ascx"
                dependencies(27) = "~/MasterPage/MasterPage.master.vb"
                dependencies(28) = "~/Alert/WatchDocument.aspx.vb"
                dependencies(29) = "~/Nodal Display/Nodes.ascx.vb"
                dependencies(30) = "~/MasterPage/MasterPage.master"
                dependencies(31) = "~/Main Controls/footer.ascx.vb"
                dependencies(32) = "~/Controls/Nodes.ascx"
                dependencies(33) = "~/Controls/Metrics.ascx.vb"
                dependencies(34) = "~/Nodal Display/Documents.ascx"
                dependencies(35) = "~/Controls/Nodes.ascx.vb"
                fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlLblWindowTitle() As Label
            Dim label As New Label()
            lblWindowTitle = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblWindowTitle"
            label.Width = New Unit(370.0R, UnitType.Pixel)
            label.Font.Bold = True
            label.ForeColor = System.Drawing.Color.Black
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlLblError() As Label
            Dim label As New Label()
            lblError = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblError"
            label.Text = ""
            label.Visible = False
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlLblStatusFor() As Label
            Dim label As New Label()
            lblStatusFor = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblStatusFor"
            CType(label, IAttributeAccessor).SetAttribute("style", "width: 604px")
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlLblWatchOnDocument() As Label
            Dim label As New Label()
            lblWatchOnDocument = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblWatchOnDocument"
            label.CssClass = "gTextField"
            label.Width = New Unit(400.0R, UnitType.Pixel)
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlDrpStatusToWatchFor() As DropDownList
            Dim list As New DropDownList()
            drpStatusToWatchFor = list
            list.TemplateControl = Me
            list.ApplyStyleSheetSkin(Me)
            list.ID = "drpStatusToWatchFor"
            list.CssClass = "gDropDownList"
            list.Width = New Unit(254.0R, UnitType.Pixel)
            Return list
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlDrpNotificationType() As DropDownList
            Dim list As New DropDownList()
            drpNotificationType = list
            list.TemplateControl = Me
            list.ApplyStyleSheetSkin(Me)
            list.ID = "drpNotificationType"
            list.AutoPostBack = True
            list.CssClass = "gDropDownList"
            list.Width = New Unit(254.0R, UnitType.Pixel)
            Return list
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlTxtExternalAddress() As TextBox
            Dim textBox As New TextBox()
            txtExternalAddress = textBox
            textBox.TemplateControl = Me
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtExternalAddress"
            textBox.CssClass = "gTextField"
            textBox.MaxLength = 200
            textBox.Width = New Unit(400.0R, UnitType.Pixel)
            textBox.EnableViewState = False
            Return textBox
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlRegularExpressionValidator1() As RegularExpressionValidator
            Dim validator As New RegularExpressionValidator()
            RegularExpressionValidator1 = validator
            validator.TemplateControl = Me
            validator.ApplyStyleSheetSkin(Me)
            validator.ID = "RegularExpressionValidator1"
            validator.ControlToValidate = "txtExternalAddress"
            validator.ErrorMessage = "Invalid email id."
            validator.ValidationExpression = "\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*"
            validator.CssClass = "gText"
            Return validator
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlBtnSaveAndWatch() As Button
            Dim button As New Button()
            btnSaveAndWatch = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnSaveAndWatch"
            button.Text = "Save and Watch"
            button.CssClass = "gButton"
            button.ToolTip = "Click to save and watch."
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlBtnRemoveWatch() As Button
            Dim button As New Button()
            btnRemoveWatch = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnRemoveWatch"
            button.Text = "Remove Watch"
            button.CssClass = "gButton"
            button.OnClientClick = "return confirm('Are you Sure you want to delete this watch?');"
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildControlBtnCancel() As Button
            Dim button As New Button()
            btnCancel = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnCancel"
            button.Text = "Cancel"
            button.CssClass = "gButton"
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildControlContentID(ByVal container As Control)
            Dim titleLabel As Label = BuildControlLblWindowTitle()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(titleLabel)
            Dim errorLabel As Label = BuildControlLblError()
            parser.AddParsedSubObject(errorLabel)
            Dim statusForLabel As Label = BuildControlLblStatusFor()
            parser.AddParsedSubObject(statusForLabel)
            Dim watchOnDocumentLabel As Label = BuildControlLblWatchOnDocument()
            parser.AddParsedSubObject(watchOnDocumentLabel)
            Dim statusList As DropDownList = BuildControlDrpStatusToWatchFor()
            parser.AddParsedSubObject(statusList)
            Dim notificationList As DropDownList = BuildControlDrpNotificationType()
            parser.AddParsedSubObject(notificationList)
            Dim addressTextBox As TextBox = BuildControlTxtExternalAddress()
            parser.AddParsedSubObject(addressTextBox)
            Dim addressValidator As RegularExpressionValidator = BuildControlRegularExpressionValidator1()
            parser.AddParsedSubObject(addressValidator)
            Dim saveButton As Button = BuildControlBtnSaveAndWatch()
            parser.AddParsedSubObject(saveButton)
            Dim removeButton As Button = BuildControlBtnRemoveWatch()
            parser.AddParsedSubObject(removeButton)
            Dim cancelButton As Button = BuildControlBtnCancel()
            parser.AddParsedSubObject(cancelButton)
            container.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderContentID))
        End Sub

        Private Sub RenderContentID(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
            Me.WriteUTF8ResourceString(writer, 0, 711, True)
            parameterContainer.Controls(0).RenderControl(writer)
            Me.WriteUTF8ResourceString(writer, 711, 271, True)
            parameterContainer.Controls(1).RenderControl(writer)
            writer.Write("</td>" & vbCrLf & "   </tr>" & vbCrLf & "   <tr><td>&nbsp;</td></tr>" & vbCrLf & "   <tr>" & vbCrLf & "      <td align=""left""  class=""gBoldText"" style=""width: 25%"">")
            parameterContainer.Controls(2).RenderControl(writer)
            writer.Write(" &nbsp;</td>" & vbCrLf & "      <td>")
            parameterContainer.Controls(3).RenderControl(writer)
            writer.Write("</td>" & vbCrLf & "   </tr>" & vbCrLf & "   <tr>" & vbCrLf & "      <td align=""left"" class=""gBoldText"" style=""width:25%"">Status to Watch For: &nbsp;</td>" & vbCrLf & "      <td style=""width: 100%; vertical-align:top"">" & vbCrLf & "          ")
            parameterContainer.Controls(4).RenderControl(writer)
            writer.Write(vbCrLf & "      </td>" & vbCrLf & "   </tr>" & vbCrLf & "   <tr>" & vbCrLf & "       <td align=""left"" class=""gBoldText"" style=""width: 733px"">Notification Type: &nbsp;</td>" & vbCrLf & "       <td style=""width: 100%; vertical-align:top"">" & vbCrLf & "           ")
            parameterContainer.Controls(5).RenderControl(writer)
            writer.Write("                                                    " & vbCrLf & "       </td>" & vbCrLf & "    </tr>" & vbCrLf & "    <tr>" & vbCrLf & "        <td align=""left"" class=""gBoldText"" style=""width: 733px; height: 43px;"">External Email: &nbsp;</td>" & vbCrLf & "        <td style=""height: 43px"">")
            parameterContainer.Controls(6).RenderControl(writer)
            writer.Write(vbCrLf & "        ")
            If drpNotificationType.SelectedValue = "E" Then
                parameterContainer.Controls(7).RenderControl(writer)
                writer.Write(vbCrLf & "        ")
            End If
            writer.Write(vbCrLf & "          </td>" & vbCrLf & "    </tr>" & vbCrLf & "    <tr><td style=""width: 733px"">&nbsp;</td></tr>" & vbCrLf & "    <tr>" & vbCrLf & "       <td align=""right"" class=""gBoldText"" style=""width: 733px"">&nbsp;</td>" & vbCrLf & "       <td>" & vbCrLf & "       ")
            parameterContainer.Controls(8).RenderControl(writer)
            writer.Write("&nbsp;" & vbCrLf & "           ")
            parameterContainer.Controls(9).RenderControl(writer)
            writer.Write(vbCrLf & "            &nbsp;" & vbCrLf & "           ")
            parameterContainer.Controls(10).RenderControl(writer)
            writer.Write(vbCrLf & "       </td>" & vbCrLf & "    </tr>" & vbCrLf & " </table>" & vbCrLf)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal page As alert_watchdocument_aspx)
            page.MasterPageFile = "../MasterPage/MasterPage.master"
            page.EnableEventValidation = False
            InitializeCulture()
            AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildControlContentID)))
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(stringResource, 0)
            BuildControlTree(Me)
            Me.AddWrappedFileDependencies(fileDependencies)
            Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1934596332
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
