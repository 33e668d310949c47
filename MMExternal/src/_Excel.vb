' Writes a stored document's binary content to a file in the application's ajaxpro\temp folder,
' then either returns that path or opens the file in Excel through late-bound COM to look for a
' named range. Callers must first set Provider and ConnectionStr, which both public methods pass
' to MM_Document.Document to fetch the blob and the submitted file name. They must also set
' UserIdentity, which prefixes the generated file name. BuildTempPath turns the submitted name
' into a random-prefixed name under the folder and throws if the result resolves anywhere else.
' CreateExcelDoc leaves the file for the caller, while ExcelTestConnection deletes it once Excel
' is closed.
Imports System.text


Public Module _Excel
    ''' <summary>
    ''' Module fields are shared, so these settings apply to every caller in the application domain
    ''' until someone overwrites them.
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
    ''' Builds the temp path from UserIdentity, a Rnd() value and the last segment of SubmittedName,
    ''' and throws if that path does not resolve directly inside Folder.
    ''' </summary>
    Private Function BuildTempPath(ByVal Folder As String, ByVal SubmittedName As String) As String
        ' LastIndexOf is zero-based and Mid is one-based, so adding 2 starts just past the last
        ' backslash: "C:\a\b.xls" gives index 4, Mid from 6, "b.xls"; a name with no backslash
        ' gives -1 + 2 = 1, so the whole string is kept.
        Dim Name As String = System.IO.Path.GetFileName(UserIdentity & CStr(Rnd()) & Mid(SubmittedName, SubmittedName.LastIndexOf("\") + 2))
        Dim FullPath As String = System.IO.Path.GetFullPath(Folder & Name)
        ' Folder ends in a backslash, so its full path keeps the trailing separator; appending
        ' DirectorySeparatorChar to the file's directory makes the two comparable, and the
        ' comparison ignores case.
        If Not String.Equals(System.IO.Path.GetDirectoryName(FullPath) & System.IO.Path.DirectorySeparatorChar, System.IO.Path.GetFullPath(Folder), StringComparison.OrdinalIgnoreCase) Then
            Throw New UnauthorizedAccessException("The file name does not resolve to a location inside the temp folder.")
        End If
        ' The unnormalized Folder & Name is returned, not FullPath.
        Return Folder & Name
    End Function

    ''' <summary>
    ''' this method is used for creating physical document in temp folder in the server
    ''' </summary>
    Public Function CreateExcelDoc(ByVal DocNo As Integer) As String
        ' Stays empty when GET_DOC_BLOB returns Nothing, so the caller receives "" rather than a
        ' path.
        Dim Path As String = ""
        Dim Document As MM_Document.Document = New MM_Document.Document(Provider, ConnectionStr)
        Dim MyTable As DataTable = Document.GET_DOC_BLOB(DocNo)
        Dim FileName As String = Document.GetSubmittedFileName(DocNo)
        Dim data As Byte() = Nothing
        If Not MyTable Is Nothing Then
            Path = BuildTempPath(AppDomain.CurrentDomain.BaseDirectory & "ajaxpro\temp\", FileName)
            ' FileMode.CreateNew throws when the file already exists, so any leftover file with
            ' the same name is removed first.
            If System.IO.File.Exists(Path) Then
                System.IO.File.Delete(Path)
            End If
            Dim FileStream As System.IO.FileStream = New System.IO.FileStream(Path, System.IO.FileMode.CreateNew)
            Dim Writer As System.IO.BinaryWriter = New System.IO.BinaryWriter(FileStream)
            ' Only the first row is read, and its second column (index 1) is cast directly to the
            ' byte array that is written out one byte at a time.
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
    ''' this method is used for Excel connection testing and excel document validation
    ''' </summary>
    Public Function ExcelTestConnection(ByVal DocNo As String, ByVal RangeName As String) As String
        ' Stays empty if no blob table comes back, and Excel is then asked to open an empty path.
        Dim Path As String = ""
        Dim ExcelApp As Object
        Dim blb As Byte() = Nothing
        Dim FileName As String
        Dim j As Integer = 0
        Dim ErrMsg As String
        Dim Document As MM_Document.Document
        Dim ExcelRange As Object
        Dim ExcelWorkBook As Object, ExcelSheet As Object
        Dim sb As New System.Text.StringBuilder
        Document = New MM_Document.Document(Provider, ConnectionStr)
        Dim MyTable As DataTable = Document.GET_DOC_BLOB(DocNo)
        FileName = Document.GetSubmittedFileName(DocNo)
        Try
            If Not MyTable Is Nothing Then
                Path = BuildTempPath(AppDomain.CurrentDomain.BaseDirectory & "ajaxpro\temp\", FileName)
                If System.IO.File.Exists(Path) Then System.IO.File.Delete(Path)
                Dim FileStream As System.IO.FileStream = New System.IO.FileStream(Path, System.IO.FileMode.CreateNew)
                Dim Writer As System.IO.BinaryWriter = New System.IO.BinaryWriter(FileStream)
                blb = CType(MyTable.Rows(0)(1), Byte())
                For i As Integer = 0 To blb.Length - 1
                    Writer.Write(blb(i))
                Next
                Writer.Close()
                FileStream.Close()
                FileStream.Dispose()
            End If
            ' Excel is created and driven through late binding, and the fixed pauses here and
            ' after Open hold the calling thread for at least 2.1 seconds.
            ExcelApp = CreateObject("Excel.Application")
            System.Threading.Thread.Sleep(2000)
            ExcelWorkBook = ExcelApp.Workbooks.Open(FileName:=Path)
            System.Threading.Thread.Sleep(100)
            ExcelSheet = ExcelWorkBook.Worksheets
            ' A workbook without defined names returns this error, and Finally still closes Excel
            ' and deletes the temp file.
            If ExcelWorkBook.Names.Count = 0 Then
                ErrMsg = "Error: No name ranges in this excel file!!!!"
                GoTo ExitFunction
            End If
            ' Names is a one-based COM collection, so j runs from 0 and Item(j + 1) is read: with
            ' 3 names, items 1, 2 and 3 are checked, and the loop stops when j reaches 3.
            While Not j = ExcelWorkBook.Names.Count
                If ExcelWorkBook.Names.Item(j + 1).Name = RangeName Then
                    ExcelRange = ExcelWorkBook.Names.Item(j + 1).RefersToRange
                    If ExcelRange.Columns.Count = 0 Then
                        ErrMsg = "Error: No Columns has been defined in this range!!!"
                    Else
                        ErrMsg = "Test Connection Succeeded!!!"
                    End If
                    ' Jumping out of the Try runs Finally first, then ErrMsg is returned at
                    ' ExitFunction.
                    GoTo ExitFunction
                End If
                j += 1
            End While
        Catch ex As Exception
            ' Any COM or file error becomes this message, and the Finally cleanup still follows.
            ErrMsg = "Connection Failed, " & ex.Message
            GoTo ExitFunction
        Finally
            ' Runs on every exit from the Try: it closes the active workbook, quits Excel and
            ' deletes the temp copy.
            ExcelApp.ActiveWorkbook.Close()
            ExcelApp.Quit()
            ExcelApp = Nothing
            If System.IO.File.Exists(Path) Then
                System.IO.File.Delete(Path)
            End If
        End Try
ExitSub:
        ' Reached only when the loop ends without finding a name equal to RangeName, so an
        ' unmatched range yields an empty string.
        Return ""
ExitFunction:
        Return ErrMsg
    End Function

    ''' <summary>
    ''' ExcelTestConnection declares locals named ExcelWorkBook, ExcelSheet and ExcelRange, so its
    ''' code uses those locals instead of these module fields.
    ''' </summary>
    Private ExcelWorkBook As Object
    Private ExcelSheet As Object
    Private ExcelWorkSheet As Object
    Private ExcelRange As Object

End Module
