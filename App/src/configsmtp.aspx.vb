Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports MM_CommonFunctions
Imports System.Configuration
Imports System.Web.Security

Partial Public Class Admin_ConfigSMTP
    Inherits System.Web.UI.Page

    Protected WithEvents lblMessage As System.Web.UI.WebControls.Label
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents txtName As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFromAddress As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEmailPrefix As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblServerDetail As System.Web.UI.WebControls.Label
    Protected WithEvents lblServerDetailMessage As System.Web.UI.WebControls.Label
    Protected WithEvents txtHostName As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSMTPPort As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUserName As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnAdd As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' These two key fields are shared across the methods below. The Create methods leave the keys
    ''' they open assigned here, and ReadRegistryAndLoadSetting's Finally closes both.
    ''' </summary>
    Private MMSMTPRegKey As RegistryKey
    Private MMDBRegKey As RegistryKey

    ''' <summary>
    ''' Both paths are under HKEY_LOCAL_MACHINE, and the SMTP key is a subkey of the database key
    ''' path.
    ''' </summary>
    Private Const MM_SMTP_REG_PATH As String = "SOFTWARE\ValriVan\Lanmetec\SMTP"
    Private Const MM_DB_REG_PATH As String = "SOFTWARE\ValriVan\Lanmetec"
    Private objCommon As CommonFunctions
    Private Provider As String
    Private Connection As String
    Protected UserType As String

    ''' <summary>
    ''' Writes every SMTP field on each save. IIf turns a blank or whitespace-only box into "", so
    ''' each named value is always rewritten. If the key does not exist, OpenSubKey returns Nothing
    ''' and the first SetValue throws, which the Catch turns into the registry message.
    ''' </summary>
    Private Sub ReadCurrentSettingsAndSaveToRegistry()
        Try
            MMSMTPRegKey = Registry.LocalMachine.OpenSubKey(MM_SMTP_REG_PATH, True)
            MMSMTPRegKey.SetValue("SMTP_MAIL_SERVER_NAME", IIf(txtName.Text.Trim.Length > 0, txtName.Text.Trim, ""))
            MMSMTPRegKey.SetValue("SMTP_MAIL_SERVER_DESC", IIf(txtDescription.Text.Trim.Length > 0, txtDescription.Text.Trim, ""))
            MMSMTPRegKey.SetValue("SMTP_MAIL_SERVER_EMAIL_PREFIX", IIf(txtEmailPrefix.Text.Trim.Length > 0, txtEmailPrefix.Text.Trim, ""))
            MMSMTPRegKey.SetValue("SMTP_MAIL_SERVER_MAIL_ADDRESS", IIf(txtFromAddress.Text.Trim.Length > 0, txtFromAddress.Text.Trim, ""))
            MMSMTPRegKey.SetValue("SMTP_HOST_NAME", IIf(txtHostName.Text.Trim.Length > 0, txtHostName.Text.Trim, ""))
            MMSMTPRegKey.SetValue("SMTP_PASSWORD", IIf(txtPassword.Text.Trim.Length > 0, txtPassword.Text.Trim, ""))
            MMSMTPRegKey.SetValue("SMTP_PORT", IIf(txtSMTPPort.Text.Trim.Length > 0, txtSMTPPort.Text.Trim, ""))
            MMSMTPRegKey.SetValue("SMTP_USER_NAME", IIf(txtUserName.Text.Trim.Length > 0, txtUserName.Text.Trim, ""))

        Catch ex As Exception
            lblError.Text = "Please check your registry setting."
            lblError.Visible = True
        Finally
            ' Closing in Finally releases the handle whether or not a write failed.
            If MMSMTPRegKey IsNot Nothing Then MMSMTPRegKey.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the SMTP key and copies each stored value into its text box. If the key is absent,
    ''' both keys are created with default values, and the boxes keep their markup contents for this
    ''' request. A value name missing from an existing key makes GetValue return Nothing, so
    ''' ToString throws. Boxes filled before that point keep their values, and the error label is
    ''' shown.
    ''' </summary>
    Private Sub ReadRegistryAndLoadSetting()
        Try
            MMSMTPRegKey = Registry.LocalMachine.OpenSubKey(MM_SMTP_REG_PATH, True)
            If MMSMTPRegKey IsNot Nothing Then
                txtName.Text = MMSMTPRegKey.GetValue("SMTP_MAIL_SERVER_NAME").ToString
                txtDescription.Text = MMSMTPRegKey.GetValue("SMTP_MAIL_SERVER_DESC").ToString
                txtEmailPrefix.Text = MMSMTPRegKey.GetValue("SMTP_MAIL_SERVER_EMAIL_PREFIX").ToString
                txtFromAddress.Text = MMSMTPRegKey.GetValue("SMTP_MAIL_SERVER_MAIL_ADDRESS").ToString
                ' The stored password is shown only when Page_Load has enabled btnAdd, that is,
                ' for user type "A". This relies on Page_Load setting Enabled before calling this
                ' method.
                If btnAdd.Enabled Then
                    txtPassword.Text = MMSMTPRegKey.GetValue("SMTP_PASSWORD").ToString
                Else
                    txtPassword.Text = ""
                End If
                txtSMTPPort.Text = MMSMTPRegKey.GetValue("SMTP_PORT").ToString
                txtUserName.Text = MMSMTPRegKey.GetValue("SMTP_USER_NAME").ToString
                txtHostName.Text = MMSMTPRegKey.GetValue("SMTP_HOST_NAME").ToString
            Else
                ' Each Create method leaves its key open in a field, and the Finally below closes
                ' it.
                CreateRegistryKeysForSMTP()
                CreateRegistryKeyForDB()
            End If
        Catch ex As Exception
            lblError.Text = "Please check your registry setting."
            lblError.Visible = True
        Finally
            If MMSMTPRegKey IsNot Nothing Then MMSMTPRegKey.Close()
            If MMDBRegKey IsNot Nothing Then MMDBRegKey.Close()
        End Try

    End Sub
    ''' <summary>
    ''' CreateSubKey creates the path and any missing parents. The key is then reopened writable and
    ''' the creation handle closed. Every value name is seeded with "" so later GetValue calls find
    ''' each one.
    ''' </summary>
    Private Sub CreateRegistryKeysForSMTP()
        Dim MMSMTPKey As RegistryKey
        MMSMTPKey = Registry.LocalMachine.CreateSubKey(MM_SMTP_REG_PATH, RegistryKeyPermissionCheck.ReadWriteSubTree)
        MMSMTPRegKey = Registry.LocalMachine.OpenSubKey(MM_SMTP_REG_PATH, True)
        MMSMTPKey.Close()
        MMSMTPRegKey.SetValue("SMTP_MAIL_SERVER_NAME", "")
        MMSMTPRegKey.SetValue("SMTP_MAIL_SERVER_DESC", "")
        MMSMTPRegKey.SetValue("SMTP_MAIL_SERVER_EMAIL_PREFIX", "")
        MMSMTPRegKey.SetValue("SMTP_MAIL_SERVER_MAIL_ADDRESS", "")
        MMSMTPRegKey.SetValue("SMTP_PASSWORD", "")
        MMSMTPRegKey.SetValue("SMTP_PORT", "")
        MMSMTPRegKey.SetValue("SMTP_USER_NAME", "")
        MMSMTPRegKey.SetValue("SMTP_HOST_NAME", "")
    End Sub
    ''' <summary>
    ''' This runs whenever the SMTP key was missing, so any same-named values already under the
    ''' parent key are replaced by these defaults.
    ''' </summary>
    Private Sub CreateRegistryKeyForDB()
        Dim MMDBKey As RegistryKey
        MMDBKey = Registry.LocalMachine.CreateSubKey(MM_DB_REG_PATH, RegistryKeyPermissionCheck.ReadWriteSubTree)
        MMDBRegKey = Registry.LocalMachine.OpenSubKey(MM_DB_REG_PATH, True)
        MMDBKey.Close()
        MMDBRegKey.SetValue("SLEEP_TIME", "1800") '= 30 Minutes 
        MMDBRegKey.SetValue("MAIL_FOLDER", "Temp")
        MMDBRegKey.SetValue("DB_PROVIDER", "SqlServer")
        MMDBRegKey.SetValue("DB_SERVER", "192.168.1.31")
        MMDBRegKey.SetValue("DB_DATABASE", "Melvaza")
        MMDBRegKey.SetValue("DB_USERNAME", "")
        MMDBRegKey.SetValue("DB_PASSWORD", "")
    End Sub
    ''' <summary>
    ''' Any unhandled exception on this page ends in a redirect to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    ''' <summary>
    ''' The session's UserType decides edit rights: "A", in either case, enables Add, and any other
    ''' value disables it. With no session value the user is signed out and sent to login. Redirect
    ''' ends the response by default, so the loading below does not run in that case.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        If Not Session("UserType") Is Nothing Then
            If Session("UserType").ToString.ToUpper() = "A" Then
                btnAdd.Enabled = True
            Else
                btnAdd.Enabled = False
            End If
        Else
            FormsAuthentication.SignOut()
            Response.Redirect("login.aspx")
        End If

        ' The registry is read only on the first request. On postback the text boxes carry the
        ' user's edits, which btnAdd_Click then saves.
        If Not IsPostBack Then
            ReadRegistryAndLoadSetting()
        End If
    End Sub


    ''' <summary>
    ''' The Enabled check repeats Page_Load's rule on the server. Load runs before click events, so
    ''' Enabled already reflects the current user here.
    ''' </summary>
    Protected Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If Not btnAdd.Enabled Then
            Exit Sub
        End If
        objCommon = New CommonFunctions(Provider, Connection)
        Dim result As Integer = objCommon.UPDATE_MMALERT_FOR_REGISTRY_SAVE()

        ' A result of -1 stops the save. Any other value clears the error label and writes the
        ' boxes to the registry.
        If result = -1 Then
            lblError.Text = "Error While processing the request"
            lblError.Visible = True
            Exit Sub
        Else
            lblError.Text = ""
            lblError.Visible = False
            ReadCurrentSettingsAndSaveToRegistry()

        End If
    End Sub
End Class
