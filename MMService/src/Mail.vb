' Sends mail through System.Net.Mail and records the outcome in MailSent instead of throwing. The
' multi-recipient send builds a separate plain-text message and SMTP client for each address,
' sharing the CC list and attachment files; the single send builds one HTML message. Attachments
' are file paths, which CreatedFileToBeAttached can produce by writing a byte array into a new
' file under TempFolder and returning a one-item list. Provider and Connection are only stored and
' returned.
Imports System
Imports System.IO
Imports System.Net.Mail

Public Class Mail
   Private _provider As String
   Private _connection As String
   Private _tempfolder As String
   Private _mailSent As Boolean
   ''' <summary>
   ''' MailSent starts True; each send sets it True when sent and False when it fails.
   ''' </summary>
   Sub New()
      _mailSent = True
   End Sub
   ReadOnly Property MailSent() As Boolean
      Get
         Return _mailSent
      End Get
   End Property
   Property Provider() As String
      Get
         Return _provider
      End Get
      Set(ByVal Value As String)
         _provider = Value
      End Set
   End Property
   Property Connection() As String
      Get
         Return _connection
      End Get
      Set(ByVal Value As String)
         _connection = Value
      End Set
   End Property
   Property TempFolder() As String
      Get
         Return _tempfolder
      End Get
      Set(ByVal Value As String)
         _tempfolder = Value
      End Set
   End Property
   Public Sub SendMailToMultipleReceipent(ByVal SMTPHost As String, ByVal MailFrom As String, ByVal MailTo() As String, Optional ByVal CCMailList As ArrayList = Nothing, Optional ByVal MailSubject As String = Nothing, Optional ByVal MailMessage As String = Nothing, Optional ByVal AttachmentList As ArrayList = Nothing)
      Try
         Dim strTo As String
         Dim Message As System.Net.Mail.MailMessage
         Dim smtpMail As System.Net.Mail.SmtpClient
         Dim i As Integer
         Dim attachment As System.Net.Mail.Attachment

         ' The first failing recipient ends the loop, so earlier addresses have already been sent
         ' and later ones are skipped, yet MailSent becomes False.
         For Each strTo In MailTo
            smtpMail = New System.Net.Mail.SmtpClient
            smtpMail.Host = SMTPHost
            ' Trim applies to the sender only; recipient strings are used as given.
            Message = New System.Net.Mail.MailMessage(New System.Net.Mail.MailAddress(MailFrom.Trim()), New System.Net.Mail.MailAddress(strTo))
            Try
            If Not CCMailList Is Nothing Then
               For Each strCC As Object In CCMailList
                  ' Each item is converted with CStr, and a single string may list several
                  ' comma-separated addresses.
                  Message.CC.Add(CStr(strCC))
               Next
            End If
            Message.Subject = If(MailSubject Is Nothing, "", MailSubject.Trim())
            Message.Body = If(MailMessage Is Nothing, "", MailMessage.Trim()) & vbNewLine
            Message.Priority = System.Net.Mail.MailPriority.High
            Message.IsBodyHtml = False

            If Not AttachmentList Is Nothing Then
               For i = 0 To AttachmentList.Count - 1
                  ' Each message opens its own Attachment on the file; disposing the message in
                  ' Finally releases those handles even when sending fails, so the files can be
                  ' deleted afterwards.
                  attachment = New System.Net.Mail.Attachment(CStr(AttachmentList(i)))
                  Message.Attachments.Add(attachment)
               Next
            End If
            smtpMail.Send(Message)
            Finally
               Message.Dispose()
               smtpMail.Dispose()
            End Try
         Next

         ' Set only once every recipient has been sent.
         Me._mailSent = True
      Catch ex As Exception
         Me._mailSent = False
      End Try
   End Sub
   ''' <summary>
   ''' Sends one HTML message. Subject, body and AttachmentList must not be Nothing; any
   ''' exception ends the send and sets MailSent to False.
   ''' </summary>
   Public Sub SendEmailMessageToSingle(ByVal SMTPHost As String, ByVal MailFrom As String, ByVal MailTo As String, ByVal MailSubject As String, ByVal MailMessage As String, ByVal AttachmentList As ArrayList)
      ' Bad address text throws in the MailAddress constructor too and is caught below, leaving
      ' MailSent False.
      Try
         Dim Message As System.Net.Mail.MailMessage
         Dim smtpMail As System.Net.Mail.SmtpClient
         Dim i As Integer
         Dim attachment As System.Net.Mail.Attachment

         Message = New System.Net.Mail.MailMessage(New System.Net.Mail.MailAddress(MailFrom.Trim()), New System.Net.Mail.MailAddress(MailTo))
         smtpMail = New System.Net.Mail.SmtpClient
         smtpMail.Host = SMTPHost
         Try
         Message.Subject = MailSubject.Trim()
         Message.Body = MailMessage.Trim() & vbNewLine
         Message.Priority = System.Net.Mail.MailPriority.High
         Message.IsBodyHtml = True

         For i = 0 To AttachmentList.Count - 1
               attachment = New System.Net.Mail.Attachment(CStr(AttachmentList(i)))
               Message.Attachments.Add(attachment)
         Next

         smtpMail.Send(Message)
         Me._mailSent = True
         Finally
            Message.Dispose()
            smtpMail.Dispose()
         End Try

      Catch ex As Exception
         Me._mailSent = False
      End Try
   End Sub
   ''' <summary>
   ''' No exception handling here: a write failure propagates to the caller, unlike in the send
   ''' methods.
   ''' </summary>
   Public Function CreatedFileToBeAttached(ByVal FilePathToByAttached As String, ByVal BinaryFileData() As Byte) As ArrayList
      Dim fileNameTempath As String
      Dim fileStream As FileStream
      Dim AttachmentList As New ArrayList
      Dim TempFilePath As String = ""

      fileNameTempath = FilePathToByAttached

      ' Creates Unique File Name.
      fileNameTempath = Replace(Replace(Now.ToString(), "/", ""), ":", "_") & Mid(fileNameTempath, fileNameTempath.LastIndexOf("\") + 2)
      TempFilePath = Me._tempfolder & "\" & fileNameTempath

      ' Two calls in the same second build the same name; a GUID prefix keeps CreateNew from
      ' failing.
      If System.IO.File.Exists(TempFilePath) Then TempFilePath = Me._tempfolder & "\" & Guid.NewGuid().ToString("N") & "_" & fileNameTempath

      ' create a write stream
      fileStream = New System.IO.FileStream(TempFilePath, System.IO.FileMode.CreateNew)

      ' If the FileStream constructor throws, the Try is never entered and nothing is left open.
      Dim binaryWriter As New System.IO.BinaryWriter(fileStream)
      Try

      ' writing into the file
      Dim bytePosition As Integer

      ' An empty array gives an empty file, which is still returned as an attachment.
      For bytePosition = 0 To BinaryFileData.Length - 1
         binaryWriter.Write(BinaryFileData(bytePosition))
      Next bytePosition

      Finally
         'Clean up.
         binaryWriter.Close()
         fileStream.Close()
         fileStream.Dispose()
      End Try


      AttachmentList.Add(TempFilePath)
      Return AttachmentList
   End Function

End Class
