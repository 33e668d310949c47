' Lists the tables available to the signed-in user and sends the chosen one to a data-entry page.
' Page_Load reads the numeric user ID and the connection settings on every request, then binds the
' dropdown through fillTabNo only on the first request. btnDisplay_Click passes the selected table
' number to the data-entry page, and Button1 redirects to the out-of-office page.
Imports MM_User
Imports BrateZo
Imports System.Web.UI
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Configuration.ConfigurationManager
Imports System.Web.UI.WebControls
Imports System.Web.Configuration
Imports System.Web.UI.HtmlControls

Public Class Test
    Inherits System.Web.UI.Page

    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents myDiv As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents ss As System.Web.UI.WebControls.HyperLink
    Protected WithEvents hylnk As System.Web.UI.WebControls.HyperLink
    Protected WithEvents btnViewDocument As System.Web.UI.WebControls.Button
    Protected WithEvents lblCallerPage As System.Web.UI.WebControls.Label
    Protected WithEvents hdnCallerPage As System.Web.UI.WebControls.HiddenField
    Protected WithEvents btnBackToCaller As System.Web.UI.WebControls.Button
    Protected WithEvents drpTabNo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnDisplay As System.Web.UI.WebControls.Button
    Protected WithEvents hlnkDataGird As System.Web.UI.WebControls.HyperLink
    Protected WithEvents hylnkTableDocClass As System.Web.UI.WebControls.HyperLink
    Protected WithEvents txtbk As System.Web.UI.WebControls.TextBox
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Set from the identity name in each Page_Load, because page fields do not survive between
    ''' requests.
    ''' </summary>
    Dim UserID As Integer
    Dim Provider, Connection As String
    Dim oDgDe As Data_Grid_Data_Entry
    Dim oUser As User

    Dim ds As New DataSet
    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Response.Redirect("User\OutofOffice.aspx")
    End Sub

    Private Sub UpdateWebConfig(ByVal keyName As String, ByVal keyVal As String)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' CInt raises an exception when the identity name is not a whole number.
        UserID = CInt(Page.User.Identity.Name)
        txtbk.Text = "hjkljkljkljkljl;jljljkljkljkl kljkldfsjfklsjf jfskldfjs jfklsdjfs jfklsdjfsj fsjdlfjs kjsdfklfk jsfkldfjslk jfsdlfjkjlsfdkl"

        Connection = ConfigurationManager.AppSettings("ConnectionString")

        Provider = ConfigurationManager.AppSettings("Provider")
        ' Binding again on postback would reset the selection that btnDisplay_Click reads.
        If Not IsPostBack Then
            fillTabNo()
        End If
    End Sub

    ''' <summary>
    ''' Needs Provider, Connection and UserID, which Page_Load sets first.
    ''' </summary>
    Sub fillTabNo()
        oDgDe = New Data_Grid_Data_Entry(Provider, Connection)
        Dim dt As DataTable
        dt = oDgDe.GetTblNAme(CStr(UserID))
        ' The returned table must contain TABLE_NAME and TABLENO columns, or DataBind fails.
        drpTabNo.DataTextField = "TABLE_NAME"
        drpTabNo.DataValueField = "TABLENO"
        drpTabNo.DataSource = dt
        drpTabNo.DataBind()
    End Sub


    Protected Sub btnDisplay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDisplay.Click
        ' A selected TABLENO of 7 yields "?TabNo=7". An empty list gives an empty value.
        Response.Redirect("datagriddataentry/datagriddataentry.aspx?TabNo=" & drpTabNo.SelectedValue)
    End Sub
End Class
