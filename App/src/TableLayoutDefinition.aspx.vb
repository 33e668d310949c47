Imports BrateZo
Imports System.Data
Imports System.Web.UI.Page
Imports System
Imports System.Web.UI.WebControls
Imports System.Configuration
Imports System.Web.UI
Imports System.Web

Public Class Table_TableLayoutDefinition
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents hdnDisplayRow As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents lblTableDescription As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblError As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblMssgForGrid As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdTableLayout As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnLayoutSave As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnDisplay As Global.System.Web.UI.WebControls.Button
    Protected WithEvents grdDataTableContent As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents hdnRecordCount As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnExistValue As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected TableNo As Integer
    Private UserID As Integer
    Private Provider As String
    Private connection As String
    Private oPseudoTable As PseudoTables
    Private DtCol As DataTable
    Private _refreshState As Boolean
    Private _isRefresh As Boolean

#Region "PageLoad Event"
    ''' <summary>
    ''' Query string selects the mode. With Layout=1 and newgroup=1 the layout grid is rebuilt on
    ''' every request, postbacks included. With Layout=1 alone it is built only on the first load,
    ''' so later postbacks keep the grid the user edited. Without Layout=1 the page shows the
    ''' column-definition grid instead, rebuilt on every request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        ' The inline handler returns the result of the client function checkSelectRow, so a false
        ' result stops the browser from submitting the form for this button.
        btnSave.Attributes("OnClick") = "return checkSelectRow()"
        Dim dttable As New DataTable

        ' Registering the page type lets client script call the functions marked
        ' AjaxMethodAttribute below, which edit the layout held on SharedValues between postbacks.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Table_TableLayoutDefinition))
        UserID = CInt(Page.User.Identity.Name)
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        oPseudoTable = New PseudoTables(Provider, connection)

        If Request.QueryString("Layout") = "1" Then
            ' Layout mode reads the table number from TabNo; every other mode reads it from
            ' VTabNo.
            TableNo = CInt(IIf(Request.QueryString("TabNo") Is Nothing, "", CInt(Request.QueryString("TabNo").ToString())))
        Else
            TableNo = CInt(IIf(Request.QueryString("VTabNo") Is Nothing, "", CInt(Request.QueryString("VTabNo").ToString())))
        End If

        If Request.QueryString("Layout") = "1" And Request.QueryString("newgroup") = "1" Then
            DtCol = oPseudoTable.SelGroupNameTableLayout(TableNo)
            If SharedValues.SharedGroupNamedt Is Nothing Then
                SharedValues.SharedGroupNamedt = New DataTable
            End If
            If SharedValues.SharedTableLayoutdt Is Nothing Then
                SharedValues.SharedTableLayoutdt = New DataTable
            End If
            ' The "--Select--" row with value 0 is inserted at the top only while the shared group
            ' table is empty. Later loads reuse the stored copy, so the placeholder is not added
            ' twice. Its two cells are set by position, not by column name.
            If SharedValues.SharedGroupNamedt.Rows.Count = 0 Then
                Dim row As DataRow = DtCol.NewRow()
                row(0) = "--Select--"
                row(1) = 0
                DtCol.Rows.InsertAt(row, 0)
                SharedValues.SharedGroupNamedt = DtCol.Copy()
            End If

            ' The SelectedRow query value is handed to client script through this hidden field.
            hdnDisplayRow.Value = Request.QueryString("SelectedRow")
            LoadTableLAyout(TableNo)
            lblTableDescription.Text = "Table Layout Definition : " & TableNo & " (" & oPseudoTable.GetTableDescription(TableNo) & ")"
        Else
            If Request.QueryString("Layout") = "1" Then
                If Not Page.IsPostBack Then
                    DtCol = oPseudoTable.SelGroupNameTableLayout(TableNo)
                    If SharedValues.SharedGroupNamedt Is Nothing Then
                        SharedValues.SharedGroupNamedt = New DataTable
                    End If
                    If SharedValues.SharedTableLayoutdt Is Nothing Then
                        SharedValues.SharedTableLayoutdt = New DataTable
                    End If
                    If SharedValues.SharedGroupNamedt.Rows.Count = 0 Then
                        Dim row As DataRow = DtCol.NewRow()
                        row(0) = "--Select--"
                        row(1) = 0
                        DtCol.Rows.InsertAt(row, 0)
                        SharedValues.SharedGroupNamedt = DtCol.Copy()
                    End If

                    hdnDisplayRow.Value = Request.QueryString("SelectedRow")
                    LoadTableLAyout(TableNo)
                    lblTableDescription.Text = "Table Layout Definition : " & TableNo & " (" & oPseudoTable.GetTableDescription(TableNo) & ")"
                End If

            Else
                ' Non-layout mode rebinds the column-definition grid on every request, including
                ' postbacks.
                LoadAllColumnsDefinitionForTable(TableNo)
            End If
        End If
    End Sub
#End Region

#Region "Prevent browser refresh"

    ''' <summary>
    ''' Reverses SaveViewState: slot 0 is the base view state, and slot 1 is the flag written at the
    ''' last render. A match between that flag and the value held in session marks the request as a
    ''' resubmitted older page.
    ''' </summary>
    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        Dim myState() As Object = CType(savedState, Object())
        MyBase.LoadViewState(myState(0))
        _refreshState = Boolean.Parse(CStr(myState(1)))
        _isRefresh = (_refreshState = Session("__ISREFRESH"))
    End Sub

    ''' <summary>
    ''' Each render stores the current flag in session and writes its negation into the page. Trace:
    ''' first render stores False in session and True in the page. The next postback loads True,
    ''' which differs from the session value, so it is not a refresh; that render then stores True
    ''' in session and False in the page.
    ''' </summary>
    Protected Overrides Function SaveViewState() As Object
        Session("__ISREFRESH") = _refreshState
        Dim myState(2) As Object
        myState(0) = MyBase.SaveViewState()
        myState(1) = Not _refreshState
        Return myState
    End Function

