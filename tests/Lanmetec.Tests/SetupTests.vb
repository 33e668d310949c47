Imports System.Reflection
Imports Microsoft.Win32
Imports Xunit

' The setup programs (113 SQLDBGenerate, 083 IISConfig) against a registry of their own: MONO_REGISTRY_PATH, which
' Mono reads when this process first opens the registry.
Public Class SetupTests
    Private Shared ReadOnly Reg As String = If(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"),
        IO.Path.Combine(IO.Path.GetTempPath(), "lanmetec-registry-" & Process.GetCurrentProcess().Id))

    Shared Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Reg)
    End Sub

    <Fact>
    Public Sub Installer_WritesDialogSettings_WhereServiceReadsThem()
        Registry.LocalMachine.CreateSubKey("SOFTWARE\ValriVan\Lanmetec\SMTP").Close() ' as the MSI does before the installer
        SQLDBGenerate.MSSQLDBCreate.DBProvider = "SqlServer" : SQLDBGenerate.MSSQLDBCreate.Server = "127.0.0.1"
        SQLDBGenerate.MSSQLDBCreate.DataBase = "lanmetec" : SQLDBGenerate.MSSQLDBCreate.UserName = "sa"
        SQLDBGenerate.MSSQLDBCreate.Password = "pw" : SQLDBGenerate.MSSQLDBCreate.SleepTime = "60"
        SQLDBGenerate.MSSQLDBCreate.SMTP = "127.0.0.1" : SQLDBGenerate.MSSQLDBCreate.Port = "2525"
        ' The installer's dialog field needs a display: the installer is taken without its constructor.
        Dim installer = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(SQLDBGenerate.SQLDBInstaller))
        installer.GetType().GetMethod("UpdateRegistiesForSQLDBDetail", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(installer, Nothing)
        Dim key = Registry.LocalMachine.OpenSubKey("Software\ValriVan\Lanmetec"), smtp = key.OpenSubKey("SMTP")
        Assert.Equal({"SqlServer", "127.0.0.1", "lanmetec", "sa", "pw", "60", "127.0.0.1", "2525"},
                     {key.GetValue("DB_PROVIDER"), key.GetValue("DB_SERVER"), key.GetValue("DB_DATABASE"), key.GetValue("DB_USERNAME"),
                      key.GetValue("DB_PASSWORD"), key.GetValue("SLEEP_TIME"), smtp.GetValue("SMTP_HOST_NAME"), smtp.GetValue("SMTP_PORT")})
    End Sub

    <Fact>
    Public Sub IISConfig_OpensLoginPageOfTheInstallFolder()
        Using key = Registry.LocalMachine.CreateSubKey("SOFTWARE\LANMETEC")
            key.SetValue("Path", "\Lanmetec\")
        End Using
        Dim bin = AppDomain.CurrentDomain.BaseDirectory
        Dim psi As New ProcessStartInfo("mono", "IISConfig.exe") With {.WorkingDirectory = bin, .UseShellExecute = False, .RedirectStandardOutput = True}
        psi.EnvironmentVariables("MONO_REGISTRY_PATH") = Reg
        psi.EnvironmentVariables("COMPUTERNAME") = "127.0.0.1:8080"
        psi.EnvironmentVariables("PATH") = IO.Path.GetFullPath(IO.Path.Combine(bin, "..", "..", "..", "..", "stubs", "Explorer")) & ":" & Environment.GetEnvironmentVariable("PATH")
        Using p = Process.Start(psi)
            Assert.EndsWith("http://127.0.0.1:8080/Lanmetec/login.aspx" & vbLf, p.StandardOutput.ReadToEnd())
        End Using
    End Sub

End Class
