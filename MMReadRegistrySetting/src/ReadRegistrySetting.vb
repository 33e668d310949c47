' Loads mail-polling and database settings from two local-machine registry keys into read-only
' properties. A caller constructs the object, calls ReadSetting_FromRegistery, then reads the
' properties; before that call each property holds its default (0 or Nothing). Server, catalog,
' user and password are kept private and exposed only combined in Connection.
Imports Microsoft.Win32
Public Class ReadRegistrySetting
    Private _sleeptime As Double
    Public ReadOnly Property SleepTime() As Double
        Get
            Return _sleeptime
        End Get
    End Property
    Private _admin_mail_id As String
    Public ReadOnly Property AdminMailID() As String
        Get
            Return _admin_mail_id
        End Get
    End Property
    Private _smtphost As String
    Public ReadOnly Property SmtpHost() As String
        Get
            Return _smtphost
        End Get
    End Property
    Private _temp_folder As String
    Public ReadOnly Property TempFolder() As String
        Get
            Return _temp_folder
        End Get
    End Property
    Private _provider As String
    Public ReadOnly Property Provider() As String
        Get
            Return _provider
        End Get
    End Property
    Private _connection As String
    Public ReadOnly Property Connection() As String
        Get
            Return _connection
        End Get
    End Property
  
    Private _mail_description As String
    Public ReadOnly Property MailDescription() As String
        Get
            Return _mail_description
        End Get
    End Property
    Private _email_prefix As String
    Public ReadOnly Property EmailPrefix() As String
        Get
            Return _email_prefix
        End Get
    End Property
    Private _server As String
    Private _database As String
    Private _userid As String
    Private _password As String
    Public Sub New()

    End Sub

    Private _smtpPort As String
    Public ReadOnly Property SMTPPort() As String
        Get
            Return _smtpPort
        End Get
    End Property
    Public Sub ReadSetting_FromRegistery()
        Dim key As RegistryKey
        Dim subkey As RegistryKey
        Try
        key = Registry.LocalMachine.OpenSubKey("Software\\ValriVan\\Lanmetec")
        subkey = Registry.LocalMachine.OpenSubKey("Software\\ValriVan\\Lanmetec\\SMTP")
        ' SLEEP_TIME is read as seconds and scaled to milliseconds, so a stored "5" gives 5000. A
        ' non-numeric value makes CDbl throw, and the exception leaves the method after Finally
        ' runs, with later fields unset.
        _sleeptime = CDbl(key.GetValue("SLEEP_TIME").ToString) * 1000
        ' Only the admin address and SMTP host come from the SMTP subkey; every other value,
        ' SMTP_PORT included, is read from the parent key.
        _admin_mail_id = subkey.GetValue("SMTP_MAIL_SERVER_MAIL_ADDRESS").ToString
        _smtphost = subkey.GetValue("SMTP_HOST_NAME").ToString
        _provider = key.GetValue("DB_PROVIDER").ToString
        _temp_folder = key.GetValue("MAIL_FOLDER").ToString
        _server = key.GetValue("DB_SERVER").ToString
        _database = key.GetValue("DB_DATABASE").ToString
        _userid = key.GetValue("DB_USERNAME").ToString
        _password = key.GetValue("DB_PASSWORD").ToString
        _smtpPort = key.GetValue("SMTP_PORT").ToString
        ' Joins the four private fields read above, so server S and database D give
        ' "Server=S;UID=…;Password=…;Initial catalog=D;".
        _connection = "Server=" & _server & ";UID=" & _userid & ";Password=" & _password & ";Initial catalog=" & _database & ";"
        Finally
            ' Finally releases both handles whether reading succeeded or threw; the Nothing checks
            ' cover a key that was never opened.
            If key IsNot Nothing Then key.Close()
            If subkey IsNot Nothing Then subkey.Close()
        End Try
    End Sub
  
End Class
