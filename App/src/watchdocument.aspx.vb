Imports System.Data.SqlClient
Imports System.Data
''' <summary>
''' An ASP.NET page that lets the signed-in user create, change or remove a watch on one item, named
''' by a type code and reference number taken from the query string. On every request, Page_Load
''' copies the query values into fields. On first load it also fills the two drop-downs for the item
''' type, restores any saved watch settings, and sets the buttons from the user's grant on the item.
''' Saving updates or inserts depending on whether a watch already exists. Saving, removing and
''' cancelling each redirect to a nodal page, to the page named by the FEV query value, or to home.
''' </summary>
Public Class WatchDocument
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Single-letter item code. SetWindowDisplayItem handles D, R, N, P and T. It is refilled from
    ''' the query string on each request, so click handlers see the same value the page was opened
    ''' with.
    ''' </summary>
    Dim Type As String
    Dim RefNo As Integer
    Dim selID As String
    Dim Mode As String
    Dim RequestPage As String = ""
    Dim NodalRequest As String = ""
    ''' <summary>
    ''' Filled from the login name by implicit conversion, so that name must be numeric or Page_Load
    ''' throws.
    ''' </summary>
    Dim UserID As Integer
    Dim Provider As String
    Dim connection As String
    Private oDocument As MM_Document.Document
    Private oNode As MM_Nodes.Nodes
    Private oUser As MM_User.User
    Private oCommon As MM_CommonFunctions.CommonFunctions
    Dim GRANTTYPEDT As String
    Dim USER_ID As Integer
    Dim WATCH_TYPE As String
    Dim ITEM_NO As Integer
    ''' <summary>
    ''' These three fields are copied from the controls just before each save or delete call.
    ''' </summary>
    Dim STATUS_TO_SEND As String
    Dim SEND_TYPE As String
    Dim EXTERNAL_EMAIL As String

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        UserID = Page.User.Identity.Name
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        oCommon = New MM_CommonFunctions.CommonFunctions(Provider, connection)
        oDocument = New MM_Document.Document(Provider, connection)
        ' The query string is read before the postback check because the click handlers on later
        ' postbacks need Type, RefNo and the nodal values set again.
        If Not Request.QueryString("Type") Is Nothing Then
            Type = Request.QueryString("Type")
        End If
        If Not Request.QueryString("RefNo") Is Nothing Then
            ' Implicit conversion to Integer: a non-numeric RefNo throws here. A missing one
            ' leaves RefNo at 0.
            RefNo = Request.QueryString("RefNo")
            ViewState("vwDOC_NO") = RefNo
        End If

        If Not Request.QueryString("Mode") Is Nothing Then
            Mode = Request.QueryString("Mode")
        End If
        If Not Request.QueryString("RequestPage") Is Nothing Then
            RequestPage = Request.QueryString("RequestPage")
        End If
        If Not Request.QueryString("NodalRequest") Is Nothing Then
            NodalRequest = Request.QueryString("NodalRequest")
        End If
        ' Binding and loading only on first load keeps the user's own drop-down choices across
        ' postbacks.
        If Page.IsPostBack = False Then
            ' Runs before LoadWatchData because setting SelectedValue needs the list items to be
            ' bound already.
            SetWindowDisplayItem(Type)
            If oCommon.CheckDocHasWatch(UserID, Type, RefNo) Then
                LoadWatchData()
                ' A grant of "V" disables both buttons. Otherwise Remove is enabled because a
                ' watch exists, and Save keeps its markup setting.
                ViewState("GRANTTYPEDT") = oCommon.GET_GRANT_FOR_NODE(UserID, "D", CInt(ViewState("vwDOC_NO")))
                If ViewState("GRANTTYPEDT") = "V" Then
                    btnRemoveWatch.Enabled = False
                    btnSaveAndWatch.Enabled = False
                Else
                    btnRemoveWatch.Enabled = True
                End If
            Else
                ' With no saved watch, Remove is disabled whatever the grant is, since there is
                ' nothing to delete.
                ViewState("GRANTTYPEDT") = oCommon.GET_GRANT_FOR_NODE(UserID, "D", CInt(ViewState("vwDOC_NO")))
                If ViewState("GRANTTYPEDT") = "V" Then
                    btnRemoveWatch.Enabled = False
                    btnSaveAndWatch.Enabled = False
                Else
                    btnRemoveWatch.Enabled = False
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets the window labels and the status choices from the item type. D and R offer amended or
    ''' approved versions; N, P and T offer only amended versions. Any other code leaves the labels
    ''' and the status list as they are in the markup.
    ''' </summary>
    Private Sub SetWindowDisplayItem(ByVal Type As String)
        Dim NewList As Hashtable
        If Type = "D" Or Type = "R" Then
            lblWindowTitle.Text = "Document Watch"
            lblStatusFor.Text = "Watch on document:"
            lblWatchOnDocument.Text = GetWatchForDesc(RefNo, Type)
            NewList = New Hashtable()
            NewList.Add("V", "Amended Versions")
            NewList.Add("A", "Approved Versions Only")
            drpStatusToWatchFor.DataValueField = "Key"
            drpStatusToWatchFor.DataTextField = "Value"
            drpStatusToWatchFor.DataSource = NewList
            drpStatusToWatchFor.DataBind()
            ' Hashtable enumeration order is not defined, so the entry selected by index 0 is
            ' whichever key the table returns first, not necessarily "V".
            drpStatusToWatchFor.Items(0).Selected = True

        ElseIf Type = "N" Or Type = "P" Then
            lblWindowTitle.Text = "Node Watch"
            lblStatusFor.Text = "Watch on Node:"
            lblWatchOnDocument.Text = GetWatchForDesc(RefNo, Type)
            NewList = New Hashtable()
            NewList.Add("V", "Amended Versions")
            drpStatusToWatchFor.DataValueField = "Key"
            drpStatusToWatchFor.DataTextField = "Value"
            drpStatusToWatchFor.DataSource = NewList
            drpStatusToWatchFor.DataBind()
            drpStatusToWatchFor.Items(0).Selected = True

        ElseIf Type = "T" Then
            lblWindowTitle.Text = "Table Watch"
            lblStatusFor.Text = "Watch on table:"
            lblWatchOnDocument.Text = GetWatchForDesc(RefNo, Type)
            NewList = New Hashtable()
            NewList.Add("V", "Amended Versions")
            drpStatusToWatchFor.DataValueField = "Key"
            drpStatusToWatchFor.DataTextField = "Value"
            drpStatusToWatchFor.DataSource = NewList
            drpStatusToWatchFor.DataBind()
            drpStatusToWatchFor.Items(0).Selected = True
        End If


        ' Email is offered as a notification type only when HasUserEmailID reports an address for
        ' the user. Otherwise Message is the only choice.
        oUser = New MM_User.User(Provider, connection)
        If oUser.HasUserEmailID(UserID) Then
            NewList = New Hashtable()
            NewList.Add("M", "Message")
            NewList.Add("E", "Email")
            drpNotificationType.DataValueField = "Key"
            drpNotificationType.DataTextField = "Value"
            drpNotificationType.DataSource = NewList
            drpNotificationType.DataBind()
            drpNotificationType.Items(0).Selected = True
        Else
            NewList = New Hashtable()
            NewList.Add("M", "Message")
            drpNotificationType.DataValueField = "Key"
            drpNotificationType.DataTextField = "Value"
            drpNotificationType.DataSource = NewList
            drpNotificationType.DataBind()
            drpNotificationType.Items(0).Selected = True
        End If

    End Sub

    Private Function GetWatchForDesc(ByVal REF_NO As Integer, ByVal Type As String) As String
        ' Joining "" turns a Nothing description into an empty string, so the label never receives
        ' Nothing.
        Return oCommon.SELECT_WATCH_DESCRIPTION(REF_NO, Type) & ""
    End Function

    Protected Sub btnSaveAndWatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveAndWatch.Click
        ' Page validation blocks the save only when Email is chosen. A Message watch is saved even
        ' if validators fail.
        If drpNotificationType.SelectedValue = "E" AndAlso Not Page.IsValid Then
            Exit Sub
        End If
        Dim IntResult As Integer

        STATUS_TO_SEND = drpStatusToWatchFor.SelectedValue.ToString
        SEND_TYPE = drpNotificationType.SelectedValue.ToString
        EXTERNAL_EMAIL = txtExternalAddress.Text

        ' Upsert: an existing watch for this user, type and reference is updated, otherwise a new
        ' one is inserted, with the same three settings either way.
        If oCommon.CheckDocHasWatch(UserID, Type, RefNo) Then
            IntResult = oCommon.UPDATE_MMWATCHES(UserID, Type, RefNo, STATUS_TO_SEND, SEND_TYPE, EXTERNAL_EMAIL)
        Else
            IntResult = oCommon.INSERT_MMWATCHES(UserID, Type, RefNo, STATUS_TO_SEND, SEND_TYPE, EXTERNAL_EMAIL)
        End If

        ' Only -1 counts as failure. Any other result goes on to the redirect.
        If IntResult = -1 Then
            lblError.Text = "Error occured while processing your request."
            lblError.Visible = True
        Else
            ' When a NodalID is in session, it is passed on as Nodal_ID. For example, FEV=Search
            ' with NodalID 12 goes to ../Search.aspx?FEV=ACT&Nodal_ID=12. Without FEV the target
            ' is NodalDisplay.aspx.
            If Not Session("NodalID") Is Nothing Then
                If Request.QueryString("FEV") <> "" Then
                    Response.Redirect("../" & Request.QueryString("FEV") & ".aspx?FEV=ACT&Nodal_ID=" & Session("NodalID"))
                Else
                    Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
                End If
            Else
                If Request.QueryString("FEV") <> "" Then
                    Response.Redirect("../" & Request.QueryString("FEV") & ".aspx?FEV=ACT")
                Else
                    Response.Redirect("../home.aspx")
                End If

                Response.Redirect("../home.aspx")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Copies the first row of the user's saved watch into the controls. The stored SEND_TYPE and
    ''' STATUS_TO_SEND must match keys bound by SetWindowDisplayItem, or setting SelectedValue
    ''' throws.
    ''' </summary>
    Private Sub LoadWatchData()
        Dim drWatch As IDataReader

        drWatch = oCommon.GetWatchDetailForItemNo(UserID, Trim(Type), RefNo)
        If Not drWatch Is Nothing Then
            drWatch.Read()

            drpNotificationType.SelectedValue = drWatch.Item("SEND_TYPE").ToString()
            drpStatusToWatchFor.SelectedValue = drWatch.Item("STATUS_TO_SEND").ToString()
            ' The external address is shown only for email watches. Message watches show an empty
            ' box.
            If drWatch.Item("SEND_TYPE").ToString() = "E" Then
                txtExternalAddress.Text = drWatch.Item("EXTERNAL_EMAIL").ToString()
            Else
                txtExternalAddress.Text = ""
            End If
            ' The reader is closed only on this path; it is never opened when the lookup returns
            ' Nothing.
            drWatch.Close()

        End If

    End Sub

    Protected Sub btnRemoveWatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveWatch.Click
        Dim IntResult As Integer

        STATUS_TO_SEND = drpStatusToWatchFor.SelectedValue.ToString
        SEND_TYPE = drpNotificationType.SelectedValue.ToString
        EXTERNAL_EMAIL = txtExternalAddress.Text

        ' The delete is keyed by user, type and reference number alone; the control values read
        ' above do not change which watch is removed.
        IntResult = oCommon.DELETE_MMWATCHES(UserID, Type, RefNo)

        If IntResult = -1 Then
            lblError.Text = "Error occured while processing your request."
            lblError.Visible = True
            ' Exiting here skips the redirect, so the error label stays visible on the redisplayed
            ' page.
            Exit Sub
        End If
        If Not Session("NodalID") Is Nothing Then
            If Request.QueryString("FEV") <> "" Then
                Response.Redirect("../" & Request.QueryString("FEV") & ".aspx?FEV=ACT&Nodal_ID=" & Session("NodalID"))
            Else
                Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
            End If
        Else
            If Request.QueryString("FEV") <> "" Then
                Response.Redirect("../" & Request.QueryString("FEV") & ".aspx?FEV=ACT")
            Else
                Response.Redirect("../home.aspx")
            End If
        End If

    End Sub

    Protected Sub drpStatusToWatchFor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles drpStatusToWatchFor.SelectedIndexChanged
        If drpStatusToWatchFor.SelectedValue = "E" Then
            txtExternalAddress.Text = ""
        End If
    End Sub

    Protected Sub drpNotificationType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles drpNotificationType.SelectedIndexChanged
        ' Switching the notification type to Email clears the address box, so a fresh address has
        ' to be entered before saving.
        If drpNotificationType.SelectedValue = "E" Then
            txtExternalAddress.Text = ""
        End If
    End Sub

    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel leaves the watch unchanged and uses the same redirect choice as saving: nodal
        ' page, FEV page, or home.
        If Not Session("NodalID") Is Nothing Then
            If Request.QueryString("FEV") <> "" Then
                Response.Redirect("../" & Request.QueryString("FEV") & ".aspx?FEV=ACT&Nodal_ID=" & Session("NodalID"))
            Else
                Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
            End If
        Else
            If Request.QueryString("FEV") <> "" Then
                Response.Redirect("../" & Request.QueryString("FEV") & ".aspx?FEV=ACT")
            Else
                Response.Redirect("../home.aspx")
            End If

            Response.Redirect("../home.aspx")
        End If

    End Sub
End Class
