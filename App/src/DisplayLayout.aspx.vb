' On every load, reads the data provider and connection string from application settings and the
' table number from the query string, then passes all three to DisplayLayoutsheet1 so it can show
' that table.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Configuration
Imports System.Data

Partial Class Table_DisplayLayout
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Private Provider, Connection As String
    Private UserId As Integer
    Private Dtable As DataTable
    Private tableno As Integer
    Private DOCXMLDataSource As XmlDataSource

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Provider = ConfigurationManager.AppSettings("Provider")
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        UserId = Page.User.Identity.Name
        tableno = Request.QueryString.Item("TableNo")
        ' Page Load runs before the control renders, so these values are set in time for its
        ' output.
        DisplayLayoutsheet1.TableNo = tableno
        DisplayLayoutsheet1.Provider = Provider
        DisplayLayoutsheet1.ConnectionString = Connection
    End Sub
End Class
