Imports System.ServiceProcess
Imports System.Data.SqlClient
Partial Public Class MMService
    Inherits System.ServiceProcess.ServiceBase

    ' --------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    ' FUNCTION USED TO Create datatable for items from hashtable retrieved from mpp file
    ' --------------------------------------------------------------------------------------------------------------------------------------------------------------------------
#Region "Create DataTable of Items of mpp file in hastable"
    ''' <summary>
    ''' Adds one String column to MyTable for each entry of the list, named by the entry's ToString.
    ''' MyTable must already be assigned. A duplicate or empty name throws and is only written to
    ''' the event log, and any columns added before the failure stay in the table.
    ''' </summary>
    Private Sub CreateDataTable(ByVal ArrColList As ArrayList)
        Try
            Dim intCnt As Integer
            Dim MyColumn As DataColumn
            For intCnt = 0 To ArrColList.Count - 1
                MyColumn = New DataColumn
                MyColumn.DataType = System.Type.GetType("System.String")
                MyColumn.ColumnName = ArrColList.Item(intCnt).ToString
                MyTable.Columns.Add(MyColumn)
            Next
        Catch ex As Exception
            'WRITE ERROR IN EVENTLOG                
            EventLog.WriteEntry("Execption on CreateDataTable procedure on mpp :" & ex.Message & " in Lanmetec Service")
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Handles every row returned by GETDOCUMENT_MMDOCTEXT. Column 0 is the document number and
    ''' column 3 is the import type. Any exception outside the two inner Try blocks ends the whole
    ''' loop, so the remaining rows are left for a later call.
    ''' </summary>
    Public Sub TextExtracter()
        Dim DB_BLOB As DataTable = Nothing
        Dim FILE_BLOB() As Byte = Nothing
        Dim NAME As String = ""
        Dim File_temp As String = ""
        Dim contImportType As ArrayList = New ArrayList()
        Dim dtContImportType As DataTable = New DataTable()
        Dim DocSize As String = ""
        Dim StoreSize As String = ""
        Dim impt As String = ""
        Try
            Dim ObjDocument As MM_Document.Document = New MM_Document.Document(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
            dtContImportType = ObjDocument.GETDOCUMENT_MMDOCTEXT()
            For row = 0 To dtContImportType.Rows.Count - 1

                ' DocSize and StoreSize are Strings, so 0 becomes "0". They are reset for each row so
                ' that a row with no blob is still marked processed with "0".
                DocSize = 0
                StoreSize = 0
                DB_BLOB = ObjDocument.GET_DOC_BLOB(dtContImportType.Rows(row).Item(0))
                impt = dtContImportType.Rows(row).Item(3).ToString()
                NAME = ObjDocument.GetSubmittedFileName(dtContImportType.Rows(row).Item(0))

                ' A document with no blob, or a null one, is not extracted and is marked processed
                ' with "0" below; a check-in of a file queues it again.
                If Not DB_BLOB Is Nothing AndAlso DB_BLOB.Rows.Count > 0 AndAlso Not IsDBNull(DB_BLOB.Rows(0).Item(1)) Then

                    ' Prefixes a timestamp, with "/" removed and ":" turned into "_", to the part
                    ' of the name after the last backslash or slash. Mid is 1-based and
                    ' LastIndexOfAny is 0-based, hence the +2. For example, "C:\docs\a.pdf" gives
                    ' index 7 and Mid from 9, which is "a.pdf". With neither, -1 + 2 = 1 keeps the
                    ' whole name.
                    NAME = Replace(Replace(Now.ToString, "/", ""), ":", "_") & Mid(NAME, NAME.LastIndexOfAny(New Char() {"\"c, "/"c}) + 2)
                    ' The Temp folder must already exist, or the FileStream below throws outside
                    ' the inner Try and the run stops.
                    File_temp = System.Environment.SystemDirectory & "\Lanmetec\Temp\" & NAME

                    ' impt is a String compared with numbers, so it is converted numerically. A
                    ' non-numeric value throws. Only these import types get text extraction; the
                    ' rest only get the size count.
                    If impt = 1 Or impt = 2 Or impt = 3 Or impt = 10 Or impt = 14 Then
                        ' FileMode.CreateNew throws if the file exists, so an earlier file of the
                        ' same name is removed first.
                        If System.IO.File.Exists(File_temp) Then
                            System.IO.File.Delete(File_temp)
                        End If

                        Dim iCount As Integer
                        Dim f As System.IO.FileStream = New System.IO.FileStream(File_temp, System.IO.FileMode.CreateNew)
                        Dim w As System.IO.BinaryWriter = New System.IO.BinaryWriter(f)
                        ' The writer and stream are closed on both paths so the temp file can be
                        ' deleted after extraction.
                        Try
                            FILE_BLOB = DB_BLOB.Rows(0).Item(1)
                            For iCount = 0 To FILE_BLOB.Length - 1
                                w.Write(FILE_BLOB(iCount))
                            Next
                            DocSize = FILE_BLOB.Length
                            StoreSize = DocSize
                            w.Close()
                            f.Close()
                            f.Dispose()
                        Catch ex As Exception
                            w.Close()
                            f.Close()
                            f.Dispose()
                            EventLog.WriteEntry("Exception on reading document blob in TextExtracter procedure :" & ex.Message & " in Lanmetec Service")
                        End Try

                        Dim extractor As TextExtractor.TextExtractorObj
                        extractor = New TextExtractor.TextExtractorObj
                        Dim TextExtracted As String = Nothing
                        Dim SynopsisData As String = Nothing

                        Try
                            ' If extraction throws, the placeholder text below is stored as both
                            ' the text and the synopsis.
                            TextExtracted = extractor.ExtractText2(File_temp)
                            TextExtracted = TextExtracted.Replace("\", "/")
                            TextExtracted = TextExtracted.Replace("'", "")
                            ' Only CR+LF pairs are removed here. Any other control characters are
                            ' left for the scan below.
                            TextExtracted = TextExtracted.Replace(Environment.NewLine, "")
                            SynopsisData = TextExtracted
                        Catch ex As Exception
                            TextExtracted = "No Text in File Found"
                            SynopsisData = TextExtracted
                        End Try

                        ' The temp file is removed whether extraction worked or not.
                        If System.IO.File.Exists(File_temp) Then
                            System.IO.File.Delete(File_temp)
                        End If

                        ' A synopsis is written only when none is stored yet. An existing synopsis
                        ' is never replaced here.
                        If IsDBNull(dtContImportType.Rows(row).Item("SYNOPSIS")) Then
                            Dim LongRunFound As Boolean = False
                            Dim MarkerStart As Integer = 0
                            Dim CharacterRunlength As Int16 = 0
                            Dim ParseCounter As Integer
                            ' Looks for the first run of more than 101 characters with codes of 32
                            ' or higher. Any control character resets the run. Setting
                            ' ParseCounter to the length ends the loop at the first such run. The
                            ' run length stops at 102, so Int16 cannot overflow. Empty text skips
                            ' the loop.
                            For ParseCounter = 1 To SynopsisData.Length
                                If Asc(Mid(SynopsisData, ParseCounter, 1)) < 32 Then
                                    CharacterRunlength = 0
                                Else
                                    If CharacterRunlength = 0 Then
                                        MarkerStart = ParseCounter
                                    End If
                                    CharacterRunlength = CharacterRunlength + 1
                                    If CharacterRunlength > 101 Then
                                        LongRunFound = True
                                        ParseCounter = SynopsisData.Length
                                    End If
                                End If
                            Next

                            ' When such a run was found, the synopsis starts at that run.
                            ' Otherwise it starts at the first character.
                            If LongRunFound = True Then
                                SynopsisData = Mid(SynopsisData, MarkerStart, SynopsisData.Length - MarkerStart + 1)
                            End If
                            ' Caps the stored synopsis at 1000 characters before trimming.
                            SynopsisData = Trim(Mid(SynopsisData, 1, 1000))
                            ObjDocument.UPD_SYNOPSIS_MMDOCUMENT(SynopsisData, dtContImportType.Rows(row).Item(0))
                        End If
                        ' The last argument passes the result of DocumentExistsInBLOB for this
                        ' document.
                        If ObjDocument.DocumentExistsInBLOB(dtContImportType.Rows(row).Item(0)) Then
                            ObjDocument.InsertTextForSynopsis(dtContImportType.Rows(row).Item(0), TextExtracted, FILE_BLOB, True)
                        Else
                            ObjDocument.InsertTextForSynopsis(dtContImportType.Rows(row).Item(0), TextExtracted, FILE_BLOB, False)
                        End If
                        '============================================================================
                        ' END
                        '============================================================================
                    Else

                        'IF IMPORT_TYPE IS DIFFERENT FROM 1,2,3,10,14 
                        '============================================================================
                        'NOTE : ALSO CALCULATE SIZE OF DOCUMENT FOR OTHER THEN 1,2,3,10,14
                        'LIKE IMAGE OR VIDEO OR AUDIO DOCS 
                        '============================================================================
                        FILE_BLOB = DB_BLOB.Rows(0).Item(1)
                        DocSize = FILE_BLOB.Length
                        StoreSize = DocSize
                    End If
                End If
                ' Runs for every row, including rows with no blob, which are stored with "0".
                ObjDocument.UPD_PROCESSED_MMDOCUMENT(DocSize, StoreSize, dtContImportType.Rows(row).Item(0).ToString())
            Next
        Catch ex As Exception
            'WRITE ERROR IN EVENTLOG                
            EventLog.WriteEntry("Exception occured in TextExtracter procedure :" & ex.Message & " in Lanmetec Service")
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
    End Sub
End Class

''' <summary>
''' Installs the service under the name MMService, running as LocalSystem and starting automatically
''' at boot.
''' </summary>
<System.ComponentModel.RunInstaller(True)> Public Class MMServiceInstaller
    Inherits System.Configuration.Install.Installer

    Public Sub New()
        MyBase.New()

        'This call is required by the Designer.
        InitializeComponent()

        'Add initialization code after the call to InitializeComponent
        Dim processInstaller As New ServiceProcess.ServiceProcessInstaller
        Dim serviceInstaller As New ServiceProcess.ServiceInstaller
        ' Run the service with the System account.
        processInstaller.Account = ServiceProcess.ServiceAccount.LocalSystem
        ' Start the service automatically at boot time.
        serviceInstaller.StartType = ServiceProcess.ServiceStartMode.Automatic
        ' MMService is the name of the service that will run
        serviceInstaller.ServiceName = "MMService"
        serviceInstaller.Description = "Lanmetec Service."

        Me.Installers.Add(serviceInstaller)
        Me.Installers.Add(processInstaller)

    End Sub

    ' Installer overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        ' Installer overrides dispose to clean up the component list.
        If disposing Then If Not (components Is Nothing) Then components.Dispose()

        ' Make sure the parent Dispose is always called.
        MyBase.Dispose(disposing)
    End Sub

    ' Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

End Class
