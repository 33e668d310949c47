' Writes an exception, plus any data request that was being processed, to a new text file under
' the application's Exceptions folder, then mails that file's contents to support. The log ID is
' built from a random number and the current time to the second, and it names the file. It is also
' stored in the session under "ERROR" so later code in the same request can find it. Mail settings
' come from local-machine registry values. Mailing starts only after the file is closed, because
' the body is read back from it.
Imports System.IO
Imports System.Web
Imports Microsoft.Win32
Imports System.Configuration
Imports PrivaNor
Imports MM_Mail

Public Module Error_
    Dim objmail As Object
    Public MailMsg As String = ""
    Public Sub WriteErrorLog(ByVal Exp As Exception, ByVal Request As DataRequest)

        Dim SessionKey As String = "ERROR"
        ' Rnd gives a Single from 0 up to 1, so the ID looks like a fraction, an underscore, then
        ' month_day_year_hour_minute_second.
        Dim LogID As String = Rnd() & "_" & Format(Now, "MM_dd_yyyy_HH_mm_ss")
        ' This needs a live HTTP session, or nothing gets logged. Session.Add replaces any earlier
        ' "ERROR" value.
        HttpContext.Current.Session.Add(SessionKey, LogID)
        ' Append mode is on, so a repeated log ID adds to the same file. The Exceptions folder
        ' must already exist.
        Dim objErrorLog As New StreamWriter(System.AppDomain.CurrentDomain.BaseDirectory & "Exceptions\MMExceptions_" & LogID & ".txt", True)
        Dim ProductVersionString As String = ConfigurationSettings.AppSettings.Item("ProductVersion")
        Try
            objErrorLog.WriteLine("*************LogID : " & LogID & "**************************")
            objErrorLog.WriteLine(System.DateTime.Now.ToShortDateString() & "    " & DateTime.Now.ToLongTimeString())
            objErrorLog.WriteLine("  Message         :    " & Exp.Message & "  ")
            objErrorLog.WriteLine("  Trace           :    " & Exp.StackTrace & "   ")
            objErrorLog.WriteLine("  Source          :    " & Exp.Source & "   ")

            ' With no request, only the message, trace and source are written.
            If Request IsNot Nothing Then

                objErrorLog.WriteLine("  Command         :    " & Request.RequestCommand.ToString() & "   ")
                objErrorLog.WriteLine("  CommandType     :    " & Request.RequestCommandType.ToString() & "   ")
                If Request.RequestParameters.Count > 0 Then
                    Dim Parameter As DataRequest.Parameter
                    For Each Parameter In Request.RequestParameters
                        objErrorLog.WriteLine("***********PARAMETER SEC****************************")
                        objErrorLog.WriteLine("  ParameterName       :  " & Parameter.ParamName.ToString() & "    ")
                        objErrorLog.WriteLine("  ParamType           :  " & Parameter.ParamType.ToString() & "   ")
                        ' A Nothing value is logged as the word "Nothing" and ToString is not
                        ' called on it.
                        If Not IsNothing(Parameter.ParamValue) Then
                            objErrorLog.WriteLine("  ParamValue          :  " & Parameter.ParamValue.ToString() & "   ")
                        Else
                            objErrorLog.WriteLine("  ParamValue          :  " & "Nothing")
                        End If

                        objErrorLog.WriteLine("****************END PRAM SEC***********************")

                    Next
                End If

            End If

            objErrorLog.WriteLine("***************************************")

        Finally
            ' This runs even if a write throws, so the file is complete and unlocked before it is
            ' read back below.
            objErrorLog.Flush()
            objErrorLog.Close()
        End Try

        Dim Lanmeteckey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\ValriVan\Lanmetec")
        Dim SMTPKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\ValriVan\Lanmetec\SMTP")
        Dim mailserv As String = SMTPKey.GetValue("SMTP_HOST_NAME").ToString()
        Dim MailServerMailAddress As String = SMTPKey.GetValue("SMTP_MAIL_SERVER_MAIL_ADDRESS").ToString()
        Dim MailServerPort As String = SMTPKey.GetValue("SMTP_PORT").ToString()
        SMTPKey.Close()
        If Lanmeteckey IsNot Nothing Then Lanmeteckey.Close()
        Dim EMAIL_SUPPORT As String = "support@helpdesk.example"


        ' Splitting on commas lets the constant hold several addresses; one address gives a
        ' one-element array.
        Dim Recipients As String() = EMAIL_SUPPORT.Split(",")
        Dim MailSubject As String = "Lanmetec Version: " + ProductVersionString + " Exception Information!!"
        Dim FileToRead As String = ""
        Dim MailBody As String = ""
        Dim SReader As StreamReader = Nothing
        Dim LogFile As String = ""
        ' A host name of zero or one character skips mailing, but the log file is still kept.
        If mailserv.Length > 1 Then
            Try
                LogFile = System.AppDomain.CurrentDomain.BaseDirectory & "Exceptions\MMExceptions_" & LogID & ".txt"
                SReader = New StreamReader(LogFile)
                MailBody = SReader.ReadToEnd()
                MailMsg = MailBody
                ' The mail object is late-bound by ProgID, so the method call is resolved only at
                ' run time.
                objmail = CreateObject("MM_Mail.Mail")
                objmail.SendMailToMultipleReceipent(mailserv, MailServerMailAddress, Recipients, Nothing, MailSubject, Environment.NewLine + MailBody, Nothing, MailServerPort)

            Finally
                ' The reader is released whether or not sending fails, and any send exception
                ' still reaches the caller.
                If SReader IsNot Nothing Then
                    SReader.Close()

                    SReader.Dispose()
                End If

            End Try
        End If
    End Sub

End Module
