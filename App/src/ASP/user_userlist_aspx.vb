' Builds the control tree for the user list page on top of the UserList code-behind. The
' constructor fills the shared string resource and dependency list once per process, guarded by
' the shared initialized flag. FrameworkInitialize points the page at that resource, then
' BuildControlTree sets the master page and registers BuildContent as the template for
' ContentPlaceHolder1. BuildContent interleaves slices of the resource with two labels and a data
' grid. Each build function stores its control in the field that LoadUserGrid later reads.
Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class user_userlist_aspx
        Inherits Global.UserList
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by every instance of the page, so only the first construction reads the resource
        ''' and wraps the dependency list; the flag is set only after both shared fields below are
        ''' assigned.
        ''' </summary>
        Private Shared initialized As Boolean
        Private Shared stringResource As Object
        Private Shared fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/User/UserList.aspx"
            If Not initialized Then
                stringResource = Me.ReadStringResource()
                ' The upper bound 35 gives 36 slots, indices 0 through 35, each filled once below.
                ' The list covers this page, its code-behind, the master page and the user
                ' controls it pulls in.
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
                dependencies(13) = "~/User/UserList.aspx.vb"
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
                dependencies(31) = "~/User/UserList.aspx"
                dependencies(32) = "~/Main Controls/footer.ascx.vb"
                dependencies(33) = "~/Controls/Nodes.ascx"
                dependencies(34) = "~/Controls/Metrics.ascx.vb"
                dependencies(35) = "~/Nodal Display/Documents.ascx"
                fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' Set last so that a later instance never sees the flag without both shared fields
                ' already filled.
                initialized = True
            End If
            ' ScriptTimeout is measured in seconds, and this line sits outside the guard, so every
            ' new instance sets it again.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off name-based event wiring, so Page_Load in the code-behind runs
        ''' only because it declares Handles Me.Load.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildControlLblUserCount() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            lblUserCount = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblUserCount"
            ctrl.Visible = True
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildControlLblNoUsers() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            lblNoUsers = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblNoUsers"
            ctrl.Visible = False
            ctrl.Text = "There are no users to display"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub BuildItemStyle(ByVal style As System.Web.UI.WebControls.TableItemStyle)
            style.CssClass = "gGridText"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub BuildHeaderStyle(ByVal style As System.Web.UI.WebControls.TableItemStyle)
            style.CssClass = "gGridColorHeader"
            style.BorderStyle = System.Web.UI.WebControls.BorderStyle.Solid
            style.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildUserNameColumn() As System.Web.UI.WebControls.HyperLinkColumn
            Dim column As New System.Web.UI.WebControls.HyperLinkColumn()
            column.DataNavigateUrlField = "USER_ID"
            column.DataNavigateUrlFormatString = "AddNewUser.aspx?uid={0}"
            column.DataTextField = "USER_NAME"
            column.HeaderText = "User Name"
            column.ItemStyle.BorderColor = System.Drawing.Color.Black
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildDepartmentColumn() As System.Web.UI.WebControls.BoundColumn
            Dim column As New System.Web.UI.WebControls.BoundColumn()
            column.DataField = "DEPARTMENT"
            column.HeaderText = "Department"
            column.ItemStyle.BorderColor = System.Drawing.Color.Black
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildActiveColumn() As System.Web.UI.WebControls.BoundColumn
            Dim column As New System.Web.UI.WebControls.BoundColumn()
            column.DataField = "USER_ACTIVE"
            column.ItemStyle.BorderColor = System.Drawing.Color.Black
            column.HeaderText = "Active?"
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildUserTypeColumn() As System.Web.UI.WebControls.BoundColumn
            Dim column As New System.Web.UI.WebControls.BoundColumn()
            column.DataField = "USER_TYPE"
            column.ItemStyle.BorderColor = System.Drawing.Color.Black
            column.HeaderText = "User Type"
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub BuildColumns(ByVal columns As System.Web.UI.WebControls.DataGridColumnCollection)
            Dim userNameColumn As System.Web.UI.WebControls.HyperLinkColumn = BuildUserNameColumn()
            columns.Add(userNameColumn)
            Dim departmentColumn As System.Web.UI.WebControls.BoundColumn = BuildDepartmentColumn()
            columns.Add(departmentColumn)
            Dim activeColumn As System.Web.UI.WebControls.BoundColumn = BuildActiveColumn()
            columns.Add(activeColumn)
            Dim userTypeColumn As System.Web.UI.WebControls.BoundColumn = BuildUserTypeColumn()
            columns.Add(userTypeColumn)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildControlDgUserList() As System.Web.UI.WebControls.DataGrid
            Dim ctrl As New System.Web.UI.WebControls.DataGrid()
            DgUserList = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "DgUserList"
            ' With automatic columns off, only the four columns from BuildColumns render, whatever
            ' other fields the bound table carries.
            ctrl.AutoGenerateColumns = False
            ctrl.Width = New System.Web.UI.WebControls.Unit(100.0R, System.Web.UI.WebControls.UnitType.Percentage)
            ctrl.BorderStyle = System.Web.UI.WebControls.BorderStyle.Solid
            ctrl.BorderColor = System.Drawing.Color.Black
            ' Item and header styles are applied to the grid's own style objects before the
            ' columns are added; the header adds a solid black border.
            BuildItemStyle(ctrl.ItemStyle)
            BuildHeaderStyle(ctrl.HeaderStyle)
            BuildColumns(ctrl.Columns)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub BuildContent(ByVal container As System.Web.UI.Control)
            Dim userCountLabel As System.Web.UI.WebControls.Label
            Dim noUsersLabel As System.Web.UI.WebControls.Label
            Dim userGrid As System.Web.UI.WebControls.DataGrid
            Dim parser As System.Web.UI.IParserAccessor = container
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 2657, True))
            ' The "Add New User" link has no uid, unlike the grid's name links, which carry one.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("<a href=""AddNewUser.aspx"">Add New User</a><br />"))
            userCountLabel = BuildControlLblUserCount()
            parser.AddParsedSubObject(userCountLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2657, 1255, True))
            noUsersLabel = BuildControlLblNoUsers()
            parser.AddParsedSubObject(noUsersLabel)
            ' Closes the cell that holds the labels and opens a new row whose single cell spans
            ' two columns, so the grid sits below the count and message.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                </tr>" & vbCrLf & "                                <tr>" & vbCrLf & "                                    <td colspan=""2"" valign=""top"">" & vbCrLf & "                                        "))
            userGrid = BuildControlDgUserList()
            parser.AddParsedSubObject(userGrid)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3912, 1665, True))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub BuildControlTree(ByVal page As user_userlist_aspx)
            page.MasterPageFile = "~/MasterPage/MasterPage.master"
            ' Event validation is off, so postback event arguments are not checked against values
            ' registered during rendering.
            page.EnableEventValidation = False
            Me.InitializeCulture()
            Me.AddContentTemplate("ContentPlaceHolder1", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildContent)))
            Dim parser As System.Web.UI.IParserAccessor = page
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            ' The string resource pointer must be set before the tree is built, because the
            ' resource-based literals in BuildContent read their text from it.
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(stringResource, 0)
            Me.BuildControlTree(Me)
            ' Attaches the shared dependency list gathered in the constructor to this instance.
            Me.AddWrappedFileDependencies(fileDependencies)
            ' Turns on request validation, so the form, query string and cookie collections are
            ' checked for potentially dangerous input when they are read.
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -2107536250
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
