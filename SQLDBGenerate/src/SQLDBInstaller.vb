Imports System
Imports System.IO
Imports System.Configuration.Install
Imports System.Collections

Imports Microsoft
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Security.AccessControl
Imports System.Security.Permissions
Imports System.Security.Cryptography

Public Class SQLDBInstaller
    Inherits System.Configuration.Install.Installer

    ''' <summary>
    ''' The dialog collects connection, database and mail settings, and its results are read
    ''' afterwards through shared members of MSSQLDBCreate rather than through this instance, so the
    ''' values stay readable after the dialog closes.
    ''' </summary>
    Dim objDialog As New MSSQLDBCreate

    Dim psiService As New ProcessStartInfo
    Dim psiwd As New ProcessStartInfo
    Dim psipp As New ProcessStartInfo
    Dim psiAppPool As New ProcessStartInfo
    ''' <summary>
    ''' Shared so that a path set by Install is still visible to Uninstall when both run in the same
    ''' process; otherwise Uninstall recovers it from the saved state.
    ''' </summary>
    Shared shortcutFullName As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The steps run in a fixed order: a prerequisite check, then the settings dialog, registry
    ''' settings, the database script, three external tools, and finally the desktop shortcut, with
    ''' the base install last.
    ''' </summary>
    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        ' Both keys are opened with write access only to test whether they exist, since OpenSubKey
        ' returns Nothing for a missing key; finding either one is enough.
        Dim objOfficeRegKey11 As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Office\11.0\Excel", True)
        Dim objOfficeRegKey12 As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Office\12.0\Excel", True)
        ' Used as a flag, where 0 means neither key was found and 1 means at least one was.
        Dim boolOfficeFound As Integer = 0
        If Not objOfficeRegKey11 Is Nothing Then
            boolOfficeFound = 1
            objOfficeRegKey11.Close()
        End If
        If Not objOfficeRegKey12 Is Nothing Then
            boolOfficeFound = 1
            objOfficeRegKey12.Close()
        End If
        Dim SysDir As String = System.Environment.SystemDirectory

        If boolOfficeFound = 0 Then
            ' Answering No falls through and installation continues, while Yes throws an
            ' InstallException, which the installer framework treats as a failure and rolls back.
            Select Case MsgBox("Warning: Lanmetec requires office to be installed on this machine. Abort and install office now?", MsgBoxStyle.YesNo, "Office not found!!!")
                Case MsgBoxResult.No
                Case MsgBoxResult.Yes
                    Throw New InstallException("Lanmetec Aborted!!!")
            End Select
        End If
        ' Any dialog result other than OK, such as cancelling, ends in the InstallException in the
        ' Else branch.
        If objDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

            If MSSQLDBCreate.ConnectionFailed = True Then
                MsgBox("Install")
                Throw New InstallException("Connection Couldn't established. Installation will be terminated.")
            Else
                Try

                    ' Registry values are written before any script or tool is launched; if the
                    ' target keys are missing, SetValue on Nothing throws and the Catch below
                    ' converts it.
                    UpdateRegistiesForSQLDBDetail()

                    Dim psi As New ProcessStartInfo
                    Dim dbname As String
                    Dim version As String
                    Dim fileText As String
                    ' This is an exact, case-sensitive match, so every other provider string takes
                    ' the second branch and is dispatched on SqlVersion.
                    If MSSQLDBCreate.DBProvider = "Oracle" Then
                        With psi
                            .FileName = SysDir & "\Lanmetec\MMInstallTemp\BKExecSql.bat"
                            ' The batch file receives user/password@service as one argument,
                            ' followed by the quoted script path.
                            .Arguments = MSSQLDBCreate.UserName & "/" & MSSQLDBCreate.Password & "@" & MSSQLDBCreate.OracleServiceName & "  """ & SysDir & "\Lanmetec\MMInstallTemp\Bkfinal.sql"""
                            .CreateNoWindow = False
                            .UseShellExecute = True
                            .ErrorDialog = True
                        End With
                    Else
                        With psi
                            dbname = MSSQLDBCreate.DataBase
                            version = MSSQLDBCreate.SqlVersion
                            ' Only "8" and "9" configure psi, so any other version leaves FileName
                            ' empty; Process.Start then throws and the Catch reports it as an
                            ' InstallException.
                            Select Case version
                                Case "8"
                                    Dim tr2k As StreamReader
                                    tr2k = File.OpenText(SysDir & "\Lanmetec\MMInstallTemp\MMDBScript2k.sql")
                                    fileText = tr2k.ReadToEnd
                                    If dbname <> "" Then
                                        ' Every occurrence of the fixed token in the script
                                        ' becomes the chosen database name, and an empty name
                                        ' leaves the script as shipped; because the file is
                                        ' rewritten in place, a later run reads the substituted
                                        ' text.
                                        fileText = fileText.Replace("Lanmetec", dbname)
                                    End If
                                    tr2k.Close()
                                    File.WriteAllText(SysDir & "\Lanmetec\MMInstallTemp\MMDBScript2k.sql", fileText)
                                    .FileName = SysDir & "\Lanmetec\MMInstallTemp\osql.exe"
                                    .Arguments = "/U " & MSSQLDBCreate.UserName & " /P " & MSSQLDBCreate.Password & " /S " & MSSQLDBCreate.Server & " /i " & SysDir & "\Lanmetec\MMInstallTemp\MMDBScript2k.sql"

                                    .CreateNoWindow = False
                                    .UseShellExecute = True
                                    .ErrorDialog = True
                                Case "9"
                                    Dim tr2k5 As StreamReader
                                    tr2k5 = File.OpenText(SysDir & "\Lanmetec\MMInstallTemp\MMDBScript2k5.sql")
                                    fileText = tr2k5.ReadToEnd
                                    If dbname <> "" Then
                                        fileText = fileText.Replace("Lanmetec", dbname)
                                    End If
                                    tr2k5.Close()
                                    File.WriteAllText(SysDir & "\Lanmetec\MMInstallTemp\MMDBScript2k5.sql", fileText)
                                    .FileName = SysDir & "\Lanmetec\MMInstallTemp\osql.exe"
                                    .Arguments = "/U " & MSSQLDBCreate.UserName & " /P " & MSSQLDBCreate.Password & " /S " & MSSQLDBCreate.Server & " /i " & SysDir & "\Lanmetec\MMInstallTemp\MMDBScript2k5.sql"

                                    .CreateNoWindow = False
                                    .UseShellExecute = True
                                    .ErrorDialog = True
                            End Select
                        End With
                    End If

                    ' Process.Start returns as soon as the process launches, so this fixed
                    ' 130-second pause is the only spacing before the next tool, and exit codes
                    ' are not checked.
                    Process.Start(psi)
                    Threading.Thread.Sleep(130000)

                    ' Each following tool is launched the same way with no window, then followed
                    ' by a fixed pause of 10, 40 and 40 seconds, so the sequence of app pool,
                    ' service registration and config update is kept only by timing.
                    With psiAppPool
                        .FileName = SysDir + "\Lanmetec\CreateAppPool.exe"

                        .CreateNoWindow = True
                        .UseShellExecute = True
                        .ErrorDialog = True
                    End With
                    Process.Start(psiAppPool)
                    Threading.Thread.Sleep(10000)

                    With psiService
                        .FileName = SysDir + "\Lanmetec\MMServiceRegister.exe"

                        .CreateNoWindow = True
                        .UseShellExecute = True
                        .ErrorDialog = True
                    End With
                    Process.Start(psiService)
                    Threading.Thread.Sleep(40000)

                    Dim psiupdateweb As New ProcessStartInfo

                    With psiupdateweb
                        .FileName = SysDir + "\Lanmetec\MMInstallTemp\UpdateWebConfig.exe"

                        .CreateNoWindow = True
                        .UseShellExecute = True
                        .ErrorDialog = True
                    End With
                    Process.Start(psiupdateweb)
                    Threading.Thread.Sleep(40000)

                    'ShortCut
                    Dim objDIRRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\LANMETEC", True)
                    ' Without this key, no shortcut is created and nothing is saved for Uninstall,
                    ' but installation still continues.
                    If Not objDIRRegKey Is Nothing Then
                        Dim DirPath As String = objDIRRegKey.GetValue("Path")
                        objDIRRegKey.Close()
                        ' The stored path is assumed to end with a separator, which is stripped,
                        ' for example "C:\Apps\Tool\" becomes "C:\Apps\Tool".
                        DirPath = Left(DirPath, DirPath.Length - 1)

                        ' Mid is 1-based, so starting at LastIndexOf + 2 skips the last separator;
                        ' for "C:\Apps\Tool" LastIndexOf is 7, the start is 9 and the length is 5,
                        ' which Mid clamps to the four remaining characters, giving "Tool".
                        Dim ShortcutName As String = Mid(DirPath, DirPath.LastIndexOf("\") + 2, DirPath.Length - DirPath.LastIndexOf("\"))
                        Dim MyShortcut As IWshRuntimeLibrary.IWshShortcut
                        Dim wsh As IWshRuntimeLibrary.WshShell = New IWshRuntimeLibrary.WshShellClass()
                        ' The shortcut goes on the desktop of the account running the installer.
                        shortcutFullName = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), ShortcutName & ".lnk")
                        Dim link As New IWshRuntimeLibrary.WshShellClass
                        MyShortcut = link.CreateShortcut(shortcutFullName)
                        MyShortcut.TargetPath = DirPath + "\Lanmetec.exe"
                        MyShortcut.WorkingDirectory = DirPath
                        MyShortcut.Save()
                        ' Recording the path in the saved state lets Uninstall find it in a later
                        ' process, where the shared field starts empty.
                        If stateSaver IsNot Nothing Then
                            stateSaver("ShortcutFullName") = shortcutFullName
                        End If
                    End If

                    ' The base install runs after all custom steps and inside the Try, so its
                    ' failures are wrapped the same way.
                    MyBase.Install(stateSaver)
                Catch exp As Exception
                    MsgBox("Error performing Commit tasks - " + exp.ToString, MsgBoxStyle.Exclamation)
                    ' The full exception text is shown in the message box first, and the original
                    ' exception is kept as the inner exception of the rethrown one.
                    Throw New InstallException("Error performing Commit tasks - " + exp.Message, exp)
                End Try
            End If
        Else
            Throw New InstallException("Since you are not completed all the steps of the setup. Now the setup will rollback all your installations.")
        End If
    End Sub

    Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
        ' The saved state is consulted only when Install has not already set the field in this
        ' process.
        If String.IsNullOrEmpty(shortcutFullName) AndAlso savedState IsNot Nothing AndAlso savedState.Contains("ShortcutFullName") Then
            shortcutFullName = CStr(savedState("ShortcutFullName"))
        End If
        If Not String.IsNullOrEmpty(shortcutFullName) Then
            ' File.Delete does not throw when the file is already gone, so a shortcut removed by
            ' hand does not block uninstalling.
            File.Delete(shortcutFullName)
        End If
        MyBase.Uninstall(savedState)
    End Sub

    Private Sub UpdateRegistiesForSQLDBDetail()
        ' Both keys must already exist, since OpenSubKey returns Nothing otherwise, and the first
        ' SetValue call would then throw into the Catch in Install.
        Dim objDBRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ValriVan\Lanmetec", True)
        Dim objSMTPRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ValriVan\Lanmetec\SMTP", True)

        objDBRegKey.SetValue("DB_PROVIDER", MSSQLDBCreate.DBProvider)

        objDBRegKey.SetValue("DB_USERNAME", MSSQLDBCreate.UserName)
        objDBRegKey.SetValue("DB_PASSWORD", MSSQLDBCreate.Password)

        ' The provider is trimmed before comparing here; the Oracle path stores a service name,
        ' and the other path stores a server and database instead.
        If (MSSQLDBCreate.DBProvider.Trim = "Oracle") Then
            objDBRegKey.SetValue("ORA_SERVICENAME", MSSQLDBCreate.OracleServiceName)
        Else
            objDBRegKey.SetValue("DB_SERVER", MSSQLDBCreate.Server)
            objDBRegKey.SetValue("DB_DATABASE", MSSQLDBCreate.DataBase)
        End If

        objDBRegKey.SetValue("MAIL_FOLDER", Environment.SystemDirectory + "\Lanmetec\Temp")
        objDBRegKey.SetValue("SLEEP_TIME", MSSQLDBCreate.SleepTime)
        objSMTPRegKey.SetValue("SMTP_HOST_NAME", MSSQLDBCreate.SMTP)
        objSMTPRegKey.SetValue("SMTP_PORT", MSSQLDBCreate.Port)
        ' Permissions are granted last so that they cover the values just written, and failures
        ' inside that call are only logged, never rethrown.
        GrantRegistryPermission()

    End Sub


    ''' <summary>
    ''' Grants the everyone account read and write access on the vendor key and on the ODBC key, and
    ''' any error is logged instead of aborting installation.
    ''' </summary>
    Private Sub GrantRegistryPermission()
        Dim objTouchStoneRegKey As RegistryKey = Nothing
        Dim objODBCDriverRegKey As RegistryKey = Nothing
        Dim objRegSecurity As New RegistrySecurity
        Try
            objTouchStoneRegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ValriVan", True)
            objODBCDriverRegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ODBC", True)
            ' The RegistrySecurity created at declaration is replaced here by the key's current
            ' rules, so the new rules are added to the existing ones.
            objRegSecurity = objTouchStoneRegKey.GetAccessControl()
            ' ContainerInherit makes this read/write rule apply to the key and its subkeys,
            ' including the settings keys written by UpdateRegistiesForSQLDBDetail.
            objRegSecurity.AddAccessRule(New RegistryAccessRule("everyone", _
                                            RegistryRights.ReadKey Or RegistryRights.WriteKey, _
                                            InheritanceFlags.ContainerInherit, _
                                            PropagationFlags.None, _
                                            AccessControlType.Allow))
            ' This second rule grants only read permissions and, with InheritanceFlags.None,
            ' applies to this key alone.
            objRegSecurity.AddAccessRule(New RegistryAccessRule("everyone", RegistryRights.ReadPermissions, _
                                            InheritanceFlags.None, _
                                            PropagationFlags.None, _
                                            AccessControlType.Allow))
            objTouchStoneRegKey.SetAccessControl(objRegSecurity)
            Dim objODBCSecurity As RegistrySecurity = objODBCDriverRegKey.GetAccessControl()
            objODBCSecurity.AddAccessRule(New RegistryAccessRule("everyone", RegistryRights.ReadKey Or RegistryRights.WriteKey, _
                                            InheritanceFlags.ContainerInherit, _
                                            PropagationFlags.None, _
                                            AccessControlType.Allow))
            ' The ODBC key receives only the inherited read/write rule, not the separate
            ' read-permissions rule.
            objODBCDriverRegKey.SetAccessControl(objODBCSecurity)

        Catch exp As Exception
            ' Context is Nothing when the installer runs outside an installer host, and in that
            ' case the error is dropped without a message.
            If Not Context Is Nothing Then Context.LogMessage("Registry permissions couldn't be set - " + exp.Message)
        Finally
            ' The Finally block closes whichever keys were opened, including when an earlier step
            ' threw.
            If Not objTouchStoneRegKey Is Nothing Then objTouchStoneRegKey.Close()
            If Not objODBCDriverRegKey Is Nothing Then objODBCDriverRegKey.Close()
        End Try
    End Sub

End Class
