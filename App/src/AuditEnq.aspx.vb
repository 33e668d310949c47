Imports MM_Searches.Search
Imports MM_User
Imports MM_Nodes
Imports MM_CommonFunctions
Imports MM_AUDIT

Partial Public Class Admin_AuditEnq
    Inherits System.Web.UI.Page

    'Search Class
    Protected TableNo As Integer
    ''' <summary>
    ''' Connection settings read from AppSettings on each load and passed to every data-access
    ''' object that Page_Load builds.
    ''' </summary>
    Dim con As String
    Dim UserID As Integer
    Dim Provider As String
    Private objSearch As MM_Searches.Search
    Private dtable As DataTable
    Dim OCommon As CommonFunctions
    Dim ObjUser As MM_User.User
    Dim ONodes As Nodes
    Dim oAudit As MM_AUDIT.Audit
    Private SearchString As String

    'ArrayLists and datatables to store nodes returned from search
    Private PhraseArrayList As System.Collections.ArrayList
    Private WordArrayList As System.Collections.ArrayList
    Private NodeNumList As New System.Collections.ArrayList
    Private TypeList As New System.Collections.ArrayList
    Private PhraseTable As DataTable
    Private WordTable As DataTable

    ' Integer to store total levels
    Private TotalPoint As Integer
    ' Booleans to store options
    Private SearchSynopsis As Boolean
    Private IncludeDeleted As Boolean
    Private OwnedBy As Integer

    Private NodeList As String
    Private tablist As New ArrayList
    Private FDate As String
    Private SDate As String


    ''' <summary>
    ''' Any unhandled exception during page processing sends the browser to the shared exception
    ''' page instead of showing the error.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registration runs on every request, so the client-side proxy for DEL_MMAUDIT is emitted
        ' each time the page renders.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Admin_AuditEnq))
        con = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        Provider = (System.Configuration.ConfigurationManager.AppSettings("Provider"))
        ObjUser = New User(Provider, con)
        oAudit = New MM_AUDIT.Audit(Provider, con)
        OCommon = New CommonFunctions(Provider, con)
        ' A session without UserType is treated as not logged in: the forms ticket is cleared and
        ' the user is sent to the login page.
        If Not (Session("UserType") Is Nothing) Then

        Else
            System.Web.Security.FormsAuthentication.SignOut()
            Response.Redirect("login.aspx")
        End If
        ' The user list is bound only on the first request; on postbacks the dropdown keeps its
        ' items and selection through view state.
        If Not Page.IsPostBack Then

            FillUserCodeDropDown()

        End If
        ' Defaults the range to the current month whenever the To box is blank, on postbacks too.
        ' Mid from position 3 of the dd/MM/yyyy text keeps "/MM/yyyy", so prefixing "01" gives the
        ' first day of the same month.
        If txtToDate.Text = "" Then
            Dim NowDate As Date = Now
            Dim CurrentDate As String = Format(NowDate, "dd/MM/yyyy")
            txtToDate.Text = CurrentDate
            txtFromDate.Text = "01" + Mid(CurrentDate, 3, 99)
        End If


    End Sub
    ''' <summary>
    ''' Binds the active users plus a leading "All Users" entry.
    ''' </summary>
    Public Sub FillUserCodeDropDown()

        dtable = ObjUser.GetActiveUsers()
        Dim dr As DataRow = dtable.NewRow()

        dr("user_code") = "All"
        ' The value -1 is the sentinel that LoadAuditEvents turns into an empty user filter,
        ' meaning no restriction on user.
        dr("user_id") = "-1"
        dr("user_name") = "All Users"
        dtable.Rows.InsertAt(dr, 0)

        drpUser.SelectedValue = "-1"
        drpUser.DataSource = dtable
        drpUser.DataTextField = "USER_NAME"
        drpUser.DataValueField = "User_ID"
        drpUser.DataBind()
    End Sub
    ''' <summary>
    ''' Collects the filter values, runs the audit query and adds a shortened details column. It
    ''' then stores the filter and the result in session for purge and export, and binds the grid.
    ''' </summary>
    Private Sub LoadAuditEvents()
        Dim rtnTable As DataTable
        rtnTable = New DataTable()
        Dim hshpara As Hashtable
        Dim stDate As String
        Dim SD As Array
        Dim stDate1 As String
        Dim eD As Array
        Dim txtSearchUser As String
        Dim txtEDate As String
        Dim txtSDate As String
        Dim txtEventType As String
        Dim txtItemRef As String
        Dim txtEvent As String
        Dim strSearchTerm As String
        Dim SearchVersion As String


        txtSearchUser = ""
        txtEDate = ""
        txtSDate = ""
        txtEventType = ""
        txtEvent = ""
        txtItemRef = ""
        strSearchTerm = ""
        SearchVersion = ""


        ' Each "all" choice and each blank text box becomes an empty string, which is passed to
        ' Get_Audit as the no-filter value.
        If drpUser.SelectedValue = "-1" Then
            txtSearchUser = ""

        Else
            txtSearchUser = drpUser.SelectedValue
        End If

        ' A reference of a single character is ignored like an empty one, while version and search
        ' term accept one character.
        If Len(txtSRef.Text) <= 1 Then
            txtItemRef = ""
        Else
            txtItemRef = txtSRef.Text
        End If

        If drpStype.SelectedValue = "ALL" Then
            txtEventType = ""

        Else
            txtEventType = drpStype.SelectedValue
        End If

        If drpEType.SelectedValue = "ALL" Then
            txtEvent = ""

        Else
            txtEvent = drpEType.SelectedValue
        End If

        If Len(txtVersion.Text) < 1 Then
            SearchVersion = ""
        Else
            SearchVersion = txtVersion.Text
        End If

        If Len(txtSearchTerm.Text) < 1 Then
            strSearchTerm = ""
        Else
            strSearchTerm = txtSearchTerm.Text
        End If

        ' The boxes hold dd/MM/yyyy text. Splitting on "/" gives day, month and year, which are
        ' reordered to MM/dd/yyyy for CDate and then reformatted as "dd MMM yyyy". Text with fewer
        ' than two slashes throws IndexOutOfRangeException here.
        stDate = txtFromDate.Text
        SD = stDate.Split("/"c)
        txtSDate = SD(1) & "/" & SD(0) & "/" & SD(2)
        txtSDate = CDate(txtSDate).ToString("dd MMM yyyy")

        stDate1 = txtToDate.Text
        eD = stDate1.Split("/"c)
        txtEDate = eD(1) & "/" & eD(0) & "/" & eD(2)
        txtEDate = CDate(txtEDate).ToString("dd MMM yyyy")


        rtnTable = oAudit.Get_Audit(txtSearchUser, txtSDate, txtEDate, txtEventType, strSearchTerm, SearchVersion, txtEvent, txtItemRef)
        ' Grid display column. Details longer than 50 characters are cut to the first 50 plus "
        ' ...", so an 80-character text shows as 54 characters; shorter text is copied unchanged.
        ' It is appended after the query columns, so it does not shift the column positions that
        ' the export reads.
        rtnTable.Columns.Add("NewEventDetails", GetType(String))

        For i As Integer = 0 To rtnTable.Rows.Count - 1
            If rtnTable.Rows(i).Item("Event Details").ToString.Length > 50 Then
                rtnTable.Rows(i).Item("NewEventDetails") = rtnTable.Rows(i).Item("Event Details").ToString.Substring(0, 50) + " ..."
            Else
                rtnTable.Rows(i).Item("NewEventDetails") = rtnTable.Rows(i).Item("Event Details").ToString
            End If
        Next

        ' Export is offered only when the enquiry returned rows.
        If rtnTable.Rows.Count > 0 Then
            btnExport.Visible = True
        Else
            btnExport.Visible = False
        End If


        hshpara = New Hashtable

        hshpara("SEARCH_USER_ID") = txtSearchUser
        hshpara("SEARCH_DATETIME_FROM") = txtSDate
        hshpara("SEARCH_DATETIME_TO") = txtEDate
        hshpara("SEARCH_TYPE") = txtEventType
        hshpara("SEARCH_REF") = strSearchTerm
        hshpara("SEARCH_VERSION") = SearchVersion
        hshpara("SEARCH_EVENT") = txtEvent
        hshpara("SEARCH_ITEM_REF") = txtItemRef

        ' "Purge" holds exactly the filter behind this result, so DEL_MMAUDIT deletes what the
        ' user last listed. "Bk" holds the table that btnExport_Click writes out. Both are
        ' overwritten by each enquiry.
        Session("Purge") = hshpara
        Session("Bk") = rtnTable

        If (Not (rtnTable) Is Nothing) Then
            Me.grdAuditEvents.DataSource = rtnTable
            Me.grdAuditEvents.DataBind()
            Me.grdAuditEvents.Visible = True
        Else
            Me.grdAuditEvents.Visible = False
        End If

    End Sub

    Protected Sub btnenquiry_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnenquiry.Click

        LoadAuditEvents()
    End Sub

    Protected Sub btnExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExport.Click
        '******************************************************
        '* Exports a csv from the Audit Report data
        '******************************************************
        Response.Clear()
        Dim dta As DataTable

        ' Relies on an enquiry having run in this session; the export button only becomes visible
        ' after one.
        dta = CType(Session.Item("Bk"), DataTable)

        Response.ContentType = "Text/Plain"
        Response.AppendHeader("Content-Disposition", "attachment;filename=AuditDetails.csv")

        'heading row
        Response.Write("EVENT DATE")
        Response.Write(",")
        Response.Write("USER NAME")
        Response.Write(",")
        Response.Write("AUDIT TYPE")
        Response.Write(",")
        Response.Write("ITEM REF")
        Response.Write(",")
        Response.Write("EVENT DETAILS")
        Response.Write(",")
        Response.Write("EVENT")
        Response.Write(",")
        Response.Write(vbCrLf)

        If dta.Rows.Count > 0 Then
            For idx As Integer = 0 To dta.Rows.Count - 1
                ' Fields are written by position, 0 to 5, in the header's order. Commas are
                ' replaced by spaces so a value cannot split into extra columns; no quoting is
                ' applied.
                Response.Write(dta.Rows(idx).Item(0).ToString.Replace(",", " "))
                Response.Write(",")
                Response.Write(dta.Rows(idx).Item(1).ToString.Replace(",", " "))
                Response.Write(",")
                Response.Write(dta.Rows(idx).Item(2).ToString.Replace(",", " "))
                Response.Write(",")
                Response.Write(dta.Rows(idx).Item(3).ToString.Replace(",", " "))
                Response.Write(",")
                Response.Write(dta.Rows(idx).Item(4).ToString.Replace(",", " "))
                Response.Write(",")
                Response.Write(dta.Rows(idx).Item(5).ToString.Replace(",", " "))
                Response.Write(vbCrLf)
            Next
        End If


        ' Ends the response so the page markup is not appended after the CSV data.
        Response.End()

    End Sub

    ''' <summary>
    ''' Called from the browser through AjaxPro with read/write session access so it can read the
    ''' "Purge" filter. Page_Load does not run for this call, so the method builds its own Audit
    ''' object from configuration. It needs an earlier enquiry in the same session; without one
    ''' hshpara is Nothing and reading its keys throws.
    ''' </summary>
    <AjaxPro.AjaxMethod(AjaxPro.HttpSessionStateRequirement.ReadWrite)> _
    Public Function DEL_MMAUDIT() As String

        Dim con As String
        Dim Provider As String
        Dim rtnInt As Integer

        Dim hshpara As Hashtable
        hshpara = CType(Session("Purge"), Hashtable)

        Provider = (System.Configuration.ConfigurationManager.AppSettings("Provider"))
        con = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        oAudit = New MM_AUDIT.Audit(Provider, con)

        rtnInt = 0
        ' Passes the same eight filter values, in the same order, that LoadAuditEvents passed to
        ' Get_Audit.
        rtnInt = oAudit.Del_Audit(CStr(hshpara("SEARCH_USER_ID")), CStr(hshpara("SEARCH_DATETIME_FROM")), CStr(hshpara("SEARCH_DATETIME_TO")), CStr(hshpara("SEARCH_TYPE")), CStr(hshpara("SEARCH_REF")), CStr(hshpara("SEARCH_VERSION")), CStr(hshpara("SEARCH_EVENT")), CStr(hshpara("SEARCH_ITEM_REF")))

        Return "Data Purge Successfully!!!"
    End Function

End Class
