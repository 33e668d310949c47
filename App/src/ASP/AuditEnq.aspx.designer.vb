Option Strict On
Option Explicit On

Imports System.Drawing
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP

    <CompilerGlobalScope()>
    Public Class admin_auditenq_aspx
        Inherits Global.Admin_AuditEnq
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean

        Private Shared __stringResource As Object

        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Admin/AuditEnq.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(35) As String
                dependencies(0) = "~/Main Controls/navigationbar.ascx.vb"
                dependencies(1) = "~/Controls/Metrics.ascx"
                dependencies(2) = "~/Main Controls/NodalDisplayArea.ascx"
                dependencies(3) = "~/Nodal Display/MyData.ascx.vb"
                dependencies(4) = "~/Main Controls/header.ascx.vb"
                dependencies(5) = "~/Admin/AuditEnq.aspx"
                dependencies(6) = "~/Controls/MyData.ascx.vb"
                dependencies(7) = "~/Controls/Documents.ascx"
                dependencies(8) = "~/Main Controls/footer.ascx"
                dependencies(9) = "~/Controls/Nodes.ascx.vb"
                dependencies(10) = "~/Nodal Display/MyData.ascx"
                dependencies(11) = "~/Main Controls/NodalDisplayArea.ascx.vb"
                dependencies(12) = "~/Main Controls/DocumentArea.ascx.vb"
                dependencies(13) = "~/Controls/Documents.ascx.vb"
                dependencies(14) = "~/Nodal Display/Alerts.ascx"
                dependencies(15) = "~/Controls/favourites.ascx.vb"
                dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(17) = "~/MasterPage.master.vb"
                dependencies(18) = "~/Nodal Display/Metrics.ascx"
                dependencies(19) = "~/Admin/AuditEnq.aspx.vb"
                dependencies(20) = "~/Controls/Alerts.ascx.vb"
                dependencies(21) = "~/Controls/favourites.ascx"
                dependencies(22) = "~/Controls/Alerts.ascx"
                dependencies(23) = "~/Controls/MyData.ascx"
                dependencies(24) = "~/Main Controls/navigationbar.ascx"
                dependencies(25) = "~/Nodal Display/Nodes.ascx"
                dependencies(26) = "~/Main Controls/DocumentArea.ascx"
                dependencies(27) = "~/Nodal Display/Metrics.ascx.vb"
                dependencies(28) = "~/Main Controls/header.ascx"
                dependencies(29) = "~/Nodal Display/Nodes.ascx.vb"
                dependencies(30) = "~/Main Controls/footer.ascx.vb"
                dependencies(31) = "~/Controls/Nodes.ascx"
                dependencies(32) = "~/Controls/Metrics.ascx.vb"
                dependencies(33) = "~/Nodal Display/Documents.ascx"
                dependencies(34) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(35) = "~/MasterPage.master"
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
        Private Function __BuildControllblError() As Label
            Dim __ctrl As New Label()
            Me.lblError = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblError"
            __ctrl.Visible = False
            __ctrl.CssClass = "gNormalText"
            __ctrl.ForeColor = Color.Red
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Selected = True
            __ctrl.Value = "ALL"
            __ctrl.Text = "All events"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "N"
            __ctrl.Text = "Node changes"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "D"
            __ctrl.Text = "Document changes"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "T"
            __ctrl.Text = "Table Definition"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "U"
            __ctrl.Text = "User Changes"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "L"
            __ctrl.Text = "Login Attempts"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "R"
            __ctrl.Text = "Data Records"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "C"
            __ctrl.Text = "Document Classes"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "X"
            __ctrl.Text = "Node types"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "Y"
            __ctrl.Text = "Node Class Templates"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "S"
            __ctrl.Text = "SMTP Settings"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(ByVal __ctrl As ListItemCollection)
            Dim item As ListItem = Me.__BuildControl__control3()
            __ctrl.Add(item)
            item = Me.__BuildControl__control4()
            __ctrl.Add(item)
            item = Me.__BuildControl__control5()
            __ctrl.Add(item)
            item = Me.__BuildControl__control6()
            __ctrl.Add(item)
            item = Me.__BuildControl__control7()
            __ctrl.Add(item)
            item = Me.__BuildControl__control8()
            __ctrl.Add(item)
            item = Me.__BuildControl__control9()
            __ctrl.Add(item)
            item = Me.__BuildControl__control10()
            __ctrl.Add(item)
            item = Me.__BuildControl__control11()
            __ctrl.Add(item)
            item = Me.__BuildControl__control12()
            __ctrl.Add(item)
            item = Me.__BuildControl__control13()
            __ctrl.Add(item)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControldrpStype() As DropDownList
            Dim __ctrl As New DropDownList()
            Me.drpStype = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpStype"
            __ctrl.CssClass = "gDropDownList"
            __ctrl.Width = New Unit(297, UnitType.Pixel)
            Me.__BuildControl__control2(__ctrl.Items)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtSRef() As TextBox
            Dim __ctrl As New TextBox()
            Me.txtSRef = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtSRef"
            __ctrl.CssClass = "gTextField"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.Width = New Unit(217, UnitType.Pixel)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Selected = True
            __ctrl.Value = "ALL"
            __ctrl.Text = "All events"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "C"
            __ctrl.Text = "Creation"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "A"
            __ctrl.Text = "Amendments"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "S"
            __ctrl.Text = "Submit version"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "H"
            __ctrl.Text = "Hide or make inactive"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "D"
            __ctrl.Text = "Deletion"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "V"
            __ctrl.Text = "View"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "L"
            __ctrl.Text = "Link Chnages"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "S"
            __ctrl.Text = "Login Success"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "F"
            __ctrl.Text = "Failed Login"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As ListItem
            Dim __ctrl As New ListItem()
            __ctrl.Value = "M"
            __ctrl.Text = "Maximum users reached"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control14(ByVal __ctrl As ListItemCollection)
            Dim item As ListItem = Me.__BuildControl__control15()
            __ctrl.Add(item)
            item = Me.__BuildControl__control16()
            __ctrl.Add(item)
            item = Me.__BuildControl__control17()
            __ctrl.Add(item)
            item = Me.__BuildControl__control18()
            __ctrl.Add(item)
            item = Me.__BuildControl__control19()
            __ctrl.Add(item)
            item = Me.__BuildControl__control20()
            __ctrl.Add(item)
            item = Me.__BuildControl__control21()
            __ctrl.Add(item)
            item = Me.__BuildControl__control22()
            __ctrl.Add(item)
            item = Me.__BuildControl__control23()
            __ctrl.Add(item)
            item = Me.__BuildControl__control24()
            __ctrl.Add(item)
            item = Me.__BuildControl__control25()
            __ctrl.Add(item)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControldrpEType() As DropDownList
            Dim __ctrl As New DropDownList()
            Me.drpEType = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpEType"
            __ctrl.CssClass = "gDropDownList"
            __ctrl.Width = New Unit(297, UnitType.Pixel)
            Me.__BuildControl__control14(__ctrl.Items)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtVersion() As TextBox
            Dim __ctrl As New TextBox()
            Me.txtVersion = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtVersion"
            __ctrl.CssClass = "gTextField"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.Width = New Unit(217, UnitType.Pixel)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldrpUser() As DropDownList
            Dim __ctrl As New DropDownList()
            Me.drpUser = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpUser"
            __ctrl.CssClass = "gDropDownList"
            __ctrl.Width = New Unit(297, UnitType.Pixel)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtFromDate() As TextBox
            Dim __ctrl As New TextBox()
            Me.txtFromDate = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtFromDate"
            __ctrl.CssClass = "gTextField"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onblur", "CheckDate(this);")
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "showDates('ctl00_ContentPlaceHolder1_txtFromDate')")
            CType(__ctrl, IAttributeAccessor).SetAttribute("onmouseover", "Closeit();")
            __ctrl.ReadOnly = False
            __ctrl.Width = New Unit(80, UnitType.Pixel)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtToDate() As TextBox
            Dim __ctrl As New TextBox()
            Me.txtToDate = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtToDate"
            __ctrl.CssClass = "gTextField"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onblur", "CheckDate(this);")
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "showDates('ctl00_ContentPlaceHolder1_txtToDate')")
            CType(__ctrl, IAttributeAccessor).SetAttribute("onmouseover", "Closeit();")
            __ctrl.ReadOnly = False
            __ctrl.Width = New Unit(80, UnitType.Pixel)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtSearchTerm() As TextBox
            Dim __ctrl As New TextBox()
            Me.txtSearchTerm = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtSearchTerm"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gTextField"
            __ctrl.Width = New Unit(294, UnitType.Pixel)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnenquiry() As Button
            Dim __ctrl As New Button()
            Me.btnenquiry = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnenquiry"
            __ctrl.Text = "Enquire"
            __ctrl.Width = New Unit(124, UnitType.Pixel)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnExport() As Button
            Dim __ctrl As New Button()
            Me.btnExport = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnExport"
            __ctrl.Text = "Export"
            __ctrl.Width = New Unit(124, UnitType.Pixel)
            __ctrl.OnClientClick = "Purge1();"
            __ctrl.Visible = False
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblServerDetail() As Label
            Dim __ctrl As New Label()
            Me.lblServerDetail = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblServerDetail"
            __ctrl.Text = "Server Details"
            __ctrl.Font.Bold = True
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblServerDetailMessage() As Label
            Dim __ctrl As New Label()
            Me.lblServerDetailMessage = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblServerDetailMessage"
            __ctrl.Text = "Enter the host name of your SMTP server object to use."
            __ctrl.Font.Bold = False
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control26(ByVal __ctrl As TableItemStyle)
            __ctrl.BackColor = Color.FromArgb(28, 94, 85)
            __ctrl.Font.Bold = True
            __ctrl.ForeColor = Color.White
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control27(ByVal __ctrl As TableItemStyle)
            __ctrl.BackColor = Color.FromArgb(227, 234, 235)
            __ctrl.Font.Names = New String() {"Arial"}
            __ctrl.Height = New Unit(40, UnitType.Pixel)
            __ctrl.Wrap = True
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control28(ByVal __ctrl As TableItemStyle)
            __ctrl.BackColor = Color.FromArgb(124, 111, 87)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control29(ByVal __ctrl As TableItemStyle)
            __ctrl.BackColor = Color.FromArgb(197, 187, 175)
            __ctrl.Font.Bold = True
            __ctrl.ForeColor = Color.FromArgb(51, 51, 51)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control30(ByVal __ctrl As TableItemStyle)
            __ctrl.BackColor = Color.FromArgb(102, 102, 102)
            __ctrl.ForeColor = Color.White
            __ctrl.HorizontalAlign = HorizontalAlign.Center
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control31(ByVal __ctrl As TableItemStyle)
            __ctrl.BackColor = Color.FromArgb(28, 94, 85)
            __ctrl.Font.Bold = True
            __ctrl.ForeColor = Color.White
            __ctrl.Font.Names = New String() {"Arial"}
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control32(ByVal __ctrl As TableItemStyle)
            __ctrl.BackColor = Color.White
            __ctrl.Font.Names = New String() {"Arial"}
            __ctrl.Height = New Unit(40, UnitType.Pixel)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As BoundField
            Dim __ctrl As New BoundField()
            __ctrl.DataField = "Event Date"
            __ctrl.HeaderText = "Event Date"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control35() As BoundField
            Dim __ctrl As New BoundField()
            __ctrl.DataField = "User Name"
            __ctrl.HeaderText = "User Name"
            __ctrl.HeaderStyle.Width = New Unit(100, UnitType.Pixel)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control36() As BoundField
            Dim __ctrl As New BoundField()
            __ctrl.DataField = "Audit Type"
            __ctrl.HeaderText = "Audit Type"
            __ctrl.HeaderStyle.Width = New Unit(100, UnitType.Pixel)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control37() As BoundField
            Dim __ctrl As New BoundField()
            __ctrl.DataField = "Item Ref."
            __ctrl.HeaderText = "Item Ref."
            __ctrl.HeaderStyle.Width = New Unit(100, UnitType.Pixel)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control40() As Label
            Dim __ctrl As New Label()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblEventDetails"
            AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control40
            Return __ctrl
        End Function

        Public Sub __DataBinding__control40(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As Label = CType(sender, Label)
            Dim container As IDataItemContainer = CType(target.BindingContainer, IDataItemContainer)
            target.Text = Convert.ToString(DataBinder.Eval(container.DataItem, "NewEventDetails"), CultureInfo.CurrentCulture)
            target.ToolTip = Convert.ToString(DataBinder.Eval(container.DataItem, "Event Details"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control39(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl("                   " & vbCrLf & "                    "))
            Dim label As Label = Me.__BuildControl__control40()
            parser.AddParsedSubObject(label)
            parser.AddParsedSubObject(New LiteralControl("                    " & vbCrLf & "                    "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control38() As TemplateField
            Dim __ctrl As New TemplateField()
            __ctrl.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control39), Nothing)
            __ctrl.HeaderText = "Event Details"
            __ctrl.ItemStyle.Width = New Unit(300, UnitType.Pixel)
            __ctrl.HeaderStyle.Width = New Unit(300, UnitType.Pixel)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control41() As BoundField
            Dim __ctrl As New BoundField()
            __ctrl.DataField = "Event"
            __ctrl.HeaderText = "Event"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control33(ByVal __ctrl As DataControlFieldCollection)
            __ctrl.Add(Me.__BuildControl__control34())
            __ctrl.Add(Me.__BuildControl__control35())
            __ctrl.Add(Me.__BuildControl__control36())
            __ctrl.Add(Me.__BuildControl__control37())
            __ctrl.Add(Me.__BuildControl__control38())
            __ctrl.Add(Me.__BuildControl__control41())
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlgrdAuditEvents() As GridView
            Dim __ctrl As New GridView()
            Me.grdAuditEvents = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "grdAuditEvents"
            __ctrl.CellPadding = 4
            __ctrl.ForeColor = Color.FromArgb(51, 51, 51)
            __ctrl.GridLines = GridLines.Both
            __ctrl.Font.Size = FontUnit.XSmall
            __ctrl.AutoGenerateColumns = False
            Me.__BuildControl__control26(__ctrl.FooterStyle)
            Me.__BuildControl__control27(__ctrl.RowStyle)
            Me.__BuildControl__control28(__ctrl.EditRowStyle)
            Me.__BuildControl__control29(__ctrl.SelectedRowStyle)
            Me.__BuildControl__control30(__ctrl.PagerStyle)
            Me.__BuildControl__control31(__ctrl.HeaderStyle)
            Me.__BuildControl__control32(__ctrl.AlternatingRowStyle)
            Me.__BuildControl__control33(__ctrl.Columns)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 17047, True))
            parser.AddParsedSubObject(Me.__BuildControllblError())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(17047, 582, True))
            parser.AddParsedSubObject(Me.__BuildControldrpStype())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(17629, 265, True))
            parser.AddParsedSubObject(Me.__BuildControltxtSRef())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(17894, 294, True))
            parser.AddParsedSubObject(Me.__BuildControldrpEType())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(18188, 264, True))
            parser.AddParsedSubObject(Me.__BuildControltxtVersion())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(18452, 315, True))
            parser.AddParsedSubObject(Me.__BuildControldrpUser())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(18767, 613, True))
            parser.AddParsedSubObject(Me.__BuildControltxtFromDate())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(19380, 946, True))
            parser.AddParsedSubObject(Me.__BuildControltxtToDate())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(20326, 2149, True))
            parser.AddParsedSubObject(Me.__BuildControltxtSearchTerm())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </td>" & vbCrLf & "                        <td align=""left"" style=""height: 24px; width: 83px;"">" & vbCrLf & "                        </td>" & vbCrLf & "                        <td align=""left"" style=""height: 24px; width: 7px;"">" & vbCrLf & "                            "))
            parser.AddParsedSubObject(Me.__BuildControlbtnenquiry())
            parser.AddParsedSubObject(Me.__BuildControlbtnExport())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(22475, 725, True))
            parser.AddParsedSubObject(Me.__BuildControllblServerDetail())
            parser.AddParsedSubObject(New LiteralControl("<br />" & vbCrLf & "                                                "))
            parser.AddParsedSubObject(Me.__BuildControllblServerDetailMessage())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(23200, 1723, True))
            parser.AddParsedSubObject(Me.__BuildControlgrdAuditEvents())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            </td>" & vbCrLf & "        </tr>" & vbCrLf & "    </table>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As admin_auditenq_aspx)
            __ctrl.MasterPageFile = "~/MasterPage.master"
            __ctrl.Title = "Lanmetec - Audit Enquiry...."
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1766068670
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
