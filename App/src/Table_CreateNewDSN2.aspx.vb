Imports Microsoft.Win32
Imports System.Web.SessionState

Public Class Table_CreateNewDSN2
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    ''' <summary>
    ''' Controls are declared WithEvents so the page markup binds to them by ID. btnok is the only
    ''' server-side button; back, cancel and close are client-side HTML inputs.
    ''' </summary>
    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents Image1 As System.Web.UI.WebControls.Image
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtDSNname As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtDSNDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents txtserver As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnback As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnok As System.Web.UI.WebControls.Button
    Protected WithEvents btncancel As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblmsg As System.Web.UI.WebControls.Label
    Protected WithEvents btnclose As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents NDSN1 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents CreatNewDsn2 As System.Web.UI.HtmlControls.HtmlForm

    Private CommanClass_MMData As New MMComLib11Vx.CommanClass_MMData
    Private DVR As String
    Private succ As Boolean
    Private driver, dsnname, servername, databasename As String
    ''' <summary>
    ''' Inline style strings that the markup can read. They start with the entry table shown and the
    ''' message table hidden, and btnok_Click swaps them.
    ''' </summary>
    Protected tablmainid As String = "display:Block;"
    Protected tablemsgid As String = "display:none;"
    ''' <summary>
    ''' Win32 ODBC installer entry points from odbccp32.dll, which SetDSN calls after its registry
    ''' writes.
    ''' </summary>
    Private Declare Function SQLSetConfigMode Lib "odbccp32.dll" (ByVal wConfigMode As UShort) As Boolean
    Private Declare Function SQLWritePrivateProfileString Lib "odbccp32.dll" (ByVal lpszSection As String, ByVal lpszEntry As String, ByVal lpszString As String, ByVal lpszFilename As String) As Boolean

    ''' <summary>
    ''' Runs on every request, postbacks included, so DVR is set again before btnok_Click reads it.
    ''' The DVR query value picks the ODBC driver display name; for example, DVR=DSQL yields "SQL
    ''' Server". Any other value is left as given, and the server label and textbox keep their
    ''' markup visibility.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DVR = Request.QueryString("DVR")
        If DVR = "DSQL" Then
            DVR = "SQL Server"
            Label3.Visible = True
            txtserver.Visible = True
        ElseIf DVR = "DEXCEL" Then
            DVR = "Microsoft Excel Driver (*.xls)"
            Label3.Visible = True
            txtserver.Visible = True
        ElseIf DVR = "DACCESS" Then
            DVR = "Microsoft Access Driver(*.mdb)"
            Label3.Visible = True
            txtserver.Visible = True
        ElseIf DVR = "DORACLE" Then
            DVR = "Microsoft ODBC for Oracle"
            Label3.Visible = True
            txtserver.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Collects the form fields, resolves the driver's DLL path, writes the DSN through SetDSN, and
    ''' shows one of two result messages.
    ''' </summary>
    Protected Sub btnok_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnok.Click

        Dim Last_User, Description, SERVER_NAME As String
        Dim Driver_Name As String = DVR
        Dim Driver_Path As String = "C:\Windows\System32\sqlsrv32.dll"
        ' The driver's installer key is named after its display name, so DVR must match an entry
        ' under ODBCINST.INI exactly.
        Dim Driver_Key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ODBC\ODBCINST.INI\" + DVR)
        If Driver_Key IsNot Nothing Then
            ' If the key exists but has no Driver value, GetValue returns the sqlsrv32.dll default
            ' set above. If the key is missing, that default is kept as well.
            Driver_Path = CStr(Driver_Key.GetValue("Driver", Driver_Path))
            Driver_Key.Close()
        End If
        Dim DSN_Name As String
        Dim Database_Name As String = ""
        Description = txtDSNDesc.Text
        SERVER_NAME = txtserver.Text.Trim()

        Last_User = "DSN Description"
        DSN_Name = txtDSNname.Text.Trim()
        ' SetDSN receives these arguments by position, not by name.
        succ = SetDSN(Description, DSN_Name, Last_User, Driver_Name, Driver_Path, Database_Name, SERVER_NAME)
        ' Both outcomes hide the entry table and show the message table and close button; only the
        ' text differs.
        If succ = True Then

            lblmsg.Visible = True
            lblmsg.ForeColor = Drawing.Color.DarkRed
            lblmsg.Text = "DSN create successfully!!!"
            btnclose.Visible = True
            tablmainid = "display:none;"
            tablemsgid = "display:block;"
        Else
            lblmsg.Visible = True
            lblmsg.ForeColor = Drawing.Color.DarkRed
            lblmsg.Text = "Error occured during ODBC data source creation!!!"
            btnclose.Visible = True
            tablmainid = "display:none;"
            tablemsgid = "display:block;"
        End If
    End Sub

    ''' <summary>
    ''' Writes the DSN under HKLM ODBC.INI and registers it in the ODBC Data Sources list. It then
    ''' repeats the driver, server and database through the installer API. Any exception from the
    ''' registry calls makes it return False, while the Boolean results of the installer calls are
    ''' not checked.
    ''' </summary>
    Private Function SetDSN(ByVal DB_Name As String, _
                            ByVal DSN As String, _
                            ByVal Description As String, _
                            ByVal Driver_Name As String, _
                            ByVal Driver_Path As String, _
                            ByVal Last_User As String, _
                            ByVal Server_Name As String) As Boolean

        Dim ODBCSourcesKey, ODBCNewKey As String
        Dim objSourceRegKey As RegistryKey = Nothing
        Dim objNewRegKey As RegistryKey = Registry.LocalMachine
        ' A DSN name that contains a backslash creates nested subkeys here.
        ODBCNewKey = "SOFTWARE\ODBC\ODBC.INI\" + DSN
        ODBCSourcesKey = "SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources"
        Try
            ' CreateSubKey opens the key if it already exists, so an existing DSN of the same name
            ' has these values overwritten.
            objSourceRegKey = objNewRegKey.CreateSubKey(ODBCNewKey)
            objSourceRegKey.SetValue("Database", DB_Name)
            objSourceRegKey.SetValue("Description", Description)
            objSourceRegKey.SetValue("Driver", Driver_Path)
            objSourceRegKey.SetValue("LastUser", Last_User)
            objSourceRegKey.SetValue("Server", Server_Name)
            objSourceRegKey.Close()
            objNewRegKey.Close()
            objSourceRegKey = objNewRegKey.CreateSubKey(ODBCSourcesKey)
            ' The value name is the DSN, and its data is the driver's display name, not its DLL
            ' path.
            objSourceRegKey.SetValue(DSN, Driver_Name)
            objSourceRegKey.Close()
            objNewRegKey.Close()
            ' The ODBC installer's system DSNs too (ODBC_SYSTEM_DSN), which unixODBC keeps in odbc.ini, not in the registry.
            SQLSetConfigMode(2)
            SQLWritePrivateProfileString(DSN, "Driver", Driver_Name, "odbc.ini")
            SQLWritePrivateProfileString(DSN, "Server", Server_Name, "odbc.ini")
            SQLWritePrivateProfileString(DSN, "Database", DB_Name, "odbc.ini")
            Return True
        Catch ex As Exception
            Return False
        Finally
            ' Releases the key handle if an exception left it open.
            If objSourceRegKey IsNot Nothing Then objSourceRegKey.Close()
        End Try
    End Function

End Class