#End Region

#Region "Load all columns definition for the table"
    ''' <summary>
    ''' Builds the grid of every column defined for the table and adds an existCol value per row: 1
    ''' if the column is already displayed, 0 if not.
    ''' </summary>
    Private Sub LoadAllColumnsDefinitionForTable(ByVal Table_No As Integer)
        Dim dttable As New DataTable
        Dim ar As Array
        Dim arSem As ArrayList
        Dim a As Integer

        dttable = oPseudoTable.GetAllColumnsDefinitionForTable(Table_No)
        dttable.Columns.Add("existCol")

        For i As Integer = 0 To dttable.Rows.Count - 1
            If Request.QueryString("VDisplay") <> "" Then
                arSem = New ArrayList
                ' VDisplay looks like "Displaying : A, B". Removing the prefix, splitting on
                ' commas and trimming gives {"A","B"}, so a COLUMN_NAME of B gets existCol 1 and C
                ' gets 0. With no VDisplay, every row gets 1.
                ar = Split(Request.QueryString("VDisplay").Replace("Displaying :", ""), ",")
                For a = 0 To ar.Length - 1
                    arSem.Add(Trim(ar(a)))
                Next
                If arSem.Contains(Trim(dttable.Rows(i)("COLUMN_NAME").ToString())) Then
                    dttable.Rows(i)("existCol") = 1
                Else
                    dttable.Rows(i)("existCol") = 0
                End If
            Else
                dttable.Rows(i)("existCol") = 1
            End If
        Next

        ' An empty result hides the grid content, shows the message and disables the HTML save
        ' button, so nothing can be submitted.
        If dttable.Rows.Count > 0 Then
            grdDataTableContent.DataSource = dttable
            grdDataTableContent.DataBind()
            lblMssgForGrid.Visible = False
            btnSave.Disabled = False
        Else
            lblMssgForGrid.Visible = True
            lblMssgForGrid.Text = "No columns definitions available for the table."
            btnSave.Disabled = True
        End If
    End Sub
#End Region

