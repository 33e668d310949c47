Imports Microsoft.Win32

Module LaunchIIS
    Sub Main()
        Dim LanmetecIIS As DirectoryServices.DirectoryEntry  'Declare an object to bind to by using DirectoryEntry.
        Dim Entry As DirectoryServices.DirectoryEntry
        Console.Write("Loading IIS Directory Entries...........")
        Console.WriteLine("*")
        LanmetecIIS = New DirectoryServices.DirectoryEntry("IIS://localhost/W3SVC/1/Root")      'ADsPath for lanmetec vertual Directory
        Console.Write("Reading Entry From Registry.............")
        Console.WriteLine("*")
        ' A missing key ends the program without any message.
        Dim Probe As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\LANMETEC", True)
        If Probe Is Nothing Then Exit Sub
        Probe.Close()
        Dim Key As Microsoft.Win32.RegistryKey = Nothing
        Try
            Key = Registry.LocalMachine.OpenSubKey("SOFTWARE\LANMETEC", True)
            Dim ApplicationName As String
            Console.Write("Getting Value From Registry.............")
            Console.WriteLine("*")
            Dim strPath As String = CStr(Key.GetValue("Path"))
            ' Drops the trailing backslash. An empty or missing Path value throws here, and the
            ' outer Catch reports it.
            strPath = Microsoft.VisualBasic.Left(strPath, strPath.Length - 1)
            ' Mid is 1-based and LastIndexOf 0-based, so +2 starts just past the last backslash:
            ' "C:\Apps\Lanmetec" gives index 7, start 9, "Lanmetec". An oversized length is
            ' clipped by Mid.
            ApplicationName = Mid(strPath, strPath.LastIndexOf("\") + 2, strPath.Length - (strPath.LastIndexOf("\")))


            LanmetecIIS = New DirectoryServices.DirectoryEntry("IIS://localhost/W3SVC/1/Root")      'ADsPath for lanmetec vertual Directory
            Try
                ' If the lookup fails, only a message is printed and the page is still opened.
                Entry = LanmetecIIS.Children.Find(ApplicationName, "IIsWebVirtualDir")
            Catch ex As System.Exception
                Console.Write("Error Occured while loading the Virtual Directory. Detail: " + ApplicationName + " not found....")
                Console.WriteLine("*")
            End Try

            Console.Write("Starting the process.............")
            Process.Start("Explorer", "http://" & Environ("COMPUTERNAME") + "/" + ApplicationName + "/login.aspx")
        Catch ex As system.Exception
            Console.Write("Error Occured while loading the application. Error detail: " + ex.Message)
        Finally
            If Key IsNot Nothing Then Key.Close()
        End Try
    End Sub
End Module
