Imports MM_CommonFunctions.CommonFunctions
''' <summary>
''' All state lives at module level and is overwritten for each row, so calls to DocumentApprovers
''' must not overlap.
''' </summary>
Module DocumentApprover

    Private DocumentReviewDT, WatchDT, UserDT, DocumentDT As DataTable
    Private ALERT_TYPE As String
    Private ALERT_REF As Integer
    Private ALERT_DESC As String
    Private ALERT_VERSION As String = ""
    Private DOC_DESC As String = ""
    Private DOC_REF As String = ""
    Private DOC_VERSION As String = ""
    Private ObjEventLog As EventLog = New EventLog("Application", ".", "DocumentApprover")
    Private objMail As MM_Mail.Mail = New MM_Mail.Mail
    ''' <summary>
    ''' Created once, with the database settings read when the module is first used.
    ''' </summary>
    Private objDocument As MM_Document.Document = New MM_Document.Document(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
    Private USER_ID As Integer
    Private docdt As DataTable
    Private objCommonFunc As MM_CommonFunctions.CommonFunctions = New MM_CommonFunctions.CommonFunctions(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
    Private ExternailMail As String
    Private MailMessage As String
    Private MailSubject As String
    Private doc_no As String
    Private SUBMISSION_BY As String
    Private TransForApproveDoc As ArrayList
    Private retCode As Integer

    ''' <summary>
    ''' Raises review (R), approval (A), completion (D) and comment (C) alerts for each review row.
    ''' Rows with any other status are skipped. Every Exit Sub on FAILURE also abandons all
    ''' remaining rows.
    ''' </summary>
    Public Sub DocumentApprovers()

        'GET DATA OF ALL DOCUMENTS WHOSE STATUS ARE IN P,D,A,R,C
        DocumentReviewDT = objDocument.SERVICE_DOC_APPROV_SEL_MMDOCREVIEW()
        If DocumentReviewDT Is Nothing Then
            Exit Sub
        Else
            For Each rowMM As DataRow In DocumentReviewDT.Rows

                'GET DETAIL OF DOCUMENT
                TransForApproveDoc = New ArrayList
                docdt = objDocument.GetDocumentDetailForDoc(rowMM("DOC_NO"))
                For Each RowDoc As DataRow In docdt.Rows
                    DOC_DESC = RowDoc("DOC_DESC")
                    DOC_REF = RowDoc("DOC_REF")
                    DOC_VERSION = RowDoc("VERSION")
                    doc_no = RowDoc("DOC_NO")
                    SUBMISSION_BY = RowDoc("SUBMISSION_BY")

                    'GET USER INFORMATION
                    UserDT = objDocument.SERVICE_WATCH_DOC_SEL_MMUSER(rowMM("USER_ID"))
                    'IF STATUS IS EQUAL TO NULL OR 'P'EXECUTE THE LOOP BELOW
                    If IsDBNull(rowMM("STATUS")) Or rowMM("STATUS").ToString = "P" Then
                        'IF NEXT ACTION IS EQUAL TO NULL DELETE THE RECORD FOR ALERT AND DOClINKER
                        If IsDBNull(rowMM("NEXT_ACTION")) Then
                            'DELETE THE RECORD FROM ALERT THAT IS PREVIOUSLY PROCESSED IN ALERT
                            If objCommonFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(rowMM("USER_ID").ToString, "D", rowMM("DOC_NO")) Then
                                ' The old D alert for this user is removed before the review
                                ' record is updated.
                                If objDocument.SERVICE_WATCH_DOC_DEL_MMALERT(rowMM("DOC_NO"), rowMM("USER_ID").ToString, "D") = FAILURE Then
                                    ObjEventLog.WriteEntry("Error occured while performing DB operation in Lanmetec DocumentApprover")
                                    Exit Sub
                                End If
                            End If

                            'UPDATE MMDOCREVIEW TABLE FOR APPROVE ACTION
                            'notice here user is executed by fuction so that passed by reference update in MMDOCREVIEW table

                            objDocument.SERVICE_DOC_APPROV_UPD_MMDOCRVW(TransForApproveDoc, rowMM("USER_ID"), rowMM("DOC_NO"))
                            'UPDATE MMALERT TABLE BECUASE USER HAS APPROVED THE DOCUMENT THAT IS WHY TYPE 'D' ALERT
                            'IS GENERATED FOR SUBMISSION BY USER.  
                            retCode = objDocument.SERVICE_WATCH_DOC_EXECUTE_TRANS(TransForApproveDoc)

                            If (retCode = FAILURE) Then
                                ObjEventLog.WriteEntry("Error while processig Transaction in Lanmetec DocumentApprover")
                                Exit Sub
                            End If
                            'IN THIS ELSE NEXT ACTION IS 'R' THAT IS REVIEW SO ONCE AGAIN DELETE THE ALERT THAT IS
                            'PREVIOUSLY AVAILBLE WITH SAME INFORMATION AND THEN GENERATE ALERT OF REVIEW
                        ElseIf rowMM("NEXT_ACTION").ToString = "R" Then
                            'DELETE THE RECORD FROM ALERT THAT IS PREVIOUSLY PROCESSED IN ALERT
                            If objCommonFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(rowMM("USER_ID").ToString, "R", rowMM("DOC_NO")) Then
                                ' Deleting any existing R alert before inserting keeps a single R
                                ' alert per user and document.
                                If objDocument.SERVICE_WATCH_DOC_DEL_MMALERT(rowMM("DOC_NO"), rowMM("USER_ID").ToString, "R") = FAILURE Then
                                    ObjEventLog.WriteEntry("Error occured while performaing DB operation in Lanmetec DocumentApprover")
                                    Exit Sub
                                End If
                            End If

                            ' UserDT must hold at least one row, or this throws. For an inactive
                            ' user the old alert is still deleted, but no alert is added and the
                            ' document is not updated.
                            If UserDT.Rows(0).Item("USER_ACTIVE").ToString = "Y" Then
                                ALERT_REF = rowMM("DOC_NO")
                                ALERT_TYPE = "R"
                                USER_ID = rowMM("USER_ID")
                                ALERT_DESC = "Documnet need your REVIEW. Document is reference " & DOC_REF & " titled " & DOC_DESC & ""
                                objDocument.SERVICE_WATCH_DOC_INS_MMALERT(TransForApproveDoc, rowMM("USER_ID"), rowMM("DOC_NO"), ALERT_DESC, DOC_VERSION, "R")
                                'UPDATE MMDOCUMENT table
                                objDocument.SERVICE_WATCH_DOC_UPD_MMDOC(TransForApproveDoc, rowMM("DOC_NO"))

                                'CALL FUNCTION FOR EXECUTION OF TRANSATION IN ALERT AND DOCUMENT
                                retCode = objDocument.SERVICE_WATCH_NODE_EXECUTE_TRANS(TransForApproveDoc)

                                If (retCode = FAILURE) Then
                                    ObjEventLog.WriteEntry("Error occured while executing the pending transactions in Lanmetec DocumentApprover")
                                    Exit Sub
                                End If
                            End If
                            'NOW NEXT ACTION IS NOT R,D THEN A ALERT TYPE SO PROCESS AGAIN BY DELETING THE ALERT
                        ElseIf rowMM("NEXT_ACTION").ToString = "A" Then
                            'DELETE THE RECORD FROM ALERT THAT IS PREVIOUSLY PROCESSED IN ALERT
                            If objCommonFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(rowMM("USER_ID").ToString, "A", rowMM("DOC_NO")) Then
                                ' In this branch a failed delete is only logged and processing
                                ' continues.
                                If objDocument.SERVICE_WATCH_DOC_DEL_MMALERT(rowMM("DOC_NO"), rowMM("USER_ID").ToString, "A") = FAILURE Then
                                    ObjEventLog.WriteEntry("Error while performing DB operation in Lanmetec DocumentApprover")
                                End If
                            End If

                            If UserDT.Rows(0).Item("USER_ACTIVE").ToString = "Y" Then
                                ALERT_REF = rowMM("DOC_NO")
                                ALERT_TYPE = "A"
                                USER_ID = rowMM("USER_ID")
                                ALERT_DESC = "Documnet need your APPROVAL. Document is reference " & DOC_REF & " titled " & DOC_DESC & ""
                                objDocument.SERVICE_WATCH_DOC_INS_MMALERT(TransForApproveDoc, rowMM("USER_ID"), rowMM("DOC_NO"), ALERT_DESC, DOC_VERSION, "A")
                                'update mmdocument table
                                objDocument.SERVICE_WATCH_DOC_UPD_MMDOC(TransForApproveDoc, rowMM("DOC_NO"))

                                'CALL FUNCTION FOR EXECUTION OF TRANSATION IN ALERT AND DOCUMENT
                                retCode = objDocument.SERVICE_WATCH_NODE_EXECUTE_TRANS(TransForApproveDoc)

                                If (retCode = FAILURE) Then
                                    ObjEventLog.WriteEntry("Error occured while executing the pending transactions in Lanmetec DocumentApprover")
                                    Exit Sub
                                End If
                            End If
                        End If

                        'PROCESS AGAIN RECORD WITH  'D','A','R'
                    ElseIf rowMM("STATUS").ToString = "D" Or rowMM("STATUS").ToString = "A" Or rowMM("STATUS").ToString = "R" Then

                        Dim dt_approve_rec As New DataTable
                        ' All review rows for this document. Rows still at P mean other reviewers
                        ' have not finished.
                        dt_approve_rec = objCommonFunc.SERVICE_DOC_APPRPV_SEL_MMDOCREVIEW_FOR_DOC(doc_no)
                        Dim App_rec() As DataRow
                        If Not dt_approve_rec Is Nothing Then
                            App_rec = dt_approve_rec.Select("STATUS = 'P'")

                        Else
                            App_rec = Nothing
                        End If

                        ' When the review query returned Nothing, this row raises no alert.
                        If Not IsNothing(App_rec) Then
                            ' While any reviewer is still pending, no completion alert is raised.
                            If App_rec.Length > 0 Then
                                objDocument.SERVICE_WATCH_DOC_UPD_MMDOC(TransForApproveDoc, rowMM("DOC_NO"))
                                retCode = objDocument.SERVICE_WATCH_NODE_EXECUTE_TRANS(TransForApproveDoc)

                                If (retCode = FAILURE) Then
                                    ObjEventLog.WriteEntry("Error occured while executing the pending transactions in Lanmetec DocumentApprover")
                                    Exit Sub
                                End If
                            Else
                                ' Once no review is pending, any existing D alert for the
                                ' submitter is removed before the completion alert is added.
                                If objCommonFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(SUBMISSION_BY, "D", rowMM("DOC_NO")) Then
                                    If objDocument.SERVICE_WATCH_DOC_DEL_MMALERT(rowMM("DOC_NO"), SUBMISSION_BY, "D") = FAILURE Then
                                        ObjEventLog.WriteEntry("Error while performing DB operation in Lanmetec DocumentApprover")
                                    End If
                                End If

                                'IN ELSE PART AS DSESCRIPTN WE WRITE APPROVED SO IF USER IS ACTIVE THEN
                                'INSERT ALERT RECORD WITH DESC TO SUBMISSION BY USER WITH TYPE 'D'
                                If UserDT.Rows(0).Item("USER_ACTIVE").ToString = "Y" Then
                                    ' The active check above uses the reviewer's row in UserDT,
                                    ' not the submitter's.
                                    ALERT_REF = rowMM("DOC_NO")
                                    ALERT_TYPE = "D"
                                    USER_ID = SUBMISSION_BY
                                    ALERT_DESC = "Document review has been completed. Document is reference " & DOC_REF & " titled " & DOC_DESC & ""
                                    objDocument.SERVICE_WATCH_DOC_INS_MMALERT(TransForApproveDoc, USER_ID, rowMM("DOC_NO"), ALERT_DESC, DOC_VERSION, ALERT_TYPE)

                                    'UPDATE MMDOCUMENT TABLE
                                    objDocument.SERVICE_WATCH_DOC_UPD_MMDOC(TransForApproveDoc, rowMM("DOC_NO"))
                                    'CALL FUNCTION FOR EXECUTION OF TRANSATION IN ALERT AND DOCUMENT AND DOCLINKER
                                    retCode = objDocument.SERVICE_WATCH_NODE_EXECUTE_TRANS(TransForApproveDoc)

                                    If (retCode = FAILURE) Then
                                        ObjEventLog.WriteEntry("Error occured while executing the pending transactions in Lanmetec DocumentApprover")
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If

                    ElseIf rowMM("STATUS").ToString = "C" Then
                        ' For returned comments, the submitter's D alert is removed and a C alert
                        ' is added in its place.
                        If objCommonFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(SUBMISSION_BY, "D", rowMM("DOC_NO")) Then
                            If objDocument.SERVICE_WATCH_DOC_DEL_MMALERT(rowMM("DOC_NO"), SUBMISSION_BY, "D") = FAILURE Then
                                ObjEventLog.WriteEntry("Error while performing DB operation in Lanmetec DocumentApprover")
                            End If
                        End If

                        If UserDT.Rows(0).Item("USER_ACTIVE").ToString = "Y" Then
                            ALERT_REF = rowMM("DOC_NO")
                            ALERT_TYPE = "C"
                            USER_ID = SUBMISSION_BY
                            ALERT_DESC = "Comments returned on latest version of document. Document is reference " & DOC_REF & " titled " & DOC_DESC & ""
                            objDocument.SERVICE_WATCH_DOC_INS_MMALERT(TransForApproveDoc, USER_ID, rowMM("DOC_NO"), ALERT_DESC, DOC_VERSION, ALERT_TYPE)

                            'UPDATE MMDOCUMENT TABLE
                            objDocument.SERVICE_WATCH_DOC_UPD_MMDOC(TransForApproveDoc, rowMM("DOC_NO"))
                            'CALL FUNCTION FOR EXECUTION OF TRANSATION IN ALERT AND DOCUMENT AND DOCLINKER
                            retCode = objDocument.SERVICE_WATCH_NODE_EXECUTE_TRANS(TransForApproveDoc)

                            If (retCode = FAILURE) Then
                                ObjEventLog.WriteEntry("Error occured while executing the pending transactions in Lanmetec DocumentApprover")
                                Exit Sub
                            End If
                        End If
                    End If
                Next
            Next
        End If
    End Sub

End Module
