' Shows a user's alerts as one grid per alert type, inside MMPanel, with a drop-down that switches
' between views. Page_Load reads the user, the node and the data objects. It then rebuilds the
' grids for the view stored in ViewState("AlertType"), or for the ATV query value on first load.
' Each grid is built through BindGrid, with action images from SetAlertActionImage. Image clicks
' come back through grd_ImageClick, which reads hidden cells 0 to 2 of the row to delete, open a
' watch, open a details page or request node status.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ZenleVan

Public Class Nodal_Display_Alerts
    Inherits System.Web.UI.UserControl

    Protected WithEvents drpAlertType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblNoAlert As Global.System.Web.UI.WebControls.Label
    Protected WithEvents MMPanel As Global.System.Web.UI.WebControls.Panel

    Dim UserID As Integer
    Dim Provider As String
    Dim connection As String
    Public WithEvents grd As AlertGrid
    Dim oAlert As MM_Alert.Alert
    Dim ObjNode As MM_Nodes.Nodes
    Dim oCommon As MM_CommonFunctions.CommonFunctions
    Dim ImageTemplateControl As Control

    Dim Nodal_ID As Integer

    ''' <summary>
    ''' Returns the request's profile cast to the site's generated profile type.
    ''' </summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Returns the running application object cast to the site's generated global application
    ''' class.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Any unhandled error raised in this control sends the browser to the shared exception page
    ''' instead of rendering the rest.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
    ''' <summary>
    ''' The AM query value asks the client page to start with the alert pane minimised (MIN) or with
    ''' the full nodal layout (MAX). Any other value, or no value, registers nothing.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Dim lcstrStartupScript As String
        Dim client As ClientScriptManager = Page.ClientScript

        If Not (IsNothing(Request.QueryString("AM"))) Then
            If Request.QueryString("AM") = "MIN" Then
                ' The registration key stops the same startup call being emitted twice when more
                ' than one instance of this control registers it.
                If Not client.IsStartupScriptRegistered(Me.GetType(), "MinimizeWindowNodal") Then
                    lcstrStartupScript = "javascript:MinimizeWindowNodal('TDAlerts0','TDAlerts','TDAlerts2');"
                    client.RegisterStartupScript(Me.GetType(), "MinimizeWindowNodal", lcstrStartupScript, True)
                End If
            ElseIf Request.QueryString("AM") = "MAX" Then
                If Not client.IsStartupScriptRegistered(Me.GetType(), "FullWindowNodal") Then
                    lcstrStartupScript = " javascript:FullWindowNodal('Nodes','Data','Metrics','Table','Alerts');"
                    client.RegisterStartupScript(Me.GetType(), "FullWindowNodal", lcstrStartupScript, True)
                End If
            End If
        End If
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim FEV As String = Request.QueryString("FEV")
        ' The login name must be numeric, or CInt throws and Page_Error redirects.
        UserID = CInt(Page.User.Identity.Name) ' user will be same throughout the application
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        ' A missing query value compares equal to an empty string in VB, so Nodal_ID keeps its
        ' default of 0 when the key is absent.
        If Not Request.QueryString("Nodal_ID") = "" Then
            Nodal_ID = CInt(Request.QueryString("Nodal_ID"))
        End If
        oAlert = New MM_Alert.Alert(Provider, connection)
        oCommon = New MM_CommonFunctions.CommonFunctions(Provider, connection)
        ObjNode = New MM_Nodes.Nodes(Provider, connection)
        ' Grids are added at run time and are not kept across postbacks. Page_Load therefore
        ' rebuilds the grid set for the last view, so that image clicks on the rebuilt
        ' ImageButtons can raise their events.
        If Not Page.IsPostBack Then
            LoadAlertType()
            If IsNothing(Request.QueryString("ATV")) Then
                ListAlertForNode()
            End If
        ElseIf Me.ViewState("AlertType").ToString = "0" And drpAlertType.SelectedValue = Me.ViewState("AlertType").ToString Then
            ListAlertForNode()
        ElseIf Me.ViewState("AlertType").ToString = "1" And drpAlertType.SelectedValue = Me.ViewState("AlertType").ToString Then
            ListAllAlertDateWise()
        ElseIf Me.ViewState("AlertType").ToString = "2" And drpAlertType.SelectedValue = Me.ViewState("AlertType").ToString Then
            ListAllAlertTypeDetails()
        ElseIf drpAlertType.SelectedValue = Me.ViewState("AlertType").ToString Then
            ListSelectedAlertType(UserID, Me.ViewState("AlertType").ToString)
        End If
        ' Stores the selection for the next postback, which compares it with the posted drop-down
        ' value.
        Me.ViewState("AlertType") = drpAlertType.SelectedItem.Value
    End Sub
    ''' <summary>
    ''' Builds one grid for a single alert type, with headers shown and titled with the selected
    ''' item's text.
    ''' </summary>
    Private Sub ListSelectedAlertType(ByVal UserID As Integer, ByVal AlertType As String)
        Dim bAddActionText As Boolean = False
        Dim ds As DataSet
        ds = ListAlertDetailTypeWise(UserID, AlertType)
        Dim i As Integer
        ' The loop bound is read once, so removing index 0 Count times empties the panel. For
        ' example, 3 children give 3 removals.
        For i = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        grd = New AlertGrid
        AddHandler grd.ImageClick, AddressOf grd_ImageClick
        AddHandler grd.ICommand, AddressOf grd_ICommand
        ' bAddActionText is a fresh local set to False, so the Actions caption is always applied
        ' here.
        If Not bAddActionText Then
            grd.ActionText = "Actions"
            bAddActionText = True
            grd.VisibleHeader = True
        Else
            grd.VisibleHeader = False
        End If
        grd.HideAllOnMinimize = True
        SetGridAttribute(grd, drpAlertType.Items(drpAlertType.SelectedIndex).ToString)
        grd.VisibleHeader = True
        SetGridAttribute(grd, drpAlertType.Items(drpAlertType.SelectedIndex).ToString)
        ' Passing True adds the created-date column, which places the Actions template at cell
        ' index 5, the index grd_ICommand expects.
        BindGrid(AlertType, grd, ds.Tables(0), True)
    End Sub
    ''' <summary>
    ''' Fills the drop-down with this node's alert types, using ALERT_DESC as the text and
    ''' ALERT_TYPE as the value. If ATV is given, it selects that value and builds its view at once.
    ''' </summary>
    Private Sub LoadAlertType()
        Dim DTAlertType As New DataTable
        DTAlertType = oAlert.GetAllAlertTypeForNodal(UserID, Nodal_ID)
        drpAlertType.DataSource = DTAlertType
        drpAlertType.DataTextField = "ALERT_DESC"
        drpAlertType.DataValueField = "ALERT_TYPE"
        ' Binds the whole user control, including the drop-down's new data source.
        DataBind()
        If Not IsNothing(Request.QueryString("ATV")) Then
            ' ATV must match an item's value, or setting SelectedValue throws.
            drpAlertType.SelectedValue = Request.QueryString("ATV")
            If drpAlertType.SelectedItem.Value = "0" Then
                ListAlertForNode()
            End If
            If drpAlertType.SelectedItem.Value = "1" Then
                ListAllAlertDateWise()
            End If
            If drpAlertType.SelectedItem.Value = "2" Then
                ListAllAlertTypeDetails()
            End If
            ' Any value other than the three reserved ones is treated as a single alert type.
            If Not drpAlertType.SelectedValue = "0" And Not drpAlertType.SelectedValue = "1" And Not drpAlertType.SelectedValue = "2" Then ''Details for the perticular alert
                ListSelectedAlertType(UserID, drpAlertType.SelectedValue)
            End If
            Me.ViewState("AlertType") = drpAlertType.SelectedItem.Value
        Else
            ' The list must contain an item with value "0" for this default selection to succeed.
            drpAlertType.SelectedValue = "0"
        End If
    End Sub
    ''' <summary>
    ''' Runs after Page_Load when the selection changes. It clears the panel and builds the list for
    ''' the new value. Any exception shows an error in the label, and the panel may stay empty.
    ''' </summary>
    Protected Sub LoadAlertTypeSection(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpAlertType.SelectedIndexChanged
        Dim ds As New DataSet
        Dim i As Integer
        For i = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        Try
            If drpAlertType.SelectedItem.Value = "0" Then
                ListAlertForNode()
            End If
            If drpAlertType.SelectedItem.Value = "1" Then
                ListAllAlertDateWise()
            End If
            If drpAlertType.SelectedItem.Value = "2" Then
                ListAllAlertTypeDetails()
            End If
            If Not drpAlertType.SelectedValue = "0" And Not drpAlertType.SelectedValue = "1" And Not drpAlertType.SelectedValue = "2" Then ''Details for the perticular alert
                ListSelectedAlertType(UserID, drpAlertType.SelectedValue)
            End If
            Me.ViewState("AlertType") = drpAlertType.SelectedItem.Value
        Catch ex As Exception
            lblNoAlert.Text = "Error while performing db operation"
            lblNoAlert.Visible = True
        End Try
    End Sub
    ''' <summary>
    ''' Sets the CSS class names for the header and rows, and the caption shown in the grid header.
    ''' </summary>
    Private Sub SetGridAttribute(ByVal grd As AlertGrid, Optional ByVal HeaderText As String = Nothing)
        grd.HeaderStyle = "gGridHeader"
        grd.ItemStyle = "gGridText"
        grd.HeaderText = HeaderText
    End Sub
    ''' <summary>
    ''' Appends one header-less grid per non-reserved type from all of the user's alert types,
    ''' without clearing MMPanel first.
    ''' </summary>
    Private Sub ListAllAlertDateWise()
        Dim ds As DataSet
        Dim str As String
        Dim bAddActionText As Boolean = False
        Dim result As DataTable = New DataTable
        result = oAlert.GetAllAlertType(UserID)
        ' The label is shown only when the type list comes back empty. A Nothing result leaves the
        ' label unchanged.
        If Not result Is Nothing Then
            If result.Rows.Count > 0 Then
                lblNoAlert.Visible = False
            Else
                lblNoAlert.Visible = True
            End If
        End If
        Dim dr As DataRow() = result.Select()
        For i As Integer = 0 To dr.GetUpperBound(0)
            str = dr(i).Item(0).ToString
            ' The reserved codes "0", "1" and "2" are view selectors, not real alert types, so
            ' they get no grid.
            If str <> "0" And str <> "1" And str <> "2" Then
                ds = ListAlertDetailTypeWise(UserID, str)
                grd = New AlertGrid
                AddHandler grd.ImageClick, AddressOf grd_ImageClick
                AddHandler grd.ICommand, AddressOf grd_ICommand
                grd.VisibleHeader = False
                grd.ActionText = ""
                grd.HideAllOnMinimize = True
                SetGridAttribute(grd, "")
                BindGrid(str, grd, ds.Tables(0), True)
                ' The panel keeps the grid it was given. The field is cleared so it no longer
                ' points at the last grid built.
                grd = Nothing
            End If
        Next
        grd = Nothing
    End Sub
    ''' <summary>
    ''' Builds a grid for each alert type attached to Nodal_ID, filled with that node's alerts of
    ''' the type.
    ''' </summary>
    Private Sub ListAlertForNode()
        Dim ds As DataSet
        Dim bAddActionText As Boolean = False
        Dim result As DataTable = New DataTable
        result = oAlert.GetAllAlertTypeForNodal(UserID, Nodal_ID)
        If Not result Is Nothing Then
            If result.Rows.Count > 0 Then
                lblNoAlert.Visible = False
            Else
                lblNoAlert.Visible = True
            End If
        End If
        Dim dr As DataRow() = result.Select()
        For i As Integer = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        ' Example: type rows "0", "1", "D" and "N" give two grids. D carries the Actions caption.
        ' N has no action text and a header width of 100.
        For i As Integer = 0 To dr.GetUpperBound(0)
            If dr(i).Item(0).ToString <> "0" And dr(i).Item(0).ToString <> "1" And dr(i).Item(0).ToString <> "2" Then
                ds = ListAlertForTheNode(UserID, Nodal_ID, dr(i).Item(0).ToString)
                grd = New AlertGrid
                AddHandler grd.ImageClick, AddressOf grd_ImageClick
                AddHandler grd.ICommand, AddressOf grd_ICommand
                If Not bAddActionText Then
                    grd.ActionText = "Actions"
                    bAddActionText = True
                Else
                    grd.HeaderSectionWidth = 100
                    grd.ActionText = Nothing
                End If
                ' Column 1 of the type row is the grid caption, and column 0 is the type code
                ' passed on to BindGrid.
                SetGridAttribute(grd, dr(i).Item(1).ToString)
                grd.VisibleHeader = True
                BindGrid(dr(i).Item(0).ToString, grd, ds.Tables(0), True)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Creates a new Alert object on each call and replaces the shared oAlert field before querying
    ''' a type's details for the user.
    ''' </summary>
    Private Function ListAlertDetailTypeWise(ByVal USER_ID As Integer, ByVal ALERT_TYPE As String) As DataSet
        oAlert = New MM_Alert.Alert(Provider, connection)
        Return oAlert.GetAlterTypeDetail_TypeWise(USER_ID, ALERT_TYPE, "")
    End Function
    ''' <summary>
    ''' Like ListAlertDetailTypeWise, but limits the details to one node number.
    ''' </summary>
    Private Function ListAlertForTheNode(ByVal USER_ID As Integer, ByVal NODE_NUM As Integer, ByVal ALERT_TYPE As String) As DataSet
        oAlert = New MM_Alert.Alert(Provider, connection)
        Return oAlert.GetAlterTypeDetail_ForNode(USER_ID, NODE_NUM, ALERT_TYPE)
    End Function
    ''' <summary>
    ''' Builds a titled grid for each of the user's non-reserved alert types. Only the first grid
    ''' carries the Actions caption. Unlike the other list builders, it leaves lblNoAlert unchanged.
    ''' </summary>
    Private Sub ListAllAlertTypeDetails()
        Dim ds As DataSet
        Dim bAddActionText As Boolean = False
        Dim result As DataTable = New DataTable
        result = oAlert.GetAllAlertType(UserID)
        Dim dr As DataRow() = result.Select()
        Dim i As Integer
        For i = 0 To MMPanel.Controls.Count - 1
            MMPanel.Controls.RemoveAt(0)
        Next
        For i = 0 To dr.GetUpperBound(0)
            If dr(i).Item(0).ToString <> "0" And dr(i).Item(0).ToString <> "1" And dr(i).Item(0).ToString <> "2" Then
                ds = ListAlertDetailTypeWise(UserID, dr(i).Item(0).ToString)
                grd = New AlertGrid
                AddHandler grd.ImageClick, AddressOf grd_ImageClick
                AddHandler grd.ICommand, AddressOf grd_ICommand
                If Not bAddActionText Then
                    grd.ActionText = "Actions"
                    bAddActionText = True
                Else
                    grd.HeaderSectionWidth = 100
                    grd.ActionText = Nothing
                End If
                SetGridAttribute(grd, dr(i).Item(1).ToString)
                grd.VisibleHeader = True
                BindGrid(dr(i).Item(0).ToString, grd, ds.Tables(0), True)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Column order matters. Cells 0, 1 and 2 are hidden and hold REFNUMBER, ALERT_TYPE and
    ''' ALERT_REF, which grd_ImageClick reads by position.
    ''' </summary>
    Private Sub BindGrid(ByVal ALERT_TYPE As String, ByVal dg As AlertGrid, ByVal dt As DataTable, Optional ByVal ShowAlertCreatedData As Boolean = False)

        dg.AddBoundColumn(Nothing, "REFNUMBER", 0, False)
        dg.AddBoundColumn(Nothing, "ALERT_TYPE", 0, False)
        dg.AddBoundColumn(Nothing, "ALERT_REF", 0, False)
        ' The widths add up to 85 with the date column, or 100 without it.
        If ShowAlertCreatedData Then
            dg.AddBoundColumn(Nothing, "ALERT_DESC_VERSION", 70, True)
            dg.AddBoundColumn(Nothing, "ALERT_CREATE_DATE", 15, True)
        Else
            dg.AddBoundColumn(Nothing, "ALERT_DESC_VERSION", 100, True)
        End If
        dg.DataSource = dt
        ' The template column must exist before DataBind so that each row gets its action images.
        dg.AddTemplateColumn("Actions", SetAlertActionImage(ALERT_TYPE))
        dg.DataBind()

        ' The grid joins the panel only after it is bound, so the panel shows the grids in the
        ' order they were built.
        MMPanel.Controls.Add(dg)
    End Sub
    ''' <summary>
    ''' Builds one action image. When AttributeValue is given, it becomes a client onclick script,
    ''' such as a confirm dialog whose false result cancels the postback.
    ''' </summary>
    Private Function CreateActionImage(ByVal ImageId As String, ByVal ImageURL As String, ByVal ImageToolTip As String, Optional ByVal AttributeValue As String = Nothing) As ImageButton
        Dim MMimg As New ImageButton
        MMimg.ID = ImageId
        MMimg.ImageUrl = ImageURL
        MMimg.ToolTip = ImageToolTip
        If Not AttributeValue Is Nothing Then
            MMimg.Attributes.Add("OnClick", AttributeValue)
        End If
        Return MMimg
    End Function
    ''' <summary>
    ''' Chooses the action images by alert type. For example, "S" gets delete and view, "X" only
    ''' delete, "C" only view, and "N" all four. The fixed IDs are what grd_ImageClick dispatches
    ''' on.
    ''' </summary>
    Private Function SetAlertActionImage(ByVal ALERT_TYPE As String) As Control
        ImageTemplateControl = New Control
        If ALERT_TYPE = "D" Or ALERT_TYPE = "N" Or ALERT_TYPE = "T" Or ALERT_TYPE = "R" Or ALERT_TYPE = "A" Or ALERT_TYPE = "P" Or ALERT_TYPE = "I" Then
            ' The eye image is added first, so for these seven types it is the template cell's
            ' first control, which grd_ICommand recolours.
            ImageTemplateControl.Controls.Add(CreateActionImage("MMBlueEyeImg", "~/images/eye_Icon.gif", "click to create new watch."))
        End If
        If ALERT_TYPE = "D" Or ALERT_TYPE = "N" Or ALERT_TYPE = "T" Or ALERT_TYPE = "S" Or ALERT_TYPE = "O" Or ALERT_TYPE = "P" Or ALERT_TYPE = "I" Or ALERT_TYPE = "X" Or ALERT_TYPE = "Q" Then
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
    ''' <summary>
    ''' The sender's parent's parent is taken as the grid row, and its hidden cells give the
    ''' reference number, type and alert reference set up in BindGrid.
    ''' </summary>
    Private Sub grd_ImageClick(ByVal sender As Object, ByVal e As ZenleVan.MMGrid.MM_Event_Args)
        Dim ALERT_REF, TYPE_ID, NODE_ID, sImage As String
        NODE_ID = sender.parent.parent.Cells(0).Text
        TYPE_ID = sender.parent.parent.cells(1).Text
        ALERT_REF = sender.parent.parent.cells(2).Text
        sImage = sender.ID.ToString
        ' A delete uses cell 0 parsed as an integer, then transfers to Home.aspx keeping the form
        ' data.
        If sImage = "MMDeleteImg" Then
            DELETE_ALERT(Integer.Parse(NODE_ID))
            Server.Transfer("Home.aspx", True)
        ElseIf sImage = "MMBlueEyeImg" Or sImage = "MMGreenEyeImg" Then
            ' ALERT_REF must be numeric for CInt, or the click throws.
            Response.Redirect("Alert/WatchDocument.aspx?NodalRequest=Y&Type=" & TYPE_ID & "&RefNo=" & CInt(ALERT_REF))

        ElseIf sImage = "MMViewImg" Then
            DisplayPropertiesWindow(NODE_ID, TYPE_ID, ALERT_REF)
        ElseIf sImage = "MMStatusImg" Then 'Process For Status requesting
            Dim Result As Integer
            ' Sends a status request for the node whose number is ALERT_REF.
            Result = ObjNode.ProcessNodeStatusRequest(CInt(ALERT_REF))
        End If
    End Sub
    ''' <summary>
    ''' Opens the details page that matches the alert type. For most types it first requires the
    ''' alert check to return 1, and otherwise shows the error label.
    ''' </summary>
    Private Sub DisplayPropertiesWindow(ByVal GrdItem As String, ByVal AlertType As String, ByVal AlertRefNo As String)
        If AlertType = "D" Then  ''for document properties page
            If oCommon.DEL_ALERT_EXIST_FOR_ALERT_REF(UserID, AlertRefNo, AlertType) = 1 Then
                ' Response.Redirect ends the request by default, so the code after this call does
                ' not run once it succeeds.
                Response.Redirect("Document/DocumentProperties.aspx?RefNo=" & AlertRefNo)
            Else
                lblNoAlert.Text = "Error while performing db operation"
                lblNoAlert.Visible = True
                Exit Sub
            End If
            Response.Redirect("Document/DocumentProperties.aspx?RefNo=" & AlertRefNo)
        ElseIf AlertType = "T" Or AlertType = "I" Then  ''for table title page
            If oCommon.DEL_ALERT_EXIST_FOR_ALERT_REF(UserID, AlertRefNo, AlertType) = 1 Then
                Response.Redirect("Table/DataTableContentDefinition.aspx?RefNo=" & AlertRefNo)
            Else
                lblNoAlert.Text = "Error while performing db operation"
                lblNoAlert.Visible = True
            End If
        ElseIf AlertType = "N" Or AlertType = "P" Then  ''for nodes properties page
            If oCommon.DEL_ALERT_EXIST_FOR_ALERT_REF(UserID, AlertRefNo, AlertType) = 1 Then
                Response.Redirect("Nodes/NodesProperties.aspx?NodeID=" & AlertRefNo)
            Else
                lblNoAlert.Text = "Error while performing db operation"
                lblNoAlert.Visible = True
            End If
        ElseIf AlertType = "" Or AlertType = "" Then
        ElseIf AlertType = "S" Then
            Response.Redirect("Nodes/NodeStatusReporting.aspx?NODE_NUM=" & AlertRefNo)
        ElseIf AlertType = "R" Or AlertType = "A" Or AlertType = "C" Then
            Response.Redirect("Document/DocumentRejectionApproval.aspx?DOC_NO=" & AlertRefNo & "&MODE_TYPE=" & AlertType)
        ElseIf AlertType = "O" Or AlertType = "Q" Or AlertType = "E" Then
            ' The reference for these types is three '^'-separated parts. With fewer than three,
            ' indexing Ar throws.
            Dim Ar As String() = Nothing
            Dim TimePeriod, Field_ID, Table_ID, NodeNum As String
            NodeNum = ""
            Table_ID = ""
            Field_ID = ""
            TimePeriod = ""
            Ar = AlertRefNo.Split("^"c)
            Table_ID = Ar(0)
            Field_ID = Ar(1)
            TimePeriod = Ar(2)
            NodeNum = oCommon.GET_NODE_FOR_NODE_TP_ID(Ar(0), Ar(1), Ar(2))
            If oCommon.DEL_ALERT_EXIST_FOR_ALERT_REF(UserID, AlertRefNo, AlertType) = 1 Then
                ' Example: the reference "12^7^3" gives TableNo=12, NodeNo from the lookup on all
                ' three parts, TimePeriod=7 and ID=3.
                Response.Redirect("Table/EditDataSheet.aspx?TableNo=" & Ar(0) & "&NodeNo=" & NodeNum & "&TimePeriod=" & Ar(1) & "&ID=" & Ar(2))
            Else
                lblNoAlert.Text = "Error while performing db operation"
                lblNoAlert.Visible = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the current grd or the no-alert label, depending on whether the table has rows. It
    ''' needs grd to refer to a grid.
    ''' </summary>
    Private Sub GridVisibility(ByVal DTable As DataTable)
        If DTable.Rows.Count > 0 Then
            grd.Visible = True
            lblNoAlert.Visible = False
        Else
            grd.Visible = False
            lblNoAlert.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Returns a script that opens URL in a fixed-size popup and centres it. For example, a width
    ''' of 400 and a height of 300 move it to half the available width minus 200 and half the
    ''' available height minus 150.
    ''' </summary>
    Private Function CreateScript(ByVal URL As String, ByVal Height As Integer, ByVal Width As Integer, ByVal GridItemID As String, ByVal Type As String, ByVal RefNo As Integer) As String
        Dim Win As String
        Win = "var Win = window.open('" & URL & "?id=" & GridItemID & "&Type=" & Type & "&RefNo=" & RefNo & "','','width=" & Width & ",height=" & Height & ",status=no,toolbar=0,location=0,menubar=0,titlebar=0,resizable=0,addressbar=0');"
        Return Win & "Win.moveTo(screen.availWidth/2-(" & Width & "/2),screen.availHeight/2-(" & Height & "/2));"
    End Function
    ''' <summary>
    ''' Deletes the alert with this reference number through the shared oAlert object.
    ''' </summary>
    Private Sub DELETE_ALERT(ByVal REFNUMBER As Integer)
        Dim RESULT As Integer
        RESULT = oAlert.DELETE_MMALERT(REFNUMBER)

    End Sub
    ''' <summary>
    ''' Handlers are attached before BindGrid so this runs while the rows bind and DataItem is
    ''' filled. Header and footer rows are skipped.
    ''' </summary>
    Protected Sub grd_ICommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' Data column 2 is taken as the type code and compared in upper case, so lower-case
            ' codes match too. The list is the same set of types that receives the eye image.
            If e.Item.DataItem(2).ToString.ToUpper = "D" Or e.Item.DataItem(2).ToString.ToUpper = "N" Or e.Item.DataItem(2).ToString.ToUpper = "T" Or e.Item.DataItem(2).ToString.ToUpper = "R" Or e.Item.DataItem(2).ToString.ToUpper = "A" Or _
                e.Item.DataItem(2).ToString.ToUpper = "P" Or e.Item.DataItem(2).ToString.ToUpper = "I" Then
                If (oCommon.CheckDocHasWatch(UserID, e.Item.DataItem(2).ToString, CInt(e.Item.DataItem(1).ToString))) Then
                    ' Index 5 is the Actions cell when the date column is present, and its first
                    ' control is the eye image. The image turns green when the user already has a
                    ' watch.
                    CType(e.Item.Controls(5).Controls(0), ImageButton).ImageUrl = "~/images/eye_Icon_green.gif"
                    CType(e.Item.Controls(5).Controls(0), ImageButton).ToolTip = "Click to view the watch."
                End If
            End If
        End If
    End Sub


End Class
