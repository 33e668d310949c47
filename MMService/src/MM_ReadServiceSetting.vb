' Fills the module's public Service_ globals that the mail code reads, either from the registry or
' from an INI file; until one reader runs they stay empty or zero. Each reader overwrites only the
' values it handles, so the SMTP port is set only by the registry path. The registry path builds
' the database connection from separate parts, while the INI path reads it whole.
Imports Microsoft.Win32

Module MM_ReadServiceSetting
    ''' <summary>
    ''' Milliseconds when read from the registry (seconds × 1000); the INI reader stores SLEEP_TIME
    ''' unscaled.
    ''' </summary>
    Public Service_SleepTime As Double
    Public Service_AdminMailID As String
    Public Service_SMPT_HOST As String
    Public Service_SMTP_PORT As String
    Public Service_TempFolder As String
    Public Service_DBProvider As String
    Public Service_DBConnection As String
    Public Service_Mail_Description As String
    Public Service_Email_Prefix As String

    Public Sub ReadSetting_FromRegistery()
        Dim pword As String
        Dim strDB As String
        Dim strServer As String
        Dim struser As String
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim SmtpKey As Microsoft.Win32.RegistryKey

        Try
        regKey = Registry.LocalMachine.OpenSubKey("Software\ValriVan\Lanmetec")
        SmtpKey = Registry.LocalMachine.OpenSubKey("Software\ValriVan\Lanmetec\SMTP")

        ' A registry value of "30" converts to 30 and gives 30000. A missing key or value makes
        ' the call throw; Finally still closes any opened keys and the exception reaches the
        ' caller.
        Service_SleepTime = regKey.GetValue("SLEEP_TIME").ToString * 1000

        Service_AdminMailID = SmtpKey.GetValue("SMTP_MAIL_SERVER_MAIL_ADDRESS").ToString
        Service_SMPT_HOST = SmtpKey.GetValue("SMTP_HOST_NAME").ToString
        Service_SMTP_PORT = SmtpKey.GetValue("SMTP_PORT").ToString

        Service_DBProvider = regKey.GetValue("DB_PROVIDER").ToString
        Service_TempFolder = regKey.GetValue("MAIL_FOLDER").ToString

        'GET ALL VALUES FROM REGISTRY
        strServer = regKey.GetValue("DB_SERVER").ToString
        strDB = regKey.GetValue("DB_DATABASE").ToString
        struser = regKey.GetValue("DB_USERNAME").ToString
        pword = regKey.GetValue("DB_PASSWORD").ToString
        Service_DBConnection = "Server=" & strServer & ";UID=" & struser & ";Password=" & pword & ";" & "Initial catalog=" & strDB & ";"

        Finally
            If regKey IsNot Nothing Then regKey.Close()
            If SmtpKey IsNot Nothing Then SmtpKey.Close()
        End Try
    End Sub

    Public Sub ReadSetting_FromINI()

        Dim myINI As MM_Service.MM_INI
        myINI = New MM_INI(Environment.SystemDirectory & "\Lanmetec\MM.ini")

        Service_AdminMailID = myINI.GetString("MMINFO", "ADMIN_EMAIL", "")
        Service_SleepTime = myINI.GetInteger("MMINFO", "SLEEP_TIME", 0)
        Service_SMPT_HOST = myINI.GetString("MMINFO", "SMTP_HOST", "")
        Service_TempFolder = myINI.GetString("MMINFO", "TEMP_FOLDER_FOR_ATTACHMENT", "")

        Service_DBProvider = myINI.GetString("SQLCONNECT", "SQL_PROVIDER", "")
        Service_DBConnection = myINI.GetString("SQLCONNECT", "SQL_DB_CONNECTION", "")

    End Sub

End Module
