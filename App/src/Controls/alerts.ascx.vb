' Builds an alerts panel that shows the signed-in user's alerts as a stack of AlertGrid controls
' inside MMPanel, one grid per alert type or per alert. The drop-down value picks the layout: "0"
' lists alerts by date, "1" lists every type with its details, and any other value lists that one
' type. On a first request the drop-down is loaded and the grids are built. On a postback the
' grids are rebuilt from the type saved in ViewState, so that their image clicks can be raised.
' Each grid row carries hidden reference columns and a set of action icons chosen by alert type.
' Clicking an icon deletes the alert, opens a watch page, opens a properties page, or sends a node
' status request.
Imports System.Web.UI
Imports ZenleVan
Imports System.Web.UI.WebControls
Imports System.Data
Imports MM_Alert
Imports MM_CommonFunctions
Imports MM_Nodes
Imports System.Configuration
Public Class Controls_Alerts
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Parsed from the identity name in Page_Load, so the name must be an integer or CInt throws.
    ''' </summary>
    Dim UserID As Integer
    Private Provider As String
    Dim connection As String
    ''' <summary>
    ''' Holds the grid being built at the moment; each grid is added to MMPanel, which keeps it
    ''' after this field is reassigned.
    ''' </summary>
    Public WithEvents grd As AlertGrid
    Protected AlertTypeValue As String = "0"
    Dim oAlert As Alert
    Dim ObjNode As MM_Nodes.Nodes
    Dim oCommon As CommonFunctions
    Dim ImageTemplateControl As Control
#Region "Page Error"
    ''' <summary>
    ''' Any unhandled error raised in this control sends the browser to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

#End Region '-- Check all types of Exception 
#Region " PAGE INIT "

    ''' <summary>
    ''' The AM query value controls window state: "MIN" registers a startup script once per page
    ''' type and key to collapse the three alert table cells, and "MAX" leaves for the full alert
    ''' page.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Dim CS As ClientScriptManager = Page.ClientScript

        If Not IsNothing(Request.QueryString("AM")) Then
            If Request.QueryString("AM").ToString = "MIN" Then
                If Not CS.IsStartupScriptRegistered(Me.GetType(), "MinimizeWindow") Then
                    CS.RegisterStartupScript(Me.GetType(), "MinimizeWindow", "javascript:MinimizeWindow('TDAlerts0','TDAlerts','TDAlerts2');", True)
                End If

            ElseIf Request.QueryString("AM").ToString = "MAX" Then
                Response.Redirect("MyAlert.aspx?FEV=ALE")
            End If
        End If
    End Sub

#End Region

#Region " PAGE LOAD "

    ''' <summary>
    ''' Builds a fresh Alert, Nodes and CommonFunctions helper from the configured provider and
    ''' connection string on every request, before any grid is built.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        UserID = CInt(Page.User.Identity.Name)
        Provider = ConfigurationManager.AppSettings("Provider")
        connection = ConfigurationManager.AppSettings("ConnectionString")
        oAlert = New Alert(Provider, connection)
        ObjNode = New MM_Nodes.Nodes(Provider, connection)
        oCommon = New CommonFunctions(Provider, connection)
        If Page.IsPostBack = False Then
            LoadAlertType()
            ' A direct call with no sender, so the first request builds grids exactly as a
            ' drop-down change would.
            LoadAlertTypeSection(Nothing, Nothing)
        Else
            ' Grids added in code are not restored on postback, so they are rebuilt here, but only
            ' when the selection is unchanged; if the user picked a new type, SelectedIndexChanged
            ' runs after Load and rebuilds for the new value instead.
            If Me.ViewState("AlertType").ToString = "0" And drpAlertType.SelectedValue = Me.ViewState("AlertType").ToString Then
                ListAllAlertDateWise()
            ElseIf Me.ViewState("AlertType").ToString = "1" And drpAlertType.SelectedValue = Me.ViewState("AlertType").ToString Then
                ListAllAlertTypeDetails()
            ElseIf drpAlertType.SelectedValue = Me.ViewState("AlertType").ToString Then
                ListSelectedAlertType(UserID, Me.ViewState("AlertType").ToString)
            End If
        End If
        ' Saves the current selection so the next postback can tell whether the drop-down changed.
        Me.ViewState("AlertType") = drpAlertType.SelectedItem.Value
        ' The maximize link passes the current type as ATV, which LoadAlertType reads to preselect
        ' the same type on the full page.
        MaxbtnLink.HRef = "../MyAlert.aspx?FEV=ALE&ATV=" & drpAlertType.SelectedItem.Value
    End Sub

