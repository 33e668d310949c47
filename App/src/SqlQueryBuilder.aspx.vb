Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Web.Profile
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.Page

''' <summary>
''' Builds an OLE DB connection string from query-string values and shows it in the
''' eConnectionString input, echoing the SQL parameter into the sql textarea. A named DSN is looked
''' up under the machine's ODBC registry key to pick either a Jet or a SQL Server provider; without
''' a DSN a fixed default is used.
''' </summary>
Public Class SqlQueryBuilder
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents eConnectionString As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents sql As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

#End Region

    ''' <summary>
    ''' The Jet or SQL Server choice rests only on the DSN's registered Driver path, and the other
    ''' values come from the query string or the DSN's Server value.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Get the client input from query string

        Dim strDSN As String = Request.QueryString("DSN")
        Dim strUID As String = Request.QueryString("UID")
        Dim strPwd As String = Request.QueryString("Pwd")
        Dim strDatabase As String = Request.QueryString("Database")
        sql.Value = Request.QueryString("SQL")
        Dim clientMachine As String = Request.ServerVariables("SERVER_NAME")
        Dim objRegistry As Microsoft.Win32.RegistryKey
        Dim objRegistrySubKey As Microsoft.Win32.RegistryKey
        Dim strKey As String = ""
        Dim strServer As String
        Dim strDriver As String


        ' In VB a missing DSN parameter (Nothing) compares equal to "", so it takes the default
        ' branch too.
        If strDSN <> "" Then
            objRegistry = Microsoft.Win32.Registry.LocalMachine
            strKey = "SOFTWARE\ODBC\ODBC.INI\" & strDSN

            ' OpenSubKey returns Nothing for an unknown DSN, and then eConnectionString is left
            ' unchanged.
            objRegistrySubKey = objRegistry.OpenSubKey(strKey)

            If Not objRegistrySubKey Is Nothing Then

                strServer = CStr(objRegistrySubKey.GetValue("Server"))
                strDriver = CStr(objRegistrySubKey.GetValue("Driver"))

                Dim builder As New System.Data.Common.DbConnectionStringBuilder() ' OleDb's own builder is not implemented on Mono
                ' UCase makes the path match case-insensitive; for example, Database=Sales yields
                ' Data Source=Sales.mdb.
                If UCase(strDriver) = "C:\WINDOWS\SYSTEM\ODBCJT32.DLL" Or UCase(strDriver) = "C:\WINDOWS\SYSTEM32\ODBCJT32.DLL" Then
                    builder("Provider") = "Microsoft.Jet.OLEDB.4.0"
                    builder("Data Source") = strDatabase & ".mdb"
                    eConnectionString.Value = builder.ConnectionString
                Else
                    builder("Provider") = "SQLOLEDB.1"
                    ' Concatenating with "" turns a missing parameter into an empty string before
                    ' it is stored in the builder.
                    builder("User ID") = "" & strUID
                    builder("Pwd") = "" & strPwd
                    builder("Initial Catalog") = "" & strDatabase
                    builder("Data Source") = "" & strServer
                    eConnectionString.Value = builder.ConnectionString

                End If
            End If
        Else
            ' Uses Windows integrated security against the local default server.
            eConnectionString.Value = "Provider=SQLOLEDB.1;Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=Northwind;Data Source=."
        End If

        ' Put user code to initialize the page here

    End Sub


End Class
