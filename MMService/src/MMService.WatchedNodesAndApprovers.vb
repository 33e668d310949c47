' Builds user alerts for watched nodes and drives the document review and approval workflow for
' the service. WatchedNodes runs the document, table and node-status watches in turn, while
' DocumentApprovers walks pending review rows and hands alert creation to the three SendAlert
' helpers. Both worker methods rebuild ObjDocument and ObjCommFunc from the service settings, then
' usually delete an existing alert of the same type and reference before inserting a new one, so
' each user holds at most one such alert. Database changes are queued on an ArrayList
' (TransForWatchNode or TransForApproveDoc) and committed by an execute-trans call that returns -1
' on failure. The helpers share class fields such as TransForApproveDoc, ALERT_REF and ALERT_DESC
' with DocumentApprovers, so they rely on it having prepared the list for the current row.
Imports System.Data.SqlClient
Imports MM_Mail.Mail

Partial Public Class MMService
    Inherits System.ServiceProcess.ServiceBase



    ''' <summary>
    ''' Each node with a new status alerts every user watching that node, then flags the status so
    ''' the next run does not select it again.
    ''' </summary>
    Private Sub WatchedNodesForNodeStatus()
        Try
            ObjDocument = New MM_Document.Document(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
            ObjCommFunc = New MM_CommonFunctions.CommonFunctions(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)


            ' Each returned row is a node with a status entry not yet handled; Nothing or zero
            ' rows leaves the method with no work done.
            NodeStatusDT = ObjDocument.SERVICE_WATCH_NODE_SEL_NODESTAT
            If Not NodeStatusDT Is Nothing Then
                If NodeStatusDT.Rows.Count > 0 Then
                    For Each CurrentNodeStatus As DataRow In NodeStatusDT.Rows
                        ' Selects the users watching this node under the node alert type "N".
                        WatchDT = ObjDocument.SERVICE_WATCH_DOC_SEL_MMWATCH(CurrentNodeStatus("NODE_NUM"), "N")
                        If Not WatchDT Is Nothing Then
                            If WatchDT.Rows.Count > 0 Then
                                For Each currentrow As DataRow In WatchDT.Rows
                                    ' A fresh list for each watcher means each commit holds only
                                    ' one user's alert insert and the node status update.
                                    TransForWatchNode = New ArrayList
                                    ' The old alert is deleted directly rather than queued, so it
                                    ' is gone even if the later commit fails or the user is
                                    ' inactive.
                                    If ObjCommFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(currentrow("USER_ID"), "N", CurrentNodeStatus("NODE_NUM")) Then
                                        If ObjDocument.SERVICE_WATCH_DOC_DEL_MMALERT(CurrentNodeStatus("NODE_NUM"), currentrow("USER_ID"), "N") = -1 Then
                                            EventLog.WriteEntry("Error while performing the db operation.. in Lanmetec Service")
                                        End If
                                    End If
                                    UserDT = ObjDocument.SERVICE_WATCH_DOC_SEL_MMUSER(currentrow("USER_ID"))
                                    If Not UserDT Is Nothing Then
                                        ' Reads row 0 without a row count check, so a user id with
                                        ' no user row raises an exception that ends the whole
                                        ' method in the Catch below.
                                        If UserDT.Rows(0)("USER_ACTIVE") = "Y" Then
                                            ALERT_TYPE = "N"
                                            ' ALERT_REF takes the node number as an integer; for
                                            ' node alerts the version field is left empty.
                                            ALERT_REF = CInt(CurrentNodeStatus("NODE_NUM"))
                                            ALERT_VERSION = ""

                                            NODE_DESC = ObjDocument.GetNodeDescriptionForNode(CurrentNodeStatus("NODE_NUM"))


                                            ' For node 12 described as "Pump" this gives "New
                                            ' Status has been entered for  12 - Pump", with two
                                            ' spaces before the number.
                                            ALERT_DESC = "New Status has been entered for  " + CurrentNodeStatus("NODE_NUM").ToString & " - " & NODE_DESC
                                            ObjDocument.SERVICE_WATCH_DOC_INS_MMALERT( _
                                                                            TransForWatchNode, _
                                                                            currentrow("USER_ID"), _
                                                                            ALERT_REF, _
                                                                            ALERT_DESC, _
                                                                            ALERT_VERSION, _
                                                                            "N")


                                            'Mark the node status as viewed so that this user is not selected
                                            'again on the next iteration by 'SERVICE_WATCH_NODE_SEL_NODESTAT'.
                                            ObjDocument.SERVICE_WATCH_NODE_UPD_NODESTAT(TransForWatchNode, CurrentNodeStatus("NODE_NUM"))
                                            ' One failed commit returns at once, so later watchers
                                            ' and nodes wait until the next run.
                                            Me.retCode = ObjDocument.SERVICE_WATCH_DOC_EXECUTE_TRANS(TransForWatchNode)
                                            If retCode = -1 Then
                                                EventLog.WriteEntry("Error while performing the db operation for ObjDocument.SERVICE_WATCH_DOC_EXECUTE_TRANS of WatchedNodesForNodeStatus in Lanmetec Service")
                                                Return
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If

                    Next
                End If
            End If
        Catch ex As Exception
            ' The exception detail is not logged, only this fixed message.
            EventLog.WriteEntry("Exception raised in WatchedNodesForNodeStatus in Lanmetec Service")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the three watches in a fixed order; an exception that escapes one of them skips those
    ''' after it and is logged here.
    ''' </summary>
    Private Sub WatchedNodes()
        Try
            Me.WatchNodeForDocument()
            Me.WatchNodeForTable()
            Me.WatchedNodesForNodeStatus()
        Catch ex As Exception
            EventLog.WriteEntry("Exception occured for WatchedNodes in Lanmetec Service")
        End Try
    End Sub

    Private Sub DocumentApprovers()
        Try
            ObjDocument = New MM_Document.Document(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)

            ObjCommFunc = New MM_CommonFunctions.CommonFunctions(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)

            ' Each row is one reviewer or approver of a document, carrying USER_ID, DOC_NO, STATUS
            ' and NEXT_ACTION.
            DocumentReviewDT = ObjDocument.SERVICE_DOC_APPROV_SEL_MMDOCREVIEW
            If Not DocumentReviewDT Is Nothing Then
                For Each currentrow As DataRow In DocumentReviewDT.Rows

                    ' A new list per row; SendAlert and SendAlert_UpdMMDocReview also append to
                    ' this same field, so it must be set before they are called.
                    TransForApproveDoc = New ArrayList()
                    docdt = ObjDocument.GetDocumentDetailForDoc(currentrow("DOC_NO"))

                    ' Row 0 is read without a check, so a document with no detail row raises an
                    ' exception and the Catch ends processing of all remaining rows.
                    DOC_DESC = docdt.Rows(0)("DOC_DESC")
                    Dim DocStatus As String = docdt.Rows(0)("DOC_STATUS")

                    DOC_REF = docdt.Rows(0)("DOC_REF")
                    DOC_VERSION = docdt.Rows(0)("VERSION")
                    DOC_NO = docdt.Rows(0)("DOC_NO")
                    SUBMISSION_BY = docdt.Rows(0)("SUBMISSION_BY")

                    ' UserDT is the reviewer's own user row and is passed to every alert helper
                    ' for this row, including those that alert the submitter.
                    UserDT = ObjDocument.SERVICE_WATCH_DOC_SEL_MMUSER(currentrow("USER_ID"))

                    ' A null or "P" STATUS means this reviewer has not acted yet.
                    If IsDBNull(currentrow("STATUS")) Or currentrow("STATUS").ToString = "P" Then
                        ' With no next action set, the reviewer's old alert is cleared and the
                        ' review row updated, but no new alert is created.
                        If IsDBNull(currentrow("NEXT_ACTION")) Then
                            'If Document Alert Exists then delete and update Approver Status                            
                            If ObjCommFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(currentrow("USER_ID").ToString, "D", currentrow("DOC_NO")) Then
                                If ObjDocument.SERVICE_WATCH_DOC_DEL_MMALERT(currentrow("DOC_NO"), currentrow("USER_ID").ToString, "D") = -1 Then
                                    EventLog.WriteEntry("Error while performing the db operation in Lanmetec Service")
                                    ' Exit Sub here stops the loop, so the rows after this one are
                                    ' not handled until the next run.
                                    Exit Sub
                                End If
                            End If
                            ObjDocument.SERVICE_DOC_APPROV_UPD_MMDOCRVW(TransForApproveDoc, currentrow("USER_ID"), currentrow("DOC_NO"))
                            ' Unlike the delete failure above, a failed commit here is only logged
                            ' and the loop carries on.
                            retCode = ObjDocument.SERVICE_WATCH_DOC_EXECUTE_TRANS(TransForApproveDoc)
                            If retCode = -1 Then
                                EventLog.WriteEntry("Error while processig Transaction : - ObjDocument.SERVICE_WATCH_DOC_EXECUTE_TRANS in Lanmetec Service")
                            End If
                        End If
                        'Review
                        If currentrow("NEXT_ACTION").ToString = "R" And DocStatus = "R" Then
                            ALERT_DESC = "Document needs your REVIEW. Document is reference " & DOC_REF & " titled " & DOC_DESC
                            SendAlert(currentrow("USER_ID").ToString, SUBMISSION_BY, "R", currentrow("DOC_NO"), ALERT_DESC, DOC_VERSION, UserDT, "Document needs your Review")
                        End If
                        If currentrow("NEXT_ACTION").ToString = "A" And DocStatus = "A" Then
                            ALERT_DESC = "Document needs your APPROVAL. Document is reference " & DOC_REF & " titled " & DOC_DESC
                            SendAlert(currentrow("USER_ID").ToString, SUBMISSION_BY, "A", currentrow("DOC_NO"), ALERT_DESC, DOC_VERSION, UserDT, "Document needs your Approval")
                        End If
                    End If

                    Dim MMDocReviewDT As New DataTable
                    Dim drAllReviewer As DataRow()
                    ' Statuses "D", "A" and "R" mean this reviewer has acted, so the code checks
                    ' whether others on the same document are still pending.
                    If currentrow("STATUS").ToString = "D" Or currentrow("STATUS").ToString = "A" Or currentrow("STATUS").ToString = "R" Then
                        drAllReviewer = Nothing
                        MMDocReviewDT = ObjCommFunc.SERVICE_DOC_APPRPV_SEL_MMDOCREVIEW_FOR_DOC(DOC_NO)
                        If Not MMDocReviewDT Is Nothing Then
                            ' Keeps only the reviewer rows still pending for this document.
                            drAllReviewer = MMDocReviewDT.Select("STATUS = 'P'")
                        End If

                        If Not IsNothing(drAllReviewer) Then
                            ' While anyone is still pending, only the document row is updated;
                            ' when none remain, the submitter gets a completion alert and this
                            ' reviewer's row is updated.
                            If drAllReviewer.Length > 0 Then
                                ObjDocument.SERVICE_WATCH_DOC_UPD_MMDOC(TransForApproveDoc, currentrow("DOC_NO"))
                                If ObjDocument.SERVICE_WATCH_NODE_EXECUTE_TRANS(TransForApproveDoc) = -1 Then
                                    EventLog.WriteEntry("Error while performing DB operation in DocumentApprovers in Lanmetec Service")
                                End If
                            Else
                                'Document Has Been completed
                                ALERT_DESC = "Document review has been completed. Document is reference " & DOC_REF & " titled " & DOC_DESC
                                SendAlert_UpdMMDocReview(currentrow("USER_ID").ToString, SUBMISSION_BY, "D", currentrow("DOC_NO"), ALERT_DESC, DOC_VERSION, UserDT)
                            End If
                        End If

                        Dim DTNextReviewer As DataTable
                        ' The document advances only when both of these queries return no rows.
                        DTNextReviewer = ObjCommFunc.SERVICE_DOC_APPRPV_SEL_MMDOCREVIEW_FOR_DOC_LOGIC(DOC_NO)
                        If Not IsNothing(DTNextReviewer) Then
                            If DTNextReviewer.Rows.Count <= 0 Then
                                Dim dtMMDocReview As DataTable
                                dtMMDocReview = ObjCommFunc.SERVICE_DOC_APPRPV_SEL_MMDOCREVIEW_LOGIC(DOC_NO)
                                If dtMMDocReview.Rows.Count <= 0 Then
                                    ' Status "A" closes the document as "C"; status "R" moves it
                                    ' on to approval when any reviewer row has Approve='Y', and
                                    ' otherwise sets DOC_STATUS straight to "C".
                                    Select Case DocStatus
                                        Case "A"
                                            ObjDocument.SERVICE_DOC_APPROV_UPD_MMDOCUMENT(currentrow("DOC_NO"), "BOTH", "C", "NULL")

                                            ALERT_DESC = "Document has been approved and completed. Document is reference " & DOC_REF & " titled " & DOC_DESC
                                            SendAlert_WithoutUpdMMDocReview(SUBMISSION_BY, "D", currentrow("DOC_NO"), ALERT_DESC, DOC_VERSION, UserDT)

                                        Case "R"
                                            drAllReviewer = Nothing
                                            ' Filters MMDocReviewDT, the table read earlier in
                                            ' this iteration, not the result of the two queries
                                            ' above.
                                            drAllReviewer = MMDocReviewDT.Select("Approve='Y'")
                                            If drAllReviewer.Length > 0 Then
                                                ' These updates are called without the transaction
                                                ' list, so they are not part of TransForApproveDoc.
                                                ObjDocument.SERVICE_DOC_APPROV_UPD_MMDOCRVW(currentrow("DOC_NO"))
                                                ObjDocument.SERVICE_DOC_APPROV_UPD_MMDOCUMENT(currentrow("DOC_NO"), "BOTH", "A", "NULL")

                                                ALERT_DESC = "Document has been reviewed and has been submitted for approval. Document is reference " & DOC_REF & " titled " & DOC_DESC
                                                SendAlert_WithoutUpdMMDocReview(SUBMISSION_BY, "D", currentrow("DOC_NO"), ALERT_DESC, DOC_VERSION, UserDT)
                                            Else
                                                ObjDocument.SERVICE_DOC_APPROV_UPD_MMDOCUMENT(currentrow("DOC_NO"), "DOC_STATUS", "C", "")
                                            End If

                                    End Select
                                End If
                            End If
                        End If

                    End If
                    ' for commented
                    If currentrow("STATUS").ToString = "C" Then

                        ALERT_DESC = "Comments returned on latest version of document. Document is reference " & DOC_REF & " titled " & DOC_DESC
                        SendAlert_UpdMMDocReview(currentrow("USER_ID").ToString, SUBMISSION_BY, "C", currentrow("DOC_NO"), ALERT_DESC, DOC_VERSION, UserDT)
                    End If


                Next
            End If
        Catch ex As Exception
            EventLog.WriteEntry("Exception occured for DocumentApprovers in Lanmetec Service")
        End Try
    End Sub

    ''' <summary>
    ''' Alerts the submitter with the overload that takes no transaction list, and sends no email
    ''' and makes no review update.
    ''' </summary>
    Public Sub SendAlert_WithoutUpdMMDocReview( _
                                    ByVal SUBMISSION_BY As Integer, _
                                    ByVal Status As String, _
                                    ByVal Document_No As Integer, _
                                    ByVal Adesc As String, _
                                    ByVal DOC_VERSION As String, _
                                    ByVal UserDT As DataTable)


        ' The result of the delete is not acted on, so the insert below is attempted either way.
        If ObjCommFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(SUBMISSION_BY, Status, Document_No) Then
            If ObjDocument.SERVICE_WATCH_DOC_DEL_MMALERT(Document_No, SUBMISSION_BY, Status) = -1 Then
            End If

        End If

        If Not UserDT Is Nothing Then

            ' Reads row 0 of the user table it was given, which DocumentApprovers fills with the
            ' reviewer's user row.
            If UserDT.Rows(0)("USER_ACTIVE").ToString = "Y" Then
                ' Sets the shared alert fields as the other helpers do, though the insert below
                ' takes its values from the parameters.
                ALERT_REF = Document_No
                ALERT_TYPE = Status
                USER_ID = SUBMISSION_BY
                ALERT_DESC = Adesc

                ObjDocument.SERVICE_WATCH_DOC_INS_MMALERT( _
                 USER_ID, _
                 Document_No, _
                 ALERT_DESC, _
                 DOC_VERSION, _
                 ALERT_TYPE)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Queues an alert for the submitter and an update to the reviewer's review row on
    ''' TransForApproveDoc, then commits both together.
    ''' </summary>
    Public Sub SendAlert_UpdMMDocReview( _
                                             ByVal Userid As String, _
                                             ByVal SUBMISSION_BY As Integer, _
                                             ByVal Status As String, _
                                             ByVal Document_No As Integer, _
                                             ByVal Adesc As String, _
                                             ByVal DOC_VERSION As String, _
                                             ByVal UserDT As DataTable)


        ' The existing-alert check and delete use SUBMISSION_BY, the same user that receives the
        ' new alert.
        If ObjCommFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(SUBMISSION_BY, Status, Document_No) Then
            If ObjDocument.SERVICE_WATCH_DOC_DEL_MMALERT(Document_No, SUBMISSION_BY, Status) = -1 Then
                EventLog.WriteEntry("Error while performing DB operation in SendAlert_UpdMMDocReview in Lanmetec Service")
                Exit Sub

            End If

        End If

        If Not UserDT Is Nothing Then

            If UserDT.Rows(0)("USER_ACTIVE").ToString = "Y" Then
                ALERT_REF = Document_No
                ALERT_TYPE = Status
                USER_ID = Userid
                ALERT_DESC = Adesc

                ' The alert is recorded against SUBMISSION_BY under type Status; for the
                ' completion alert that is "D" and for comments "C".
                ObjDocument.SERVICE_WATCH_DOC_INS_MMALERT( _
                 TransForApproveDoc, _
                 SUBMISSION_BY, _
                 Document_No, _
                 ALERT_DESC, _
                 DOC_VERSION, _
                 Status)

                ' The review row is keyed by the reviewer (USER_ID from Userid) and the document
                ' number held in ALERT_REF.
                ObjDocument.SERVICE_DOC_APPROV_UPD_MMDOCRVW(TransForApproveDoc, USER_ID, ALERT_REF)
                ' The commit runs only for active users; for inactive users TransForApproveDoc
                ' keeps its queued entries.
                If ObjDocument.SERVICE_WATCH_NODE_EXECUTE_TRANS(TransForApproveDoc) = -1 Then
                    EventLog.WriteEntry("Error while performing DB operation in SendAlert_UpdMMDocReview in Lanmetec Service")
                    Exit Sub
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Alerts the reviewer Userid, updates their review row in the same commit, then emails them if
    ''' an address is on file.
    ''' </summary>
    Public Sub SendAlert( _
                            ByVal Userid As String, _
                            ByVal SUBMISSION_BY As Integer, _
                            ByVal Status As String, _
                            ByVal Document_No As Integer, _
                            ByVal Adesc As String, _
                            ByVal DOC_VERSION As String, _
                            ByVal UserDT As DataTable, _
                            ByVal EMailSubject As String)


        If ObjCommFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(Userid, Status, Document_No) Then
            If ObjDocument.SERVICE_WATCH_DOC_DEL_MMALERT(Document_No, Userid, Status) = -1 Then
                EventLog.WriteEntry("Error occured while performaing DB operation SendAlert in Lanmetec Service")
                Exit Sub

            End If

        End If
        If Not UserDT Is Nothing Then
            ' Only this helper checks the row count before reading row 0.
            If UserDT.Rows.Count > 0 Then

                If UserDT.Rows(0)("USER_ACTIVE").ToString = "Y" Then
                    ALERT_REF = Document_No
                    ALERT_TYPE = Status
                    USER_ID = Userid
                    ALERT_DESC = Adesc

                    ObjDocument.SERVICE_WATCH_DOC_INS_MMALERT( _
                     TransForApproveDoc, _
                     USER_ID, _
                     Document_No, _
                     ALERT_DESC, _
                     DOC_VERSION, _
                     Status)

                    ObjDocument.SERVICE_DOC_APPROV_UPD_MMDOCRVW(TransForApproveDoc, USER_ID, ALERT_REF)
                    ' Returning here means no email is sent when the commit fails.
                    If ObjDocument.SERVICE_WATCH_NODE_EXECUTE_TRANS(TransForApproveDoc) = -1 Then
                        EventLog.WriteEntry("Error occured while performaing DB operation SendAlert in Lanmetec Service")
                        Exit Sub
                    End If
                    ' A null EMAIL skips mailing, but the alert and review update are already
                    ' committed.
                    If Not IsDBNull(UserDT.Rows(0)("EMAIL")) Then
                        'Added email notification
                        Dim EmailAddresses As String = UserDT.Rows(0)("EMAIL").ToString
                        Dim str() As String
                        str = EmailAddresses.Split(";"c)
                        Dim FileAttachmentList As New ArrayList
                        Dim CCMailList As ArrayList


                        'Attachments for mail
                        FileAttachmentList = objMail.FileAttachmentListForDoc(Document_No)

                        MailSubject = EMailSubject

                        ' The body ends with the alert text, e.g. "Document needs your REVIEW.
                        ' Document is reference ..." from DocumentApprovers.
                        MailMessage = "Hello," & vbCrLf & vbCrLf & "This is an automated notice to report that actions have been assigned to you, or alerts/watches have been updated.  This action or alert is as follows: " & vbCrLf & vbCrLf & ALERT_DESC


                        MailMessage = MailMessage & vbCrLf & vbCrLf & "Please connect to Lanmetec and review your alerts."

                        ' No copies are sent.
                        CCMailList = Nothing

                        ' Host, sender address and port come from the service settings.
                        objMail.SendMailToMultipleReceipent(MM_ReadServiceSetting.Service_SMPT_HOST, MM_ReadServiceSetting.Service_AdminMailID, str, CCMailList, MailSubject, MailMessage, FileAttachmentList, MM_ReadServiceSetting.Service_SMTP_PORT)
                    End If
                End If



            End If
        End If
    End Sub

End Class
