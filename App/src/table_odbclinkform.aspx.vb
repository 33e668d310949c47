Imports System.Web
Imports System.Web.UI
Imports System.Configuration
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports BrateZo
Imports MMComLib11Vx
Imports LANMETEC.ENCRYPTION

''' <summary>
''' An ASP.NET page that edits the ODBC link of one table. On first load it reads the table's stored
''' connection parameter and splits it into DSN, user, password, database and leftover
''' connection-string parts held in form fields. It then shows either a DSN drop-down filled from
''' the machine's DSN list or a free connection-string box, depending on which radio button is
''' checked. AjaxPro methods let client script test a connection, fetch a built connection string or
''' list catalogs, each passing straight to CommanClass_MMData.
''' </summary>
Public Class Table_ODBCLinkForm
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Dim constr As String
    Dim Arr As String
    Dim splitArr() As String
    Dim temp As String
    Dim tmpPwd As String
    Dim i As Integer
    Dim oTables As PseudoTables
    Dim conn, SelectStatements As String
    Dim CommanClass_MMData As New MMComLib11Vx.CommanClass_MMData
    Dim EncMgr As New LANMETEC.ENCRYPTION.Encryption

    Dim tblid As String
    Dim Provider As String
    Dim connection As String
    Dim Dtable As DataTable



    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Registering the page type exposes the AjaxMethod functions below to client script; this
        ' runs on every request, postbacks included.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Table_ODBCLinkForm))

        Provider = ConfigurationManager.AppSettings("Provider")
        connection = ConfigurationManager.AppSettings("ConnectionString")

        ' oTables is rebuilt on each request from the Provider and ConnectionString app settings
        ' so PopulateExistingData can read the table definition.
        oTables = New BrateZo.PseudoTables(Provider, connection)

        tblid = Request.QueryString.Get("Table")

        ' Stored values load only on the first request, so postbacks keep what the user has
        ' edited.
        If Not (tblid = 0) And Not IsPostBack Then
            'to display existing filter query
            PopulateExistingData(tblid)

        End If

        If radDataSource.Checked Then

            ' The selection is saved before rebinding because BindDsnTodrpDataSource restores it
            ' from ViewState("temp") on postback.
            Me.ViewState("temp") = drpDataSource.SelectedValue
            BindDsnTodrpDataSource()

        ElseIf radConnectionString.Checked Then

            drpDataSource.Enabled = False
            btnRefresh.Disabled = True
            txtConnection.Enabled = True
        End If

        ' error=1 in the query string shows the warning block; any other value hides it.
        If (Request.QueryString.Get("error") = 1) Then
            Warning.Style.Add("display", "block")
        Else
            Warning.Style.Add("display", "none")

        End If

        ConnectionPanel.Style("display") = "block"
        RefreshPanel.Style("display") = "none"
        FilterPanel.Style("display") = "none"

    End Sub

    Protected Sub Page_Error(sender As Object, e As EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    Protected Sub btnRefresh_ServerClick(sender As Object, e As EventArgs) Handles btnRefresh.ServerClick
        Try
            BindDsnTodrpDataSource()


        Catch ex As Exception

        End Try

    End Sub


    Sub BindDsnTodrpDataSource()
        ' MM_GetDSNList returns the DSN names as one comma-separated string; each name becomes
        ' both the text and the value of a drop-down item.
        Arr = CommanClass_MMData.MM_GetDSNList()

        Try
            splitArr = Arr.Split(",")

            For i = 0 To splitArr.Length
                drpDataSource.DataSource = splitArr
                drpDataSource.DataTextField = ""
                drpDataSource.DataValueField = ""
                drpDataSource.DataBind()
            Next


            ' On postback the selection comes from the value saved in Page_Load; on first load it
            ' comes from hdnDsnName, which PopulateExistingData fills.
            drpDataSource.SelectedValue = IIf(IsPostBack, Me.ViewState("temp"), hdnDsnName.Value)


            drpDataSource.Enabled = True
            btnRefresh.Disabled = False
            txtConnection.Enabled = False
            btnBuild.Disabled = True
        Catch ex As Exception
        End Try
    End Sub

    <AjaxPro.AjaxMethod()> _
    Public Function ODBCTestConnection(ByVal conn As String, ByVal sql As String) As String
        Return CommanClass_MMData.TestOdbcConnection(conn, sql)
    End Function
    <AjaxPro.AjaxMethod()> _
    Public Function ODBCTestConnectionOK(ByVal conn As String, ByVal sql As String) As String
        Return CommanClass_MMData.TestOdbcConnection(conn, sql)
    End Function
    <AjaxPro.AjaxMethod()> _
    Public Function ODBCGetConnString() As String
        Return CommanClass_MMData.ShowBuildGetConn()
    End Function

    <AjaxPro.AjaxMethod()> _
    Public Function ODBCCatalogConnection(ByVal conn As String) As String
        Return CommanClass_MMData.MM_GetSQlCatalogs(conn)
    End Function


    Private Sub PopulateExistingData(ByVal TableId As Integer)
        Dtable = oTables.Select_Column_MMTableDef(TableId)
        ' A null DATA_CONNECT_PARAM leaves every field empty and lastrefresh unset.
        If IsDBNull(Dtable.Rows(0).Item("DATA_CONNECT_PARAM")) Then Exit Sub
        'the connection as the form's OK wrote it: DSN= or a connection string, then UID=, PWD=, DATABASE=
        constr = ""
        ' Example: "DSN=Sales;UID=u1;PWD=p;DATABASE=db;X=1" sets hdnDsnName "Sales", txtUserName
        ' "u1", hdnPwd "p", hdnDatabase "db". Each Substring offset is the key length plus one,
        ' which skips the key and its equals sign. Unmatched parts such as "X=1" are rejoined with
        ' semicolons into constr.
        For Each Part As String In CStr(Dtable.Rows(0).Item("DATA_CONNECT_PARAM")).Split(";")
            Select Case Part.Split("=")(0)
                Case "DSN" : hdnDsnName.Value = Part.Substring(4)
                Case "UID" : txtUserName.Value = Part.Substring(4)
                Case "PWD" : hdnPwd.Value = Part.Substring(4)
                Case "DATABASE" : hdnDatabase.Value = Part.Substring(9)
                Case Else : constr = constr & IIf(constr = "", "", ";") & Part
            End Select
        Next
        ' With no DSN part, the form switches to connection-string mode and shows the rejoined
        ' remainder.
        If hdnDsnName.Value = "" Then
            radDataSource.Checked = False
            radConnectionString.Checked = True
            txtConnection.Text = constr
        End If
        lastrefresh.Value = Dtable.Rows(0).Item("DATA_CONNECT_LAST_REFRESH").ToString
    End Sub

End Class
