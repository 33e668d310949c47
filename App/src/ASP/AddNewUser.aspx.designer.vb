Option Strict On
Option Explicit On


Namespace ASP
<Global.System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class user_addnewuser_aspx
    Inherits Global.AddNewUser
    Implements System.Web.SessionState.IRequiresSessionState

    Private Shared __initialized As Boolean

    Private Shared __stringResource As Object

    Private Shared __fileDependencies As Object

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/User/AddNewUser.aspx"
        If Not user_addnewuser_aspx.__initialized Then
            user_addnewuser_aspx.__stringResource = Me.ReadStringResource()
            Dim dependencies(35) As String
            dependencies(0) = "~/Main Controls/navigationbar.ascx.vb"
            dependencies(1) = "~/Controls/Metrics.ascx"
            dependencies(2) = "~/Nodal Display/MyData.ascx.vb"
            dependencies(3) = "~/Main Controls/header.ascx.vb"
            dependencies(4) = "~/Main Controls/DocumentArea.ascx.vb"
            dependencies(5) = "~/Controls/MyData.ascx.vb"
            dependencies(6) = "~/Controls/Documents.ascx"
            dependencies(7) = "~/Main Controls/footer.ascx"
            dependencies(8) = "~/Controls/Nodes.ascx.vb"
            dependencies(9) = "~/Nodal Display/MyData.ascx"
            dependencies(10) = "~/Main Controls/NodalDisplayArea.ascx.vb"
            dependencies(11) = "~/Controls/Documents.ascx.vb"
            dependencies(12) = "~/Nodal Display/Alerts.ascx"
            dependencies(13) = "~/Controls/favourites.ascx.vb"
            dependencies(14) = "~/Nodal Display/Alerts.ascx.vb"
            dependencies(15) = "~/Nodal Display/Documents.ascx.vb"
            dependencies(16) = "~/Nodal Display/Metrics.ascx"
            dependencies(17) = "~/Main Controls/NodalDisplayArea.ascx"
            dependencies(18) = "~/Controls/favourites.ascx"
            dependencies(19) = "~/Controls/Alerts.ascx"
            dependencies(20) = "~/User/AddNewUser.aspx.vb"
            dependencies(21) = "~/Controls/MyData.ascx"
            dependencies(22) = "~/Main Controls/navigationbar.ascx"
            dependencies(23) = "~/Nodal Display/Nodes.ascx"
            dependencies(24) = "~/Main Controls/DocumentArea.ascx"
            dependencies(25) = "~/Nodal Display/Metrics.ascx.vb"
            dependencies(26) = "~/Main Controls/header.ascx"
            dependencies(27) = "~/MasterPage/MasterPage.master.vb"
            dependencies(28) = "~/Nodal Display/Nodes.ascx.vb"
            dependencies(29) = "~/MasterPage/MasterPage.master"
            dependencies(30) = "~/User/AddNewUser.aspx"
            dependencies(31) = "~/Main Controls/footer.ascx.vb"
            dependencies(32) = "~/Controls/Nodes.ascx"
            dependencies(33) = "~/Controls/Metrics.ascx.vb"
            dependencies(34) = "~/Controls/Alerts.ascx.vb"
            dependencies(35) = "~/Nodal Display/Documents.ascx"
            user_addnewuser_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            user_addnewuser_aspx.__initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblTitle() As Global.System.Web.UI.WebControls.Label
        Dim __ctrl As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
        Me.lblTitle = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblTitle"
        __ctrl.Text = "User Creation"
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblError() As Global.System.Web.UI.WebControls.Label
        Dim __ctrl As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
        Me.lblError = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblError"
        __ctrl.Text = ""
        __ctrl.Visible = False
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtUserCode() As Global.System.Web.UI.WebControls.TextBox
        Dim __ctrl As Global.System.Web.UI.WebControls.TextBox = New Global.System.Web.UI.WebControls.TextBox()
        Me.txtUserCode = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtUserCode"
        __ctrl.CssClass = "gTextField"
        __ctrl.MaxLength = 10
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onblur", "CheckText(this);")
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtUserName() As Global.System.Web.UI.WebControls.TextBox
        Dim __ctrl As Global.System.Web.UI.WebControls.TextBox = New Global.System.Web.UI.WebControls.TextBox()
        Me.txtUserName = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtUserName"
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
        __ctrl.CssClass = "gTextField"
        __ctrl.MaxLength = 40
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onblur", "CheckText(this);")
        __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(300.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As Global.System.Web.UI.HtmlControls.HtmlTableCell
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableCell = New Global.System.Web.UI.HtmlControls.HtmlTableCell("td")
        __ctrl.Align = "right"
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("class", "gBoldText")
        Dim __parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("Department: &nbsp;"))
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtDepartment() As Global.System.Web.UI.WebControls.TextBox
        Dim __ctrl As Global.System.Web.UI.WebControls.TextBox = New Global.System.Web.UI.WebControls.TextBox()
        Me.txtDepartment = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtDepartment"
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onblur", "CheckText1(this);")
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
        __ctrl.CssClass = "gTextField"
        __ctrl.MaxLength = 20
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldrpDepartments() As Global.System.Web.UI.WebControls.DropDownList
        Dim __ctrl As Global.System.Web.UI.WebControls.DropDownList = New Global.System.Web.UI.WebControls.DropDownList()
        Me.drpDepartments = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "drpDepartments"
        __ctrl.CssClass = "gDropDownList"
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As Global.System.Web.UI.HtmlControls.HtmlTableCell
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableCell = New Global.System.Web.UI.HtmlControls.HtmlTableCell("td")
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("class", "gBoldText")
        Dim departmentText As Global.System.Web.UI.WebControls.TextBox
        Dim departmentList As Global.System.Web.UI.WebControls.DropDownList
        Dim __parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                                    "))
        departmentText = Me.__BuildControltxtDepartment()
        __parser.AddParsedSubObject(departmentText)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("&nbsp;&nbsp;"))
        departmentList = Me.__BuildControldrpDepartments()
        __parser.AddParsedSubObject(departmentList)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                                "))
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableCellCollection)
        Dim labelCell As Global.System.Web.UI.HtmlControls.HtmlTableCell = Me.__BuildControl__control3()
        __ctrl.Add(labelCell)
        Dim valueCell As Global.System.Web.UI.HtmlControls.HtmlTableCell = Me.__BuildControl__control4()
        __ctrl.Add(valueCell)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlRowDeptt() As Global.System.Web.UI.HtmlControls.HtmlTableRow
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableRow = New Global.System.Web.UI.HtmlControls.HtmlTableRow()
        Me.RowDeptt = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "RowDeptt"
        Me.__BuildControl__control2(__ctrl.Cells)
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As Global.System.Web.UI.HtmlControls.HtmlTableCell
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableCell = New Global.System.Web.UI.HtmlControls.HtmlTableCell("td")
        __ctrl.Align = "right"
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("class", "gBoldText")
        Dim __parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("Old Password: &nbsp;"))
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtOldPassword() As Global.System.Web.UI.WebControls.TextBox
        Dim __ctrl As Global.System.Web.UI.WebControls.TextBox = New Global.System.Web.UI.WebControls.TextBox()
        Me.txtOldPassword = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtOldPassword"
        __ctrl.CssClass = "gTextField"
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
        __ctrl.MaxLength = 10
        __ctrl.TextMode = Global.System.Web.UI.WebControls.TextBoxMode.Password
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onblur", "CheckText(this);")
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As Global.System.Web.UI.HtmlControls.HtmlTableCell
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableCell = New Global.System.Web.UI.HtmlControls.HtmlTableCell("td")
        Dim oldPasswordText As Global.System.Web.UI.WebControls.TextBox
        Dim __parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                                " & vbCrLf & "                                                  "))
        oldPasswordText = Me.__BuildControltxtOldPassword()
        __parser.AddParsedSubObject(oldPasswordText)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                                " & vbCrLf & "                                                "))
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control5(ByVal __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableCellCollection)
        Dim labelCell As Global.System.Web.UI.HtmlControls.HtmlTableCell = Me.__BuildControl__control6()
        __ctrl.Add(labelCell)
        Dim valueCell As Global.System.Web.UI.HtmlControls.HtmlTableCell = Me.__BuildControl__control7()
        __ctrl.Add(valueCell)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlRowOldPasswd() As Global.System.Web.UI.HtmlControls.HtmlTableRow
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableRow = New Global.System.Web.UI.HtmlControls.HtmlTableRow()
        Me.RowOldPasswd = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "RowOldPasswd"
        __ctrl.Visible = False
        Me.__BuildControl__control5(__ctrl.Cells)
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtUserPassword() As Global.System.Web.UI.WebControls.TextBox
        Dim __ctrl As Global.System.Web.UI.WebControls.TextBox = New Global.System.Web.UI.WebControls.TextBox()
        Me.txtUserPassword = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtUserPassword"
        __ctrl.CssClass = "gTextField"
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
        __ctrl.MaxLength = 10
        __ctrl.TextMode = Global.System.Web.UI.WebControls.TextBoxMode.Password
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onblur", "CheckText(this);")
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtUserPassword23() As Global.System.Web.UI.HtmlControls.HtmlInputText
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlInputText = New Global.System.Web.UI.HtmlControls.HtmlInputText()
        Me.txtUserPassword23 = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("type", "text")
        __ctrl.ID = "txtUserPassword23"
        __ctrl.MaxLength = 10
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("class", "gTextField")
        __ctrl.EnableViewState = True
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtVerifyPassword() As Global.System.Web.UI.WebControls.TextBox
        Dim __ctrl As Global.System.Web.UI.WebControls.TextBox = New Global.System.Web.UI.WebControls.TextBox()
        Me.txtVerifyPassword = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtVerifyPassword"
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
        __ctrl.CssClass = "gTextField"
        __ctrl.MaxLength = 10
        __ctrl.TextMode = Global.System.Web.UI.WebControls.TextBoxMode.Password
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onblur", "CheckText(this);")
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As Global.System.Web.UI.HtmlControls.HtmlTableCell
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableCell = New Global.System.Web.UI.HtmlControls.HtmlTableCell("td")
        __ctrl.Align = "right"
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("class", "gBoldText")
        Dim __parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("Status: &nbsp;"))
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As Global.System.Web.UI.WebControls.ListItem
        Dim __ctrl As Global.System.Web.UI.WebControls.ListItem = New Global.System.Web.UI.WebControls.ListItem()
        __ctrl.Value = "Y"
        __ctrl.Text = "Active"
        __ctrl.Selected = True
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As Global.System.Web.UI.WebControls.ListItem
        Dim __ctrl As Global.System.Web.UI.WebControls.ListItem = New Global.System.Web.UI.WebControls.ListItem()
        __ctrl.Value = "N"
        __ctrl.Text = "Deactivated"
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control11(ByVal __ctrl As Global.System.Web.UI.WebControls.ListItemCollection)
        Dim activeItem As Global.System.Web.UI.WebControls.ListItem = Me.__BuildControl__control12()
        __ctrl.Add(activeItem)
        Dim deactivatedItem As Global.System.Web.UI.WebControls.ListItem = Me.__BuildControl__control13()
        __ctrl.Add(deactivatedItem)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldrpStatus() As Global.System.Web.UI.WebControls.DropDownList
        Dim __ctrl As Global.System.Web.UI.WebControls.DropDownList = New Global.System.Web.UI.WebControls.DropDownList()
        Me.drpStatus = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "drpStatus"
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
        __ctrl.CssClass = "gDropDownList"
        Me.__BuildControl__control11(__ctrl.Items)
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As Global.System.Web.UI.HtmlControls.HtmlTableCell
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableCell = New Global.System.Web.UI.HtmlControls.HtmlTableCell("td")
        Dim statusList As Global.System.Web.UI.WebControls.DropDownList
        Dim __parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                                    "))
        statusList = Me.__BuildControldrpStatus()
        __parser.AddParsedSubObject(statusList)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                                "))
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control8(ByVal __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableCellCollection)
        Dim labelCell As Global.System.Web.UI.HtmlControls.HtmlTableCell = Me.__BuildControl__control9()
        __ctrl.Add(labelCell)
        Dim valueCell As Global.System.Web.UI.HtmlControls.HtmlTableCell = Me.__BuildControl__control10()
        __ctrl.Add(valueCell)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlRowStatus() As Global.System.Web.UI.HtmlControls.HtmlTableRow
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableRow = New Global.System.Web.UI.HtmlControls.HtmlTableRow()
        Me.RowStatus = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "RowStatus"
        Me.__BuildControl__control8(__ctrl.Cells)
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As Global.System.Web.UI.HtmlControls.HtmlTableCell
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableCell = New Global.System.Web.UI.HtmlControls.HtmlTableCell("td")
        __ctrl.Align = "right"
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("class", "gBoldText")
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("style", "height: 25px")
        Dim __parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("User Type: &nbsp;"))
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As Global.System.Web.UI.WebControls.ListItem
        Dim __ctrl As Global.System.Web.UI.WebControls.ListItem = New Global.System.Web.UI.WebControls.ListItem()
        __ctrl.Value = "A"
        __ctrl.Text = "Administrator"
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As Global.System.Web.UI.WebControls.ListItem
        Dim __ctrl As Global.System.Web.UI.WebControls.ListItem = New Global.System.Web.UI.WebControls.ListItem()
        __ctrl.Value = "C"
        __ctrl.Text = "Controller"
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As Global.System.Web.UI.WebControls.ListItem
        Dim __ctrl As Global.System.Web.UI.WebControls.ListItem = New Global.System.Web.UI.WebControls.ListItem()
        __ctrl.Value = "W"
        __ctrl.Text = "Author"
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As Global.System.Web.UI.WebControls.ListItem
        Dim __ctrl As Global.System.Web.UI.WebControls.ListItem = New Global.System.Web.UI.WebControls.ListItem()
        __ctrl.Value = "V"
        __ctrl.Text = "Viewer"
        __ctrl.Selected = True
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control17(ByVal __ctrl As Global.System.Web.UI.WebControls.ListItemCollection)
        Dim administratorItem As Global.System.Web.UI.WebControls.ListItem = Me.__BuildControl__control18()
        __ctrl.Add(administratorItem)
        Dim controllerItem As Global.System.Web.UI.WebControls.ListItem = Me.__BuildControl__control19()
        __ctrl.Add(controllerItem)
        Dim authorItem As Global.System.Web.UI.WebControls.ListItem = Me.__BuildControl__control20()
        __ctrl.Add(authorItem)
        Dim viewerItem As Global.System.Web.UI.WebControls.ListItem = Me.__BuildControl__control21()
        __ctrl.Add(viewerItem)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldrpUserType() As Global.System.Web.UI.WebControls.DropDownList
        Dim __ctrl As Global.System.Web.UI.WebControls.DropDownList = New Global.System.Web.UI.WebControls.DropDownList()
        Me.drpUserType = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "drpUserType"
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
        __ctrl.CssClass = "gDropDownList"
        Me.__BuildControl__control17(__ctrl.Items)
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As Global.System.Web.UI.HtmlControls.HtmlTableCell
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableCell = New Global.System.Web.UI.HtmlControls.HtmlTableCell("td")
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("style", "height: 25px")
        Dim userTypeList As Global.System.Web.UI.WebControls.DropDownList
        Dim __parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                                    "))
        userTypeList = Me.__BuildControldrpUserType()
        __parser.AddParsedSubObject(userTypeList)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                                "))
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control14(ByVal __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableCellCollection)
        Dim labelCell As Global.System.Web.UI.HtmlControls.HtmlTableCell = Me.__BuildControl__control15()
        __ctrl.Add(labelCell)
        Dim valueCell As Global.System.Web.UI.HtmlControls.HtmlTableCell = Me.__BuildControl__control16()
        __ctrl.Add(valueCell)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlRowusertype() As Global.System.Web.UI.HtmlControls.HtmlTableRow
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableRow = New Global.System.Web.UI.HtmlControls.HtmlTableRow()
        Me.Rowusertype = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "Rowusertype"
        Me.__BuildControl__control14(__ctrl.Cells)
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As Global.System.Web.UI.HtmlControls.HtmlTableCell
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableCell = New Global.System.Web.UI.HtmlControls.HtmlTableCell("td")
        __ctrl.Align = "right"
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("class", "gBoldText")
        Dim __parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("Email Address: &nbsp;"))
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtUserEmail() As Global.System.Web.UI.WebControls.TextBox
        Dim __ctrl As Global.System.Web.UI.WebControls.TextBox = New Global.System.Web.UI.WebControls.TextBox()
        Me.txtUserEmail = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtUserEmail"
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
        __ctrl.CssClass = "gTextField"
        __ctrl.MaxLength = 80
        __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(300.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlRegularExpressionValidator1() As Global.System.Web.UI.WebControls.RegularExpressionValidator
        Dim __ctrl As Global.System.Web.UI.WebControls.RegularExpressionValidator = New Global.System.Web.UI.WebControls.RegularExpressionValidator()
        Me.RegularExpressionValidator1 = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "RegularExpressionValidator1"
        __ctrl.ControlToValidate = "txtUserEmail"
        __ctrl.EnableViewState = False
        __ctrl.CssClass = "gNormalText"
        __ctrl.ErrorMessage = "Invalid email id."
        __ctrl.ValidationExpression = "\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*"
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control24() As Global.System.Web.UI.HtmlControls.HtmlTableCell
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableCell = New Global.System.Web.UI.HtmlControls.HtmlTableCell("td")
        Dim emailText As Global.System.Web.UI.WebControls.TextBox = Me.__BuildControltxtUserEmail()
        Dim emailValidator As Global.System.Web.UI.WebControls.RegularExpressionValidator
        Dim __parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(emailText)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                                    "))
        emailValidator = Me.__BuildControlRegularExpressionValidator1()
        __parser.AddParsedSubObject(emailValidator)
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control22(ByVal __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableCellCollection)
        Dim labelCell As Global.System.Web.UI.HtmlControls.HtmlTableCell = Me.__BuildControl__control23()
        __ctrl.Add(labelCell)
        Dim valueCell As Global.System.Web.UI.HtmlControls.HtmlTableCell = Me.__BuildControl__control24()
        __ctrl.Add(valueCell)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlRowEmailId() As Global.System.Web.UI.HtmlControls.HtmlTableRow
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlTableRow = New Global.System.Web.UI.HtmlControls.HtmlTableRow()
        Me.RowEmailId = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "RowEmailId"
        Me.__BuildControl__control22(__ctrl.Cells)
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblCreationDetails() As Global.System.Web.UI.WebControls.Label
        Dim __ctrl As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
        Me.lblCreationDetails = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblCreationDetails"
        __ctrl.Text = ""
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlCreationDetails() As Global.System.Web.UI.WebControls.Panel
        Dim __ctrl As Global.System.Web.UI.WebControls.Panel = New Global.System.Web.UI.WebControls.Panel()
        Me.CreationDetails = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "CreationDetails"
        __ctrl.GroupingText = "Creation Details"
        __ctrl.CssClass = "gNormalText"
        Dim detailsLabel As Global.System.Web.UI.WebControls.Label
        Dim __parser As Global.System.Web.UI.IParserAccessor
        __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(50.0R, Global.System.Web.UI.WebControls.UnitType.Percentage)
        __parser = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                                        "))
        detailsLabel = Me.__BuildControllblCreationDetails()
        __parser.AddParsedSubObject(detailsLabel)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                                    "))
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblLogonDetails() As Global.System.Web.UI.WebControls.Label
        Dim __ctrl As Global.System.Web.UI.WebControls.Label = New Global.System.Web.UI.WebControls.Label()
        Me.lblLogonDetails = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblLogonDetails"
        __ctrl.Text = ""
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlLogonDetails() As Global.System.Web.UI.WebControls.Panel
        Dim __ctrl As Global.System.Web.UI.WebControls.Panel = New Global.System.Web.UI.WebControls.Panel()
        Me.LogonDetails = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "LogonDetails"
        __ctrl.GroupingText = "Last Login"
        __ctrl.CssClass = "gNormalText"
        Dim detailsLabel As Global.System.Web.UI.WebControls.Label
        Dim __parser As Global.System.Web.UI.IParserAccessor
        __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(50.0R, Global.System.Web.UI.WebControls.UnitType.Percentage)
        __parser = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                                        "))
        detailsLabel = Me.__BuildControllblLogonDetails()
        __parser.AddParsedSubObject(detailsLabel)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "                                                    "))
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnSave() As Global.System.Web.UI.WebControls.Button
        Dim __ctrl As Global.System.Web.UI.WebControls.Button = New Global.System.Web.UI.WebControls.Button()
        Me.btnSave = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnSave"
        __ctrl.Text = "Save"
        __ctrl.CssClass = "gButton"
        __ctrl.ToolTip = "Click to save."
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContentID(ByVal __ctrl As Global.System.Web.UI.Control)
        Dim titleLabel As Global.System.Web.UI.WebControls.Label = Me.__BuildControllblTitle()
        Dim statusRow, userTypeRow, emailRow As Global.System.Web.UI.HtmlControls.HtmlTableRow
        Dim creationPanel, logonPanel As Global.System.Web.UI.WebControls.Panel
        Dim saveButton As Global.System.Web.UI.WebControls.Button
        Dim errorLabel As Global.System.Web.UI.WebControls.Label
        Dim userCodeText, userNameText As Global.System.Web.UI.WebControls.TextBox
        Dim departmentRow, oldPasswordRow As Global.System.Web.UI.HtmlControls.HtmlTableRow
        Dim userPasswordText As Global.System.Web.UI.WebControls.TextBox
        Dim userPasswordInput As Global.System.Web.UI.HtmlControls.HtmlInputText
        Dim verifyPasswordText As Global.System.Web.UI.WebControls.TextBox
        Dim __parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(titleLabel)
        errorLabel = Me.__BuildControllblError()
        __parser.AddParsedSubObject(errorLabel)
        userCodeText = Me.__BuildControltxtUserCode()
        __parser.AddParsedSubObject(userCodeText)
        userNameText = Me.__BuildControltxtUserName()
        __parser.AddParsedSubObject(userNameText)
        departmentRow = Me.__BuildControlRowDeptt()
        __parser.AddParsedSubObject(departmentRow)
        oldPasswordRow = Me.__BuildControlRowOldPasswd()
        __parser.AddParsedSubObject(oldPasswordRow)
        userPasswordText = Me.__BuildControltxtUserPassword()
        __parser.AddParsedSubObject(userPasswordText)
        userPasswordInput = Me.__BuildControltxtUserPassword23()
        __parser.AddParsedSubObject(userPasswordInput)
        verifyPasswordText = Me.__BuildControltxtVerifyPassword()
        __parser.AddParsedSubObject(verifyPasswordText)
        statusRow = Me.__BuildControlRowStatus()
        __parser.AddParsedSubObject(statusRow)
        userTypeRow = Me.__BuildControlRowusertype()
        __parser.AddParsedSubObject(userTypeRow)
        emailRow = Me.__BuildControlRowEmailId()
        __parser.AddParsedSubObject(emailRow)
        creationPanel = Me.__BuildControlCreationDetails()
        __parser.AddParsedSubObject(creationPanel)
        logonPanel = Me.__BuildControlLogonDetails()
        __parser.AddParsedSubObject(logonPanel)
        saveButton = Me.__BuildControlbtnSave()
        __parser.AddParsedSubObject(saveButton)
        __ctrl.SetRenderMethodDelegate(New Global.System.Web.UI.RenderMethod(AddressOf Me.__RenderContentID))
    End Sub

    Private Sub __RenderContentID(ByVal __w As Global.System.Web.UI.HtmlTextWriter, ByVal parameterContainer As Global.System.Web.UI.Control)
        Me.WriteUTF8ResourceString(__w, 0, 3238, True)
        __w.Write("<script type=""text/javascript"" src=""../JavaScripts/AddNewUser.js""></script>")
        parameterContainer.Controls(0).RenderControl(__w)
        __w.Write("</td>" & vbCrLf & "                                            </tr>" & vbCrLf & "                                             <tr>" & vbCrLf & "                                                <td colspan=""2"" class=""BadMsg"" align=""center"">")
        parameterContainer.Controls(1).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 3238, 322, True)
        parameterContainer.Controls(2).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 3560, 298, True)
        parameterContainer.Controls(3).RenderControl(__w)
        __w.Write("</td>" & vbCrLf & "                                            </tr>" & vbCrLf & "                                             ")
        parameterContainer.Controls(4).RenderControl(__w)
        __w.Write(vbCrLf & "                                            ")
        parameterContainer.Controls(5).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 3858, 314, True)
        parameterContainer.Controls(6).RenderControl(__w)
        __w.Write(vbCrLf & "                                                 <!--" & vbCrLf & "                                                ")
        parameterContainer.Controls(7).RenderControl(__w)
        __w.Write("-->")
        Me.WriteUTF8ResourceString(__w, 4172, 378, True)
        parameterContainer.Controls(8).RenderControl(__w)
        __w.Write("</td>" & vbCrLf & "                                            </tr>" & vbCrLf & "                                             ")
        parameterContainer.Controls(9).RenderControl(__w)
        __w.Write(vbCrLf & "                                             ")
        parameterContainer.Controls(10).RenderControl(__w)
        __w.Write(vbCrLf & "                                             ")
        parameterContainer.Controls(11).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 4550, 363, True)
        parameterContainer.Controls(12).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 4913, 516, True)
        parameterContainer.Controls(13).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 5429, 355, True)
        parameterContainer.Controls(14).RenderControl(__w)
        __w.Write("&nbsp;" & vbCrLf & "                                                ")
        If IsNothing(Request.QueryString("Mode")) Then
            __w.Write(vbCrLf & "                                                <input type=""button"" id=""btnCancel"" value=""Cancel"" class=""gButton"" onclick=""javascript:OnCancelBtn('UserList.aspx')"" /> " & vbCrLf & "                                                ")
        Else
            __w.Write(vbCrLf & "                                                 <input type=""button"" id=""btnCancel2"" value=""Cancel"" class=""gButton"" onclick=""javascript:OnCancelBtn('../home.aspx')"" />" & vbCrLf & "                                                ")
        End If
        Me.WriteUTF8ResourceString(__w, 5784, 335, True)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As user_addnewuser_aspx)
        __ctrl.MasterPageFile = "~/MasterPage/MasterPage.master"
        __ctrl.EnableEventValidation = False
        Me.InitializeCulture()
        Me.AddContentTemplate("ContentPlaceHolder1", New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContentID)))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(user_addnewuser_aspx.__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(user_addnewuser_aspx.__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -823031192
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As Global.System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
