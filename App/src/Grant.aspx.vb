Imports ZenleVan
Imports MM_CommonFunctions
Imports MM_User
Imports MM_Document
Imports System.Configuration
Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.IO
Imports System.Data.SqlClient

Partial Public Class Common_Grant
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Numeric id of the signed-in user. Page_Init takes it from the identity name with CInt, so a
    ''' name that is not a whole number throws before any grant work starts.
    ''' </summary>
    Dim UserId As Integer
    Dim connection, Provider As String
    Dim ocomfunction As CommonFunctions
    Dim ouser As User
    Dim oDoc As Document
    Dim ds As DataSet
    Dim dtable As DataTable
    Dim DeptTable As New DataTable
    Dim Grant_Ref, RowsCount As Integer
    Dim TempTable, WithoutDelTable As DataTable
    Dim rowarray As DataRow
    Dim newrow As DataRow
    Dim DView As DataView
    Dim TransactionList As ArrayList
    ''' <summary>
    ''' The item being granted on and its type code, both read from the query string in Page_Init.
    ''' btnSave_Click writes every change against these two values.
    ''' </summary>
    Dim GrantRef, GrantType As String

    Protected Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        ' Each query and lock check below depends on this id, so it is set before the query string
        ' is read.
        UserId = CInt(Page.User.Identity.Name)
        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        ' The three helpers share the provider and connection string from appSettings; each later
        ' call opens its own connections through them.
        ocomfunction = New CommonFunctions(Provider, connection)
        oDoc = New Document(Provider, connection)
        ouser = New User(Provider, connection)

        ' Without GrantRef the lock check is skipped and GrantRef and GrantType stay Nothing.
        ' Later calls then receive Nothing for both.
        If Not Request.QueryString("GrantRef") Is Nothing Then
            GrantRef = Request.Params("GrantRef")
            GrantType = Request.QueryString("GrantType") ''***** we need the document code  
            ' Only who is offered the grant lock on the item (its owner, an administrator, an 'A' grantee) grants on it.
            If Not ocomfunction.GRANTS_DISPLAY_LOCK_CONDITION(GrantRef, GrantType, UserId) Then Throw New Exception("No right to grant access on " & GrantRef)

            ' Copies the user, reference and type into the page's txt controls so these values go
            ' out with the rendered page.
            txtuid.Value = UserId
            txtgref.Value = GrantRef
            txttype.Value = GrantType

        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Registers this class with AjaxPro so the client can call DrawControl, ModifyTempTable,
        ' DeleteValueTempTable and DrawAjaxGrid. It runs on every request.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Common_Grant))
        If Not Page.IsPostBack Then
            ''***** Fire the one Javascript function which draws the Form for "ALL" conditions
            Dim cs As ClientScriptManager = Page.ClientScript
            'Check To see if Startup javascript has been registered
            If cs.IsStartupScriptRegistered(Me.GetType(), "LoadControl") = False Then
                ' Both strings go through EncodeJsString before being placed between single quotes
                ' in the script. UserId is an Integer, so it cannot break out of its quotes.
                cs.RegisterStartupScript(Me.GetType(), "LoadControl", "javascript:LoadControl('" & EncodeJsString(GrantRef) & "','" & EncodeJsString(GrantType) & "','" & UserId & "');", True)
            End If
            FillUserCodeNewRowDropDown()
            FillDepttCodeNewRowDropDown()
            ' The grant rows for this item, in the order the query returns them. TempTable copies
            ' them and adds three columns that the name mapping below and the grid fill in.
            ds = ocomfunction.GRANT_GetAllGrants(GrantRef, GrantType, UserId)
            TempTable = ds.Tables(0).Copy
            TempTable.Columns.Add("Status", GetType(System.String))
            TempTable.Columns.Add("USER_NAME", GetType(System.String))
            TempTable.Columns.Add("USER_CODE", GetType(System.String))

            Dim AddedRowCount As Integer = 0
            Dim dsTemp As New DataSet
            ' Source of display names for user grants. An extra ALL/ALL row is added so a grant
            ' whose code is ALL still gets a name.
            dsTemp = CType(ocomfunction.GRANT_GetAllGrantedUsers(), DataSet)
            Dim dr As DataRow = dsTemp.Tables(0).NewRow
            dr.Item("USER_NAME") = "ALL"
            dr.Item("USER_CODE") = "ALL"
            dsTemp.Tables(0).Rows.Add(dr)


            ' AddedRowCount follows the position of dr1 in ds.Tables(0). Because TempTable is a
            ' copy with the same row order, TempTable.Rows(AddedRowCount) is always the copy of
            ' dr1.
            For Each dr1 As DataRow In ds.Tables(0).Rows

                'Type ='U' to indiacte that if grant type is "User"
                If (dr1("GRANT_SET").ToString.Trim = "U") Or (dr1("GRANT_SET").ToString.Contains("A,U")) Then
                    For Each drTemp As DataRow In dsTemp.Tables(0).Rows
                        If dr1("GRANT_CODE").ToString.Trim = drTemp("USER_CODE").ToString.Trim Then
                            TempTable.Rows(AddedRowCount).Item("USER_NAME") = drTemp.Item("USER_NAME")
                            TempTable.Rows(AddedRowCount).Item("USER_CODE") = drTemp.Item("USER_CODE")
                        End If
                    Next
                ElseIf (dr1("GRANT_SET").ToString.Trim = "D") Or (dr1("GRANT_SET").ToString.Contains("A,D")) Then
                    ' A department grant has no separate name, so the grant code serves as both
                    ' the display name and the code.
                    TempTable.Rows(AddedRowCount).Item("USER_NAME") = dr1("GRANT_CODE").ToString.Trim
                    TempTable.Rows(AddedRowCount).Item("USER_CODE") = dr1("GRANT_CODE").ToString.Trim
                End If
                AddedRowCount += 1
            Next

            SharedValues.TempMMGrant = New DataTable
            For row As Integer = 0 To TempTable.Rows.Count - 1
                ' Every loaded row starts as U (unchanged). Later edits set M, A or D, and
                ' btnSave_Click acts only on those three codes.
                TempTable.Rows(row).Item("Status") = "U"
            Next
            ' This snapshot is the working copy that the Ajax methods edit and btnSave_Click
            ' saves. AcceptChanges sets every row state to Unchanged; the Status column carries
            ' the real edit state.
            SharedValues.TempMMGrant = TempTable.Copy
            SharedValues.TempMMGrant.AcceptChanges()


            MMGrantGrid1.DataSource = TempTable
            MMGrantGrid1.DataBind()

        End If
        ' Runs on every request, postbacks included. It rebinds both new-row lists and resets
        ' their selection to the -Select- entries.
        FillUserCodeNewRowDropDown()
        FillDepttCodeNewRowDropDown()

        ' Only the types D, N and T set the label and description. Any other type leaves the label
        ' controls as they were, and the title is built from them.
        If GrantType = "D" Then
            lblGrantSetOn.Text = "Document"
            lblDescription.Text = ocomfunction.SELECT_WATCH_DESCRIPTION(GrantRef, GrantType)
        End If
        If GrantType = "N" Then
            lblGrantSetOn.Text = "Nodes"
            lblDescription.Text = ocomfunction.SELECT_WATCH_DESCRIPTION(GrantRef, GrantType)
        End If
        If GrantType = "T" Then
            lblGrantSetOn.Text = "Tables"
            lblDescription.Text = ocomfunction.SELECT_WATCH_DESCRIPTION(GrantRef, GrantType)
        End If

        ' GrantRef is HTML-encoded because it comes straight from the query string. Example: ref
        ' 42 on a document with description Budget gives "Define Grant Access for : -
        ' Document(42)-Budget".
        lblWindowTitle.Text = "Define Grant Access for : - " + (lblGrantSetOn.Text + "(" + Server.HtmlEncode(GrantRef) + ")-" + lblDescription.Text)

    End Sub

    Private Function EncodeJsString(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder(value.Length)
        For Each c As Char In value
            If Char.IsLetterOrDigit(c) OrElse c = " "c Then
                sb.Append(c)
            Else
                sb.Append("\u").Append(Convert.ToInt32(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Builds the user list the grid uses for its rows: -Select- (user_code -1, user_id -2) first,
    ''' then the active users without the current login, then ALL (user_code ALL, user_id -1) last.
    ''' </summary>
    Sub FillUserCodeDropDown()
        dtable = ouser.GetActiveUsers_Exclude_CurLogin(UserId)

        Dim drow As DataRow = dtable.NewRow
        drow("user_code") = "-1"
        drow("user_id") = "-2"
        drow("user_name") = "-Select-"
        dtable.Rows.InsertAt(drow, 0)

        Dim drowall As DataRow = dtable.NewRow
        drowall("user_code") = "ALL"
        drowall("user_id") = "-1"
        drowall("user_name") = "ALL"
        dtable.Rows.Add(drowall)

        MMGrantGrid1.UserDataSource = dtable
    End Sub

    ''' <summary>
    ''' Builds the grid's department list in the same shape: -Select- first, the active departments
    ''' without the current login, then ALL last.
    ''' </summary>
    Sub FillDepttDropDown()
        DeptTable = ouser.GetActiveDeptt_Exclude_CurLogin(UserId)
        Dim drowuser As DataRow = DeptTable.NewRow
        drowuser("DEPARTMENT") = "-Select-"
        DeptTable.Rows.InsertAt(drowuser, 0)

        Dim drowall As DataRow = DeptTable.NewRow
        drowall("DEPARTMENT") = "ALL"
        DeptTable.Rows.Add(drowall)
        MMGrantGrid1.DepttDataSource = DeptTable
    End Sub
    ''' <summary>
    ''' Produces the same row order as FillUserCodeDropDown (-Select-, users, ALL), even though ALL
    ''' is appended before -Select- is inserted at position 0.
    ''' </summary>
    Sub FillUserCodeNewRowDropDown()
        dtable = ouser.GetActiveUsers_Exclude_CurLogin(UserId)
        Dim drowall As DataRow = dtable.NewRow
        drowall("user_code") = "ALL"
        drowall("user_id") = "-1"
        drowall("user_name") = "ALL"
        dtable.Rows.Add(drowall)
        Dim drowuser As DataRow = dtable.NewRow
        drowuser("user_code") = "-1"
        drowuser("user_id") = "-2"
        drowuser("user_name") = "-Select-"
        dtable.Rows.InsertAt(drowuser, 0)

        ddlusercode1.DataSource = dtable
        ddlusercode1.DataBind()
        ' "-1" picks a different row depending on the list's value field: user_code -1 is
        ' -Select-, while user_id -1 is ALL.
        ddlusercode1.SelectedValue = "-1"
    End Sub

    Sub FillDepttCodeNewRowDropDown()
        DeptTable = ouser.GetActiveDeptt_Exclude_CurLogin(UserId)
        Dim drowall As DataRow = DeptTable.NewRow
        drowall("DEPARTMENT") = "ALL"
        DeptTable.Rows.Add(drowall)
        Dim drowuser As DataRow = DeptTable.NewRow
        drowuser("DEPARTMENT") = "-Select-"
        DeptTable.Rows.InsertAt(drowuser, 0)

        ddlDepttCode1.DataSource = DeptTable
        ddlDepttCode1.DataBind()
        ' The department list has no separate code column, so the -Select- text itself is the
        ' value chosen here.
        ddlDepttCode1.SelectedValue = "-Select-"


    End Sub

    <AjaxPro.AjaxMethod()> _
    Public Function DrawControl(ByVal GrantRef As String, ByVal GrantType As String, ByVal UserId As String) As String
        ' The method reads settings and builds its helpers and grid itself rather than using the
        ' fields that Page_Init sets.
        MMGrantGrid1 = New MMGrantGrid
        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        ocomfunction = New CommonFunctions(Provider, connection)
        ' The UserId argument from the client is replaced by the signed-in identity before the
        ' lock check. The permission check and both user and department lists therefore never
        ' depend on a client-supplied id.
        UserId = System.Web.HttpContext.Current.User.Identity.Name
        If Not ocomfunction.GRANTS_DISPLAY_LOCK_CONDITION(GrantRef, GrantType, UserId) Then Throw New Exception("No right to grant access on " & GrantRef)
        ouser = New User(Provider, connection)
        dtable = ouser.GetActiveUsers_Exclude_CurLogin(UserId)

        Dim drow As DataRow = dtable.NewRow
        drow("user_code") = "-1"
        drow("user_id") = "-2"
        drow("user_name") = "-Select-"
        dtable.Rows.InsertAt(drow, 0)

        Dim drowall As DataRow = dtable.NewRow
        drowall("user_code") = "ALL"
        drowall("user_id") = "-1"
        drowall("user_name") = "ALL"
        dtable.Rows.Add(drowall)

        MMGrantGrid1.UserDataSource = dtable

        DeptTable = ouser.GetActiveDeptt_Exclude_CurLogin(UserId)
        Dim drowuser As DataRow = DeptTable.NewRow
        drowuser("DEPARTMENT") = "-Select-"
        DeptTable.Rows.InsertAt(drowuser, 0)

        Dim drowall1 As DataRow = DeptTable.NewRow
        drowall1("DEPARTMENT") = "ALL"
        DeptTable.Rows.Add(drowall1)
        MMGrantGrid1.DepttDataSource = DeptTable

        Dim Ddlflowhtml As String
        ds = ocomfunction.GRANT_GetAllGrants(GrantRef, GrantType, UserId)
        TempTable = ds.Tables(0).Copy
        TempTable.Columns.Add("Status", GetType(System.String))
        TempTable.Columns.Add("USER_NAME", GetType(System.String))
        TempTable.Columns.Add("USER_CODE", GetType(System.String))

        Dim AddedRowCount As Integer = 0
        Dim dsTemp As New DataSet
        dsTemp = CType(ocomfunction.GRANT_GetAllGrantedUsers(), DataSet)
        Dim dr As DataRow = dsTemp.Tables(0).NewRow
        dr.Item("USER_NAME") = "ALL"
        dr.Item("USER_CODE") = "ALL"
        dsTemp.Tables(0).Rows.Add(dr)


        ' Same row-by-row name mapping as Page_Load, with AddedRowCount keeping each TempTable row
        ' paired with its source row dr1.
        For Each dr1 As DataRow In ds.Tables(0).Rows

            'Type ='U' to indiacte that if grant type is "User"
            If (dr1("GRANT_SET").ToString.Trim = "U") Or (dr1("GRANT_SET").ToString.Contains("A,U")) Then
                For Each drTemp As DataRow In dsTemp.Tables(0).Rows
                    If dr1("GRANT_CODE").ToString.Trim = drTemp("USER_CODE").ToString.Trim Then
                        TempTable.Rows(AddedRowCount).Item("USER_NAME") = drTemp.Item("USER_NAME")
                        TempTable.Rows(AddedRowCount).Item("USER_CODE") = drTemp.Item("USER_CODE")
                    End If
                Next
            ElseIf (dr1("GRANT_SET").ToString.Trim = "D") Or (dr1("GRANT_SET").ToString.Contains("A,D")) Then
                TempTable.Rows(AddedRowCount).Item("USER_NAME") = dr1("GRANT_CODE").ToString.Trim
                TempTable.Rows(AddedRowCount).Item("USER_CODE") = dr1("GRANT_CODE").ToString.Trim
            End If
            AddedRowCount += 1
        Next


        SharedValues.TempMMGrant = New DataTable

        For row As Integer = 0 To TempTable.Rows.Count - 1
            TempTable.Rows(row).Item("Status") = "U"
        Next
        SharedValues.TempMMGrant = TempTable.Copy
        SharedValues.TempMMGrant.AcceptChanges()


        MMGrantGrid1.DataSource = TempTable
        MMGrantGrid1.DataBind()

        Dim sw As New StringWriter()
        Dim hw As New HtmlTextWriter(sw)
        ' Renders the bound grid into a string. GetParsedString then disables one select per row
        ' according to that row's grant set.
        MMGrantGrid1.RenderControl(hw)
        Dim test As String = sw.ToString()
        Return GetParsedString(sw.ToString())
    End Function

    <AjaxPro.AjaxMethod()> _
    Public Function ModifyTempTable(ByVal OldUsercode As String, ByVal newUsercode As String, ByVal newUserName As String, ByVal newLevel As String, ByVal newFlow As String, ByVal gref As String, ByVal gtype As String, ByVal newgset As String, ByVal oldgset As String) As String
        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        ocomfunction = New CommonFunctions(Provider, connection)
        ouser = New User(Provider, connection)
        ' Checks the lock against the gref and gtype sent by the client, using the signed-in
        ' identity rather than any client-supplied user.
        If Not ocomfunction.GRANTS_DISPLAY_LOCK_CONDITION(gref, gtype, System.Web.HttpContext.Current.User.Identity.Name) Then Throw New Exception("No right to grant access on " & gref)
        Dim r, draw, draw1, draw2, draw3, dr As DataRow
        Dim rindex As Integer
        If SharedValues.TempMMGrant.Rows.Count > 0 Then
            ' Same code: every row whose Grant_Code matches is edited in place, whatever its grant
            ' set. Only U rows become M, so an A row stays A and btnSave_Click still inserts it
            ' rather than updating it.
            If OldUsercode = newUsercode Then
                For i As Integer = 0 To SharedValues.TempMMGrant.Rows.Count - 1
                    If SharedValues.TempMMGrant.Rows(i)("Grant_Code").ToString.Trim = OldUsercode Then

                        SharedValues.TempMMGrant.Rows(i)("Grant_Code") = newUsercode.Trim
                        SharedValues.TempMMGrant.Rows(i)("User_Name") = newUserName.Trim
                        SharedValues.TempMMGrant.Rows(i)("Grant_Level") = newLevel.Trim
                        SharedValues.TempMMGrant.Rows(i)("Grant_Down") = newFlow.Trim
                        ''** For handling showing Modified rows 
                        If SharedValues.TempMMGrant.Rows(i)("Status") = "U" Then
                            SharedValues.TempMMGrant.Rows(i)("Status") = "M"
                        End If
                        SharedValues.TempMMGrant.AcceptChanges()
                        ' Records the position of the last matching row. The value is only read in
                        ' the other branch.
                        rindex = i
                    End If
                Next
            Else
                For i As Integer = 0 To SharedValues.TempMMGrant.Rows.Count - 1
                    ' Different code: the old row, matched on both code and grant set, is marked
                    ' D, which btnSave_Click deletes. A replacement row is then inserted.
                    If SharedValues.TempMMGrant.Rows(i)("Grant_Code").ToString.Trim = OldUsercode.Trim And SharedValues.TempMMGrant.Rows(i)("Grant_Set").ToString.Trim = oldgset Then
                        SharedValues.TempMMGrant.Rows(i)("Status") = "D"
                        SharedValues.TempMMGrant.AcceptChanges()
                        rindex = i
                    End If
                Next

                r = SharedValues.TempMMGrant.NewRow
                r.Item("GRANT_Set") = newgset.Trim
                r.Item("User_Code") = newUsercode.Trim
                r.Item("Grant_Code") = newUsercode.Trim
                r.Item("User_Name") = newUserName.Trim
                r.Item("Grant_type") = gtype.Trim
                r.Item("Grant_ref") = gref.Trim
                r.Item("Grant_Level") = newLevel.Trim
                r.Item("Grant_Down") = newFlow.Trim
                ' The replacement is marked M, not A, so btnSave_Click sends it through
                ' GRANT_UPDATE_MMGRANT.
                r.Item("Status") = "M"
                ' The replacement goes at the old row's position and pushes the D row down one
                ' place. If no row matched, rindex is still 0 and the new row goes first. Example:
                ' matching row at index 2 is marked D, the new row becomes index 2, and the D row
                ' moves to 3.
                SharedValues.TempMMGrant.Rows.InsertAt(r, rindex)
                SharedValues.TempMMGrant.AcceptChanges()

            End If

        End If

        DView = New DataView()
        ' The filter runs on a copy, so rows marked D are hidden from the grid but remain in the
        ' shared table for btnSave_Click to delete.
        DView.Table = SharedValues.TempMMGrant.Copy
        DView.RowFilter = "Status Not In ('D')"
        MMGrantGrid1 = New MMGrantGrid
        ' Sets the UserId field from the signed-in identity, because the Ajax call does not supply
        ' it through Page_Init.
        UserId = CInt(System.Web.HttpContext.Current.User.Identity.Name)
        dtable = ouser.GetActiveUsers_Exclude_CurLogin(UserId)
        draw = dtable.NewRow
        draw("user_code") = "-1"
        draw("user_id") = "-2"
        draw("user_name") = "-Select-"
        dtable.Rows.InsertAt(draw, 0)

        draw1 = dtable.NewRow
        draw1("user_code") = "ALL"
        draw1("user_id") = "-1"
        draw1("user_name") = "ALL"
        dtable.Rows.Add(draw1)

        MMGrantGrid1.UserDataSource = dtable
        DeptTable = ouser.GetActiveDeptt_Exclude_CurLogin(UserId)
        draw2 = DeptTable.NewRow
        draw2("DEPARTMENT") = "-Select-"
        DeptTable.Rows.InsertAt(draw2, 0)

        draw3 = DeptTable.NewRow
        draw3("DEPARTMENT") = "ALL"
        DeptTable.Rows.Add(draw3)

        MMGrantGrid1.DepttDataSource = DeptTable
        MMGrantGrid1.DataSource = DView.ToTable
        MMGrantGrid1.DataBind()

        Dim sw As New StringWriter()
        Dim hw As New HtmlTextWriter(sw)
        MMGrantGrid1.RenderControl(hw)
        Return GetParsedString(sw.ToString())

    End Function
    <AjaxPro.AjaxMethod()> _
    Public Function DeleteValueTempTable(ByVal usercode As String) As String

        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        ocomfunction = New CommonFunctions(Provider, connection)
        ouser = New User(Provider, connection)

        Dim draw, draw1, draw2, draw3 As DataRow
        Dim dtemp As New DataTable
        Try
            If SharedValues.TempMMGrant.Rows.Count > 0 Then
                For i As Integer = 0 To SharedValues.TempMMGrant.Rows.Count - 1
                    ' The lock is checked row by row against each row's own Grant_Ref and
                    ' Grant_Type. A row that fails the check keeps its status instead of the whole
                    ' call being refused.
                    If SharedValues.TempMMGrant.Rows(i)("Grant_Code").ToString.Trim = usercode AndAlso ocomfunction.GRANTS_DISPLAY_LOCK_CONDITION(SharedValues.TempMMGrant.Rows(i)("Grant_Ref"), SharedValues.TempMMGrant.Rows(i)("Grant_Type"), System.Web.HttpContext.Current.User.Identity.Name) Then
                        SharedValues.TempMMGrant.Rows(i)("Status") = "D"
                    End If
                Next
                SharedValues.TempMMGrant.AcceptChanges()
            End If
        Catch ex As Exception
            ' Any exception while marking rows is written into the response, and the grid is still
            ' rendered from whatever state the table is in.
            Response.Write(ex.Message)
        End Try
        Dim dtemp1 As DataTable = SharedValues.TempMMGrant
        ' This filter is set on the shared table's own DefaultView, not on a copy. ToTable below
        ' then returns only the rows not marked D.
        dtemp1.DefaultView.RowFilter = "Status Not In ('D')"
        MMGrantGrid1 = New MMGrantGrid
        UserId = CInt(System.Web.HttpContext.Current.User.Identity.Name)
        dtemp = ouser.GetActiveUsers_Exclude_CurLogin(UserId)
        draw = dtemp.NewRow
        draw("user_code") = "-1"
        draw("user_id") = "-2"
        draw("user_name") = "-Select-"
        dtemp.Rows.InsertAt(draw, 0)

        draw1 = dtemp.NewRow
        draw1("user_code") = "ALL"
        draw1("user_id") = "-1"
        draw1("user_name") = "ALL"
        dtemp.Rows.Add(draw1)

        MMGrantGrid1.UserDataSource = dtemp
        DeptTable = ouser.GetActiveDeptt_Exclude_CurLogin(UserId)
        draw2 = DeptTable.NewRow
        draw2("DEPARTMENT") = "-Select-"
        DeptTable.Rows.InsertAt(draw2, 0)

        draw3 = DeptTable.NewRow
        draw3("DEPARTMENT") = "ALL"
        DeptTable.Rows.Add(draw3)

        MMGrantGrid1.DepttDataSource = DeptTable
        MMGrantGrid1.DataSource = dtemp1.DefaultView.ToTable
        MMGrantGrid1.DataBind()
        Dim sw As New StringWriter()
        Dim hw As New HtmlTextWriter(sw)
        MMGrantGrid1.RenderControl(hw)
        Dim test As String = sw.ToString()
        Return GetParsedString(sw.ToString())

    End Function
    <AjaxPro.AjaxMethod()> _
    Public Function DrawAjaxGrid(ByVal id As String, ByVal uname As String, ByVal Level As String, ByVal flow As String, ByVal uid As String, ByVal gref As String, ByVal gtype As String, ByVal gset As String) As String
        Dim rowadd As DataRow
        Dim DdlGrantSelect As New DropDownList

        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        ouser = New User(Provider, connection)
        ocomfunction = New CommonFunctions(Provider, connection)
        ' The lock check uses the client's gref and gtype together with the signed-in identity,
        ' before anything is added.
        If Not ocomfunction.GRANTS_DISPLAY_LOCK_CONDITION(gref, gtype, System.Web.HttpContext.Current.User.Identity.Name) Then Throw New Exception("No right to grant access on " & gref)
        Dim newrowadd As DataRow
        Dim dtemp1 As New DataTable
        newrowadd = SharedValues.TempMMGrant.NewRow
        newrowadd.Item("GRANT_Set") = gset.Trim
        newrowadd.Item("User_Code") = id.Trim
        newrowadd.Item("Grant_Code") = id.Trim
        newrowadd.Item("User_Name") = uname.Trim
        newrowadd.Item("Grant_type") = gtype.Trim
        newrowadd.Item("Grant_ref") = gref.Trim
        newrowadd.Item("Grant_Level") = Level.Trim
        newrowadd.Item("Grant_Down") = flow.Trim
        newrowadd.Item("Status") = "A"
        ' Inserting at an index equal to Rows.Count places the row at the end.
        SharedValues.TempMMGrant.Rows.InsertAt(newrowadd, SharedValues.TempMMGrant.Rows.Count)
        SharedValues.TempMMGrant.AcceptChanges()


        DView = New DataView()
        ' As in ModifyTempTable, a copy is filtered so rows marked D stay in the shared table but
        ' are not shown.
        DView.Table = SharedValues.TempMMGrant.Copy
        DView.RowFilter = "Status Not In ('D')"
        MMGrantGrid1 = New MMGrantGrid
        UserId = CInt(System.Web.HttpContext.Current.User.Identity.Name)
        dtable = ouser.GetActiveUsers_Exclude_CurLogin(UserId)
        Dim draw As DataRow = dtable.NewRow
        draw("user_code") = "-1"
        draw("user_id") = "-2"
        draw("user_name") = "-Select-"
        dtable.Rows.InsertAt(draw, 0)

        Dim draw1 As DataRow = dtable.NewRow
        draw1("user_code") = "ALL"
        draw1("user_id") = "-1"
        draw1("user_name") = "ALL"
        dtable.Rows.Add(draw1)

        MMGrantGrid1.UserDataSource = dtable
        DeptTable = ouser.GetActiveDeptt_Exclude_CurLogin(UserId)
        Dim draw2 As DataRow = DeptTable.NewRow
        draw2("DEPARTMENT") = "-Select-"
        DeptTable.Rows.InsertAt(draw2, 0)

        Dim draw3 As DataRow = DeptTable.NewRow
        draw3("DEPARTMENT") = "ALL"
        DeptTable.Rows.Add(draw3)

        MMGrantGrid1.DepttDataSource = DeptTable
        MMGrantGrid1.DataSource = DView.ToTable
        MMGrantGrid1.DataBind()
        Dim sw As New StringWriter()
        Dim hw As New HtmlTextWriter(sw)
        MMGrantGrid1.RenderControl(hw)
        Return GetParsedString(sw.ToString())
    End Function

    ''' <summary>
    ''' Walks the rendered grid row by row. For each literal &lt;tr&gt;, it finds the next seven
    ''' &lt;td positions and reads the grant set from the first value= attribute at or after the
    ''' sixth cell. It then adds a Disabled attribute to one select in that row.
    ''' </summary>
    Private Function GetParsedString(ByVal Ddlflowhtml As String) As String
        Dim trno As Integer
        Dim trcount As Integer
        Dim startindex1, startindex, startindex2, startindex3, startindex4, startindex5, startindex6, startindex7 As Integer
        trcount = 0
        startindex = 0
        startindex1 = 0
        startindex2 = 0
        startindex3 = 0
        startindex4 = 0
        startindex5 = 0
        startindex6 = 0
        startindex7 = 0

        ' The row count is fixed at the start. Each insertion lands after the current <tr>, so the
        ' saved trcount stays valid for finding the next row.
        For trno = 1 To Me.TRCount(Ddlflowhtml)
            If trcount = 0 Then
                startindex = Ddlflowhtml.IndexOf("<tr>")
                trcount = startindex
            Else
                startindex = Ddlflowhtml.IndexOf("<tr>", trcount + 1)
                trcount = startindex
            End If
            startindex1 = Ddlflowhtml.IndexOf("<td", startindex + 1) 'For User_Code 'ddlUsercode 
            startindex2 = Ddlflowhtml.IndexOf("<td", startindex1 + 1) 'For User_Name 
            startindex3 = Ddlflowhtml.IndexOf("<td", startindex2 + 1) 'For Grant_Level 'ddlGrantLevel
            startindex4 = Ddlflowhtml.IndexOf("<td", startindex3 + 1) 'For Grant_Down  'ddlflowdown
            startindex5 = Ddlflowhtml.IndexOf("<td", startindex4 + 1) 'For User_Dept_Code 'ddlUser_Dept_Code
            startindex6 = Ddlflowhtml.IndexOf("<td", startindex5 + 1)
            startindex7 = Ddlflowhtml.IndexOf("<td", startindex6 + 1)

            ' The +7 skips value= and its opening quote, so the test reads the first character of
            ' the attribute value. Example: value="U" reads U.
            If ((Ddlflowhtml.Substring(Ddlflowhtml.IndexOf("value=", startindex6) + 7, 1) = "U")) Then
                Dim indexofdidl As Integer
                ' A user grant (U, or A,U) disables the first select at or after the second cell.
                ' A department grant (D, or A,D) disables the first select at or after the first
                ' cell.
                indexofdidl = Ddlflowhtml.IndexOf("<select", startindex2)
                ' The +8 places the text just after "<select" and the character that follows it.
                ' Example: a select at index 100 gets the attribute inserted at 108.
                Ddlflowhtml = Ddlflowhtml.Insert(indexofdidl + 8, " Disabled = ""True"" ")
            ElseIf ((Ddlflowhtml.Substring(Ddlflowhtml.IndexOf("value=", startindex6) + 7, 1) = "D")) Then
                Dim indexofdidl As Integer
                indexofdidl = Ddlflowhtml.IndexOf("<select", startindex1)
                Ddlflowhtml = Ddlflowhtml.Insert(indexofdidl + 8, " Disabled = ""True"" ")
            ElseIf ((Ddlflowhtml.Substring(Ddlflowhtml.IndexOf("value=", startindex6) + 7, 3) = "A,U")) Then
                Dim indexofdidl As Integer
                indexofdidl = Ddlflowhtml.IndexOf("<select", startindex2)
                Ddlflowhtml = Ddlflowhtml.Insert(indexofdidl + 8, " Disabled = ""True"" ")
            ElseIf ((Ddlflowhtml.Substring(Ddlflowhtml.IndexOf("value=", startindex6) + 7, 3) = "A,D")) Then
                Dim indexofdidl As Integer
                indexofdidl = Ddlflowhtml.IndexOf("<select", startindex1)
                Ddlflowhtml = Ddlflowhtml.Insert(indexofdidl + 8, " Disabled = ""True"" ")

            End If

        Next
        Return Ddlflowhtml
    End Function
    ''' <summary>
    ''' Counts only the exact text &lt;tr&gt;, stepping one character past each match. Example:
    ''' "&lt;tr&gt;&lt;td/&gt;&lt;/tr&gt;&lt;tr&gt;" gives 2. A row tag with attributes is not
    ''' counted.
    ''' </summary>
    Private Function TRCount(ByVal Ddlflowhtml As String) As Integer
        Dim Count, i As Integer
        Count = 0
        i = 0
        Do While Ddlflowhtml.IndexOf("<tr>", i) <> -1
            Count = Count + 1
            i = Ddlflowhtml.IndexOf("<tr>", i)
            i = i + 1
        Loop
        Return Count
    End Function


    ''' <summary>
    ''' Writes the pending edits from SharedValues.TempMMGrant to the database row by row: D
    ''' deletes, M updates and A inserts. U rows are left alone.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim index As Integer = 0
        Dim saveFailed As Boolean = False
        Dim gset, ucode, ulevel, uflow, txtstring As String
        txtstring = ""
        If SharedValues.TempMMGrant.Rows.Count > 0 Then
            Dim row As Integer
            For row = 0 To SharedValues.TempMMGrant.Rows.Count - 1
                ' Each row gets a new transaction list, so an update failure covers only that
                ' row's statements.
                TransactionList = New ArrayList

                gset = SharedValues.TempMMGrant.Rows(row)("Grant_Set").ToString.Trim
                ucode = SharedValues.TempMMGrant.Rows(row)("Grant_code").ToString.Trim
                ulevel = SharedValues.TempMMGrant.Rows(row)("Grant_Level").ToString.Trim
                uflow = SharedValues.TempMMGrant.Rows(row)("Grant_Down").ToString.Trim
                'MMGRANT table DO NOT HAVE TRANSACTION LEVEL DIFFERENCES
                'ALL ARE COMPLETE TRANSACTION SO EVEN IF ONE IS FAILED WE REVERT BACK EVERYTHING
                'FOR NOW CANT USE TRANSACTION SCOPE AS ITS "DLL" BASED


                If SharedValues.TempMMGrant.Rows(row)("Status").ToString.Trim = "D" Then
                    Dim l1 As Integer
                    ' Deletes and inserts use the page's GrantRef and GrantType read in Page_Init,
                    ' not the row's own Grant_ref and Grant_type columns.
                    l1 = ocomfunction.GRANT_DELETE_MMGRANT(gset, ucode, GrantType, GrantRef)
                End If

                If SharedValues.TempMMGrant.Rows(row)("Status").ToString.Trim = "M" Then
                    ocomfunction.GRANT_UPDATE_MMGRANT(TransactionList, gset, ucode, GrantType, GrantRef, ulevel, uflow, UserId)
                    ' A result of -1 marks the save as failed, but the loop still goes on to the
                    ' rows after it.
                    If ocomfunction.ExecuteTransactionsForMMGrants(TransactionList) = -1 Then
                        lblError.Text = "Error while processing your request"
                        lblError.Visible = True
                        saveFailed = True
                    End If
                End If

                If SharedValues.TempMMGrant.Rows(row)("Status").ToString.Trim = "A" Then
                    Dim l2 As Integer
                    l2 = ocomfunction.GRANT_INSERT_MMGRANT(gset, ucode, GrantType, GrantRef, ulevel, uflow, UserId)
                End If

            Next
        End If

        Dim cs As ClientScriptManager = Page.ClientScript
        'Check To see if Startup javascript has been registered
        If cs.IsStartupScriptRegistered(Me.GetType(), "LoadControl") = False Then
            ' Registering LoadControl again makes the client redraw the grid when the page stays
            ' open, which happens after a failed save.
            cs.RegisterStartupScript(Me.GetType(), "LoadControl", "javascript:LoadControl('" & EncodeJsString(GrantRef) & "','" & EncodeJsString(GrantType) & "','" & UserId & "');", True)
        End If

        ' Redirects only when no update failed, so the error label is still visible when the page
        ' comes back.
        If saveFailed Then
            Exit Sub
        End If

        ' The return page is chosen from two inputs: with a NodalID in the session it goes to a
        ' nodal page, otherwise to home or MyDoc. In both cases FEV in the query string selects
        ' the second choice.
        If Not Session("NodalID") Is Nothing Then
            If IsNothing(Request.QueryString("FEV")) Then
                Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
            Else
                Response.Redirect("../MaxNodalDoc.aspx?FEV=ACT&Nodal_ID=" & Session("NodalID"))
            End If

        Else
            If IsNothing(Request.QueryString("FEV")) Then
                Response.Redirect("../home.aspx")
            Else
                Response.Redirect("../MyDoc.aspx?FEV=ACT")
            End If
        End If
    End Sub

    Protected Sub Page_Error(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Error
        ' Unhandled page errors, including the lock-check exception thrown in Page_Init, send the
        ' browser to the shared exception page.
        Response.Redirect("../External/Exception.aspx")
    End Sub

    Protected Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Leaves without saving, following the same return rules as a successful save. The pending
        ' edits stay in SharedValues.TempMMGrant until the next load replaces them.
        If Not Session("NodalID") Is Nothing Then
            If IsNothing(Request.QueryString("FEV")) Then
                Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
            Else
                Response.Redirect("../MaxNodalDoc.aspx?FEV=ACT&Nodal_ID=" & Session("NodalID"))
            End If
        Else
            If IsNothing(Request.QueryString("FEV")) Then
                Response.Redirect("../home.aspx")
            Else
                Response.Redirect("../MyDoc.aspx?FEV=ACT")
            End If
        End If
    End Sub
End Class
