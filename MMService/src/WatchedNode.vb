''' <summary>
''' Turns pending new documents, new tables and new node status entries into alerts for the users
''' watching the node each one belongs to. WatchedNodes runs three passes in that order. Each pass
''' selects its pending rows, looks up the node's watchers and deletes any earlier alert of the same
''' kind and reference for each watcher. For an active user it then queues an alert insert and an
''' update of the source row into a fresh command list, and runs that list. The module keeps the
''' current tables, alert fields and command list in shared fields, which each pass overwrites as it
''' goes.
''' </summary>
Module WatchedNode
    Private DocumentDT As DataTable
    Private WatchDT As DataTable
    Private UserDT As DataTable
    Private TableDefDT As DataTable
    Private NodeStatusDT As DataTable
    ''' <summary>
    ''' Set to "D", "T" or "N" for document, table or node status alerts. The same letter is used
    ''' when checking for and deleting earlier alerts.
    ''' </summary>
    Private ALERT_TYPE As String
    ''' <summary>
    ''' Holds the document number, table number or node number, depending on ALERT_TYPE.
    ''' </summary>
    Private ALERT_REF As Integer
    ''' <summary>
    ''' Only document alerts carry a version; table and node alerts set it to an empty string.
    ''' </summary>
    Private ALERT_VERSION As String = ""
    Private ALERT_DESC As String
    Private NODE_DESC As String
    Private ExternailMail As String
    Private MailMessage As String
    Private MailSubject As String
    ''' <summary>
    ''' Both data-access objects are built once from the service's provider and connection settings,
    ''' and every pass reuses them.
    ''' </summary>
    Private objDocument As New MM_Document.Document(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
    Private objCommonFunc As New MM_CommonFunctions.CommonFunctions(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
    ''' <summary>
    ''' Collects the insert and update commands that SERVICE_WATCH_DOC_EXECUTE_TRANS receives, and
    ''' retCode stores that call's result.
    ''' </summary>
    Dim TransForWatchNode As ArrayList
    Dim retCode As Integer

    Public Sub WatchedNodes()
        WatchNodeForDocument()
        WatchNodeForTable()
        ' The order is fixed. Nothing here catches exceptions, so a failure in one pass skips the
        ' later passes for this call.
        WatchedNodesForNodeStatus()
    End Sub

    ''' <summary>
    ''' Each pending document row is matched to watchers of its NODE_NUM with watch kind "N". The
    ''' alert uses DOC_NO as its reference and the row's VERSION.
    ''' </summary>
    Private Sub WatchNodeForDocument()
        DocumentDT = objDocument.SERVICE_WATCH_NODE_SEL_MMDOC
        If Not DocumentDT Is Nothing Then

            For Each DocumentDR As DataRow In DocumentDT.Rows
                WatchDT = objDocument.SERVICE_WATCH_DOC_SEL_MMWATCH(CType(DocumentDR.Item("NODE_NUM"), Integer), "N")
                If Not WatchDT Is Nothing Then
                    For Each WatchDR As DataRow In WatchDT.Rows
                        ' A new command list for each watcher, so no command is executed twice.
                        TransForWatchNode = New ArrayList
                        UserDT = objDocument.SERVICE_WATCH_DOC_SEL_MMUSER(CType(WatchDR.Item("USER_ID"), Integer))
                        ' The earlier alert is deleted directly, outside the command list and
                        ' before the active check. As a result, an inactive watcher loses the old
                        ' alert and gets no new one.
                        If objCommonFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(CType(WatchDR.Item("USER_ID"), Integer), "D", CType(DocumentDR.Item("DOC_NO"), Integer)) Then
                            objDocument.SERVICE_WATCH_DOC_DEL_MMALERT(CType(DocumentDR.Item("DOC_NO"), Integer), CType(WatchDR.Item("USER_ID"), Integer), "D")
                        End If
                        ' Rows(0) expects the user lookup to return at least one row whenever it
                        ' returns a table.
                        If Not UserDT Is Nothing AndAlso UserDT.Rows(0).Item("USER_ACTIVE") = "Y" Then
                            ALERT_TYPE = "D"
                            ALERT_REF = CType(DocumentDR.Item("DOC_NO"), Integer)
                            ALERT_VERSION = DocumentDR.Item("VERSION")
                            NODE_DESC = objDocument.GetNodeDescriptionForNode(CType(DocumentDR.Item("NODE_NUM"), Integer))
                            ' For DOC_REF "A1" titled "Plan" in a node described as "Site", the
                            ' text reads "New document created in Site. Document is reference A1
                            ' titled Plan."
                            ALERT_DESC = "New document created in " & NODE_DESC & ". Document is reference " & DocumentDR.Item("DOC_REF") & " titled " & DocumentDR.Item("DOC_DESC") & "."
                            objDocument.SERVICE_WATCH_DOC_INS_MMALERT(TransForWatchNode, CType(WatchDR.Item("USER_ID"), Integer), CType(DocumentDR.Item("DOC_NO"), Integer), ALERT_DESC, ALERT_VERSION, ALERT_TYPE)
                            ' The document row is updated once for each active watcher, each time
                            ' inside that watcher's own command list.
                            objDocument.SERVICE_WATCH_DOC_UPD_MMDOC(TransForWatchNode, CType(DocumentDR.Item("DOC_NO"), Integer))
                            retCode = objDocument.SERVICE_WATCH_DOC_EXECUTE_TRANS(TransForWatchNode)
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' This follows the document flow, keyed by the table definition's NODE_NO and TABLENO, and the
    ''' alert has no version.
    ''' </summary>
    Private Sub WatchNodeForTable()
        TableDefDT = objDocument.SERVICE_WATCH_NODE_SEL_TABDEF()
        If Not TableDefDT Is Nothing AndAlso Not IsNothing(TableDefDT) Then
            For Each TableDefDR As DataRow In TableDefDT.Rows
                WatchDT = objDocument.SERVICE_WATCH_DOC_SEL_MMWATCH(CType(TableDefDR.Item("NODE_NO"), Integer), "N")
                If Not IsNothing(WatchDT) Then
                    For Each WatchDR As DataRow In WatchDT.Rows
                        TransForWatchNode = New ArrayList
                        UserDT = objDocument.SERVICE_WATCH_DOC_SEL_MMUSER(CType(WatchDR.Item("USER_ID"), Integer))
                        If objCommonFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(CType(WatchDR.Item("USER_ID"), Integer), "T", CType(TableDefDR.Item("TABLENO"), Integer)) Then
                            If (objDocument.SERVICE_WATCH_DOC_DEL_MMALERT(CType(TableDefDR.Item("TABLENO"), Integer), CType(WatchDR.Item("USER_ID"), Integer), "T")) = 1 Then

                            End If
                        End If
                        If Not UserDT Is Nothing AndAlso UserDT.Rows(0).Item("USER_ACTIVE") = "Y" Then
                            ALERT_TYPE = "T"
                            ALERT_REF = CType(TableDefDR.Item("TABLENO"), Integer)
                            ALERT_VERSION = ""
                            NODE_DESC = objDocument.GetNodeDescriptionForNode(CType(TableDefDR.Item("NODE_NO"), Integer))
                            ' For table 7 named "Costs" in a node described as "Site", the text
                            ' reads "New table created in Site. Table is reference 7 titled
                            ' Costs."
                            ALERT_DESC = "New table created in " & NODE_DESC & ". Table is reference " & TableDefDR.Item("TABLENO").ToString & " titled " & TableDefDR.Item("TABLE_NAME").ToString & "."
                            objDocument.SERVICE_WATCH_DOC_INS_MMALERT(TransForWatchNode, CType(WatchDR.Item("USER_ID"), Integer), ALERT_REF, ALERT_DESC, ALERT_VERSION, "T")
                            objDocument.SERVICE_WATCH_NODE_UPD_MMTABDEF(TransForWatchNode, CType(TableDefDR.Item("TABLENO"), Integer))
                            retCode = objDocument.SERVICE_WATCH_DOC_EXECUTE_TRANS(TransForWatchNode)
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Node status alerts use the node number itself as the alert reference, so the watched node
    ''' and the reference are the same value.
    ''' </summary>
    Private Sub WatchedNodesForNodeStatus()

        NodeStatusDT = objDocument.SERVICE_WATCH_NODE_SEL_NODESTAT
        If Not NodeStatusDT Is Nothing Then
            For Each NodeStatusDR As DataRow In NodeStatusDT.Rows
                WatchDT = objDocument.SERVICE_WATCH_DOC_SEL_MMWATCH(CType(NodeStatusDR.Item("NODE_NUM"), Integer), "N")
                If Not WatchDT Is Nothing Then
                    For Each WatchDR As DataRow In WatchDT.Rows
                        TransForWatchNode = New ArrayList
                        UserDT = objDocument.SERVICE_WATCH_DOC_SEL_MMUSER(CType(WatchDR.Item("USER_ID"), Integer))
                        If objCommonFunc.SERVICE_RECORD_EXISTS_IN_MMALERT(CType(WatchDR.Item("USER_ID"), Integer), "N", CType(NodeStatusDR.Item("NODE_NUM"), Integer)) Then
                            objDocument.SERVICE_WATCH_DOC_DEL_MMALERT(CType(NodeStatusDR.Item("NODE_NUM"), Integer), CType(WatchDR.Item("USER_ID"), Integer), "N")
                        End If
                        If Not UserDT Is Nothing AndAlso UserDT.Rows(0).Item("USER_ACTIVE") = "Y" Then
                            ALERT_TYPE = "N"
                            ALERT_REF = CType(NodeStatusDR.Item("NODE_NUM"), Integer)
                            ALERT_VERSION = ""
                            NODE_DESC = objDocument.GetNodeDescriptionForNode(CType(NodeStatusDR.Item("NODE_NUM"), Integer))
                            ' For node 12 described as "Site", the text reads "New Status has been
                            ' entered for  12 - Site", keeping both spaces after "for".
                            ALERT_DESC = "New Status has been entered for  " & NodeStatusDR.Item("NODE_NUM").ToString & " - " & NODE_DESC
                            ' The alert is addressed to the watcher, and one is
                            ' inserted for each watcher row.
                            objDocument.SERVICE_WATCH_DOC_INS_MMALERT(TransForWatchNode, CType(WatchDR.Item("USER_ID"), Integer), ALERT_REF, ALERT_DESC, ALERT_VERSION, "N")
                            ' The status row is updated in the same command list, so it is handed
                            ' over together with the alert insert.
                            objDocument.SERVICE_WATCH_NODE_UPD_NODESTAT(TransForWatchNode, CType(NodeStatusDR.Item("NODE_NUM"), Integer))
                            retCode = objDocument.SERVICE_WATCH_DOC_EXECUTE_TRANS(TransForWatchNode)
                        End If
                    Next
                End If
            Next
        End If
    End Sub

End Module