#End Region

#Region " Private methods  "

    ''' <summary>
    ''' Shows one alert type as a single grid whose header text is the selected drop-down item's
    ''' text.
    ''' </summary>
    Private Sub ListSelectedAlertType(ByVal UserID As Integer, ByVal AlertType As String)
        Dim HasHeader As Boolean
        Dim ds As DataSet = ListAlertDetailTypeWise(UserID, AlertType)
        ' The count is read once, and index 0 is removed each time, so every existing child of
        ' MMPanel is cleared.
        For i As Integer = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        grd = New AlertGrid
        AddHandler grd.ImageClick, AddressOf Me.grd_ImageClick
        AddHandler grd.ICommand, AddressOf Me.grd_ICommand
        If HasHeader = False Then
            grd.ActionText = "Actions"
            HasHeader = True
            grd.VisibleHeader = True
        Else
            grd.VisibleHeader = False
        End If
        grd.HideAllOnMinimize = True
        SetGridAttribute(grd, drpAlertType.Items(drpAlertType.SelectedIndex).ToString)
        grd.VisibleHeader = True
        SetGridAttribute(grd, drpAlertType.Items(drpAlertType.SelectedIndex).ToString)
        BindGrid(AlertType, grd, ds.Tables.Item(0), True)
    End Sub

    'METHOD ---- LOAD ALERT TYPE FOR DROP DOWN LIST
    Private Sub LoadAlertType()
        ' Column names bind ALERT_DESC as the visible text and ALERT_TYPE as the value.
        Dim dt As New DataTable
        dt = oAlert.GetAllAlertType(UserID)
        drpAlertType.DataSource = dt
        drpAlertType.DataTextField = "ALERT_DESC"
        drpAlertType.DataValueField = "ALERT_TYPE"
        ' Binding the whole control also binds the drop-down to the table set just above.
        Me.DataBind()
        ' An ATV value from the query string preselects that type and records it in ViewState at
        ' once; without ATV the date-wise view "0" is the default.
        If Not IsNothing(Request.QueryString("ATV")) Then
            drpAlertType.SelectedValue = Request.QueryString("ATV").ToString
            Me.ViewState("AlertType") = drpAlertType.SelectedItem.Value
        Else
            drpAlertType.SelectedValue = "0"
        End If
    End Sub

    'SELECTEDINDEXCHANGE EVENT OF DROP DOWN LIST CHECKS FOR SELECTED ITEM AND LIST DATA 
    Protected Sub LoadAlertTypeSection(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpAlertType.SelectedIndexChanged
        ' Clears MMPanel first so that the grids built on the earlier pass are not shown twice.
        Dim ds As New DataSet
        For i As Integer = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        Try
            If drpAlertType.SelectedItem.Value = "0" Then
                ListAllAlertDateWise()
            End If
            If drpAlertType.SelectedItem.Value = "1" Then
                ListAllAlertTypeDetails()
            End If
            ' Values "0" and "1" are the two combined views; any other value is treated as a
            ' single alert type.
            If drpAlertType.SelectedValue <> "0" And drpAlertType.SelectedValue <> "1" Then
                ListSelectedAlertType(UserID, drpAlertType.SelectedValue)
            End If
            Me.ViewState("AlertType") = drpAlertType.SelectedItem.Value
            MaxbtnLink.HRef = "../MyAlert.aspx?FEV=ALE&ATV=" & drpAlertType.SelectedItem.Value
        Catch Ex As Exception
            ' Any failure while listing shows a generic message in the no-alert label instead of
            ' the grids.
            lblNoAlert.Text = "Error while performing db operation"
            lblNoAlert.Visible = True
        End Try
    End Sub

    'SETS THE ATTRIBUTE OF THE ALERT GRID
    Private Sub SetGridAttribute(ByVal grd As AlertGrid, Optional ByVal HeaderText As String = Nothing)
        ' Every grid gets the same header and item CSS classes; only the header text differs.
        grd.HeaderStyle = "gGridHeader"
        grd.ItemStyle = "gGridText"
        grd.HeaderText = HeaderText
    End Sub

    'LISTS DATA DATE WISE ALERT DATA
    Private Sub ListAllAlertDateWise()
        Dim alertType As String
        Dim HasHeader As Boolean
        Dim ds As New DataSet
        Dim dsAlertDetail As DataSet
        HasHeader = False


        ' The date-wise result has one row per alert; the label saying there are no alerts is
        ' shown only when that table is empty.
        ds = oAlert.GetAllAlertTypeDateWise(UserID)
        If Not ds Is Nothing Then
            If ds.Tables.Item(0).Rows.Count > 0 Then
                lblNoAlert.Visible = False
            Else
                lblNoAlert.Visible = True
            End If
        End If

        'REQUIRED CODE FOR FETCHING ALERT TYPE AND PASSING ITS NO TO GET DETAILS
        For Each row As DataRow In ds.Tables.Item(0).Rows
            alertType = row.Item("ALERT_TYPE").ToString
            ' Type rows "0" and "1" are skipped; each other row gets its own grid, filled by a
            ' lookup that passes both the type and that row's ALERT_REF.
            If alertType <> "0" And alertType <> "1" Then
                dsAlertDetail = ListAlertDetailTypeWise(UserID, alertType, CType(row("ALERT_REF"), String))
                grd = New AlertGrid
                AddHandler grd.ImageClick, AddressOf Me.grd_ImageClick
                AddHandler grd.ICommand, AddressOf Me.grd_ICommand
                If HasHeader = False Then
                    grd.ActionText = "Actions"
                    HasHeader = True
                End If
                ' Per-alert grids in this view have no header and no action caption, so the stack
                ' reads as one list.
                grd.VisibleHeader = False
                grd.ActionText = ""
                grd.HideAllOnMinimize = True
                SetGridAttribute(grd, "")
                BindGrid(alertType, grd, dsAlertDetail.Tables.Item(0), True)
                grd = Nothing
            End If
        Next

        grd = Nothing
    End Sub

    ''' <summary>
    ''' Replaces the shared oAlert with a new instance on each call; the date-wise view passes a
    ''' reference, and the type views leave it empty.
    ''' </summary>
    Private Function ListAlertDetailTypeWise(ByVal USER_ID As Integer, ByVal ALERT_TYPE As String, Optional ByVal ALERT_REF As String = "") As DataSet
        oAlert = New Alert(Provider, connection)
        Return oAlert.GetAlterTypeDetail_TypeWise(USER_ID, ALERT_TYPE, ALERT_REF)
    End Function

    'LISTS ALL ALERT TYPE AND THERE DETAILS

    Private Sub ListAllAlertTypeDetails()
        Dim ds As DataSet
        Dim dt As New DataTable
        Dim rows() As DataRow
        Dim HasHeader As Boolean
        HasHeader = False
        ' Reuses the drop-down source table: column 0 is the alert type and column 1 its
        ' description, which becomes each grid's header.
        dt = oAlert.GetAllAlertType(UserID)
        rows = dt.Select()
        For i As Integer = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        For j As Integer = 0 To rows.GetUpperBound(0)

            If rows(j)(0).ToString <> "0" And rows(j)(0).ToString <> "1" Then

                'GETS THE ROW DETAIL OF AN ALERTTYPE WISE
                ds = ListAlertDetailTypeWise(UserID, rows(j)(0).ToString)
                grd = New AlertGrid
                AddHandler grd.ImageClick, AddressOf Me.grd_ImageClick
                AddHandler grd.ICommand, AddressOf Me.grd_ICommand
                ' Only the first grid built gets the "Actions" caption; later grids clear it, and
                ' all of them keep a header width of 100.
                If HasHeader = False Then
                    grd.ActionText = "Actions"
                    grd.HeaderSectionWidth = 100
                    HasHeader = True
                Else
                    grd.HeaderSectionWidth = 100
                    grd.ActionText = Nothing
                End If
                SetGridAttribute(grd, rows(j)(1).ToString)
                grd.VisibleHeader = True
                BindGrid(rows(j)(0).ToString, grd, ds.Tables.Item(0), True)

            End If

        Next
    End Sub

    'BINDS THE GRID WITH INPUT DATA
    Private Sub BindGrid(ByVal ALERT_TYPE As String, ByVal dg As AlertGrid, ByVal dt As DataTable, Optional ByVal ShowAlertCreatedData As Boolean = False)
        ' The first three bound columns have width 0 and are hidden, and grd_ImageClick reads them
        ' back by cell index: 0 is REFNUMBER, 1 is ALERT_TYPE, 2 is ALERT_REF.
        dg.AddBoundColumn(Nothing, "REFNUMBER", 0, False)
        dg.AddBoundColumn(Nothing, "ALERT_TYPE", 0, False)
        dg.AddBoundColumn(Nothing, "ALERT_REF", 0, False)
        ' When the created date is shown, the description takes 70 and the date 15, which adds up
        ' to the 75 the description gets when it stands alone.
        If ShowAlertCreatedData Then
            dg.AddBoundColumn(Nothing, "ALERT_DESC_VERSION", 70, True)
            dg.AddBoundColumn(Nothing, "ALERT_CREATE_DATE", 15, True)
        Else
            dg.AddBoundColumn(Nothing, "ALERT_DESC_VERSION", 75, True)
        End If
        dg.DataSource = dt
        ' The action icons become the last column; with the date shown that is cell index 5, after
        ' five bound columns, which grd_ICommand depends on.
        dg.AddTemplateColumn("", SetAlertActionImage(ALERT_TYPE))
        dg.DataBind()
        MMPanel.Controls.Add(dg)
    End Sub

    ''' <summary>
    ''' Each icon kind gets a fixed ID, and the click handler dispatches on that ID; the optional
    ''' script becomes the client-side onclick.
    ''' </summary>
    Private Function CreateActionImage(ByVal ImageId As String, ByVal ImageURL As String, ByVal ImageToolTip As String, Optional ByVal AttributeValue As String = Nothing) As ImageButton
        Dim im As New ImageButton
        im.ID = ImageId
        im.ImageUrl = ImageURL
        im.ToolTip = ImageToolTip
        If AttributeValue IsNot Nothing Then
            im.Attributes.Add("OnClick", AttributeValue)
        End If

        Return im

    End Function

    ''' <summary>
    ''' Picks the action icons for one alert type, in a fixed order. For example, "S" gets delete
    ''' and view, "X" gets only delete, and "P" gets all four. The container is kept in a field and
    ''' replaced on each call.
    ''' </summary>
    Private Function SetAlertActionImage(ByVal ALERT_TYPE As String) As Control
        ImageTemplateControl = New Control
        If ALERT_TYPE = "D" Or ALERT_TYPE = "N" Or ALERT_TYPE = "T" Or ALERT_TYPE = "R" Or ALERT_TYPE = "A" Or ALERT_TYPE = "P" Or ALERT_TYPE = "I" Then
            ' The eye icon is added first, so for these seven types it is control 0 of the action
            ' cell, which grd_ICommand recolours.
            ImageTemplateControl.Controls.Add(CreateActionImage("MMBlueEyeImg", "~/images/eye_Icon.gif", "click to create new watch."))
        End If


        If ALERT_TYPE = "D" Or ALERT_TYPE = "N" Or ALERT_TYPE = "T" Or ALERT_TYPE = "S" Or ALERT_TYPE = "O" Or ALERT_TYPE = "P" Or ALERT_TYPE = "I" Or ALERT_TYPE = "X" Or ALERT_TYPE = "Q" Then
            ' The confirm script returns false when the user cancels, which stops the image button
            ' from posting back, so no delete runs.
            ImageTemplateControl.Controls.Add(CreateActionImage("MMDeleteImg", "~/images/Delete_Icon.gif", "click to delete the item.", "return confirm('Are you Sure you want to delete this alert?');"))
        End If
        If ALERT_TYPE = "D" Or ALERT_TYPE = "N" Or ALERT_TYPE = "T" Or ALERT_TYPE = "S" Or ALERT_TYPE = "R" Or ALERT_TYPE = "A" Or ALERT_TYPE = "C" Or ALERT_TYPE = "P" Or ALERT_TYPE = "I" Or ALERT_TYPE = "E" Or ALERT_TYPE = "Q" Then
            ImageTemplateControl.Controls.Add(CreateActionImage("MMViewImg", "~/images/book_Icon.gif", "Click to view or read the data."))
        End If
        If ALERT_TYPE = "N" Or ALERT_TYPE = "P" Then
            ImageTemplateControl.Controls.Add(CreateActionImage("MMStatusImg", "~/images/Note_3.gif", "Click to sends a status update request to all sub-nodes."))
        End If


        Return ImageTemplateControl

    End Function

#End Region

#Region " ICON CLICK EVENT "

    Private Sub grd_ImageClick(ByVal sender As Object, ByVal e As MMGrid.MM_Event_Args)
        ' Two parents up from the clicked image is the grid row, and its hidden cells give the
        ' reference number, the type and the alert reference; this late-bound access relies on the
        ' runtime type of sender.
        Dim toDelete As String = sender.parent.parent.Cells(0).Text
        Dim alertType As String = sender.parent.parent.cells(1).Text
        Dim refNo As String = sender.parent.parent.cells(2).Text
        Dim ControlID As String = sender.ID.ToString
        Dim RecordsAffected As Integer

        If ControlID = "MMDeleteImg" Then ' DELETING THE ALERT

            ' The row's REFNUMBER identifies the alert to delete, and the redirect reloads the
            ' home page without it.
            DELETE_ALERT(Integer.Parse(toDelete))
            Response.Redirect("home.aspx")

        ElseIf ControlID = "MMBlueEyeImg" Or ControlID = "MMGreenEyeImg" Then 'CREATING A WATCH ON A DOCUMENT

            ' The alert reference must be numeric here, or CInt throws before the redirect.
            Dim RefNumber As Integer = CInt(refNo)
            Response.Redirect("Alert/WatchDocument.aspx?Type=" & alertType & "&RefNo=" & RefNumber)

        ElseIf ControlID = "MMViewImg" Then 'VIEWING A PROPERTY OF AN ALERTE

            DisplayPropertiesWindow(toDelete, alertType, refNo)

        ElseIf ControlID = "MMStatusImg" Then 'UPDATE THE STATUS OF THE SUB NODE ON A PENDING NODE

            ' Status requests keep the user on the page; the returned count is stored but not
            ' shown.
            RecordsAffected = ObjNode.ProcessNodeStatusRequest(CInt(refNo))

        End If

    End Sub


    'CHECKS THE ALERTREFNO AND PARAMETER NODEID IF FOUND THEN OPEN
    '-- ELSE GIVES A MESSAGE THAT DATA DOES NOT EXIST OR DELETED
    Private Sub DisplayPropertiesWindow(ByVal GrdItem As String, ByVal AlertType As String, ByVal AlertRefNo As String)
        ' For D, T, I, N, P, O, Q and E the alert must still exist, with a count of exactly 1,
        ' before the redirect; S, R, A and C redirect with no check.
        Dim AlertCount As Integer
        If AlertType = "D" Then
            AlertCount = oCommon.DEL_ALERT_EXIST_FOR_ALERT_REF(UserID, AlertRefNo, AlertType)
            If AlertCount = 1 Then
                Response.Redirect("Document/DocumentProperties.aspx?RefNo=" & AlertRefNo)
            Else
                lblNoAlert.Text = "Error while performing db operation"
                lblNoAlert.Visible = True
            End If
        ElseIf AlertType = "T" Or AlertType = "I" Then
            AlertCount = oCommon.DEL_ALERT_EXIST_FOR_ALERT_REF(UserID, AlertRefNo, AlertType)
            If AlertCount = 1 Then
                Response.Redirect("Table/DataTableContentDefinition.aspx?RefNo=" & AlertRefNo)
            Else
                lblNoAlert.Text = "Error while performing db operation"
                lblNoAlert.Visible = True
            End If
        ElseIf AlertType = "N" Or AlertType = "P" Then
            AlertCount = oCommon.DEL_ALERT_EXIST_FOR_ALERT_REF(UserID, AlertRefNo, AlertType)
            If AlertCount = 1 Then
                Response.Redirect("Nodes/NodesProperties.aspx?NodeID=" & AlertRefNo)
            Else
                lblNoAlert.Text = "Error while performing db operation"
                lblNoAlert.Visible = True
            End If
        ElseIf AlertType = "S" Then
            Response.Redirect("Nodes/NodeStatusReporting.aspx?NODE_NUM=" & AlertRefNo)

        ElseIf AlertType = "R" Or AlertType = "A" Or AlertType = "C" Then
            ' Approval, rejection and the C mode share one page, and the alert type is passed
            ' along as MODE_TYPE.
            Response.Redirect("Document/DocumentRejectionApproval.aspx?DOC_NO=" & AlertRefNo & "&MODE_TYPE=" & AlertType)
        ElseIf AlertType = "O" Or AlertType = "Q" Or AlertType = "E" Then
            Dim RefParts() As String = Nothing
            Dim recordID As String
            Dim NodeID As String = ""
            Dim TableNo As String = ""
            Dim TimePeriod As String = ""
            recordID = ""
            ' For O, Q and E the reference is "table^time period^record". A value with fewer than
            ' three parts throws at RefParts(1) or RefParts(2).
            RefParts = AlertRefNo.Split("^"c)
            ' For example "7^2^31" gives table 7, time period 2 and record 31, and the node is
            ' looked up from all three parts for the EditDataSheet link.
            TableNo = RefParts(0)
            TimePeriod = RefParts(1)
            recordID = RefParts(2)
            NodeID = oCommon.GET_NODE_FOR_NODE_TP_ID(RefParts(0), RefParts(1), RefParts(2))
            AlertCount = oCommon.DEL_ALERT_EXIST_FOR_ALERT_REF(UserID, AlertRefNo, AlertType)
            If AlertCount = 1 Then
                Response.Redirect("Table/EditDataSheet.aspx?TableNo=" & RefParts(0) & "&NodeNo=" & NodeID & "&TimePeriod=" & RefParts(1) & "&ID=" & RefParts(2))
            Else
                lblNoAlert.Text = "Error while performing db operation"
                lblNoAlert.Visible = True
            End If
        End If
    End Sub

#End Region

#Region " SCRIPT CREATION ON ICON CLICK "

    ''' <summary>
    ''' Builds client script that opens a fixed-size popup with id, Type and RefNo in the query,
    ''' then centres it. For example, width 400 and height 300 on a 1280 by 1024 available screen
    ''' move it to 440, 362.
    ''' </summary>
    Private Function CreateScript(ByVal URL As String, ByVal Height As Integer, ByVal Width As Integer, ByVal GridItemID As String, ByVal Type As String, ByVal RefNo As Integer) As String
        'CREATE A SCRIPT FOR OPENING AND ALIGNING SPECIFIC WINDOWS
        Dim Script As String
        Script = "var Win = window.open('" & URL & "?id=" & GridItemID & "&Type=" & Type & "&RefNo=" & RefNo & "','','width=" & Width & ",height=" & Height & ",status=no,toolbar=0,location=0,menubar=0,titlebar=0,resizable=0,addressbar=0');"
        Script = Script & "Win.moveTo(screen.availWidth/2-(" & Width & "/2),screen.availHeight/2-(" & Height & "/2));"
        Return Script
    End Function

#End Region

#Region " DELETE AN ALERT DEFINITION "

    Private Sub DELETE_ALERT(ByVal REFNUMBER As Integer)
        Dim val As Integer
        ' The delete result is stored but not checked.
        val = oAlert.DELETE_MMALERT(REFNUMBER)
    End Sub

    ''' <summary>
    ''' Runs for data rows only, not for header or footer rows. For the seven types that get an eye
    ''' icon, it swaps in the green icon when the user already has a watch on that item.
    ''' </summary>
    Protected Sub grd_ICommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then


            ' The type is read from the third data column and the reference number from the
            ' second, and both are compared in upper case.
            If e.Item.DataItem(2).ToString.ToUpper = "D" _
                  Or e.Item.DataItem(2).ToString.ToUpper = "N" _
                  Or e.Item.DataItem(2).ToString.ToUpper = "T" _
                  Or e.Item.DataItem(2).ToString.ToUpper = "R" _
                  Or e.Item.DataItem(2).ToString.ToUpper = "A" _
                  Or e.Item.DataItem(2).ToString.ToUpper = "P" _
                  Or e.Item.DataItem(2).ToString.ToUpper = "I" Then

                If oCommon.CheckDocHasWatch(UserID, e.Item.DataItem(2).ToString, CInt(e.Item.DataItem(1).ToString)) Then
                    ' Controls(5) is the action column when the created date is shown, and
                    ' Controls(0) is the eye icon because SetAlertActionImage adds it first for
                    ' these types.
                    CType(e.Item.Controls(5).Controls(0), ImageButton).ImageUrl = "~/images/eye_Icon_green.gif"
                    CType(e.Item.Controls(5).Controls(0), ImageButton).ToolTip = "Click to view the watch."
                End If

            End If
        End If

    End Sub

#End Region

End Class
