' Turns a document's stored binary content into a temporary file and mails it through the MM_Mail
' library. CreateAndAttachFileForDocument reads the blob and the submitted file name through
' MM_Document, writes the bytes under Service_TempFolder and returns the file paths, and SendMail
' passes that list as the attachment list. Host, provider and connection come from the settings
' module globals, so one of its readers must run first.
Imports MM_Mail.Mail
Imports System.IO
Imports System.Data

Module MM_MailSend

    Private objDocument As MM_Document.Document

    Public Sub SendMail(ByVal MailTo As String, ByVal MailFrom As String, Optional ByVal MailSubject As String = "Lanmetec Test Mail", Optional ByVal MailMessage As String = "It is a Test Mail for Lanmetec")
        Dim mailObj As New MM_Mail.Mail

        mailObj.SendEmailMessageToSingle(Service_SMPT_HOST, MailFrom, MailTo, MailSubject, MailMessage, CreateAndAttachFileForDocument(52), 25)

    End Sub

    Public Function CreateAndAttachFileForDocument(ByVal DocNo As Integer) As ArrayList
        Dim byteDta() As Byte = Nothing
        Dim fileNameTempath As String
        Dim FileNameTemp As String = ""
        Dim AttachmentList As New ArrayList
        Dim objDoc As MM_Document.Document
        Dim dtTemp As DataTable

        objDoc = New MM_Document.Document(Service_DBProvider, Service_DBConnection)
        dtTemp = objDoc.GET_DOC_BLOB(DocNo)
        fileNameTempath = objDoc.GetSubmittedFileName(DocNo)

        ' No row means no file, and the returned list is then empty. For a submitted name like
        ' docs\a.pdf the last separator is at index 4, so Mid starts at 6 and keeps a.pdf; with no
        ' separator it starts at 1 and keeps the whole name.
        If Not dtTemp Is Nothing AndAlso dtTemp.Rows.Count > 0 Then

            ' Time text plus the part after the last backslash or slash.
            fileNameTempath = Replace(Replace(Now.ToString, "/", ""), ":", "_") & Mid(fileNameTempath, fileNameTempath.LastIndexOfAny(New Char() {"\"c, "/"c}) + 2)
            FileNameTemp = Service_TempFolder & "\" & fileNameTempath

            If System.IO.File.Exists(FileNameTemp) Then System.IO.File.Delete(FileNameTemp)

            ' Only the first row is used, and its second column holds the bytes.
            byteDta = dtTemp.Rows(0).Item(1)

            ' create a write stream
            Dim fs As New System.IO.FileStream(FileNameTemp, System.IO.FileMode.CreateNew)
            Dim br As New System.IO.BinaryWriter(fs)

            ' write the data to the file

            Dim bytePosition As Integer
            ' writing into the file

            For bytePosition = 0 To byteDta.Length - 1
                br.Write(byteDta(bytePosition))
            Next bytePosition

            ' close the write stream
            br.Close()
            fs.Close()
            fs.Dispose()

            AttachmentList.Add(FileNameTemp)
        End If

        Return AttachmentList
    End Function


End Module
