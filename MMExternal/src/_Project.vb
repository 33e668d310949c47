' Fetches a stored document's bytes into the application's temp folder, then either returns that
' path or opens the file in Microsoft Project through late-bound COM to confirm it loads. Provider
' and ConnectionStr must be set before use, because they are passed to MM_Document.Document, which
' supplies both the blob and the submitted file name. UserIdentity prefixes the generated file
' name. BuildTempPath derives a random-prefixed name under the folder and throws if it resolves
' outside it. ProjectTestConnection works on its own temp copy and deletes it afterwards, while
' TestConnectionProject opens a path the caller supplies and reports only "True" or "False".
Imports System.text

Public Module _Project
    ''' <summary>
    ''' As module-level fields, these values are shared by all callers in the application domain.
    ''' </summary>
    Private ProviderString As String
    Private ConnString As String
    Private UserCode As String
    Public Property Provider() As String
        Set(ByVal value As String)
            ProviderString = value
        End Set
        Get
            Return ProviderString
        End Get
    End Property
    Public Property ConnectionStr() As String
        Set(ByVal value As String)
            ConnString = value
        End Set
        Get
            Return ConnString
        End Get
    End Property
    Public Property UserIdentity() As String
        Set(ByVal value As String)
            UserCode = value
        End Set
        Get
            Return UserCode
        End Get
    End Property
    ''' <summary>
    ''' Combines UserIdentity, the text of a Rnd() value and the part of SubmittedName after its
    ''' last backslash, then refuses any name whose resolved directory differs from Folder.
    ''' </summary>
    Private Function BuildTempPath(ByVal Folder As String, ByVal SubmittedName As String) As String
        ' GetFileName drops anything up to a separator in the combined string, for example one
        ' inside UserIdentity, so only the final segment is used as the name.
        Dim Name As String = System.IO.Path.GetFileName(UserIdentity & CStr(Rnd()) & Mid(SubmittedName, SubmittedName.LastIndexOf("\") + 2))
        Dim FullPath As String = System.IO.Path.GetFullPath(Folder & Name)
        ' Compares the resolved directory plus a separator against the resolved Folder, which
        ' keeps its trailing backslash, ignoring case.
        If Not String.Equals(System.IO.Path.GetDirectoryName(FullPath) & System.IO.Path.DirectorySeparatorChar, System.IO.Path.GetFullPath(Folder), StringComparison.OrdinalIgnoreCase) Then
            Throw New UnauthorizedAccessException("The file name does not resolve to a location inside the temp folder.")
        End If
        Return Folder & Name
    End Function
    ''' <summary>
    ''' this method is used for creating physical document in temp folder in the server
    ''' </summary>
    Public Function CreateProjectDoc(ByVal DocNo As Integer) As String
        ' Remains "" when GET_DOC_BLOB returns Nothing, and that empty string is what the caller
        ' gets back.
        Dim Path As String = ""
        Dim Document As MM_Document.Document = New MM_Document.Document(Provider, ConnectionStr)
        Dim MyTable As DataTable = Document.GET_DOC_BLOB(DocNo)
        Dim FileName As String = Document.GetSubmittedFileName(DocNo)
        Dim data As Byte() = Nothing
        If Not MyTable Is Nothing Then
            ' Project files go to the base directory's temp folder, not the ajaxpro\temp folder
            ' the Excel module uses.
            Path = BuildTempPath(AppDomain.CurrentDomain.BaseDirectory & "temp\", FileName)
            If System.IO.File.Exists(Path) Then System.IO.File.Delete(Path)
            Dim FileStream As System.IO.FileStream = New System.IO.FileStream(Path, System.IO.FileMode.CreateNew)
            Dim Writer As System.IO.BinaryWriter = New System.IO.BinaryWriter(FileStream)
            ' Reads the bytes from column index 1 of the first row; CreateNew above requires that
            ' the old file was deleted first.
            data = CType(MyTable.Rows(0)(1), Byte())
            For i As Integer = 0 To data.Length - 1
                Writer.Write(data(i))
            Next
            Writer.Close()
            FileStream.Close()
            FileStream.Dispose()
        End If
        Return Path
    End Function

    ''' <summary>
    ''' this method is used for MS Project connection testing and project document validation
    ''' </summary>
    Public Function ProjectTestConnection(ByVal DocNo As String) As String
        ' Stays "" if no blob table is returned, in which case FileOpen receives an empty path.
        Dim Path As String = ""
        Dim msproject As Object
        Dim msproject2 As Object
        Dim blb As Byte() = Nothing
        Dim doc As MM_Document.Document
        Dim FileName As String
        Dim ErrMsg As String
        Dim dt As DataTable
        Dim Writer As System.IO.BinaryWriter
        Dim i As Integer
        Dim cnt As Integer = 0
        Dim sb As New System.Text.StringBuilder
        Try
            ' The fixed pauses in this method add up to 3000 + 4000 + 3000 + 100 = 10.1 seconds on
            ' the calling thread.
            System.Threading.Thread.Sleep(3000)
            msproject = CreateObject("MSProject.Application")
            System.Threading.Thread.Sleep(4000)
            doc = New MM_Document.Document(Provider, ConnectionStr)
            dt = doc.GET_DOC_BLOB(DocNo)
            FileName = doc.GetSubmittedFileName(DocNo)
            If Not dt Is Nothing Then
                Path = BuildTempPath(AppDomain.CurrentDomain.BaseDirectory & "temp\", FileName)
                If System.IO.File.Exists(Path) Then System.IO.File.Delete(Path)
                Dim FileStream As System.IO.FileStream = New System.IO.FileStream(Path, System.IO.FileMode.CreateNew)
                Writer = New System.IO.BinaryWriter(FileStream)
                blb = CType(dt.Rows(0)(1), Byte())
                For i = 0 To blb.Length - 1
                    Writer.Write(blb(i))
                Next
                Writer.Close()
                FileStream.Close()
                FileStream.Dispose()
            End If
            System.Threading.Thread.Sleep(3000)
            With msproject
                .FileOpen(Path)
            End With
            System.Threading.Thread.Sleep(100)
            ' The application is hidden after the file opens, and ActiveProject is read to confirm
            ' that a project was loaded before everything is closed.
            msproject.Visible = False
            msproject2 = msproject.ActiveProject
            With msproject
                .FileCloseAll(0)
            End With
            ErrMsg = "Test Connection Succeed!!!"
            ' The GoTo leaves the Try, so Finally releases the COM references and deletes the temp
            ' file before ErrMsg is returned.
            GoTo ExitFunction
        Catch ex As Exception
            ' Returns the raw exception text; Finally still deletes the temp file.
            Return ex.Message
        Finally
            msproject2 = Nothing
            msproject = Nothing
            If System.IO.File.Exists(Path) Then
                System.IO.File.Delete(Path)
            End If
        End Try
        ' Not reached by normal flow, because the Try always ends through the GoTo or the Return
        ' in Catch.
        Return ""
ExitFunction:
        Return ErrMsg
    End Function
    ''' <summary>
    ''' this method is used for MS Project connection testing and project document validation
    ''' </summary>
    Public Function TestConnectionProject(ByVal FilePath As String) As String
        Dim MSProjectApp As Object
        Dim MSProject As Object
        Try
            ' Waits a total of 7 seconds around starting Project, then opens FilePath in place;
            ' this file is not copied or deleted.
            System.Threading.Thread.Sleep(3000)
            MSProjectApp = CreateObject("MsProject.Application")
            System.Threading.Thread.Sleep(4000)
            MSProjectApp.FileOpen(FilePath)
            MSProject = MSProjectApp.ActiveProject
            ' Results are strings, and any failure to create the application, open the file or
            ' read ActiveProject returns "False".
            Return "True"
        Catch ex As Exception
            Return "False"
        Finally
            ' Only the references are cleared here; no close or quit call is made on the
            ' application.
            MSProjectApp = Nothing
            MSProject = Nothing
        End Try
    End Function
End Module
