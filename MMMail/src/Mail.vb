' Sends plain-text or HTML email over SMTP with file attachments, and writes byte arrays to
' temporary files that become those attachments. The two file-writing functions each return an
' ArrayList holding the path of the file they wrote, in the form the send methods take as
' AttachmentList. After sending, each send method pauses a second and then deletes every listed
' file that still exists, whether the send succeeded or failed. MailSent reports the outcome of
' the most recent send call.
Imports System.IO
Imports System.Threading

Public Class Mail
    Private _provider As String
    Private _connection As String

    Private _tempfolder As String
    ''' <summary>
    ''' Starts True, so MailSent reads True before any send; each send method overwrites it, True on
    ''' success and False when an exception reaches its outer Catch.
    ''' </summary>
    Private _mailSent As Boolean = True
    
    Public ReadOnly Property MailSent() As Boolean
        Get
            Return _mailSent
        End Get
    End Property
    Public Property Provider() As String
        Get
            Return _provider
        End Get
        Set(ByVal Value As String)
            _provider = Value
        End Set
    End Property
    Public Property Connection() As String
        Get
            Return _connection
        End Get
        Set(ByVal Value As String)
            _connection = Value
        End Set
    End Property
    Public Property TempFolder() As String
        Get
            Return _tempfolder
        End Get
        Set(ByVal Value As String)
            _tempfolder = Value
        End Set
    End Property
    ''' <summary>
    ''' Sends one separate message per address in MailTo, and every message gets the same CC list
    ''' and attachments. An exception in any iteration ends the loop, so later recipients get
    ''' nothing, and control goes to the failure path.
    ''' </summary>
    Public Sub SendMailToMultipleReceipent(ByVal SMTPHost As String, ByVal MailFrom As String, ByVal MailTo() As String, Optional ByVal CCMailList As ArrayList = Nothing, Optional ByVal MailSubject As String = Nothing, Optional ByVal MailMessage As String = Nothing, Optional ByVal AttachmentList As ArrayList = Nothing, Optional ByVal SMTPPort As Integer = 25)

        Try

            For Each recipient As String In MailTo


                Dim mlMessageEmail As Net.Mail.MailMessage
                ' A new client per recipient; the Finally disposes it and the message, which
                ' releases the attachment files before the next iteration opens them again.
                Dim mlClientEMail As New Net.Mail.SmtpClient

                mlClientEMail.Host = SMTPHost
                mlClientEMail.Port = SMTPPort

                ' MailFrom is trimmed but the recipient is not, and an address MailAddress cannot
                ' parse throws into the outer Catch.
                mlMessageEmail = New System.Net.Mail.MailMessage(New System.Net.Mail.MailAddress(MailFrom.Trim), New Net.Mail.MailAddress(recipient))

                mlMessageEmail.Subject = If(Not MailSubject Is Nothing, MailSubject.Trim, "")


                ' The body always ends with a CRLF, so a Nothing MailMessage gives a body of just
                ' vbCrLf.
                mlMessageEmail.Body = If(Not MailMessage Is Nothing, MailMessage.Trim, "") & vbCrLf

                mlMessageEmail.Priority = System.Net.Mail.MailPriority.High

                mlMessageEmail.IsBodyHtml = False
                Dim mlAttachment As System.Net.Mail.Attachment

                Dim i As Integer
                Try
                    If Not CCMailList Is Nothing Then
                        For Each strCC As Object In CCMailList
                            mlMessageEmail.CC.Add(CStr(strCC))
                        Next
                    End If
                    If Not AttachmentList Is Nothing Then
                        For i = 0 To AttachmentList.Count - 1
                            ' Each entry is taken as a file path and opened here once per
                            ' recipient, because deletion waits until every recipient has been
                            ' sent to.
                            mlAttachment = New System.Net.Mail.Attachment(AttachmentList(i))
                            mlMessageEmail.Attachments.Add(mlAttachment)
                        Next i

                    End If

                    mlClientEMail.Send(mlMessageEmail)
                Finally
                    mlMessageEmail.Dispose()
                    mlClientEMail.Dispose()
                End Try
                ' A 100 ms pause between successive sends.
                Thread.Sleep(100)
            Next


' If a delete throws, control jumps back here, repeats the pause and restarts the pass from the
' first entry. File.Exists skips files already removed, and the pass repeats until every delete
' succeeds.
NEXT_SEND:
30:         Thread.Sleep(1000)
            _mailSent = True

            If Not AttachmentList Is Nothing Then
                For i As Integer = 0 To AttachmentList.Count - 1
                    If (File.Exists(AttachmentList(i))) Then
                        Try
                            File.Delete(AttachmentList(i))
                        Catch ex As Exception
                            GoTo NEXT_SEND
                        End Try
                    End If

                Next i
            End If
        Catch ex As Exception
' Runs the same delete-and-retry pass after marking MailSent False, so attachment files are
' removed even when the mail was not sent.
FAIL_SEND:
40:         Thread.Sleep(1000)
            _mailSent = False
            Dim i As Integer

            If Not AttachmentList Is Nothing Then
                For i = 0 To AttachmentList.Count - 1
                    If (File.Exists(AttachmentList(i))) Then
                        Try
                            File.Delete(AttachmentList(i))
                        Catch ex1 As Exception
                            GoTo FAIL_SEND
                        End Try
                    End If

                Next
            End If
            
        End Try
    End Sub
    ''' <summary>
    ''' AttachmentList must not be Nothing, since the delete passes on both the success and failure
    ''' paths read its Count. MailSent is set True when sent and False when the send fails.
    ''' </summary>
    Public Sub SendEmailMessageToSingle(ByVal SMTPHost As String, ByVal MailFrom As String, ByVal MailTo As String, ByVal MailSubject As String, ByVal MailMessage As String, ByVal AttachmentList As ArrayList, Optional ByVal SMTPPort As Integer = 25)


        ' Unlike the multi-recipient method, the body is HTML, and subject and message are trimmed
        ' with no Nothing check, so a Nothing subject or message throws into the failure path.
        Try
            Dim mlMessageEmail As Net.Mail.MailMessage
            mlMessageEmail = New System.Net.Mail.MailMessage(New System.Net.Mail.MailAddress(MailFrom.Trim), New Net.Mail.MailAddress(MailTo))
            Dim mlClientEMail As New Net.Mail.SmtpClient
            mlClientEMail.Host = SMTPHost
            mlClientEMail.Port = SMTPPort

            mlMessageEmail.Subject = MailSubject.Trim

            mlMessageEmail.Body = MailMessage.Trim + vbCrLf
            mlMessageEmail.Priority = System.Net.Mail.MailPriority.High
            mlMessageEmail.IsBodyHtml = True
            Dim mlAttachment As System.Net.Mail.Attachment

            Dim i As Integer

            Try
                For i = 0 To AttachmentList.Count - 1
                    mlAttachment = New System.Net.Mail.Attachment(AttachmentList(i))
                    mlMessageEmail.Attachments.Add(mlAttachment)

                Next i

                mlClientEMail.Send(mlMessageEmail)
                ' Set only after Send returns, and before the delete pass, so a delete that keeps
                ' failing cannot change the result.
                _mailSent = True
            Finally
                mlMessageEmail.Dispose()
                mlClientEMail.Dispose()
            End Try

' Runs after the Finally has disposed the message, which frees the attachment files so they can be
' deleted, then uses the same retry-from-the-start logic as the multi-recipient method.
NEXT_SEND:
10:         Thread.Sleep(1000)
            For i = 0 To AttachmentList.Count - 1
                If (File.Exists(AttachmentList(i))) Then
                    Try
                        File.Delete(AttachmentList(i))
                    Catch ex As Exception
                        GoTo NEXT_SEND
                    End Try
                End If

            Next i
        Catch ex As Exception
FAIL_SEND:
20:         Thread.Sleep(1000)
            _mailSent = False
            Dim i As Integer
            For i = 0 To AttachmentList.Count - 1
                If (File.Exists(AttachmentList(i))) Then
                    Try
                        File.Delete(AttachmentList(i))
                    Catch ex1 As Exception
                        GoTo FAIL_SEND
                    End Try
                End If
            Next i

        End Try
    End Sub
    ''' <summary>
    ''' Writes BinaryFileData to a new file under _tempfolder, so TempFolder must be set first, and
    ''' returns a one-entry ArrayList with that path.
    ''' </summary>
    Public Function CreatedFileToBeAttached(ByVal FilePathToByAttached As String, ByVal BinaryFileData() As Byte) As ArrayList


        Dim br As BinaryWriter
        Dim Filename As String

        Dim fullFilePath As String

        Dim newFilePath As String = ""


        Dim attachmentList As New ArrayList

        Dim fs As FileStream


        'recreate file name

        fullFilePath = FilePathToByAttached

        ' The name is the current date-time text with "/" removed and ":" turned into "_",
        ' followed by the part after the last backslash. For "C:\docs\a.pdf", LastIndexOf gives 7,
        ' so the 1-based Mid starts at 9 and yields "a.pdf". With no backslash, -1 + 2 = 1 keeps
        ' the whole string.
        newFilePath = Replace(Replace(Date.Now.ToString, "/", ""), ":", "_") + Mid(fullFilePath, fullFilePath.LastIndexOf("\") + 2)

        'create file name
        Filename = _tempfolder + "\" + newFilePath


        ' CreateNew throws if the file exists, so a name already taken (an earlier attachment
        ' of the same second) gets a GUID prefix.
        If System.IO.File.Exists(Filename) Then
            Filename = _tempfolder + "\" + Guid.NewGuid().ToString("N") + "_" + newFilePath
        End If

        fs = New System.IO.FileStream(Filename, IO.FileMode.CreateNew)
        br = New System.IO.BinaryWriter(fs)

        ' The Finally closes the writer and stream even if a write throws, but the exception still
        ' reaches the caller.
        Try
            Dim ctr As Integer
            For ctr = 0 To BinaryFileData.Length - 1
                ' Writes one byte per call, so the file holds exactly the array's bytes.
                br.Write(BinaryFileData(ctr))
            Next
        Finally
            br.Close()
            fs.Close()
            fs.Dispose()
        End Try
        'get attachment path
        attachmentList.Add(Filename)

        Return attachmentList
    End Function
    ''' <summary>
    ''' Fetches the stored file of document DocNo and writes it to the folder named by the registry
    ''' value MAIL_FOLDER, not TempFolder. Returns a one-path list, or an empty list when no file
    ''' table comes back. Any exception, including a missing registry key, is caught and returns the
    ''' list as built so far.
    ''' </summary>
    Public Function FileAttachmentListForDoc(ByVal DocNo As Integer) As ArrayList
        Dim data() As Byte = Nothing
        Dim newFilePath As String = ""

        Dim fullFilePath As String


        Dim attachmentList As New ArrayList

        Try

            Dim br As BinaryWriter
            Dim Filename As String
            'get actual document

            With Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\ValriVan\Lanmetec")
                Dim dbProviderName As String = .GetValue("DB_PROVIDER").ToString()
                Dim dbServerName As String = .GetValue("DB_SERVER").ToString()
                Dim dbName As String = .GetValue("DB_DATABASE").ToString()
                Dim dbUserId As String = .GetValue("DB_USERNAME").ToString()
                Dim dbPassword As String = .GetValue("DB_PASSWORD").ToString()
                Dim tempFolder As String = .GetValue("MAIL_FOLDER").ToString()
                ' Builds its own connection string from registry values rather than using the
                ' Connection property; DB_PROVIDER is passed separately to the document object.
                Dim connection As String = "Server=" & dbServerName & ";UID=" & dbUserId & ";Password=" _
                            & dbPassword & ";Initial catalog=" & dbName & ";"
                ' The key is closed as soon as the values are read, before any database call.
                .Close()
                Dim Doc As New MM_Document.Document(dbProviderName, connection)
                Dim fileTable As DataTable = Doc.GET_DOC_BLOB(DocNo)
                fullFilePath = Doc.GetSubmittedFileName(DocNo)

                If Not fileTable Is Nothing Then

                    'recreate file name

                    newFilePath = Mid(fullFilePath, fullFilePath.LastIndexOfAny(New Char() {"\"c, "/"c}) + 2)

                    'create file name

                    Filename = tempFolder + "\" + newFilePath

                    ' Only the name after the last backslash or slash of the submitted path is kept, so
                    ' documents with the same name reuse one temp file.
                    If System.IO.File.Exists(Filename) Then
                        System.IO.File.Delete(Filename)
                    End If

                    ' The bytes come from column index 1 of the first row; an empty table throws
                    ' here and the Catch returns the empty list.
                    data = CType(fileTable.Rows(0).Item(1), Byte())

                    Dim fs As New System.IO.FileStream(Filename, IO.FileMode.CreateNew)
                    br = New System.IO.BinaryWriter(fs)

                    Dim ctr As Integer
                    For ctr = 0 To data.Length - 1
                        br.Write(data(ctr))
                    Next

                    ' These closes are not in a Finally, so an exception while writing goes
                    ' straight to the Catch, and the returned list does not contain this file.
                    br.Close()
                    fs.Close()
                    fs.Dispose()
                    'get attachment path
                    attachmentList.Add(Filename)
                End If
            End With
            

            Return attachmentList

        Catch ex As Exception
            Return attachmentList

        End Try

    End Function
End Class