#Region "check Table Layout defined or not and assign to hidden field"
    ''' <summary>
    ''' Loads the stored layout from the database only while the shared layout table is empty. Edits
    ''' made through the Ajax methods therefore survive reloads until btnLayoutSave_Click clears the
    ''' table.
    ''' </summary>
    Private Sub LoadTableLAyout(ByVal Table_No As Integer)

        Dim dttable As New DataTable
        Dim exist As Boolean = False
        dttable = oPseudoTable.GetLoadTableLayout(Table_No)
        If SharedValues.SharedTableLayoutdt.Rows.Count = 0 Then
            SharedValues.SharedTableLayoutdt = dttable.Copy
        End If
        ' The row count goes to a hidden field so client script can read it.
        hdnRecordCount.Value = SharedValues.SharedTableLayoutdt.Rows.Count
        ' Fewer than two layout rows leaves the grid unbound and disables the layout save button.
        If SharedValues.SharedTableLayoutdt.Rows.Count >= 2 Then
            grdTableLayout.DataSource = SharedValues.SharedTableLayoutdt
            grdTableLayout.DataBind()
            lblMssgForGrid.Visible = False
            btnLayoutSave.Enabled = True
        Else
            lblMssgForGrid.Visible = True
            lblMssgForGrid.Text = "Error:Need at least 2 columns in table to define screen."
            btnLayoutSave.Enabled = False
        End If

    End Sub
#End Region

#Region "Save Table Layout"
    ''' <summary>
    ''' Walks the grid rows in order, reading the column name by cell position and the group and
    ''' prompt values from the controls in each row. Each call receives vSeqArray, and the whole
    ''' list is then passed to ExecuteTransactionsForDocApproveReview in one call, so nothing is
    ''' executed row by row.
    ''' </summary>
    Public Function SaveData() As Boolean
        Dim strColumnNo, strColumnName, strGroupNameId, strGroupName, strCellPromptOrder, strPromptOrder As String
        Dim cbo As DropDownList
        Dim intCounter As Integer
        Dim vSeqArray As New ArrayList
        Dim txtGroupNo As TextBox
        Dim txtPromptNo As TextBox

        For intCounter = 0 To grdTableLayout.Items.Count - 1
            strColumnNo = grdTableLayout.Items(intCounter).Cells(1).Text
            strColumnName = grdTableLayout.Items(intCounter).Cells(2).Text
            strCellPromptOrder = grdTableLayout.Items(intCounter).Cells(3).Text

            ' The group name comes from the dropdown's visible text, while the group number comes
            ' from the textbox that the Ajax methods keep in step.
            cbo = DirectCast(grdTableLayout.Items(intCounter).Cells(4).FindControl("drpDisplayGroup"), DropDownList)
            strGroupName = cbo.SelectedItem.Text

            txtGroupNo = DirectCast(grdTableLayout.Items(intCounter).Cells(5).FindControl("txtGroupNo"), TextBox)
            strGroupNameId = txtGroupNo.Text
            txtPromptNo = DirectCast(grdTableLayout.Items(intCounter).Cells(6).FindControl("txtPromptOrder"), TextBox)
            strPromptOrder = txtPromptNo.Text

            ' Only the last row passes True as the final argument. There, an empty group number
            ' queues just the delete, and a filled one queues the delete followed by the insert.
            If intCounter = grdTableLayout.Items.Count - 1 Then
                If strGroupNameId = "" Then
                    oPseudoTable.DELETE_MMTABLELAYOUT(vSeqArray, TableNo, strColumnName, True)
                Else
                    oPseudoTable.DELETE_MMTABLELAYOUT(vSeqArray, TableNo, strColumnName, False)
                    oPseudoTable.Insert_MMTABLELAYOUT(vSeqArray, TableNo, strColumnName, strGroupName, strGroupNameId, strPromptOrder, True)
                End If
            Else
                ' Every other row always queues a delete for its column. It queues an insert only
                ' when a group number was entered, so clearing the number drops that column from
                ' the layout.
                oPseudoTable.DELETE_MMTABLELAYOUT(vSeqArray, TableNo, strColumnName, False)
                If strGroupNameId <> "" Then
                    oPseudoTable.Insert_MMTABLELAYOUT(vSeqArray, TableNo, strColumnName, strGroupName, strGroupNameId, strPromptOrder, False)
                End If
            End If
        Next

        ' A return value of -1 from the transaction call is the only case that shows the error
        ' label.
        If oPseudoTable.ExecuteTransactionsForDocApproveReview(vSeqArray) = -1 Then
            lblError.Text = "Error while processing your request"
            lblError.Visible = True
        End If
    End Function
#End Region

#Region "Item Data Bound"
    ''' <summary>
    ''' Runs for each data row as the layout grid binds. It fills that row's group dropdown from the
    ''' shared group table and sets the initial values of the row's controls from the bound record.
    ''' </summary>
    Protected Sub grdTableLayout_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdTableLayout.ItemDataBound
        Dim dtGroupName As New DataTable
        Dim strGroupName, strGroupOrder, strPromptOrder As String
        If e.Item.ItemType <> ListItemType.Header And e.Item.ItemType <> ListItemType.Footer Then

            Dim ddlGroupName As DropDownList = DirectCast(e.Item.FindControl("drpDisplayGroup"), DropDownList)
            Dim txtGroupNo As TextBox = DirectCast(e.Item.FindControl("txtGroupNo"), TextBox)
            Dim txtPromptOrder As TextBox = DirectCast(e.Item.FindControl("txtPromptOrder"), TextBox)
            ddlGroupName.DataSource = SharedValues.SharedGroupNamedt
            ddlGroupName.DataTextField = "GROUP_NAME"
            ddlGroupName.DataValueField = "GROUP_ORDER"
            ddlGroupName.DataBind()

            If Not IsDBNull(DataBinder.Eval(e.Item.DataItem, "GROUP_NAME")) Then
                strGroupName = DataBinder.Eval(e.Item.DataItem, "GROUP_NAME")
                ' The option is matched by text, not value. If the stored group name is absent
                ' from the list, no option is selected by this code.
                Dim optDefault As ListItem = ddlGroupName.Items.FindByText(strGroupName)
                If Not optDefault Is Nothing Then
                    optDefault.Selected = True
                End If
            End If
            If Not IsDBNull(DataBinder.Eval(e.Item.DataItem, "GROUP_ORDER")) Then
                strGroupOrder = DataBinder.Eval(e.Item.DataItem, "GROUP_ORDER")
                ' The string is converted for a numeric comparison, so an order of 0 shows as an
                ' empty box and 2 shows as "2". A DBNull value leaves the box untouched.
                If strGroupOrder > 0.0 Then
                    txtGroupNo.Text = strGroupOrder
                Else
                    txtGroupNo.Text = ""
                End If
            End If
            If Not IsDBNull(DataBinder.Eval(e.Item.DataItem, "PROMPT_ORDER")) Then
                strPromptOrder = DataBinder.Eval(e.Item.DataItem, "PROMPT_ORDER")
                If strPromptOrder > 0.0 Then
                    txtPromptOrder.Text = strPromptOrder
                Else
                    txtPromptOrder.Text = ""
                End If

            End If
        End If

    End Sub
#End Region

#Region "Error Handling"
    ''' <summary>
    ''' Any unhandled error on this page sends the browser to the shared exception page instead of
    ''' showing the error.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
