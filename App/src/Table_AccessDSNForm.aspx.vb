Imports System.IO

Imports Microsoft.Win32
Imports System.Web.UI

''' <summary>
''' Creates a system ODBC data source for an Access database from a web form by writing the registry
''' entries for the Access ODBC driver under HKEY_LOCAL_MACHINE. Each page load shows the input
''' table and ties the OK button to a client-side validate() check. On the click, the chosen file's
''' name is resolved to a path on a local drive root. Three keys are then written in turn: the data
''' source's own settings, its Jet engine settings, and its entry in the ODBC Data Sources list.
''' Whether the writes succeed or fail, the input table is hidden and a message table shows the
''' result.
''' </summary>
Public Class Table_AccessDSNForm
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''Image1 control.
    '''</summary>
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtDSNname control.
    '''</summary>
    Protected WithEvents txtDSNname As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label3 control.
    '''</summary>
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtserver control.
    '''</summary>
    Protected WithEvents txtserver As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label2 control.
    '''</summary>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FileUpd control.
    '''</summary>
    Protected WithEvents FileUpd As Global.System.Web.UI.HtmlControls.HtmlInputFile

    '''<summary>
    '''btnok control.
    '''</summary>
    Protected WithEvents btnok As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btncancel control.
    '''</summary>
    Protected WithEvents btncancel As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''tabmain control.
    '''</summary>
    Protected WithEvents tabmain As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''lblmsg control.
    '''</summary>
    Protected WithEvents lblmsg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''okbtn control.
    '''</summary>
    Protected WithEvents okbtn As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''tabmsg control.
    '''</summary>
    Protected WithEvents tabmsg As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The browser posts back only when validate() returns true, so btnok_Click runs only for
        ' input that passed that client check.
        btnok.Attributes.Add("OnClick", "return validate();")
        ' Visible is kept across postbacks and the click handler sets it to False, so it is reset
        ' here to bring the input table back on the next request.
        tabmain.Visible = True

    End Sub


    Protected Sub btnok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnok.Click
        Try

            Dim SVrMapeddbpath, SvrSettings, SvrSubKey, SvrEngineSettings As String
            Dim RegKeySvrSettings As Microsoft.Win32.RegistryKey
            Dim desc, drive, dsn, SvrPath As String
            Dim DNamekey As RegistryKey
            Dim newkey As RegistryKey

            ' Only the file name of the chosen file is looked up on drive roots, and DBQ receives
            ' an empty string when no drive holds it.
            SVrMapeddbpath = setMapnetworkPathForAccessDB(FileUpd.Value)
            drive = ""
            ' Picks the Windows folder for the driver path; when neither folder exists, drive
            ' stays empty and Environment.SystemDirectory is used instead.
            If Directory.Exists("C:\WINDOWS") = True Then
                drive = "C:\WINDOWS"
            ElseIf Directory.Exists("C:\Windows NT") = True Then
                drive = "C:\Windows NT"
            End If

            dsn = txtDSNname.Text.Trim

            ' Single quotes are doubled, so "it's" is stored as "it''s".
            desc = txtserver.Text.Replace("'", "''")
            DNamekey = Registry.LocalMachine
            SvrPath = "SOFTWARE\ODBC\ODBC.INI\"
            RegKeySvrSettings = Registry.LocalMachine.OpenSubKey(SvrPath)
            If RegKeySvrSettings IsNot Nothing Then RegKeySvrSettings.Close()
            SvrSettings = "SOFTWARE\ODBC\ODBC.INI\" & dsn
            SvrEngineSettings = "SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources"

            ' CreateSubKey also opens an existing key, so a DSN named "Sales" writes into
            ' ...\ODBC.INI\Sales and overwrites any same-named values already there.
            newkey = DNamekey.CreateSubKey(SvrSettings)
            newkey.SetValue("DBQ", SVrMapeddbpath)
            ' With C:\WINDOWS present, this yields C:\WINDOWS\System32\odbcjt32.dll.
            newkey.SetValue("Driver", Path.Combine(If(drive <> "", drive & "\System32", Environment.SystemDirectory), "odbcjt32.dll"))
            newkey.SetValue("Description", desc)
            ' RegistryValueKind.DWord stores this as a number rather than as a string.
            newkey.SetValue("DriverId", 25, RegistryValueKind.DWord)
            newkey.SetValue("FIL", "MS Access;")
            newkey.SetValue("SafeTransactions", 0, RegistryValueKind.DWord)
            newkey.SetValue("UID", "")
            newkey.Close()
            DNamekey.Close()



            ' Jet engine settings go in a child key of the data source key, for example
            ' ...\ODBC.INI\Sales\Engines\Jet.
            SvrSubKey = SvrSettings & "\Engines\Jet"
            newkey = DNamekey.CreateSubKey(SvrSubKey)
            newkey.SetValue("ImplicitCommitSync", "")
            newkey.SetValue("PageTimeout", 5, RegistryValueKind.DWord)
            newkey.SetValue("Threads", 3, RegistryValueKind.DWord)
            newkey.SetValue("UserCommitSync", "Yes")
            newkey.Close()
            DNamekey.Close()

            ' Pairs the DSN name with the driver's display name in the ODBC Data Sources list key.
            newkey = DNamekey.CreateSubKey(SvrEngineSettings)
            newkey.SetValue(dsn, "Microsoft Access Driver (*.mdb)")
            newkey.Close()
            DNamekey.Close()
            tabmain.Visible = False
            tabmsg.Visible = True
            lblmsg.Visible = True
            lblmsg.Text = "Data source name sucessfully created"
            lblmsg.ForeColor = Drawing.Color.Red
            okbtn.Visible = True

        Catch ex As Exception

            ' Any exception from any step lands here, such as denied write access to HKLM, and
            ' keys already written before the failure stay in place.
            tabmain.Visible = False
            tabmsg.Visible = True
            lblmsg.Text = "An error occured to create a Data source name!!!"
            lblmsg.Visible = True
            lblmsg.ForeColor = Drawing.Color.Red
            okbtn.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' Returns the full path of the first drive root that holds a file with the same name as the
    ''' last segment of fpath, or an empty string when none does.
    ''' </summary>
    Public Function setMapnetworkPathForAccessDB(ByVal fpath As String) As String

        Dim mapeddbpath As String = ""
        Dim drives() As String = Nothing
        Dim dv As Integer

        Dim driveIndex As Integer
        ' Mid is 1-based while LastIndexOf is 0-based, so +2 starts just after the last backslash.
        ' For "D:\data\shop.mdb", LastIndexOf gives 7 and Mid from 9 returns "shop.mdb". With no
        ' backslash it starts at 1 and keeps the whole string.
        Dim dbpath As String = Mid(fpath, fpath.LastIndexOf("\") + 2)
        drives = Directory.GetLogicalDrives()
        dv = drives.Length
        For driveIndex = 0 To dv - 1
            ' Drive roots end in a backslash, such as "C:\", which gives "C:\shop.mdb". Drives are
            ' tried in GetLogicalDrives order and the first match wins.
            If File.Exists(drives(driveIndex) & dbpath) = True Then
                mapeddbpath = drives(driveIndex) & dbpath
                setMapnetworkPathForAccessDB = mapeddbpath
                Exit Function
            End If
        Next
        ' Reached only when no drive root held the file.
        setMapnetworkPathForAccessDB = mapeddbpath
    End Function
End Class
