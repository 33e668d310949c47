Imports System.Reflection
Imports Microsoft.Win32
Imports Xunit

' The setup programs (113 SQLDBGenerate, 083 IISConfig). The installer writes the registry this process shares with the
' other tests (the settings the service and site read), so that test puts the values back; IISConfig runs on its own.
Public Class SetupTests

    <Fact>
    Public Sub Installer_WritesDialogSettings_WhereServiceReadsThem()
        Dim keys = {Registry.LocalMachine.CreateSubKey("SOFTWARE\ValriVan\Lanmetec"), Registry.LocalMachine.CreateSubKey("SOFTWARE\ValriVan\Lanmetec\SMTP")} ' as the MSI does
        ' Snapshots each value name and its value under both keys before the installer runs, so
        ' the Finally block has something to write back into the shared registry.
        Dim saved = keys.Select(Function(k) k.GetValueNames().ToDictionary(Function(n) n, Function(n) k.GetValue(n))).ToArray()
        Try
            ' The assertion expects these same eight strings back in the registry, so the
            ' installer's writes are checked against the shared fields set here.
            SQLDBGenerate.MSSQLDBCreate.DBProvider = "SqlServer" : SQLDBGenerate.MSSQLDBCreate.Server = "127.0.0.1"
            SQLDBGenerate.MSSQLDBCreate.DataBase = "lanmetec" : SQLDBGenerate.MSSQLDBCreate.UserName = "sa"
            SQLDBGenerate.MSSQLDBCreate.Password = "pw" : SQLDBGenerate.MSSQLDBCreate.SleepTime = "60"
            SQLDBGenerate.MSSQLDBCreate.SMTP = "127.0.0.1" : SQLDBGenerate.MSSQLDBCreate.Port = "2525"
            ' The installer's dialog field needs a display: the installer is taken without its constructor.
            Dim installer = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(SQLDBGenerate.SQLDBInstaller))
            ' The method is private and belongs to an instance, which is why both NonPublic and
            ' Instance flags are needed; Invoke passes Nothing because the method takes no
            ' arguments.
            installer.GetType().GetMethod("UpdateRegistiesForSQLDBDetail", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(installer, Nothing)
            ' The path is spelled with a different case than the keys above, which still works
            ' because registry key names are case-insensitive.
            Dim key = Registry.LocalMachine.OpenSubKey("Software\ValriVan\Lanmetec"), smtp = key.OpenSubKey("SMTP")
            Assert.Equal({"SqlServer", "127.0.0.1", "lanmetec", "sa", "pw", "60", "127.0.0.1", "2525"},
                         {key.GetValue("DB_PROVIDER"), key.GetValue("DB_SERVER"), key.GetValue("DB_DATABASE"), key.GetValue("DB_USERNAME"),
                          key.GetValue("DB_PASSWORD"), key.GetValue("SLEEP_TIME"), smtp.GetValue("SMTP_HOST_NAME"), smtp.GetValue("SMTP_PORT")})
        Finally
            ' Index 0 is the main key and index 1 the SMTP key, so each snapshot goes back to the
            ' key it came from, even when Invoke or the assertion throws.
            For i = 0 To 1
                For Each v In saved(i)
                    keys(i).SetValue(v.Key, v.Value)
                Next
            Next
        End Try
    End Sub

    <Fact>
    Public Sub IISConfig_OpensLoginPageOfTheInstallFolder()
        ' Adding the process id to the folder name gives each test process its own fake registry.
        Dim reg = IO.Path.Combine(IO.Path.GetTempPath(), "lanmetec-registry-" & Process.GetCurrentProcess().Id)
        Dim dir = IO.Path.Combine(reg, "LocalMachine", "software", "lanmetec")  ' Mono's file registry, for IISConfig alone
        IO.Directory.CreateDirectory(dir)
        ' Seeds the Path value as \Lanmetec\, which shows up in the expected URL as /Lanmetec/
        ' after the host.
        IO.File.WriteAllText(IO.Path.Combine(dir, "values.xml"), "<values><value name=""Path"" type=""string"">\Lanmetec\</value></values>")
        Dim bin = AppDomain.CurrentDomain.BaseDirectory
        Dim psi As New ProcessStartInfo("mono", "IISConfig.exe") With {.WorkingDirectory = bin, .UseShellExecute = False, .RedirectStandardOutput = True}
        psi.EnvironmentVariables("MONO_REGISTRY_PATH") = reg
        psi.EnvironmentVariables("COMPUTERNAME") = "127.0.0.1:8080"
        ' Puts the stubs/Explorer directory, four levels above the bin folder, ahead of the
        ' inherited PATH, joined with the Unix ':' separator.
        psi.EnvironmentVariables("PATH") = IO.Path.GetFullPath(IO.Path.Combine(bin, "..", "..", "..", "..", "stubs", "Explorer")) & ":" & Environment.GetEnvironmentVariable("PATH")
        Using p = Process.Start(psi)
            ' ReadToEnd waits until the process closes its output, and the trailing vbLf requires
            ' the URL to be the last line printed.
            Assert.EndsWith("http://127.0.0.1:8080/Lanmetec/login.aspx" & vbLf, p.StandardOutput.ReadToEnd())
        End Using
    End Sub

    <Fact>
    Public Sub StartScript_KeepsTheDataOfTheDatabaseThatIsThere()
        ' Adding the tick count makes a clash with an existing TYPE_CODE unlikely, so a count of 1
        ' refers to this test's row.
        Dim code = "kept" & Environment.TickCount, count = "SELECT COUNT(*) FROM MMNODETYPE WHERE TYPE_CODE = @p0"
        Exec("INSERT INTO MMNODETYPE (TYPE_CODE, TYPE_DESC) VALUES (@p0, @p0)", code)
        Dim top = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
        ' Runs start.sh with the argument deps from the folder four levels above bin, and requires
        ' exit code 0 before checking the data.
        Using p = Process.Start(New ProcessStartInfo("bash", "scripts/start.sh deps") With {.WorkingDirectory = top, .UseShellExecute = False})
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
        Assert.Equal(1, CInt(Exec(count, code)))
        Exec("DELETE FROM MMNODETYPE WHERE TYPE_CODE = @p0", code)
    End Sub

    Private Shared Function Exec(Sql As String, ParamArray Values As Object()) As Object
        ' LANMETEC_DB, when set, replaces the local default connection string.
        Using C As New SqlClient.SqlConnection(If(Environment.GetEnvironmentVariable("LANMETEC_DB"), "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")), Cmd As New SqlClient.SqlCommand(Sql, C)
            For i = 0 To Values.Length - 1
                Cmd.Parameters.AddWithValue("@p" & i, Values(i))
            Next
            C.Open()
            Return Cmd.ExecuteScalar()
        End Using
    End Function

End Class
