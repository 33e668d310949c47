' Scans data items for three time-based conditions and, for each match, refreshes an alert for the
' owner of each related table definition and emails that owner. AssignItemMMData handles items
' whose scheduled start has passed. CompleteItemMMData handles items whose scheduled finish has
' passed. RevisitedItemMMData handles items with a future next-visit date and a positive visit
' frequency. Each sub loads the item rows, then the table definitions by TABLENO, then the owner
' user by TABLE_OWNER; it deletes that owner's alert for the key TABLENO^TIMEPERIOD^ID and, for an
' active owner, inserts a fresh one and sends mail. All subs write the same module-level fields,
' so those fields hold only the latest row's values.
Option Explicit On 

Imports BrateZo
Imports MM_Mail
Imports MM_CommonFunctions
Imports System.Collections

''' <summary>
''' objTables and objMail are created once and reused by every call. The DataTables, alert strings
''' and dates are scratch fields rewritten for each row, so nothing in them carries meaning between
''' rows or between subs.
''' </summary>
Public Module ItemsTimedOut

    ''' <summary>
    ''' Typed Object, so each SERVICE_DATA_ITEM_* call is bound at run time; it is built from the
    ''' service's provider and connection settings when the module is first used.
    ''' </summary>
    Private objTables As Object = New BrateZo.PseudoTables(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
    ''' <summary>
    ''' One mail sender serves all three subs, so settings written to it in RevisitedItemMMData stay
    ''' on it for later sends from the other subs.
    ''' </summary>
    Private objMail As MM_Mail.Mail = New Mail
    Private MMDataDT As DataTable
    Private TableDT As DataTable
    Private UserDT As DataTable
    Private ALERT_TYPE As String
    Private ALERT_REF As String
    Private ALERT_DESC As String
    Private ALERT_VERSION As String
    ''' <summary>
    ''' Set to True only when the ASSIGNED_USER_ID branch finds the table owner active; set back to
    ''' False for each table row.
    ''' </summary>
    Private RecOWner As Boolean
    Private ExternailMail As String
    Private MailMessage As String
    Private MailSubject As String
    ''' <summary>
    ''' Holds the row's DONE_MARKER, or an empty string when it is null; only the value "Y" stops an
    ''' alert.
    ''' </summary>
    Private DONE_MARKER As String

    ''' <summary>
    ''' Nulls are replaced by sentinel values so that the date tests fail and the row is skipped:
    ''' Date.MaxValue for start and finish, Date.MinValue for next visit.
    ''' </summary>
    Private SCHEDULED_START As Date
    Private SCHEDULED_FINISH As Date
    Private NEXT_VISIT_DATE As Date
    Private VISIT_FREQ_DAYS As Integer
    ''' <summary>
    ''' Queue of statements for one data row; each row starts a new list and runs it as one
    ''' transaction.
    ''' </summary>
    Private TransForItem As ArrayList

   
    ''' <summary>
    ''' Raises a Q alert for each item that is not done and whose SCHEDULED_START is at or before
    ''' the current time. For each table definition row of the item's TABLENO, the owner's old alert
    ''' for the key is removed. If the owner is active, a new alert is stored and mailed to each
    ''' address in the owner's EMAIL.
    ''' </summary>
    Public Sub AssignItemMMData()
        Dim intReturn As Integer
        ' The query takes no arguments, so the done and date filters are applied row by row in
        ' this loop.
        MMDataDT = CType(objTables.SERVICE_DATA_ITEM_SEL_MMDATA(), DataTable)
        If Not MMDataDT Is Nothing Then
            For Each MMDataDR As DataRow In MMDataDT.Rows
                ' A fresh queue per item keeps one item's statements out of the next item's
                ' transaction.
                TransForItem = New ArrayList
                ' IIf evaluates both arms and returns Object, which is converted to String here. A
                ' null becomes "", so the test below treats the item as not done.
                DONE_MARKER = IIf(Not IsDBNull(MMDataDR("DONE_MARKER")), MMDataDR("DONE_MARKER"), "")
                ' If the column is null, the start is treated as never reached, so the row raises
                ' no alert.
                If Not IsDBNull(MMDataDR("SCHEDULED_START")) Then SCHEDULED_START = MMDataDR("SCHEDULED_START") Else SCHEDULED_START = Date.MaxValue
                ' Not applies to the whole comparison, and And evaluates both sides. Example:
                ' DONE_MARKER "N" with SCHEDULED_START one hour ago gives Compare = 1, so the row
                ' is processed; a start one hour ahead gives -1 and the row is skipped.
                If Not DONE_MARKER = "Y" And DateTime.Compare(Date.Now, SCHEDULED_START) >= 0 Then
                    ' Each row returned for the item's TABLENO yields its own alert, addressed to
                    ' that row's TABLE_OWNER.
                    TableDT = CType(objTables.SERVICE_DATA_ITEM_SEL_MMTABLEDEF(CType(MMDataDR("TABLENO"), Integer)), DataTable)
                    If Not TableDT Is Nothing Then
                        For Each TableDR As DataRow In TableDT.Rows
                            RecOWner = False
                            ' Both lookups query the user by the table row's TABLE_OWNER;
                            ' ASSIGNED_USER_ID only decides whether this first lookup runs.
                            ' Rows(0) expects the lookup to return at least one row.
                            If Not IsDBNull(MMDataDR("ASSIGNED_USER_ID")) AndAlso MMDataDR("ASSIGNED_USER_ID") <> "" Then
                                UserDT = CType(objTables.SERVICE_DATA_ITEM_SEL_MMUSER(CType(TableDR("TABLE_OWNER"), Integer)), DataTable)
                                If UserDT.Rows(0)("USER_ACTIVE") = "Y" Then RecOWner = True
                            End If
                            ' RecOWner is reset for each table row, so this second lookup is
                            ' skipped only when the lookup above found an active owner.
                            If RecOWner = False Then
                                UserDT = CType(objTables.SERVICE_DATA_ITEM_SEL_MMUSER(CType(TableDR("TABLE_OWNER"), Integer)), DataTable)
                            End If
                            ' A null UserDT skips this table row entirely, with no delete and no
                            ' alert.
                            If Not UserDT Is Nothing Then
                                ALERT_TYPE = "Q"
                                ' An inactive owner's alert is only deleted, at once; for an
                                ' active owner the delete is queued with False and runs with the
                                ' insert below.
                                If UserDT.Rows(0)("USER_ACTIVE") <> "Y" Then
                                    ' The key is TABLENO^TIMEPERIOD^ID, e.g. TABLENO 3, TIMEPERIOD
                                    ' W, ID 17 gives "3^W^17". ALERT_TYPE holds this sub's alert
                                    ' type, set just above for this row.
                                    Call objTables.SERVICE_DATA_ITEM_DEL_MMALERT(TransForItem, MMDataDR("TABLENO") & "^" & MMDataDR("TIMEPERIOD") & "^" & MMDataDR("ID"), CType(TableDR("TABLE_OWNER"), Integer), ALERT_TYPE, True)
                                    intReturn = CType(objTables.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem), Integer)
                                Else
                                    Call objTables.SERVICE_DATA_ITEM_DEL_MMALERT(TransForItem, MMDataDR("TABLENO") & "^" & MMDataDR("TIMEPERIOD") & "^" & MMDataDR("ID"), CType(TableDR("TABLE_OWNER"), Integer), ALERT_TYPE, False)
                                End If
                                ' The existing alert is removed first, so an active owner ends up
                                ' with one alert for this key per run, not a duplicate.
                                If UserDT.Rows(0)("USER_ACTIVE") = "Y" Then
                                    ALERT_TYPE = "Q"
                                    ' TABLENO is passed through Integer before joining, so the
                                    ' stored reference has the same three-part form as the key
                                    ' deleted above.
                                    ALERT_REF = CStr(CType(MMDataDR("TABLENO"), Integer)) & "^" & MMDataDR("TIMEPERIOD") & "^" & MMDataDR("ID")
                                    ' The date is the raw SCHEDULED_START column value, turned
                                    ' into text by the default conversion, followed by the table
                                    ' name, the item ID and NAME.
                                    ALERT_DESC = "Allocated data task should have started on" & MMDataDR("SCHEDULED_START") & " according to event table " & TableDR("TABLE_NAME") & ". ID is " & MMDataDR("ID") & " and name of " & MMDataDR("NAME") & "."
                                    ' The insert runs the row's queue in one transaction.
                                    Call objTables.SERVICE_DATA_ITEM_INS_MMALERT(TransForItem, CType(TableDR("TABLE_OWNER"), Integer), ALERT_REF, ALERT_DESC, "", ALERT_TYPE, True)
                                    intReturn = CType(objTables.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem), Integer)
                                    If Not IsDBNull(UserDT.Rows(0)("EMAIL")) Then
                                        ' EMAIL may hold several addresses separated by
                                        ' semicolons; "a@x;b@y" gives two recipients. The BCC list
                                        ' stays empty and the fourth argument is Nothing.
                                        Dim MailTo() As String = UserDT.Rows(0)("EMAIL").ToString().Split(";")
                                        Dim MailBCC As New ArrayList
                                        ' Subject and body are the same alert text.
                                        MailSubject = ALERT_DESC
                                        MailMessage = ALERT_DESC
                                        ' Mail is sent whatever the transaction above returned,
                                        ' so an email can go out even if the alert failed to save.
                                        Call objMail.SendMailToMultipleReceipent(MM_ReadServiceSetting.Service_SMPT_HOST, MM_ReadServiceSetting.Service_AdminMailID, MailTo, Nothing, MailSubject, MailMessage, MailBCC, 25)
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Follows the same flow as AssignItemMMData but is keyed on SCHEDULED_FINISH. Each item not
    ''' marked done whose finish time has been reached gets a Q alert for each table owner, and a
    ''' failed send is written to the trace output.
    ''' </summary>
    Public Sub CompleteItemMMData()
        Dim intReturn As Integer
        ' Reloads the item rows on its own, so an item past both its start and its finish is
        ' alerted by each of the two subs when both are called.
        MMDataDT = CType(objTables.SERVICE_DATA_ITEM_SEL_MMDATA(), DataTable)
        If Not MMDataDT Is Nothing Then
            For Each MMDataDR As DataRow In MMDataDT.Rows
                TransForItem = New ArrayList
                DONE_MARKER = IIf(Not IsDBNull(MMDataDR("DONE_MARKER")), MMDataDR("DONE_MARKER"), "")
                ' A null finish date is treated as never reached, as with the start date.
                If Not IsDBNull(MMDataDR("SCHEDULED_FINISH")) Then SCHEDULED_FINISH = MMDataDR("SCHEDULED_FINISH") Else SCHEDULED_FINISH = Date.MaxValue
                ' Example: SCHEDULED_FINISH yesterday with a null DONE_MARKER (read as "") gives
                ' Compare = 1, so alerts are raised. DONE_MARKER "Y" stops the row whatever the
                ' date.
                If Not DONE_MARKER = "Y" And DateTime.Compare(Date.Now, SCHEDULED_FINISH) >= 0 Then
                    TableDT = CType(objTables.SERVICE_DATA_ITEM_SEL_MMTABLEDEF(CType(MMDataDR("TABLENO"), Integer)), DataTable)
                    If Not TableDT Is Nothing Then
                        For Each TableDR As DataRow In TableDT.Rows
                            RecOWner = False
                            If Not IsDBNull(MMDataDR("ASSIGNED_USER_ID")) AndAlso MMDataDR("ASSIGNED_USER_ID") <> "" Then
                                UserDT = CType(objTables.SERVICE_DATA_ITEM_SEL_MMUSER(CType(TableDR("TABLE_OWNER"), Integer)), DataTable)
                                If UserDT.Rows(0)("USER_ACTIVE") = "Y" Then RecOWner = True
                            End If
                            ' As in AssignItemMMData, a second lookup on TABLE_OWNER runs unless
                            ' the first one found the owner active.
                            If RecOWner = False Then
                                UserDT = CType(objTables.SERVICE_DATA_ITEM_SEL_MMUSER(CType(TableDR("TABLE_OWNER"), Integer)), DataTable)
                            End If
                            If Not UserDT Is Nothing Then
                                ' The type Q and key form match AssignItemMMData, so this delete
                                ' is called with the same owner, type and key as the start alert.
                                ALERT_TYPE = "Q"
                                ' For an inactive owner, the delete runs at once in its own
                                ' transaction and nothing is inserted.
                                If UserDT.Rows(0)("USER_ACTIVE") <> "Y" Then
                                    Call objTables.SERVICE_DATA_ITEM_DEL_MMALERT(TransForItem, MMDataDR("TABLENO") & "^" & MMDataDR("TIMEPERIOD") & "^" & MMDataDR("ID"), CType(TableDR("TABLE_OWNER"), Integer), ALERT_TYPE, True)
                                    intReturn = CType(objTables.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem), Integer)
                                Else
                                    Call objTables.SERVICE_DATA_ITEM_DEL_MMALERT(TransForItem, MMDataDR("TABLENO") & "^" & MMDataDR("TIMEPERIOD") & "^" & MMDataDR("ID"), CType(TableDR("TABLE_OWNER"), Integer), ALERT_TYPE, False)
                                End If
                                If UserDT.Rows(0)("USER_ACTIVE") = "Y" Then
                                    ALERT_TYPE = "Q"
                                    ALERT_REF = CStr(CType(MMDataDR("TABLENO"), Integer)) & "^" & MMDataDR("TIMEPERIOD") & "^" & MMDataDR("ID")
                                    ' The date is read from the raw column. A null finish never
                                    ' reaches this line, because the Date.MaxValue sentinel makes
                                    ' the date test fail.
                                    ALERT_DESC = "Allocated data task should have been completed on " & MMDataDR("SCHEDULED_FINISH") & " according to event table " & TableDR("TABLE_NAME") & ". ID is " & MMDataDR("ID") & " and name of " & MMDataDR("NAME") & "."
                                    Call objTables.SERVICE_DATA_ITEM_INS_MMALERT(TransForItem, CType(TableDR("TABLE_OWNER"), Integer), ALERT_REF, ALERT_DESC, "", ALERT_TYPE, True)
                                    ' Runs the delete queued above and this insert together.
                                    intReturn = CType(objTables.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem), Integer)
                                    If Not IsDBNull(UserDT.Rows(0)("EMAIL")) Then
                                        Dim MailTo() As String = UserDT.Rows(0)("EMAIL").ToString().Split(";")
                                        Dim MailBCC As New ArrayList

                                        MailSubject = ALERT_DESC
                                        MailMessage = ALERT_DESC
                                        Call objMail.SendMailToMultipleReceipent(MM_ReadServiceSetting.Service_SMPT_HOST, MM_ReadServiceSetting.Service_AdminMailID, MailTo, Nothing, MailSubject, MailMessage, MailBCC, 25)
                                        ' MailSent is read after the call to report a failed send;
                                        ' the alert stays stored either way.
                                        If Not objMail.MailSent Then
                                            System.Diagnostics.Trace.WriteLine("Error while sending mail. Please check the SMTP settings")
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Raises an O alert for items not marked done whose NEXT_VISIT_DATE is still in the future and
    ''' whose VISIT_FREQ_DAYS is positive, sent to each active owner whose TIME_PERIOD is not "I".
    ''' Unlike the other two subs, it sets the mailer's provider, connection and temp folder before
    ''' sending.
    ''' </summary>
    Public Sub RevisitedItemMMData()
        Dim intReturn As Integer
        MMDataDT = CType(objTables.SERVICE_DATA_ITEM_SEL_MMDATA(), DataTable)
        If Not MMDataDT Is Nothing Then
            For Each MMDataDR As DataRow In MMDataDT.Rows
                TransForItem = New ArrayList
                DONE_MARKER = IIf(Not IsDBNull(MMDataDR("DONE_MARKER")), MMDataDR("DONE_MARKER"), "")
                ' A null NEXT_VISIT_DATE becomes Date.MinValue; the "now is before" test then
                ' fails, so no alert is raised.
                If Not IsDBNull(MMDataDR("NEXT_VISIT_DATE")) Then NEXT_VISIT_DATE = MMDataDR("NEXT_VISIT_DATE") Else NEXT_VISIT_DATE = Date.MinValue
                ' A null frequency becomes 0, which fails the > 0 test below, so only items with a
                ' visit frequency go on.
                VISIT_FREQ_DAYS = IIf(Not IsDBNull(MMDataDR("VISIT_FREQ_DAYS")), MMDataDR("VISIT_FREQ_DAYS"), 0)
                ' Example: NEXT_VISIT_DATE three days ahead with VISIT_FREQ_DAYS 30 gives Compare
                ' = -1, so the row qualifies. Once that date has passed, Compare is 1 and the row
                ' is skipped.
                If Not DONE_MARKER = "Y" And DateTime.Compare(Date.Now, NEXT_VISIT_DATE) < 0 And VISIT_FREQ_DAYS > 0 Then
                    TableDT = CType(objTables.SERVICE_DATA_ITEM_SEL_MMTABLEDEF(CType(MMDataDR("TABLENO"), Integer)), DataTable)
                    If Not TableDT Is Nothing Then
                        For Each TableDR As DataRow In TableDT.Rows
                            RecOWner = False
                            If Not IsDBNull(MMDataDR("ASSIGNED_USER_ID")) AndAlso MMDataDR("ASSIGNED_USER_ID") <> "" Then
                                UserDT = CType(objTables.SERVICE_DATA_ITEM_SEL_MMUSER(CType(TableDR("TABLE_OWNER"), Integer)), DataTable)
                                If UserDT.Rows(0)("USER_ACTIVE") = "Y" Then RecOWner = True
                            End If
                            If RecOWner = False Then
                                UserDT = CType(objTables.SERVICE_DATA_ITEM_SEL_MMUSER(CType(TableDR("TABLE_OWNER"), Integer)), DataTable)
                            End If
                            If Not UserDT Is Nothing Then
                                ' Type O is passed to the delete and insert here, unlike the Q of
                                ' the other two subs, while the key form stays the same.
                                ALERT_TYPE = "O"
                                If UserDT.Rows(0)("USER_ACTIVE") <> "Y" Then
                                    Call objTables.SERVICE_DATA_ITEM_DEL_MMALERT(TransForItem, MMDataDR("TABLENO") & "^" & MMDataDR("TIMEPERIOD") & "^" & MMDataDR("ID"), CType(TableDR("TABLE_OWNER"), Integer), ALERT_TYPE, True)
                                    intReturn = CType(objTables.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem), Integer)
                                Else
                                    Call objTables.SERVICE_DATA_ITEM_DEL_MMALERT(TransForItem, MMDataDR("TABLENO") & "^" & MMDataDR("TIMEPERIOD") & "^" & MMDataDR("ID"), CType(TableDR("TABLE_OWNER"), Integer), ALERT_TYPE, False)
                                End If
                                ' Owners whose TIME_PERIOD is "I" get no review alert, and the
                                ' delete queued above for them is not run.
                                If UserDT.Rows(0)("USER_ACTIVE") = "Y" And UserDT.Rows(0)("TIME_PERIOD") <> "I" Then
                                    ALERT_TYPE = "O"
                                    ALERT_REF = CStr(CType(MMDataDR("TABLENO"), Integer)) & "^" & MMDataDR("TIMEPERIOD") & "^" & MMDataDR("ID")
                                    ' Unlike the other two messages, the review text carries no
                                    ' date.
                                    ALERT_DESC = "Data needs reviewing for " & TableDR("TABLE_NAME") & ". ID is " & MMDataDR("ID") & " and name of " & MMDataDR("NAME") & "."
                                    Call objTables.SERVICE_DATA_ITEM_INS_MMALERT(TransForItem, CType(TableDR("TABLE_OWNER"), Integer), ALERT_REF, ALERT_DESC, "", ALERT_TYPE, True)
                                    intReturn = CType(objTables.SERVICE_DATA_ITEM_EXECUTE_TRANS(TransForItem), Integer)
                                    If Not IsDBNull(UserDT.Rows(0)("EMAIL")) Then
                                        ' These three settings are written to the shared objMail
                                        ' and stay there, so later sends from the other subs go
                                        ' out with them too.
                                        objMail.Provider = MM_ReadServiceSetting.Service_DBProvider
                                        objMail.Connection = MM_ReadServiceSetting.Service_DBConnection
                                        objMail.TempFolder = MM_ReadServiceSetting.Service_TempFolder
                                        Dim MailTo() As String = UserDT.Rows(0)("EMAIL").ToString().Split(";")
                                        Dim MailBCC As New ArrayList

                                        MailSubject = ALERT_DESC
                                        MailMessage = ALERT_DESC
                                        Call objMail.SendMailToMultipleReceipent(MM_ReadServiceSetting.Service_SMPT_HOST, MM_ReadServiceSetting.Service_AdminMailID, MailTo, Nothing, MailSubject, MailMessage, MailBCC, 25)
                                        ' The trace line is the only record of a failed send; the
                                        ' alert stored above is not undone.
                                        If Not objMail.MailSent Then System.Diagnostics.Trace.WriteLine("Error while sending mail. Please check the SMTP setting")
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        End If
    End Sub

End Module
