Imports System.Data
Imports System.Configuration
Imports BrateZo
Imports MM_CommonFunctions
Imports MM_AUDIT

Partial Class Table_AddNewTableDefinition
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' These data-access helpers are built in Page_Load on every request from the Provider and
    ''' ConnectionString app settings. Every click handler below uses them, which works because Load
    ''' runs before postback events.
    ''' </summary>
    Private oTables As PseudoTables
    Private oCommonFunction As CommonFunctions
    Private oUsers As MM_User.User
    Private oAudit As Audit
    Dim Provider As String
    Dim connection As String
    ''' <summary>
    ''' Dtable is scratch space shared by FillActiveUsers, PopulateExistingData and fillNode, each
    ''' overwriting it. oldDtable holds the stored definition row read just before an update, for
    ''' the change list and the owner-alert text.
    ''' </summary>
    Dim Dtable, oldDtable As DataTable
    ''' <summary>
    ''' Set from the RefNo query string; when RefNo is absent the string-to-integer conversion
    ''' yields 0, which is what new tables carry until an insert returns an id.
    ''' </summary>
    Protected TableId As Integer
    Dim UserId As String
    Dim TotalCount As String
    ''' <summary>
    ''' Holds the table's alert rows, rewritten in memory to the new owner during a save and passed
    ''' to UpdateOwnerforAlert once the update reports success.
    ''' </summary>
    Dim Get_OldOwner_Alert_Information As New DataTable
    ''' <summary>
    ''' Holds the result of Update_MMTableDef; a value above zero triggers the owner-alert transfer.
    ''' On the insert path it is never assigned and stays 0.
    ''' </summary>
    Dim ownerchange_status As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        UserId = Page.User.Identity.Name
        Provider = ConfigurationManager.AppSettings("Provider")
        connection = ConfigurationManager.AppSettings("ConnectionString")
        oCommonFunction = New CommonFunctions(Provider, connection)
        oAudit = New Audit(Provider, connection)
        oTables = New PseudoTables(Provider, connection)
        oUsers = New MM_User.User(Provider, connection)
        ' Read on every request, so each click handler that runs after Load already has TableId.
        TableId = Request.QueryString("RefNo")
        ' Hidden on every request; only the first-visit branch below can show it, so after any
        ' postback the button stays hidden.
        BtnDelete.Visible = False

        'Make sure we only populate data on a first visit
        If Page.IsPostBack = False Then
            'fill the active users in the owner dropdown
            FillActiveUsers()
            CheckForOfficeAssambly()
            ' Check if we are working with a new/existing table
            drpDataTimePeriod.Attributes.Add("onChange", "JavaScript:ShowHideReviewPeriod();")
            drpType.Attributes.Add("onChange", "JavaScript:ShowButtonsOnConnection();")
            drpNode.Attributes.Add("onChange", "JavaScript:ValidateNode();")

            Dim UserAccessLevel As String


            'Check if we are working with a new/existing table
            If Request.QueryString("RefNo") <> "" Then
                TableId = Request.QueryString("RefNo")
                ' The delete button is shown only when this call returns True and
                ' CheckTableIfAnyRecordExists returns False; in every other case it stays hidden
                ' and only gets inert mouse handlers.
                If oCommonFunction.Delete_DISPLAY_CONDITION(CStr(TableId), "T", UserId) Then
                    Dim BoolStatus As Boolean = oCommonFunction.CheckTableIfAnyRecordExists(TableId)
                    If BoolStatus Then
                        BtnDelete.Attributes.Add("onMouseOver", "javascript:this.style.cursor='default';")
                        BtnDelete.Attributes.Add("onMousedown", "javascript:this.disabled='true';")
                        BtnDelete.Attributes.Add("onMouseup", "javascript:this.disabled='false';")
                        BtnDelete.Visible = False
                    Else
                        BtnDelete.Attributes.Add("onMouseOver", "javascript:this.style.cursor='Hand';")
                        ' If the user cancels the confirm dialog the handler returns false and no
                        ' postback happens.
                        BtnDelete.Attributes.Add("OnClick", "javascript:return confirm('Are you Sure you want to delete this Table?');")
                        BtnDelete.Visible = True
                    End If

                Else
                    BtnDelete.Attributes.Add("onMouseOver", "javascript:this.style.cursor='default';")
                    BtnDelete.Attributes.Add("onMousedown", "javascript:this.disabled='true';")
                    BtnDelete.Attributes.Add("onMouseup", "javascript:this.disabled='false';")
                    BtnDelete.Visible = False

                End If
                ' The same button then updates instead of inserting, because btnSave_Click
                ' branches on RefNo.
                btnSave.Text = "Update"
                lblWindowTitle.Text = "Data Table Definition : " & CStr(TableId)
                hdntblid.Value = CType(TableId, String)
                'on existing table.. fill the data.
                PopulateExistingData(TableId)
            Else
                Dim UserName As String = oTables.GetUserName(User.Identity.Name)
                ' The creation label uses the server clock with unpadded parts, so a minute of 7
                ' prints as 7, not 07.
                lblCreationDesc.Text = "Created By:" + UserName + " on " + Now.Day.ToString + "/" + Now.Month.ToString + "/" + Now.Year.ToString + " at " + (Now.Hour.ToString + ":" + Now.Minute.ToString + ":" + Now.Second.ToString)


            End If
            'fill the nodes in the dropdown
            fillNode()
            ' Individual grants on the table are checked first. For a new table TableId is 0 here.
            UserAccessLevel = oCommonFunction.GET_GRANT_FOR_NODE(TableId, "D", TableId)
            ' An empty result means no individual grant, so the next line falls back to the user's
            ' grant level on the node that GET_NODENO_FOR_TABLE finds for the table.
            If UserAccessLevel <> "" Then
                'usr has individual grants for this table override node grants
            Else
                UserAccessLevel = oCommonFunction.GET_GRANTLAVEL_FOR_NODE(oCommonFunction.GET_NODENO_FOR_TABLE(TableId), UserId)
            End If

            ' Only level "V" removes the save and content buttons; any other level, including an
            ' empty one, leaves them visible.
            If UserAccessLevel = "V" Then
                btnSave.Visible = False
                btnContent.Visible = False
            End If
        End If

        ' Runs on postbacks too, so the time period stays locked for as long as an existing table
        ' is being edited.
        If Request.QueryString("RefNo") <> "" Then
            drpDataTimePeriod.Enabled = False
        Else
            drpDataTimePeriod.Enabled = True
        End If

    End Sub

    'sets variables for insertion into sql and call the generic insert/update statement in oTables
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal E As System.EventArgs) Handles btnSave.Click
        ' Stays Nothing unless the hidden field holds text; CDate parses the value that
        ' PopulateExistingData wrote with ToString, using the current culture.
        Dim LastRefreshTime As Object = Nothing
        Dim AuditStatus As Integer = 0
        Dim i As Integer
        Dim strchange As String
        Dim Nodechangedetail As String
        'Ensure a time to use
        If hdnLASTREFRESHTIME.Value.Length > 0 Then
            LastRefreshTime = CDate(hdnLASTREFRESHTIME.Value)
        End If
        ' A RefNo means an update of an existing definition; without it a new definition is
        ' inserted.
        If Request.QueryString("RefNo") <> "" Then
            TableId = Request.QueryString("RefNo")
            strchange = ""
            ' Rows(0) assumes the stored definition still exists; an empty result throws here.
            oldDtable = oTables.Select_Column_MMTableDef(TableId)
            ' Each differing field appends "Label from 'old' to 'new', ", e.g. a description
            ' changed from Stock to Stores adds "Description from 'Stock' to 'Stores', ". ToString
            ' turns DBNull into an empty string, so a null column matches an empty input and adds
            ' nothing.
            If txtDescription.Text <> oldDtable.Rows(0).Item("TABLE_NAME").ToString Then

                strchange = String.Concat(strchange, "Description from '", oldDtable.Rows(0).Item("TABLE_NAME").ToString, "' to '", txtDescription.Text, "', ")

            End If
            If txtSynopsis.Text <> oldDtable.Rows(0).Item("SYNOPSIS").ToString Then
                strchange = String.Concat(strchange, "Synopsis from '", oldDtable.Rows(0).Item("SYNOPSIS").ToString, "' to '", txtSynopsis.Text, "', ")
            End If
            If drpRecordType.SelectedValue <> oldDtable.Rows(0).Item("MULTI_REC").ToString Then
                strchange = String.Concat(strchange, "Record Type from '", oldDtable.Rows(0).Item("MULTI_REC").ToString, "' to '", drpRecordType.SelectedValue, "', ")
            End If
            If drpShareStatus.SelectedValue <> oldDtable.Rows(0).Item("SHARABLE").ToString Then
                strchange = String.Concat(strchange, "Share from '", oldDtable.Rows(0).Item("SHARABLE").ToString, "' to '", drpShareStatus.SelectedValue, "', ")
            End If
            ' List values are compared as text against the stored column's ToString, so a stored
            ' node 14 matches a selected "14" and adds nothing.
            If drpNode.SelectedValue <> oldDtable.Rows(0).Item("NODE_NO").ToString Then
                strchange = String.Concat(strchange, "Node from '", oldDtable.Rows(0).Item("NODE_NO").ToString, "' to '", drpNode.SelectedValue, "', ")
            End If

            If drpDataEditMode.SelectedValue <> oldDtable.Rows(0).Item("EDIT_TYPE").ToString Then
                strchange = String.Concat(strchange, "Edit Mode from '", oldDtable.Rows(0).Item("EDIT_TYPE").ToString, "' to '", drpDataEditMode.SelectedValue, "', ")
            End If

            If hdnDATACONNECTPARAM.Value <> oldDtable.Rows(0).Item("DATA_CONNECT_PARAM").ToString Then
                strchange = String.Concat(strchange, "External Connect Param. from '", oldDtable.Rows(0).Item("DATA_CONNECT_PARAM").ToString, "' to '", hdnDATACONNECTPARAM.Value, "', ")
            End If

            If hdnDATACONNECTSELECT.Value <> oldDtable.Rows(0).Item("DATA_CONNECT_SELECT").ToString Then
                strchange = String.Concat(strchange, "External Connect select from '", oldDtable.Rows(0).Item("DATA_CONNECT_SELECT").ToString, "' to '", hdnDATACONNECTSELECT.Value, "', ")
            End If

            If hdnDATACONNECTREFRESHTIME.Value <> oldDtable.Rows(0).Item("DATA_CONNECT_REFRESH_TIME").ToString Then
                strchange = String.Concat(strchange, "External refresh time from '", oldDtable.Rows(0).Item("DATA_CONNECT_REFRESH_TIME").ToString, "' to '", hdnDATACONNECTREFRESHTIME.Value, "', ")
            End If

            If hdnDATACONNECTREFRESHTYPE.Value <> oldDtable.Rows(0).Item("DATA_CONNECT_REFRESH_TYPE").ToString Then
                strchange = String.Concat(strchange, "External refresh type from '", oldDtable.Rows(0).Item("DATA_CONNECT_REFRESH_TYPE").ToString, "' to '", hdnDATACONNECTREFRESHTYPE.Value, "', ")
            End If

            If drpDataTimePeriod.SelectedValue <> oldDtable.Rows(0).Item("TIME_PERIOD").ToString Then
                strchange = String.Concat(strchange, "Time period from '", oldDtable.Rows(0).Item("TIME_PERIOD").ToString, "' to '", drpDataTimePeriod.SelectedValue, "', ")

            End If

            If drpStartYear.SelectedValue <> oldDtable.Rows(0).Item("TIME_PERIOD_YEAR_START").ToString Then
                strchange = String.Concat(strchange, "Year start from '", oldDtable.Rows(0).Item("TIME_PERIOD_YEAR_START").ToString, "' to '", drpStartYear.SelectedValue, "', ")

            End If

            If drpActiveStatus.SelectedValue <> oldDtable.Rows(0).Item("ACTIVE").ToString Then
                strchange = String.Concat(strchange, "Active from '", oldDtable.Rows(0).Item("ACTIVE").ToString, "' to '", drpActiveStatus.SelectedValue, "', ")

            End If

            If drpOwner.SelectedValue <> oldDtable.Rows(0).Item("TABLE_OWNER").ToString Then
                strchange = String.Concat(strchange, "Owner from '", oldDtable.Rows(0).Item("TABLE_OWNER").ToString, "' to '", drpOwner.SelectedValue, "', ")

            End If

            If hdnReviewPeriod.Value <> oldDtable.Rows(0).Item("DEFAULT_REVIEW").ToString Then
                strchange = String.Concat(strchange, "Review from '", oldDtable.Rows(0).Item("DEFAULT_REVIEW").ToString, "' to '", hdnReviewPeriod.Value, "', ")

            End If

            ' On an owner change the table's alert rows are loaded and rewritten in memory to the
            ' new owner with a fresh create date; AcceptChanges then marks the edited rows as
            ' unchanged.
            If oldDtable.Rows(0).Item("TABLE_OWNER") <> drpOwner.SelectedValue Then

                Get_OldOwner_Alert_Information = oCommonFunction.Select_Alert_Information(UserId, TableId, "T")
                For i = 0 To Get_OldOwner_Alert_Information.Rows.Count - 1
                    Get_OldOwner_Alert_Information.Rows(i)("USER_ID") = drpOwner.SelectedValue
                    Get_OldOwner_Alert_Information.Rows(i)("CREATE_DATE") = Now()
                Next

                ' Accept the changes to the data table
                Get_OldOwner_Alert_Information.AcceptChanges()
            End If

            ' Empty inputs become Nothing through IIf, drpType's "Null" sentinel becomes Nothing,
            ' and the start year is sent only for period "Y". Here the review value is sent
            ' whenever any time period is selected. IIf evaluates both branches before choosing
            ' one.
            ownerchange_status = oTables.Update_MMTableDef(TableId, txtDescription.Text, IIf(txtSynopsis.Text.Length > 0, txtSynopsis.Text, Nothing), drpRecordType.SelectedValue, drpShareStatus.SelectedValue, IIf(drpNode.SelectedValue <> "", drpNode.SelectedValue, Nothing), drpDataEditMode.SelectedValue, IIf(drpType.SelectedValue = "Null", Nothing, drpType.SelectedValue), IIf(hdnDATACONNECTPARAM.Value.Length > 0, hdnDATACONNECTPARAM.Value, Nothing), IIf(hdnDATACONNECTSELECT.Value.Length > 0, hdnDATACONNECTSELECT.Value, Nothing), IIf(hdnDATACONNECTREFRESHTIME.Value.Length > 0, hdnDATACONNECTREFRESHTIME.Value, Nothing), LastRefreshTime, IIf(hdnDATACONNECTREFRESHTYPE.Value.Length > 0, hdnDATACONNECTREFRESHTYPE.Value, Nothing), drpDataTimePeriod.SelectedValue, IIf(drpDataTimePeriod.SelectedValue = "Y", drpStartYear.SelectedValue, Nothing), drpActiveStatus.SelectedValue, drpOwner.SelectedValue, IIf(drpDataTimePeriod.SelectedValue.Length > 0, hdnReviewPeriod.Value, Nothing))
            ' The amendment audit is written even when nothing changed, in which case the change
            ' list is empty.
            AuditStatus = oAudit.INSERT_AUDIT(UserId, Now(), "T", TableId, "Table " + CStr(TableId) & " (" & txtDescription.Text & ") amended - changed are: " & strchange, "", "", "", "A")
            'To Populate the existing values
            PopulateExistingData(TableId)
        Else
            ' Both inserts pass the current time as last refresh and as creation time; they differ
            ' only in the connection type, Nothing for "Null" or the selected code.
            If drpType.SelectedValue = "Null" Then
                TableId = oTables.Insert_MMTableDef(txtDescription.Text, IIf(txtSynopsis.Text.Length > 0, txtSynopsis.Text, Nothing), drpRecordType.SelectedValue, drpShareStatus.SelectedValue, IIf(drpNode.SelectedValue <> "", drpNode.SelectedValue, Nothing), drpDataEditMode.SelectedValue, IIf(drpType.SelectedValue = "Null", Nothing, drpType.SelectedValue), IIf(hdnDATACONNECTPARAM.Value.Length > 0, hdnDATACONNECTPARAM.Value, Nothing), IIf(hdnDATACONNECTSELECT.Value.Length > 0, hdnDATACONNECTSELECT.Value, Nothing), IIf(hdnDATACONNECTREFRESHTIME.Value.Length > 0, hdnDATACONNECTREFRESHTIME.Value, Nothing), Now, IIf(hdnDATACONNECTREFRESHTYPE.Value.Length > 0, hdnDATACONNECTREFRESHTYPE.Value, Nothing), drpDataTimePeriod.SelectedValue, IIf(drpDataTimePeriod.SelectedValue = "Y", drpStartYear.SelectedValue, Nothing), drpActiveStatus.SelectedValue, Now, User.Identity.Name, drpOwner.SelectedValue, IIf(drpDataTimePeriod.SelectedValue.Length > 0, hdnReviewPeriod.Value, Nothing), Nothing, Nothing)
            Else
                TableId = oTables.Insert_MMTableDef(txtDescription.Text, IIf(txtSynopsis.Text.Length > 0, txtSynopsis.Text, Nothing), drpRecordType.SelectedValue, drpShareStatus.SelectedValue, IIf(drpNode.SelectedValue <> "", drpNode.SelectedValue, Nothing), drpDataEditMode.SelectedValue, drpType.SelectedValue, IIf(hdnDATACONNECTPARAM.Value.Length > 0, hdnDATACONNECTPARAM.Value, Nothing), IIf(hdnDATACONNECTSELECT.Value.Length > 0, hdnDATACONNECTSELECT.Value, Nothing), IIf(hdnDATACONNECTREFRESHTIME.Value.Length > 0, hdnDATACONNECTREFRESHTIME.Value, Nothing), Now, IIf(hdnDATACONNECTREFRESHTYPE.Value.Length > 0, hdnDATACONNECTREFRESHTYPE.Value, Nothing), drpDataTimePeriod.SelectedValue, IIf(drpDataTimePeriod.SelectedValue = "Y", drpStartYear.SelectedValue, Nothing), drpActiveStatus.SelectedValue, Now, User.Identity.Name, drpOwner.SelectedValue, IIf(drpDataTimePeriod.SelectedValue.Length > 0, hdnReviewPeriod.Value, Nothing), Nothing, Nothing)
            End If
            ' The creation audit uses id "0" and is written before the returned TableId is
            ' checked.
            AuditStatus = oAudit.INSERT_AUDIT(UserId, Now(), "T", CStr(0), "Table " + txtDescription.Text + " created", "", "", "", "C")
            ' -1 is treated as a failed insert: no owner alert is sent and no redirect happens, so
            ' the page renders again.
            If TableId <> -1 Then
                ' The chosen owner is alerted only when it is not the current user.
                If UserId <> drpOwner.SelectedValue Then
                    Nodechangedetail = ""
                    ' For example, id 12 with description Stock gives "You have been set to
                    ' control table (12) – 'Stock'".
                    Nodechangedetail = "You have been set to control table (" & CStr(TableId) & ") – '" & txtDescription.Text.ToString.Trim & "'"
                    oCommonFunction.InsertNewAlert(CStr(TableId), "I", drpOwner.SelectedValue, Nodechangedetail, Nothing)

                End If

                ' Response.Redirect ends the request here, so a successful insert never reaches
                ' the owner-transfer step below.
                If Not Session("NodalID") Is Nothing Then
                    Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
                Else
                    Response.Redirect("../home.aspx")
                End If

            End If
        End If
        ' Runs only after an update that reported a positive status. The rewritten alert rows go
        ' to UpdateOwnerforAlert, which needs the login name to convert to an integer through
        ' CInt, and the new owner is alerted using the stored table name.
        If Request.QueryString("RefNo") <> "" And ownerchange_status > 0 Then
            oCommonFunction.UpdateOwnerforAlert(CStr(TableId), CInt(UserId), Get_OldOwner_Alert_Information)
            Nodechangedetail = ""
            Nodechangedetail = "You have been set to control table (" & CStr(TableId) & ") – '" & oldDtable.Rows(0).Item("TABLE_NAME").ToString & "'"
            oCommonFunction.InsertNewAlert(CStr(TableId), "I", drpOwner.SelectedValue, Nodechangedetail, Nothing)
        End If
        ' Every update ends with a redirect, to the nodal display when the session holds NodalID
        ' and otherwise to the home page.
        If Request.QueryString("RefNo") <> "" Then
            If Not Session("NodalID") Is Nothing Then
                Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
            Else
                Response.Redirect("../home.aspx")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Binds the active users to the owner list and selects the current user; if that user is not
    ''' in the bound list, the SelectedValue assignment throws.
    ''' </summary>
    Private Sub FillActiveUsers()
        'get the users for nodes with no owner yet. 
        Dtable = oUsers.GetActiveUsers()
        drpOwner.DataSource = Dtable
        drpOwner.DataTextField = "USER_NAME"
        drpOwner.DataValueField = "User_ID"
        drpOwner.DataBind()
        'add a default
        drpOwner.SelectedValue = User.Identity.Name
    End Sub

    ''' <summary>
    ''' Fills the form from the stored definition. Rows(0) assumes one row, and each column is
    ''' copied only when it is not DBNull, so a null column leaves the control's current value.
    ''' </summary>
    Private Sub PopulateExistingData(ByVal TableId As Integer)
        'Populates a screen with existing data for table
        '----------------------------------------------
        Dim sMessage As String = ""
        Dim sDataCount As String
        Dim sMetaCount As String

        Dtable = oTables.Select_Column_MMTableDef(TableId)

        If Not IsDBNull(Dtable.Rows(0).Item("TABLE_NAME")) Then
            txtDescription.Text = Dtable.Rows(0).Item("TABLE_NAME")
        End If

        If Not IsDBNull(Dtable.Rows(0).Item("MULTI_REC")) Then
            drpRecordType.SelectedValue = Dtable.Rows(0).Item("MULTI_REC")
        End If
        If Not IsDBNull(Dtable.Rows(0).Item("SYNOPSIS")) Then
            txtSynopsis.Text = Dtable.Rows(0).Item("SYNOPSIS")
        End If
        If Not IsDBNull(Dtable.Rows(0).Item("SHARABLE")) Then
            drpShareStatus.SelectedValue = Dtable.Rows(0).Item("SHARABLE")
        End If
        If Not IsDBNull(Dtable.Rows(0).Item("EDIT_TYPE")) Then
            drpDataEditMode.SelectedValue = Dtable.Rows(0).Item("EDIT_TYPE")
        End If
        ' Connection codes O, P and S set both drpType and hdnTxtButton and start the status
        ' message; any other code selects "Null" and leaves hdnTxtButton as it was.
        If Not IsDBNull(Dtable.Rows(0).Item("DATA_CONNECT_TYPE")) Then
            If Dtable.Rows(0).Item("DATA_CONNECT_TYPE") = "O" Then
                drpType.SelectedValue = "O"
                hdnTxtButton.Value = "O"
                ' The table name is HTML-encoded because the message ends up in InnerHtml.
                sMessage = "External ODBC set to " & Server.HtmlEncode(Dtable.Rows(0).Item("TABLE_NAME").ToString)
            ElseIf Dtable.Rows(0).Item("DATA_CONNECT_TYPE") = "P" Then
                hdnTxtButton.Value = "P"
                drpType.SelectedValue = "P"
                sMessage = "External Project set to " & Server.HtmlEncode(Dtable.Rows(0).Item("TABLE_NAME").ToString)
            ElseIf Dtable.Rows(0).Item("DATA_CONNECT_TYPE") = "S" Then
                drpType.SelectedValue = "S"
                hdnTxtButton.Value = "S"
                sMessage = "External Excel set to " & Server.HtmlEncode(Dtable.Rows(0).Item("TABLE_NAME").ToString)
            Else
                drpType.SelectedValue = "Null"
            End If
        End If
        If Not IsDBNull(Dtable.Rows(0).Item("DATA_CONNECT_PARAM")) Then
            hdnDATACONNECTPARAM.Value = Dtable.Rows(0).Item("DATA_CONNECT_PARAM")
        End If
        If Not IsDBNull(Dtable.Rows(0).Item("DATA_CONNECT_SELECT")) Then
            hdnDATACONNECTSELECT.Value = Dtable.Rows(0).Item("DATA_CONNECT_SELECT")
        End If
        If Not IsDBNull(Dtable.Rows(0).Item("DATA_CONNECT_REFRESH_TIME")) Then
            hdnDATACONNECTREFRESHTIME.Value = Dtable.Rows(0).Item("DATA_CONNECT_REFRESH_TIME")
            ' Refresh details are appended only when a connection message was started, which
            ' happens only for codes O, P and S.
            If sMessage <> "" Then
                sMessage = sMessage & ", refresh every " & Dtable.Rows(0).Item("DATA_CONNECT_REFRESH_TIME") & " minutes."
            End If
        End If
        If Not IsDBNull(Dtable.Rows(0).Item("DATA_CONNECT_LAST_REFRESH")) Then
            ' The save handlers parse this text back with CDate.
            hdnLASTREFRESHTIME.Value = Dtable.Rows(0).Item("DATA_CONNECT_LAST_REFRESH").ToString
            If sMessage <> "" Then

                Dim strDate As String
                strDate = (CStr(Dtable.Rows(0).Item("DATA_CONNECT_LAST_REFRESH")))
                ' Appended with no separator, e.g. "External ODBC set to Sales, refresh every 30
                ' minutes.Last refresh on " followed by the date as dd/MM/yyyy and the time as
                ' HH:mm tt.
                sMessage = sMessage + "Last refresh on " & Format(CType(strDate, Date), "dd/MM/yyyy") & " at " & Format(CDate(strDate), "HH:mm tt")
            End If
        End If

        If Not IsDBNull(Dtable.Rows(0).Item("DATA_CONNECT_REFRESH_TYPE")) Then
            hdnDATACONNECTREFRESHTYPE.Value = Dtable.Rows(0).Item("DATA_CONNECT_REFRESH_TYPE")
        End If

        If sMessage <> "" Then
            divDataConnection.InnerHtml = sMessage
        End If


        If Not IsDBNull(Dtable.Rows(0).Item("TIME_PERIOD")) Then
            drpDataTimePeriod.SelectedValue = Dtable.Rows(0).Item("TIME_PERIOD")
        End If

        If Not IsDBNull(Dtable.Rows(0).Item("TIME_PERIOD_YEAR_START")) Then
            drpStartYear.SelectedValue = Dtable.Rows(0).Item("TIME_PERIOD_YEAR_START")
        End If
        If Not IsDBNull(Dtable.Rows(0).Item("ACTIVE")) Then
            drpActiveStatus.SelectedValue = Dtable.Rows(0).Item("ACTIVE")
        End If
        If Not IsDBNull(Dtable.Rows(0).Item("TABLE_OWNER")) Then
            ' drpOwner is already bound by FillActiveUsers, so a stored owner that is not among
            ' the active users makes this assignment throw.
            drpOwner.SelectedValue = Dtable.Rows(0).Item("TABLE_OWNER")
        End If

        If Not IsDBNull(Dtable.Rows(0).Item("DEFAULT_REVIEW")) Then
            ' The review period goes to the visible box and to the hidden field; the save handlers
            ' read only the hidden field.
            txtDefaultReviewPeriod.Text = Dtable.Rows(0).Item("DEFAULT_REVIEW")
            hdnReviewPeriod.Value = Dtable.Rows(0).Item("DEFAULT_REVIEW")
        End If

        If Not IsDBNull(Dtable.Rows(0).Item("NODE_NO")) Then

            ' drpNode is bound later by fillNode, so this value is held and applied at that
            ' binding; a node missing from the list then fails inside fillNode's Try and is
            ' swallowed.
            drpNode.SelectedValue = Dtable.Rows(0).Item("NODE_NO")
        End If

        ' And evaluates both checks; the creation label is replaced only when creator and create
        ' date are both present.
        If Not IsDBNull(Dtable.Rows(0).Item("CREATED_BY")) And Not IsDBNull(Dtable.Rows(0).Item("CREATE_DATE")) Then
            Dim strDate As String
            Dim sUserName As String
            strDate = (CStr(Dtable.Rows(0).Item("CREATE_DATE")))
            sUserName = oTables.GetUserName(Dtable.Rows(0).Item("CREATED_BY"))
            lblCreationDesc.Text = "Created By:" + sUserName + " on " + Format(CType(strDate, Date), "dd/MM/yyyy") + " at " + Format(CDate(strDate), "HH:mm tt")
        End If

        ' The two counts come from the column definitions, e.g. "5 items of data defined. 2 meta
        ' items".
        sDataCount = oTables.RecoedInMmcolumndef(TableId)
        sMetaCount = oTables.MetaInMmcolumndef(TableId)
        lblCountContent.Text = sDataCount & " items of data defined. " & sMetaCount & " meta items"
        ' DisplayDocClassForTable reads the TableId field rather than this parameter; every caller
        ' sets the field first, so both hold the same id.
        Call DisplayDocClassForTable()

    End Sub

    ''' <summary>
    ''' Sets the class count only when rows exist; otherwise the label keeps its markup text. The
    ''' label's text persists in view state, and btnTableDocClass_Click uses it to choose between
    ''' listing and adding classes.
    ''' </summary>
    Private Sub DisplayDocClassForTable()
        Dim oTableDocCls As DataTable
        oTableDocCls = oTables.SEL_MMTABLEDOCCLASS_ALL(CStr(TableId))

        If Not IsNothing(oTableDocCls) Then
            If oTableDocCls.Rows.Count > 0 Then
                lblCountDocClassForTable.Text = (oTableDocCls.Rows.Count).ToString & " classes defined "
            End If
        End If
    End Sub


    ''' <summary>
    ''' Binds the nodes returned for the current user and "D", with a placeholder as the first item.
    ''' </summary>
    Private Sub fillNode()
        ' Any exception, such as an Nval or stored node that is not in the list, is swallowed and
        ' leaves the list as far as it got.
        Try

            Dtable = oTables.GetNodeFromMMTableDef(User.Identity.Name, "D")

            ' The placeholder row's other columns stay DBNull, so its bound value is "", which the
            ' save handlers turn into Nothing.
            Dim dr As DataRow = Dtable.NewRow()
            dr(1) = "--Select Node--"
            Dtable.Rows.InsertAt(dr, 0)

            drpNode.DataSource = Dtable
            drpNode.DataTextField = "NODE_DESC"
            drpNode.DataValueField = "NODE_NUM"
            drpNode.DataBind()
            ' New tables start on the placeholder that FindByValue("") finds; an Nval query value
            ' then overrides the selection for new and existing tables alike.
            If (Request.QueryString("RefNo") Is Nothing) Then
                drpNode.Items.FindByValue("").Selected = True
            End If
            If Not IsNothing(Request.QueryString("Nval")) Then
                drpNode.SelectedValue = Request.QueryString("Nval")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Saves the definition like btnSave_Click but writes no audit entry, then opens the content
    ''' definition page for the table.
    ''' </summary>
    Protected Sub btnContent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnContent.Click
        Dim LastRefreshTime As Object = Nothing
        Dim i As Integer
        Dim Nodechangedetail As String
        If hdnLASTREFRESHTIME.Value.Length > 0 Then
        End If
        If Request.QueryString("RefNo") <> "" Then
            TableId = Request.QueryString("RefNo")
            oldDtable = oTables.Select_Column_MMTableDef(TableId)
            ' Same in-memory owner rewrite as in btnSave_Click.
            If oldDtable.Rows(0).Item("TABLE_OWNER") <> drpOwner.SelectedValue Then
                Get_OldOwner_Alert_Information = oCommonFunction.Select_Alert_Information(UserId, TableId, "T")
                For i = 0 To Get_OldOwner_Alert_Information.Rows.Count - 1
                    Get_OldOwner_Alert_Information.Rows(i)("USER_ID") = drpOwner.SelectedValue
                    Get_OldOwner_Alert_Information.Rows(i)("CREATE_DATE") = Now()
                Next
                ' Accept the changes to the data table
                Get_OldOwner_Alert_Information.AcceptChanges()
            End If
            ' Unlike btnSave_Click, the review value is sent only when the time period is "I".
            ownerchange_status = oTables.Update_MMTableDef(TableId, txtDescription.Text, IIf(txtSynopsis.Text.Length > 0, txtSynopsis.Text, Nothing), drpRecordType.SelectedValue, drpShareStatus.SelectedValue, IIf(drpNode.SelectedValue <> "", drpNode.SelectedValue, Nothing), drpDataEditMode.SelectedValue, IIf(drpType.SelectedValue = "Null", Nothing, drpType.SelectedValue), IIf(hdnDATACONNECTPARAM.Value.Length > 0, hdnDATACONNECTPARAM.Value, Nothing), IIf(hdnDATACONNECTSELECT.Value.Length > 0, hdnDATACONNECTSELECT.Value, Nothing), IIf(hdnDATACONNECTREFRESHTIME.Value.Length > 0, hdnDATACONNECTREFRESHTIME.Value, Nothing), IIf(hdnLASTREFRESHTIME.Value.Length > 0, LastRefreshTime, Nothing), IIf(hdnDATACONNECTREFRESHTYPE.Value.Length > 0, hdnDATACONNECTREFRESHTYPE.Value, Nothing), drpDataTimePeriod.SelectedValue, IIf(drpDataTimePeriod.SelectedValue = "Y", drpStartYear.SelectedValue, Nothing), drpActiveStatus.SelectedValue, drpOwner.SelectedValue, IIf(drpDataTimePeriod.SelectedValue = "I", hdnReviewPeriod.Value, Nothing))
        Else
            If drpType.SelectedValue = "Null" Then
                TableId = oTables.Insert_MMTableDef(txtDescription.Text, IIf(txtSynopsis.Text.Length > 0, txtSynopsis.Text, Nothing), drpRecordType.SelectedValue, drpShareStatus.SelectedValue, IIf(drpNode.SelectedValue <> "", drpNode.SelectedValue, Nothing), drpDataEditMode.SelectedValue, IIf(drpType.SelectedValue = "Null", Nothing, drpType.SelectedValue), IIf(hdnDATACONNECTPARAM.Value.Length > 0, hdnDATACONNECTPARAM.Value, Nothing), IIf(hdnDATACONNECTSELECT.Value.Length > 0, hdnDATACONNECTSELECT.Value, Nothing), IIf(hdnDATACONNECTREFRESHTIME.Value.Length > 0, hdnDATACONNECTREFRESHTIME.Value, Nothing), Now, IIf(hdnDATACONNECTREFRESHTYPE.Value.Length > 0, hdnDATACONNECTREFRESHTYPE.Value, Nothing), drpDataTimePeriod.SelectedValue, IIf(drpDataTimePeriod.SelectedValue = "Y", drpStartYear.SelectedValue, Nothing), drpActiveStatus.SelectedValue, Now, User.Identity.Name, drpOwner.SelectedValue, IIf(drpDataTimePeriod.SelectedValue = "I", hdnReviewPeriod.Value, Nothing), Nothing, Nothing)
            Else
                TableId = oTables.Insert_MMTableDef(txtDescription.Text, IIf(txtSynopsis.Text.Length > 0, txtSynopsis.Text, Nothing), drpRecordType.SelectedValue, drpShareStatus.SelectedValue, IIf(drpNode.SelectedValue <> "", drpNode.SelectedValue, Nothing), drpDataEditMode.SelectedValue, drpType.SelectedValue, IIf(hdnDATACONNECTPARAM.Value.Length > 0, hdnDATACONNECTPARAM.Value, Nothing), IIf(hdnDATACONNECTSELECT.Value.Length > 0, hdnDATACONNECTSELECT.Value, Nothing), IIf(hdnDATACONNECTREFRESHTIME.Value.Length > 0, hdnDATACONNECTREFRESHTIME.Value, Nothing), Now, IIf(hdnDATACONNECTREFRESHTYPE.Value.Length > 0, hdnDATACONNECTREFRESHTYPE.Value, Nothing), drpDataTimePeriod.SelectedValue, IIf(drpDataTimePeriod.SelectedValue = "Y", drpStartYear.SelectedValue, Nothing), drpActiveStatus.SelectedValue, Nothing, User.Identity.Name, drpOwner.SelectedValue, IIf(drpDataTimePeriod.SelectedValue = "I", hdnReviewPeriod.Value, Nothing), Nothing, Nothing)
            End If
            ' -1 marks a failed insert, so no owner alert is sent.
            If TableId <> -1 Then
                If UserId <> drpOwner.SelectedValue Then
                    Nodechangedetail = ""
                    Nodechangedetail = "You have been set to control table (" & CStr(TableId) & ") – '" & txtDescription.Text.ToString.Trim & "'"
                    oCommonFunction.InsertNewAlert(CStr(TableId), "I", drpOwner.SelectedValue, Nodechangedetail, Nothing)
                End If
            End If
        End If
        If Request.QueryString("RefNo") <> "" And ownerchange_status > 0 Then
            oCommonFunction.UpdateOwnerforAlert(CStr(TableId), CInt(UserId), Get_OldOwner_Alert_Information)
            Nodechangedetail = ""
            Nodechangedetail = "You have been set to control table (" & CStr(TableId) & ") – '" & oldDtable.Rows(0).Item("TABLE_NAME").ToString & "'"
            oCommonFunction.InsertNewAlert(CStr(TableId), "I", drpOwner.SelectedValue, Nodechangedetail, Nothing)
        End If
        ' Goes to the content page only with a valid id, e.g. id 12 opens
        ' DataTableContentDefinition.aspx?RefNo=12; after a failed insert the page renders again.
        If TableId <> -1 Then
            Response.Redirect("../table/DataTableContentDefinition.aspx?RefNo=" & TableId)
        End If
    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
    End Sub

    Protected Sub btnCancel_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.ServerClick
        'Return to the nodal display if we can, otherwise to the home page
        If Not Session("NodalID") Is Nothing Then
            Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
        Else
            Response.Redirect("../home.aspx")
        End If

    End Sub
    ''' <summary>
    ''' Saves the definition without audit or owner alerts, then opens the document-class pages for
    ''' the table.
    ''' </summary>
    Protected Sub btnTableDocClass_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTableDocClass.Click
        Dim LastRefreshTime As Object = Nothing

        'Ensure a time to use
        If hdnLASTREFRESHTIME.Value.Length > 0 Then
            ' Same culture-dependent CDate parse as in btnSave_Click.
            LastRefreshTime = CDate(hdnLASTREFRESHTIME.Value)
        End If


        If Request.QueryString("RefNo") <> "" Then
            TableId = Request.QueryString("RefNo")
            ' The update's return value is discarded, so no owner-alert transfer follows here.
            oTables.Update_MMTableDef(TableId, txtDescription.Text, IIf(txtSynopsis.Text.Length > 0, txtSynopsis.Text, Nothing), drpRecordType.SelectedValue, drpShareStatus.SelectedValue, IIf(drpNode.SelectedValue <> "", drpNode.SelectedValue, Nothing), drpDataEditMode.SelectedValue, IIf(drpType.SelectedValue = "Null", Nothing, drpType.SelectedValue), IIf(hdnDATACONNECTPARAM.Value.Length > 0, hdnDATACONNECTPARAM.Value, Nothing), IIf(hdnDATACONNECTSELECT.Value.Length > 0, hdnDATACONNECTSELECT.Value, Nothing), IIf(hdnDATACONNECTREFRESHTIME.Value.Length > 0, hdnDATACONNECTREFRESHTIME.Value, Nothing), IIf(hdnLASTREFRESHTIME.Value.Length > 0, LastRefreshTime, Nothing), IIf(hdnDATACONNECTREFRESHTYPE.Value.Length > 0, hdnDATACONNECTREFRESHTYPE.Value, Nothing), drpDataTimePeriod.SelectedValue, IIf(drpDataTimePeriod.SelectedValue = "Y", drpStartYear.SelectedValue, Nothing), drpActiveStatus.SelectedValue, drpOwner.SelectedValue, IIf(drpDataTimePeriod.SelectedValue = "I", hdnReviewPeriod.Value, Nothing))

        Else
            If drpType.SelectedValue = "Null" Then
                TableId = oTables.Insert_MMTableDef(txtDescription.Text, IIf(txtSynopsis.Text.Length > 0, txtSynopsis.Text, Nothing), drpRecordType.SelectedValue, drpShareStatus.SelectedValue, IIf(drpNode.SelectedValue <> "", drpNode.SelectedValue, Nothing), drpDataEditMode.SelectedValue, Nothing, IIf(hdnDATACONNECTPARAM.Value.Length > 0, hdnDATACONNECTPARAM.Value, Nothing), IIf(hdnDATACONNECTSELECT.Value.Length > 0, hdnDATACONNECTSELECT.Value, Nothing), IIf(hdnDATACONNECTREFRESHTIME.Value.Length > 0, hdnDATACONNECTREFRESHTIME.Value, Nothing), Now, IIf(hdnDATACONNECTREFRESHTYPE.Value.Length > 0, hdnDATACONNECTREFRESHTYPE.Value, Nothing), drpDataTimePeriod.SelectedValue, IIf(drpDataTimePeriod.SelectedValue = "Y", drpStartYear.SelectedValue, Nothing), drpActiveStatus.SelectedValue, Now, User.Identity.Name, drpOwner.SelectedValue, IIf(drpDataTimePeriod.SelectedValue = "I", hdnReviewPeriod.Value, Nothing), Nothing, Nothing)
            Else
                TableId = oTables.Insert_MMTableDef(txtDescription.Text, IIf(txtSynopsis.Text.Length > 0, txtSynopsis.Text, Nothing), drpRecordType.SelectedValue, drpShareStatus.SelectedValue, IIf(drpNode.SelectedValue <> "", drpNode.SelectedValue, Nothing), drpDataEditMode.SelectedValue, drpType.SelectedValue, IIf(hdnDATACONNECTPARAM.Value.Length > 0, hdnDATACONNECTPARAM.Value, Nothing), IIf(hdnDATACONNECTSELECT.Value.Length > 0, hdnDATACONNECTSELECT.Value, Nothing), IIf(hdnDATACONNECTREFRESHTIME.Value.Length > 0, hdnDATACONNECTREFRESHTIME.Value, Nothing), Now, IIf(hdnDATACONNECTREFRESHTYPE.Value.Length > 0, hdnDATACONNECTREFRESHTYPE.Value, Nothing), drpDataTimePeriod.SelectedValue, IIf(drpDataTimePeriod.SelectedValue = "Y", drpStartYear.SelectedValue, Nothing), drpActiveStatus.SelectedValue, Nothing, User.Identity.Name, drpOwner.SelectedValue, IIf(drpDataTimePeriod.SelectedValue = "I", hdnReviewPeriod.Value, Nothing), Nothing, Nothing)
            End If


        End If

        ' A non-empty class-count label, e.g. "2 classes defined ", leads to the list page; an
        ' empty one leads to the add page.
        If lblCountDocClassForTable.Text.Trim.Length <> 0 Then
            Response.Redirect("../table/ListDataTableDocClass.aspx?TABLENO=" & TableId)
        Else
            Response.Redirect("../table/AddDataTableDocClass.aspx?TABLENO=" & TableId)
        End If

    End Sub

    ''' <summary>
    ''' Sets hdnoffice to "Y" when either of two Excel keys exists under the server's HKLM registry
    ''' and to "N" otherwise. Both keys are opened read-only and closed after the check. Any
    ''' exception, such as missing registry permission, is swallowed and leaves hdnoffice unchanged.
    ''' </summary>
    Public Sub CheckForOfficeAssambly()
        Try
            Dim iCount As Integer
            Dim regKeyExcel As Microsoft.Win32.RegistryKey = _
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Office\11.0\Excel", False)
            Dim regKey As Microsoft.Win32.RegistryKey = _
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Office\12.0\Excel", False)
            iCount = 0
            If (Not regKeyExcel Is Nothing) Then
                iCount = 1
            End If
            If (Not regKey Is Nothing) Then
                iCount = 1
            End If
            If iCount = 1 Then
                hdnoffice.Value = "Y"
            Else
                hdnoffice.Value = "N"
            End If
            If (Not regKeyExcel Is Nothing) Then
                regKeyExcel.Close()
            End If
            If (Not regKey Is Nothing) Then
                regKey.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ' Deletes an existing  Table
    Protected Sub NavigateToDelete()

        ' Deletes the table whose id Page_Load read from RefNo on this request; the redirect
        ' follows whatever status the delete returns.
        DELETE_TABLE(TableId)
        If Not Session("NodalID") Is Nothing Then
            Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
        Else
            Response.Redirect("../home.aspx")
        End If
    End Sub

    ' Deletes an existing table
    Private Sub DELETE_TABLE(ByVal REFNUMBER As Integer)
        Dim iStatus As Integer
        iStatus = oTables.DELETE_MMTABLEDEF(REFNUMBER)
    End Sub

    ' Checks the Delete Click event
    Protected Sub BtnDelete_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        ' Deletes the table
        NavigateToDelete()
    End Sub

    Protected Sub drpType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpType.SelectedIndexChanged

    End Sub
End Class