#End Region

#Region "Update SharedTable Layout"
    ''' <summary>
    ''' Called from client script when a group is given a new order. It first checks that no row
    ''' with a different group name already uses that order.
    ''' </summary>
    <AjaxPro.AjaxMethodAttribute()> _
    Public Function Ajax_UpdateSharedTable(ByVal ColumnName As String, ByVal Groupname As String, ByVal Grouporder As String) As String
        Dim exist As Boolean = False


        For GrpOrd As Integer = 0 To SharedValues.SharedTableLayoutdt.Rows.Count - 1
            If Not IsDBNull(SharedValues.SharedTableLayoutdt.Rows(GrpOrd)("GROUP_ORDER")) And Not IsDBNull(SharedValues.SharedTableLayoutdt.Rows(GrpOrd)("GROUP_NAME")) Then
                ' Trace: rows hold group A with order 1 and group B with order 2. Calling with
                ' ("B","1") finds A holding order 1, so nothing changes and the client gets "0".
                ' Calling with ("B","3") finds no conflict, so both shared tables update B to 3
                ' and the client gets "1".
                If Not SharedValues.SharedTableLayoutdt.Rows(GrpOrd)("GROUP_NAME").ToString() = Groupname And SharedValues.SharedTableLayoutdt.Rows(GrpOrd)("GROUP_ORDER") = Grouporder Then
                    exist = True
                End If
            End If
        Next

        ' The new order is written to every layout row in the group and also to the group list
        ' that feeds the dropdowns, so rebinding shows the same order in both places.
        If exist = False Then
            For GrpRow As Integer = 0 To SharedValues.SharedTableLayoutdt.Rows.Count - 1
                If SharedValues.SharedTableLayoutdt.Rows(GrpRow)("GROUP_NAME").ToString() = Groupname Then

                    SharedValues.SharedTableLayoutdt.Rows(GrpRow)("GROUP_ORDER") = Grouporder
                End If
            Next
            SharedValues.SharedTableLayoutdt.AcceptChanges()
            For GrpRow As Integer = 0 To SharedValues.SharedGroupNamedt.Rows.Count - 1
                If SharedValues.SharedGroupNamedt.Rows(GrpRow)("GROUP_NAME").ToString() = Groupname Then

                    SharedValues.SharedGroupNamedt.Rows(GrpRow)("GROUP_ORDER") = Grouporder
                End If
            Next
            SharedValues.SharedGroupNamedt.AcceptChanges()
            ' The declared return type is String, so the client receives "1" for an applied change
            ' and "0" for a rejected one.
            Return 1
        Else
            Return 0
        End If
    End Function
#End Region

