' Raises overdue alerts for data items. Each item not marked done and past its scheduled finish is
' matched to its event-table definitions, and the table owner's user record decides what happens.
' An inactive owner has the item's alert deleted at once. An active owner has the old alert
' removed and a new one inserted through the same transaction list, then a mail is sent. Class
' fields carry row values between steps, and any exception ends the whole pass.
Imports System.ServiceProcess
Imports MM_Mail
Imports BrateZo
Imports MM_Service.MM_ReadServiceSetting

Partial Public Class MMService
    Inherits System.ServiceProcess.ServiceBase

#Region "Dataements fro MM data management service"

#End Region

    Sub CompleteItemMMData()
        ' Scope records the last step reached and is appended to the handler's log message; a log
        ' ending in 9 means the failure came inside the table-definition loop, before the owner
        ' lookup.
        Dim Scope As Object = ""
        Scope = 1
        Dim RetTrans As Integer
        Try
            Dim objPseudoTables As Object = New PseudoTables(Service_DBProvider, Service_DBConnection)
            Scope = 2
            ' When the query returns Nothing, the loop is skipped and nothing is logged.
            MMDataDT = objPseudoTables.SERVICE_DATA_ITEM_SEL_MMDATA
            Scope = 3
            If Not MMDataDT Is Nothing Then
                Scope = 4
                For Each DR As DataRow In MMDataDT.Rows
                    ' One list per row, run in the pass that mails the row's alert.
                    TransForItem = New ArrayList
                    Scope = 5
                    ' A null marker becomes an empty string, so that row counts as not done.
                    DONE_MARKER = IIf(Not IsDBNull(DR.Item("DONE_MARKER")), DR.Item("DONE_MARKER"), "")
                    If Not IsDBNull(DR.Item("SCHEDULED_FINISH")) Then
                        SCHEDULED_FINISH = DR.Item("SCHEDULED_FINISH")
                    Else
                        ' A null finish date is never reached, so the row raises no alert.
                        SCHEDULED_FINISH = Date.MaxValue
                    End If
                    Scope = 6
                    ' Only a marker of exactly "Y" counts as done. The finish is compared with
                    ' local time, so an item due at 09:00 fires on the first pass at or after
                    ' 09:00.
                    If DONE_MARKER <> "Y" And DateTime.Now >= SCHEDULED_FINISH Then
                        Scope = 7
                        ' CInt throws on a non-numeric TABLENO, and the pass then ends logged with
                        ' Scope 7.
                        TableDT = objPseudoTables.SERVICE_DATA_ITEM_SEL_MMTABLEDEF(CInt(DR.Item("TABLENO")))
                        Scope = 8
                        If Not TableDT Is Nothing Then
                            For Each DRT As DataRow In TableDT.Rows
                                Scope = 9
                                ' Both lookups below fetch the same TABLE_OWNER user, so UserDT
                                ' always holds the table owner. The flag only skips the second
                                ' lookup when the first one found an active owner.
                                RecOWner = False
                                If Not IsDBNull(DR.Item("ASSIGNED_USER_ID")) Then
                                    If DR.Item("ASSIGNED_USER_ID") <> "" Then
                                        Scope = 10
                                        UserDT = objPseudoTables.SERVICE_DATA_ITEM_SEL_MMUSER(CInt(DRT.Item("TABLE_OWNER")))
                                        ' Rows(0) needs at least one user row; an empty result
                                        ' throws and is logged with Scope 10.
                                        If UserDT.Rows(0).Item("USER_ACTIVE") = "Y" Then
                                            RecOWner = True
                                        End If
                                        Scope = 10
                                    End If
                                End If
                                Scope = 11
                                If RecOWner = False Then
                                    UserDT = objPseudoTables.SERVICE_DATA_ITEM_SEL_MMUSER(CInt(DRT.Item("TABLE_OWNER")))
                                End If
                                Scope = 12
                                ALERT_TYPE = "Q"
                                If Not UserDT Is Nothing Then
                                    ' For an inactive owner, the delete is passed True and run at
                                    ' once, and no alert or mail follows.
                                    If UserDT.Rows(0).Item("USER_ACTIVE") <> "Y" Then
                                        Scope = 13
                                        objPseudoTables.SERVICE_DATA_ITEM_DEL_MMALERT(TransForItem, DR.Item("TABLENO") & "^" & DR.Item("TIMEPERIOD") & "^" & _
                                        DR.Item("ID"), CInt(DRT.Item("TABLE_OWNER")), ALERT_TYPE, True)
                                        RetTrans = objPseudoTables.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem)
                                        Scope = 14
                                    Else
                                        Scope = 15
                                        ' For an active owner, the delete is passed False and not
                                        ' run here; it runs with the insert below through the same
                                        ' TransForItem list.
                                        objPseudoTables.SERVICE_DATA_ITEM_DEL_MMALERT(TransForItem, DR.Item("TABLENO") & "^" & DR.Item("TIMEPERIOD") & "^" & _
                                        DR.Item("ID"), CInt(DRT.Item("TABLE_OWNER")), ALERT_TYPE, False)
                                        Scope = 16
                                    End If
                                    If UserDT.Rows(0).Item("USER_ACTIVE") = "Y" Then
                                        Scope = 17
                                        ' The reference joins the three key fields with "^", so
                                        ' TABLENO 7, TIMEPERIOD P3 and ID 42 give "7^P3^42".
                                        ALERT_REF = CStr(CInt(DR.Item("TABLENO")) & "^" & DR.Item("TIMEPERIOD") & "^" & DR.Item("ID"))
                                        ALERT_DESC = "Allocated data task should have been completed on " & DR.Item("SCHEDULED_FINISH") & " according to event table " & _
                                        DRT.Item("TABLE_NAME") & ". ID is " & DR.Item("ID") & " and name of " & DR.Item("NAME") & "."
                                        Scope = 18
                                        objPseudoTables.SERVICE_DATA_ITEM_INS_MMALERT(TransForItem, CInt(DRT.Item("TABLE_OWNER")), ALERT_REF, ALERT_DESC, "", ALERT_TYPE, True)
                                        RetTrans = objPseudoTables.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem)
                                        Scope = 19
                                        Scope = 20
                                        If Not IsDBNull(UserDT.Rows(0).Item("EMAIL")) Then

                                            ' Two addresses separated by a semicolon become two
                                            ' receivers.
                                            Dim USER_EMAIL_Adrs() As String = UserDT.Rows(0).Item("EMAIL").ToString.Split(";")

                                            Dim alAttachements As New ArrayList()
                                            MailSubject = ALERT_DESC
                                            MailMessage = ALERT_DESC

                                            Scope = 21
                                            ' No copy list and no attachments are sent.
                                            objMail.SendMailToMultipleReceipent(Service_SMPT_HOST, _
                                                                                        Service_AdminMailID, _
                                                                                        USER_EMAIL_Adrs, _
                                                                                        Nothing, _
                                                                                        MailSubject, _
                                                                                        MailMessage, _
                                                                                        alAttachements, _
                                                                                        Service_SMTP_PORT)
                                            Scope = 22
                                            ' A failed send is only logged. The inserted alert
                                            ' stays, and the loop goes on.
                                            If objMail.MailSent = False Then
                                                EventLog.WriteEntry("Error while sending mail. Please check the SMTP settings in Lanmetec service")
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' One failing row stops every row after it, because the handler wraps the whole pass.
            EventLog.WriteEntry("Excelption raise for CompleteItemMMData : Exception details " & ex.Message & " in Lanmetec service" & Scope)
        End Try
    End Sub

End Class
