' When form1 loads, it reads the Provider and ConnectionString app settings, builds a PseudoTables
' from them and binds MMDataTable1 to the column definitions it returns. Any unhandled page error
' redirects to the exception page.
Imports System.Data
Imports BrateZo

Partial Class Table_ForcheckColumn
    Inherits System.Web.UI.Page

    Protected TableNo As Integer
    Dim UserID As Integer
    Dim Provider As String
    Dim connection As String
    Private oPseudoTable As PseudoTables

    Protected Sub form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles form1.Load
        UserID = Me.Page.User.Identity.Name
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        oPseudoTable = New PseudoTables(Provider, connection)
        ' The argument is fixed at 2, so every request shows the same definitions.
        MMDataTable1.DataSource = oPseudoTable.GetAllColumnsDefinitionForTable(2)
        MMDataTable1.DataBind()

    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