#Region "Update PromptNo"
    ''' <summary>
    ''' Rejects a prompt number that another column in the same group already uses. Trace: column X
    ''' has group 1 and prompt 2. Calling with (Y,"1","2") returns "0". Calling with (Y,"1","3")
    ''' sets Y's prompt to 3 and returns "1".
    ''' </summary>
    <AjaxPro.AjaxMethodAttribute()> _
    Public Function Ajax_UpdatePromptNo(ByVal ColumnName As String, ByVal GroupOrder As String, ByVal PromptNo As String) As String

        Dim exist As Boolean = False

        For PromptOrd As Integer = 0 To SharedValues.SharedTableLayoutdt.Rows.Count - 1
            If Not IsDBNull(SharedValues.SharedTableLayoutdt.Rows(PromptOrd)("GROUP_ORDER")) And Not IsDBNull(SharedValues.SharedTableLayoutdt.Rows(PromptOrd)("PROMPT_ORDER")) Then
                ' The current column is excluded, so resubmitting its own existing prompt number
                ' does not count as a conflict.
                If SharedValues.SharedTableLayoutdt.Rows(PromptOrd)("GROUP_ORDER") = GroupOrder And _
                SharedValues.SharedTableLayoutdt.Rows(PromptOrd)("PROMPT_ORDER") = PromptNo And _
                Not SharedValues.SharedTableLayoutdt.Rows(PromptOrd)("COLUMN_NAME").ToString() = ColumnName Then
                    exist = True
                End If
            End If
        Next

        If exist = False Then
            ' Only the first row with the matching column name is updated, because the loop exits
            ' as soon as it finds one.
            For PromptOrder As Integer = 0 To SharedValues.SharedTableLayoutdt.Rows.Count - 1
                If SharedValues.SharedTableLayoutdt.Rows(PromptOrder)("COLUMN_NAME").ToString() = ColumnName Then
                    SharedValues.SharedTableLayoutdt.Rows(PromptOrder)("PROMPT_ORDER") = PromptNo
                    Exit For
                End If
            Next
            SharedValues.SharedTableLayoutdt.AcceptChanges()
            Return 1
        Else
            Return 0
        End If
    End Function
#End Region

#Region "Update Group Name"
    ''' <summary>
    ''' Moves a column to a group by writing both name and order on the first matching row. It makes
    ''' no conflict check and always returns 0.
    ''' </summary>
    <AjaxPro.AjaxMethodAttribute()> _
    Public Function Ajax_UpdateGroup(ByVal ColumnName As String, ByVal GroupName As String, ByVal GroupOrder As String) As String
        For GroupOrd As Integer = 0 To SharedValues.SharedTableLayoutdt.Rows.Count - 1
            If SharedValues.SharedTableLayoutdt.Rows(GroupOrd)("COLUMN_NAME").ToString() = ColumnName Then
                SharedValues.SharedTableLayoutdt.Rows(GroupOrd)("GROUP_NAME") = GroupName
                SharedValues.SharedTableLayoutdt.Rows(GroupOrd)("GROUP_ORDER") = GroupOrder
                Exit For
            End If
        Next
        SharedValues.SharedTableLayoutdt.AcceptChanges()
        Return 0
    End Function
#End Region

#Region "Save Table Layout defined And close The screen"
    ''' <summary>
    ''' After saving, both shared tables are disposed and replaced with empty ones. The next visit
    ''' then reloads the layout from the database and adds the "--Select--" row again. A startup
    ''' script then closes the window.
    ''' </summary>
    Protected Sub btnLayoutSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLayoutSave.Click
        SaveData()
        SharedValues.SharedGroupNamedt.Dispose()
        SharedValues.SharedGroupNamedt = New DataTable
        SharedValues.SharedTableLayoutdt.Dispose()
        SharedValues.SharedTableLayoutdt = New DataTable
        Dim cs As ClientScriptManager = Page.ClientScript
        ' The key check keeps the close script from being registered twice during one request.
        If (Not cs.IsStartupScriptRegistered(Me.GetType, "closeme")) Then
            cs.RegisterStartupScript(Me.GetType, "closeme", "javascript:window.close();", True)
        End If
    End Sub
#End Region

#Region "on Display Click Open DisplayLayOut screen"
    Protected Sub btnDisplay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDisplay.Click
        ' The preview window script is registered only while the session value last stored by
        ' SaveViewState is False. The table number is passed to DisplayLayout.aspx in the query
        ' string.
        If Session("__ISREFRESH") = False Then
            Dim cs As ClientScriptManager = Page.ClientScript
            If (Not cs.IsStartupScriptRegistered(Me.GetType, "OpenDisplayPage")) Then
                cs.RegisterStartupScript(Me.GetType, "OpenDisplayPage", "javascript:window.open('DisplayLayout.aspx?TableNo=" & TableNo & "','DataSheetDataEntryPreview','height=500,width=800,resizable=no');", True)
            End If
        End If
    End Sub
#End Region

End Class
