Imports MM_Document
Imports MM_CommonFunctions
Imports BrateZo
Imports MM_Mail
Imports System.ServiceProcess
Imports System.Timers
Imports MMComLib11Vx
Imports System.Xml

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MMService
    Inherits System.ServiceProcess.ServiceBase

#Region "Designer code"
    ''' <summary>
    ''' Container that InitializeComponent fills with designer-created components; Dispose releases
    ''' everything it holds when the service object is disposed.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only on an explicit dispose (disposing True), and only if
        ' InitializeComponent has created the container; the base class is disposed in every case.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    <MTAThread()> _
    Public Shared Sub Main()
        ' The process hosts exactly one service, a single MMService instance.
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New MMService}
        ' ServiceBase.Run hands the instance to the service control manager and blocks until the
        ' service stops, so OnStart, OnTimer, OnPause, OnContinue and OnStop are all driven from
        ' here.
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        '
        'MMservice
        '
        Me.CanPauseAndContinue = True
        Me.CanShutdown = True
        Me.ServiceName = "Lanmetec Service"

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

#End Region
#Region "Variables declarations"
    ''' <summary>
    ''' These fields are instance-wide scratch state shared by the cycle steps; each step overwrites
    ''' them, so their values are only meaningful inside the step that last set them.
    ''' </summary>
    Dim objDoc As Object
    Dim ObjDocument As MM_Document.Document
    Dim ObjCommFunc As MM_CommonFunctions.CommonFunctions
    Dim objTables As BrateZo.PseudoTables
    Dim DocumentDT As DataTable
    Dim WatchDT As DataTable
    Dim UserDT As DataTable = New DataTable
    Dim UserDt1 As DataTable
    Dim TableDefDT As DataTable
    Dim XAxisDT, NodeStatusDT, DocumentReviewDT As DataTable
    Dim docdt As DataTable
    Dim Ret_Tab As DataTable = New DataTable
    Dim TransForWatchDoc As ArrayList
    Dim TransForWatchNode As ArrayList
    Dim TransForApproveDoc As ArrayList
    Dim TransForItem As ArrayList
    Dim retCode As Integer
    ''' <summary>
    ''' The ALERT_ fields are reused by every watch method for the alert being built at that moment;
    ''' ALERT_REF holds the numeric reference as a string and is turned back with CInt when the
    ''' alert is inserted.
    ''' </summary>
    Dim ALERT_TYPE As String = ""
    Dim ALERT_REF As String
    Dim ALERT_DESC As String = ""
    Dim ALERT_VERSION As String = ""
    Dim NODE_DESC As String = ""
    Dim USER_ID As Integer
    Dim DOC_DESC As String = ""
    Dim DOC_REF As String = ""
    Dim DOC_VERSION As String = ""
    Dim DOC_NO As String
    Dim SUBMISSION_BY As String
    Private TableList As DataTable
    Dim ColumnList As DataTable
    Dim MMDataDT As DataTable
    Dim TableDT As DataTable
    Dim TimePeriodDT As DataTable
    Dim NodesDT As DataTable
    Dim SubMMData() As DataRow
    Dim ExternailMail As String = ""
    Dim MailMessage As String = ""
    Dim MailSubject As String = ""
    Dim DONE_MARKER As String
    Dim SCHEDULED_START As Date
    Dim SCHEDULED_FINISH As Date
    Dim NEXT_VISIT_DATE As Date
    Dim VISIT_FREQ_DAYS As Integer
    ''' <summary>
    ''' One mail object is created with the service and reused for every notification sent in every
    ''' cycle.
    ''' </summary>
    Dim objMail As MM_Mail.Mail = New MM_Mail.Mail
    Dim RecOWner As Boolean
    Dim ConnStr As String = "", SqlStr As String = ""
    Dim RecExi As Integer, RES As String
    Dim MMTable As DataTable
    Dim DTSELECT As DataTable
    Dim dtLinkCol As DataTable
    Dim MMData As DataTable
    Dim REFTIME As Double
    Dim REFTIME_INSECOND As String
    Dim NEXT_REFERESH_TIME As String
    Dim LASTREFTIME, NEWREFTIME As Date
    Dim SUCC As Boolean
    Dim IsDeleted As Boolean
    Dim count, err As Integer
    Dim DataErr As String = ""
    Dim objCommnClass As MMComLib11Vx.CommanClass_MMData = New MMComLib11Vx.CommanClass_MMData
    Dim ArrValues As ArrayList = New ArrayList
    Dim ArrColList As ArrayList = New ArrayList
    Dim MyTable As DataTable = New DataTable
    ''' <summary>
    ''' Keys are added once in SetServiceProperties; Hashtable.Add throws if the same key is added a
    ''' second time.
    ''' </summary>
    Dim REMOVECOLLIST As Hashtable = New Hashtable
    ''' <summary>
    ''' These two objects are built when the service object is constructed, so they use whatever
    ''' MM_ReadServiceSetting holds at that moment, ahead of the registry read done in
    ''' SetServiceProperties.
    ''' </summary>
    Dim objCommonFunc As MM_CommonFunctions.CommonFunctions = New MM_CommonFunctions.CommonFunctions(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
    Dim objPesudoTab As BrateZo.ReRowCalculationUpTree = New BrateZo.ReRowCalculationUpTree(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
    Dim ExArrlist As ArrayList

    ''' <summary>
    ''' Fires the periodic cycle; its Elapsed handler runs on a thread-pool thread, not on the
    ''' service control thread.
    ''' </summary>
    Protected ServiceTimer As Timers.Timer
    ''' <summary>
    ''' Guards one cycle at a time: OnStart and OnContinue wait for it, while OnTimer only tries it
    ''' and skips the tick if it is held.
    ''' </summary>
    Dim CycleLock As Object = New Object

#End Region

#Region "Update MM"
    ''' <summary>
    ''' Filled from the ProductVersion entry in web.config by ReadUpdaterFlagandVersion and compared
    ''' with remote file versions in Downloader.
    ''' </summary>
    Public Version As String
    Public UpdaterFlag As Integer
    Public UpdatedVersion As String

    ''' <summary>
    ''' Reads the install path from the registry, loads the installed version, downloads newer setup
    ''' files, then installs the first .ms2 file found by renaming it to Runupdate.msi and running
    ''' it with msiexec; every error is logged rather than thrown.
    ''' </summary>
    Private Sub RunUpdater()
        Try
            Dim Filepathproperty As String
            Dim PathFile As String = ""
            Dim regKey As Microsoft.Win32.RegistryKey
            ' If the LANMETEC key is absent, regKey is Nothing and the next line throws, which
            ' lands in the outer Catch and is logged.
            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\LANMETEC", True)
            Filepathproperty = regKey.GetValue("Path")
            ' The registry path is used as a prefix with no separator added, so it must already
            ' end with a backslash for web.config and MMupdater to resolve inside it.
            PathFile = Filepathproperty & "web.config"

            ' The version must be read first because Downloader compares each remote file name
            ' against it.
            ReadUpdaterFlagandVersion(PathFile)
            Downloader(Filepathproperty)
            Threading.Thread.Sleep(100)

            Dim Strname As String
            Dim fileExists As Boolean = False

            ' Only files with the .ms2 extension are picked up; the loop ends after the first one,
            ' whether the rename succeeds or fails.
            For Each strname In System.IO.Directory.GetFiles(Filepathproperty & "MMupdater", "*.ms2")
                Try
                    ' Any leftover Runupdate.msi is removed first so the File.Move below does not
                    ' fail because the target exists.
                    Dim deleteupdater As New IO.FileInfo(Filepathproperty & "MMupdater\" & "Runupdate.msi")
                    If deleteupdater.Exists Then
                        deleteupdater.Delete()
                    End If
                    System.IO.File.Move(Filepathproperty & "MMupdater\" & System.IO.Path.GetFileName(strname), Filepathproperty & "MMupdater\" & "Runupdate.msi")
                    fileExists = True
                    Exit For
                Catch ex As Exception
                    ' A failed delete or rename leaves fileExists False, so nothing is installed
                    ' this cycle.
                    Exit For
                End Try
            Next

            ' Both checks are needed: a Runupdate.msi left over from an earlier run is not
            ' installed unless a rename succeeded in this run.
            If System.IO.File.Exists(Filepathproperty & "MMupdater\" & "Runupdate.msi") = True And fileExists Then

                Dim strSystemPath As String
                strSystemPath = Environment.SystemDirectory.ToString()

                Dim psi As ProcessStartInfo
                psi = New ProcessStartInfo
                With psi
                    .FileName = "msiexec.exe"
                    ' /i installs the package and /qb gives a basic progress UI; the path is
                    ' wrapped in quotes so a path containing spaces stays one argument.
                    .Arguments = " /i """ + Filepathproperty + "MMUpdater\Runupdate.msi""" + " /qb"
                    .UseShellExecute = False
                    .ErrorDialog = True
                End With
                Process.Start(psi)
                ' msiexec is not awaited; the thread sleeps 90 seconds instead, and because this
                ' runs inside the cycle, CycleLock stays held and other steps wait for that time.
                Threading.Thread.Sleep(90000)
                ' Removing the package after the wait stops the same setup from being run again on
                ' the next cycle.
                System.IO.File.Delete(Filepathproperty & "MMupdater\" & "Runupdate.msi")
            End If

        Catch Ex As Exception
            EventLog.WriteEntry("MMUpdater generates error in excution Msi. " + Ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Scans only the direct children of the root element for appSettings and keeps the second
    ''' attribute of the last entry whose XML contains ProductVersion, e.g. value in an add element
    ''' whose key is first; if none matches, Version keeps its earlier value.
    ''' </summary>
    Private Sub ReadUpdaterFlagandVersion(ByVal FilePath As String)

        Dim readerSettings As XmlReaderSettings = Nothing
        Dim xDoc As XmlDocument = Nothing
        Dim xReader As XmlReader = Nothing

        Dim node As XmlNode

        xDoc = New XmlDocument
        ' Passing Nothing for the settings makes XmlReader use its default settings.
        xReader = XmlReader.Create(FilePath, readerSettings)
        xDoc.Load(xReader)

        For Each node In xDoc.DocumentElement.ChildNodes
            If node.Name = "appSettings" Then
                For Each settingNode As XmlNode In node.ChildNodes
                    If settingNode.OuterXml.Contains("ProductVersion") Then

                        Version = settingNode.Attributes(1).Value

                    End If

                Next
            End If

        Next
        xReader.Close()
    End Sub

    ''' <summary>
    ''' Lists the update server directory and downloads each file whose name contains Lanmetec and
    ''' whose embedded version is newer than the installed Version, unless that file or a renamed
    ''' form of it is already in MMupdater.
    ''' </summary>
    Private Sub Downloader(ByVal FilePath As String)

        Dim server As String = "ftp.updates.example"
        Dim user As String = "updater@updates.example"
        Dim pass As String = "<FTP_PASSWORD>"

        Dim strFiles As String()
        Dim fnam As String
        Dim vers As String

        Try
            strFiles = GetFileList()
            For Each fnam In strFiles
                If fnam.IndexOf("Lanmetec") <> -1 Then
                    ' The version is cut from a fixed position: for a 25-character name, Len minus
                    ' 15 is 10, so characters 12 through 21 are taken, dropping the first 11 and
                    ' the last 4 characters.
                    vers = Mid(fnam, 12, Len(fnam) - 15)

                    ' System.Version compares each part numerically, so 1.10.0 counts as newer
                    ' than 1.9.0, which a string comparison would not give; a text that is not a
                    ' valid version throws and ends the loop through the Catch below.
                    If New System.Version(vers) > New System.Version(Version) Then
                        ' The name minus its last 4 characters plus .rmsi or .ms2 covers a file
                        ' already renamed on the site, and a pending Runupdate.msi blocks every
                        ' download until it is gone.
                        If System.IO.File.Exists(FilePath & "MMupdater\" & fnam) = True Or System.IO.File.Exists(FilePath & "MMupdater\" & Mid(fnam, 1, Len(fnam) - 4) & ".rmsi") = True Or System.IO.File.Exists(FilePath & "MMupdater\" & Mid(fnam, 1, Len(fnam) - 4) & ".ms2") = True Or System.IO.File.Exists(FilePath & "MMupdater\" & "Runupdate.msi") = True Then
                        Else
                            ' A new FTP connection on port 21 is opened for each file that needs
                            ' downloading, and the file is saved under the same name in MMUpdater.
                            Dim ftp As FtpClient = New FtpClient(server, user, pass, 21)
                            ftp.GetFile(FilePath & "MMUpdater\" & fnam, fnam)
                            ' The site renames the file when an administrator accepts or rejects the update (Updater.aspx).
                            SetPerms3.SetPermissions(FilePath & "MMUpdater\" & fnam, "Users", "Read & Delete")
                        End If
                    End If
                End If
            Next
        Catch Ex As Exception
            ' If GetFileList returned Nothing, the For Each throws here and the failure is logged
            ' like any download error.
            EventLog.WriteEntry("MMUpdater: Problem with downloading of setup. " + Ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the server's directory listing as one name per element, built by joining lines with
    ''' line feeds and splitting them again; any failure returns Nothing instead of throwing.
    ''' </summary>
    Public Function GetFileList() As String()
        Dim result As New System.Text.StringBuilder
        Try
            ' The server name comes from the UPDATE_FTP_SERVER registry value, with a fallback
            ' when the value is absent.
            Dim reqFTP As Net.FtpWebRequest

            ' Create FtpWebRequest object from the Uri provided
            reqFTP = Net.FtpWebRequest.Create(New Uri("ftp://" & Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\LANMETEC", "UPDATE_FTP_SERVER", "127.0.0.1")))

            ' Provide the WebPermission Credintials
            reqFTP.UseBinary = True
            reqFTP.Credentials = New Net.NetworkCredential("updater@updates.example", "<FTP_PASSWORD>")

            ' Specify the command to be executed.
            reqFTP.Method = Net.WebRequestMethods.Ftp.ListDirectory

            ' Get the ftp response stream.
            Dim response As Net.WebResponse = reqFTP.GetResponse()
            ' ListDirectory returns bare names, one per line, which the loop below reads until the
            ' stream ends.
            Dim responseStream As System.IO.StreamReader = New IO.StreamReader(response.GetResponseStream)

            Dim line As String = responseStream.ReadLine

            Do Until line Is Nothing
                result.Append(line)
                result.Append(vbLf)
                line = responseStream.ReadLine()
            Loop

            ' The trailing line feed is removed so Split does not yield an empty last element;
            ' with an empty listing LastIndexOf gives -1, Remove throws, and the function returns
            ' Nothing.
            result.Remove(result.ToString().LastIndexOf(CChar(vbLf)), 1)
            responseStream.Close()
            response.Close()

        Catch ex As Exception
            Return Nothing
        End Try

        ' Two names a and b give the text a, line feed, b, which splits into two elements.
        Return result.ToString().Split(CChar(vbLf))
    End Function
#End Region

    ''' <summary>
    ''' Must run before the timer is enabled: the registry settings give the timer interval, and the
    ''' removal list has to be filled before any cycle uses it.
    ''' </summary>
    Private Sub SetServiceProperties()
        ReadSetting_FromRegistery()
        ServiceTimer = New Timer()
        ' Timers.Timer reads Interval in milliseconds, so Service_SleepTime is taken as
        ' milliseconds.
        ServiceTimer.Interval = MM_ReadServiceSetting.Service_SleepTime

        ' The timer keeps its default AutoReset, so it keeps firing every interval until it is
        ' disabled, and overlapping ticks are kept apart only by CycleLock.
        AddHandler ServiceTimer.Elapsed, AddressOf OnTimer
        REMOVECOLLIST.Add("TIMEPERIOD", "")
        REMOVECOLLIST.Add("ID", "")
        REMOVECOLLIST.Add("VISIT_FREQ_DAYS", "")
    End Sub
    'If service is started this function gets called
    Private Sub StartMMServiceComponents()

        RunUpdater()
        External_Data_Refersh()
        TextExtracter()
        Me.RecalculationMetaTotals()
        DocumentApprovers()
        WatchedDocuments()
        WatchedNodes()
        AssignItemMMData()
        CompleteItemMMData()
        RevisitedItemMMData()
    End Sub

    ''' <summary>
    ''' The timer is enabled before the first cycle runs, so a tick during that cycle finds the lock
    ''' held and is skipped; OnStart returns only after the first cycle finishes.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        Call SetServiceProperties()
        ServiceTimer.Enabled = True
        SyncLock CycleLock
            Call StartMMServiceComponents()
        End SyncLock
    End Sub 'OnStart


    ' If service is stopped or paused this function gets called
    Protected Overrides Sub OnStop()
        ' Disabling stops new ticks, but a cycle already running is not interrupted.
        ServiceTimer.Enabled = False
    End Sub 'OnStop
    ' OnTimer is called at specified interval; a tick that comes while a cycle still runs is skipped
    Protected Sub OnTimer(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ' Put logic to be executed under service into this method
        If Not Threading.Monitor.TryEnter(CycleLock) Then Exit Sub
        Try
            Call StartMMServiceComponents()
        Finally
            Threading.Monitor.Exit(CycleLock)
        End Try
    End Sub 'OnTimer


    ' If service is paused, this function is called
    Protected Overrides Sub OnPause()
        ' Pausing only stops new ticks; a cycle already running still finishes.
        ServiceTimer.Enabled = False
    End Sub
    'If service is resaumed, this function is called
    Protected Overrides Sub OnContinue()
        ' Resuming starts ticking again and runs one cycle at once while holding the lock, as
        ' OnStart does.
        ServiceTimer.Enabled = True
        SyncLock CycleLock
            Call StartMMServiceComponents()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Only designer setup happens here; settings and the timer are prepared in OnStart.
    ''' </summary>
    Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
#Region "Watched Document and Watched node"
    'Checks every new version of a watched document, raises an alert for each active watcher and mails them.
    Private Sub WatchedDocuments()

        Try
            ObjDocument = New MM_Document.Document(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
            ObjCommFunc = New MM_CommonFunctions.CommonFunctions(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)

            ' Each returned row must provide DOC_NO, VERSION, DOC_REF, DOC_DESC and DOC_STATUS,
            ' which are read below.
            DocumentDT = ObjDocument.SERVICE_WATCH_DOC_SEL_MMDOC()

            If IsNothing(DocumentDT) = False AndAlso DocumentDT.Rows.Count > 0 Then
                For Each DocumentDR As DataRow In DocumentDT.Rows

                    ' Watch type D selects users watching this document; N is used for nodes.
                    WatchDT = ObjDocument.SERVICE_WATCH_DOC_SEL_MMWATCH(CInt(DocumentDR("DOC_NO")), "D")
                    If IsNothing(WatchDT) = False AndAlso WatchDT.Rows.Count > 0 Then
                        For Each WatchDR As DataRow In WatchDT.Rows

                            ' The user row is loaded first; it is used for the active check and
                            ' the email address after the old alert is cleared.
                            UserDT = ObjDocument.SERVICE_WATCH_DOC_SEL_MMUSER(CInt(WatchDR("USER_ID")))

                            ' Any earlier D alert for this user and document is deleted first, so
                            ' the user keeps at most one such alert per document.
                            If ObjCommFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(CInt(WatchDR("USER_ID")), "D", CInt(DocumentDR("DOC_NO"))) = True Then
                                ' A failed delete returns -1 and ends the whole pass, so later
                                ' documents wait for the next cycle.
                                If ObjDocument.SERVICE_WATCH_DOC_DEL_MMALERT(CInt(DocumentDR("DOC_NO")), CInt(WatchDR("USER_ID")), "D") = -1 Then
                                    Exit Sub
                                End If
                            End If
                            ' Only users whose USER_ACTIVE is Y get an alert or mail; a missing
                            ' user row skips the watcher.
                            If IsNothing(UserDT) = False AndAlso UserDT.Rows.Count > 0 AndAlso UserDT.Rows(0)("USER_ACTIVE") = "Y" Then

                                ' V alerts on every version; A alerts only when DOC_STATUS is C.
                                If (WatchDR("STATUS_TO_SEND").ToString.Trim = "V") Or (WatchDR("STATUS_TO_SEND").ToString.Trim = "A" And DocumentDR("DOC_STATUS").ToString.Trim = "C") Then
                                    ALERT_TYPE = "D"
                                    ALERT_REF = CInt(DocumentDR("DOC_NO"))
                                    ALERT_DESC = "New Version " & DocumentDR("VERSION") & " of document submitted. Document is reference " & DocumentDR("DOC_REF") & " titled " & DocumentDR("DOC_DESC") & "."
                                    ' A fresh list per watcher collects the insert and the
                                    ' document update, which SERVICE_WATCH_DOC_EXECUTE_TRANS then
                                    ' runs; -1 counts as failure.
                                    TransForWatchDoc = New ArrayList
                                    ObjDocument.SERVICE_WATCH_DOC_INS_MMALERT(TransForWatchDoc, CInt(WatchDR("USER_ID")), CInt(ALERT_REF), ALERT_DESC, DocumentDR("VERSION"), "D")
                                    ObjDocument.SERVICE_WATCH_DOC_UPD_MMDOC(TransForWatchDoc, CInt(DocumentDR("DOC_NO")))
                                    If ObjDocument.SERVICE_WATCH_DOC_EXECUTE_TRANS(TransForWatchDoc) = -1 Then
                                        EventLog.WriteEntry("Error occured while processing DB operation in MMservice in lanmetec")
                                        Exit Sub
                                    End If
                                End If

                                If (IsDBNull(UserDT.Rows(0)("EMAIL")) = False) Then
                                    ' Several addresses may be stored with semicolons, e.g. a;b
                                    ' gives two recipients.
                                    Dim Recipients() As String = UserDT.Rows(0)("EMAIL").ToString.Split(";")
                                    Dim AttachmentFiles As New ArrayList
                                    ' A failed attachment lookup is ignored and the mail goes out
                                    ' with an empty attachment list.
                                    Try
                                        AttachmentFiles = objMail.FileAttachmentListForDoc(DocumentDR("DOC_NO"))
                                    Catch ex As Exception
                                    End Try
                                    MailSubject = "New version of document available: " & DocumentDR("DOC_REF") & " - " & DocumentDR("DOC_DESC")
                                    MailMessage = "Hello," & vbCrLf & vbCrLf & "This is an automated notice to report that actions have been assigned to you, or alerts/watches have been updated.  This action or alert is as follows: " & vbCrLf & vbCrLf & ALERT_DESC
                                    MailMessage = MailMessage & vbCrLf & vbCrLf & "Please connect to Lanmetec and review your alerts."
                                    objMail.SendMailToMultipleReceipent(MM_ReadServiceSetting.Service_SMPT_HOST, MM_ReadServiceSetting.Service_AdminMailID, Recipients, Nothing, MailSubject, MailMessage, AttachmentFiles, MM_ReadServiceSetting.Service_SMTP_PORT)
                                End If
                            End If

                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            EventLog.WriteEntry("Error occured as exception :- " & ex.Message & " In Lanmetec Service")
        End Try
    End Sub
    ''' <summary>
    ''' Raises a D alert for each active user watching the node of a newly found document, replacing
    ''' that user's earlier alert for the document.
    ''' </summary>
    Private Sub WatchNodeForDocument()

        Try
            ObjDocument = New MM_Document.Document(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
            ObjCommFunc = New MM_CommonFunctions.CommonFunctions(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)

            'this function checks for new documents on the node
            DocumentDT = ObjDocument.SERVICE_WATCH_NODE_SEL_MMDOC()
            If IsNothing(DocumentDT) = False AndAlso DocumentDT.Rows.Count > 0 Then

                For Each DocumentDR As DataRow In DocumentDT.Rows

                    ' NODE_NUM, not DOC_NO, selects the watchers, with watch type N.
                    WatchDT = ObjDocument.SERVICE_WATCH_DOC_SEL_MMWATCH(CInt(DocumentDR("NODE_NUM")), "N")
                    If IsNothing(WatchDT) = False AndAlso WatchDT.Rows.Count > 0 Then

                        For Each WatchDR As DataRow In WatchDT.Rows
                            ' A fresh command list per watcher keeps one watcher's alert from
                            ' being run again with the next watcher's.
                            TransForWatchNode = New ArrayList
                            UserDT = ObjDocument.SERVICE_WATCH_DOC_SEL_MMUSER(CInt(WatchDR("USER_ID")))

                            ' Here the delete result is not checked, so a failed delete does not
                            ' stop the pass.
                            If ObjCommFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(CInt(WatchDR("USER_ID")), "D", CInt(DocumentDR("DOC_NO"))) = True Then
                                ObjDocument.SERVICE_WATCH_DOC_DEL_MMALERT(CInt(DocumentDR("DOC_NO")), CInt(WatchDR("USER_ID")), "D")
                            End If

                            If IsNothing(UserDT) = False AndAlso UserDT.Rows.Count > 0 AndAlso UserDT.Rows(0)("USER_ACTIVE") = "Y" Then
                                ALERT_TYPE = "D"
                                ALERT_REF = CInt(DocumentDR("DOC_NO"))
                                ALERT_VERSION = DocumentDR("VERSION")
                                NODE_DESC = ObjDocument.GetNodeDescriptionForNode(DocumentDR("NODE_NUM"))
                                ALERT_DESC = "New document created in " & NODE_DESC & ". Document is reference " & DocumentDR("DOC_REF") & " titled " & DocumentDR("DOC_DESC") & "."
                                ObjDocument.SERVICE_WATCH_DOC_INS_MMALERT(TransForWatchNode, CInt(WatchDR("USER_ID")), CInt(DocumentDR("DOC_NO")), ALERT_DESC, ALERT_VERSION, ALERT_TYPE)
                                ObjDocument.SERVICE_WATCH_DOC_UPD_MMDOC(TransForWatchNode, CInt(DocumentDR("DOC_NO")))
                                ' A failed transaction is logged and the loop goes on with the
                                ' next watcher.
                                retCode = ObjDocument.SERVICE_WATCH_DOC_EXECUTE_TRANS(TransForWatchNode)
                                If retCode = -1 Then
                                    EventLog.WriteEntry("Error while performing db operation for ObjDocument.SERVICE_WATCH_DOC_EXECUTE_TRANS In Lanmetec Service")
                                End If
                            End If

                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            EventLog.WriteEntry("Exception raised for WatchNodeForDocument in Lanmetec Service")
        End Try
    End Sub
    ''' <summary>
    ''' Raises a T alert for each active user watching the node of a newly found table, referencing
    ''' the table by TABLENO; a failed delete or transaction ends the pass.
    ''' </summary>
    Private Sub WatchNodeForTable()

        Try
            ObjDocument = New MM_Document.Document(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
            ObjCommFunc = New MM_CommonFunctions.CommonFunctions(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
            TableDefDT = ObjDocument.SERVICE_WATCH_NODE_SEL_TABDEF()
            'this function checks for new metatables on the node
            If IsNothing(TableDefDT) = False AndAlso TableDefDT.Rows.Count > 0 Then
                For Each TableDefDR As DataRow In TableDefDT.Rows

                    ' NODE_NO selects the node watchers, with watch type N, as in
                    ' WatchNodeForDocument.
                    WatchDT = ObjDocument.SERVICE_WATCH_DOC_SEL_MMWATCH(CInt(TableDefDR("NODE_NO")), "N")

                    If IsNothing(WatchDT) = False AndAlso WatchDT.Rows.Count > 0 Then
                        For Each WatchDR As DataRow In WatchDT.Rows
                            TransForWatchNode = New ArrayList
                            UserDT = ObjDocument.SERVICE_WATCH_DOC_SEL_MMUSER(CInt(WatchDR("USER_ID")))

                            ' Table alerts use type T and the table number, so they never replace
                            ' a document alert with the same number.
                            If ObjCommFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(CInt(WatchDR("USER_ID")), "T", CInt(TableDefDR("TABLENO"))) = True Then
                                If ObjDocument.SERVICE_WATCH_DOC_DEL_MMALERT(CInt(TableDefDR("TABLENO")), CInt(WatchDR("USER_ID")), "T") = -1 Then
                                    EventLog.WriteEntry("Error while performing the DB operation for ? In Lanmetec Service")
                                    Exit Sub
                                End If
                            End If

                            If IsNothing(UserDT) = False AndAlso UserDT.Rows.Count > 0 AndAlso UserDT.Rows(0)("USER_ACTIVE") = "Y" Then

                                ALERT_TYPE = "T"
                                ALERT_REF = CInt(TableDefDR("TABLENO"))
                                ALERT_VERSION = ""
                                NODE_DESC = ObjDocument.GetNodeDescriptionForNode(CInt(TableDefDR("NODE_NO")))
                                ALERT_DESC = "New table created in " & NODE_DESC & ". Table is reference " & TableDefDR("TABLENO").ToString & " titled " & TableDefDR("TABLE_NAME").ToString & "."
                                ObjDocument.SERVICE_WATCH_DOC_INS_MMALERT(TransForWatchNode, CInt(WatchDR("USER_ID")), CInt(ALERT_REF), ALERT_DESC, ALERT_VERSION, "T")
                                ' The table definition update is queued in the same list as the
                                ' alert insert and run with it in the next call.
                                ObjDocument.SERVICE_WATCH_NODE_UPD_MMTABDEF(TransForWatchNode, CInt(TableDefDR("TABLENO")))
                                ' Unlike WatchNodeForDocument, a -1 here ends the pass; an
                                ' exception ends it too, with nothing written to the event log.
                                retCode = ObjDocument.SERVICE_WATCH_DOC_EXECUTE_TRANS(TransForWatchNode)
                                If retCode = -1 Then
                                    EventLog.WriteEntry("Error while performing DB operation for ObjDocument.SERVICE_WATCH_DOC_EXECUTE_TRANS In Lanmetec Service")
                                    Exit Sub
                                End If
                            End If

                        Next
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
