' Lookups, existence checks and one insert for documents, nodes, history, stored files and
' document classes, all on the Document class. Each method builds a DataRequest on the shared
' _Provider, as either a stored procedure with typed parameters or a literal SQL text. It then
' passes the request to the shared _Helper, which returns a DataTable, a reader, a string or an
' affected-row count. Results are reduced to a Boolean when any row is found, to a value from the
' first row, or to a composed display string. Dispose sets _Helper to Nothing, so these calls must
' run before Dispose(True).
Imports PrivaNor

Partial Public NotInheritable Class Document
    Implements System.IDisposable


    ''' <summary>
    ''' Determine whether this document has already an entry with same responsibility
    ''' </summary>
    ''' <param name="NODE_NUM"></param>
    ''' <param name="DOC_CLASS"></param>
    ''' <param name="DOC_REF"></param>
    ''' <returns>Boolean</returns>
    ''' <remarks>Added to enhance check on document reference within a Node</remarks>
    Public Function DOC_REF_EXISTS_FOR_DOC_REF(ByVal NODE_NUM As String, ByVal DOC_CLASS As String, ByVal DOC_REF As String) As Boolean

        Dim myDataRequest As New DataRequest(_Provider)
        Dim dt As DataTable
        ' Starts as False, so a Nothing result or an empty table both report that no entry with
        ' this reference exists.
        DOC_REF_EXISTS_FOR_DOC_REF = False

        myDataRequest.RequestCommand = "SEL_DOC_FOR_DOCREF"
        myDataRequest.RequestCommandType = CommandType.StoredProcedure

        ' All three keys go to the procedure as char parameters, so a numeric node number is sent
        ' as text here.
        myDataRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.char)
        myDataRequest.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.char)
        myDataRequest.AddParameter("DOC_REF", DOC_REF, DataRequest.datatype.char)

        dt = _Helper.ExecuteDataTable(myDataRequest)
        ' The number of matching rows does not matter: one or many rows give the same True.
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            DOC_REF_EXISTS_FOR_DOC_REF = True
        End If
    End Function

    Public Function GetParentNodeForChild(ByVal NODE_NUM As Integer) As Integer
        'To get Parent node for child
        Dim getDataRequest As New DataRequest(_Provider)
        Dim dt As New DataTable

        ' NODE_NUM is an Integer, so the concatenation can only add digits to the SQL text; the
        ' 'P' link type limits the search to parent links that point to this node.
        getDataRequest.RequestCommand = "SELECT NODE_FROM from MMNODESTRUCTURE Where NODE_TO = " & NODE_NUM _
                                        & " AND LINK_TYPE= 'P'"

        getDataRequest.RequestCommandType = CommandType.Text

        dt = _Helper.ExecuteDataTable(getDataRequest)

        ' If the table exists but has no rows, no Return runs and the function yields the Integer
        ' default 0, the same as the Nothing case.
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                ' Only the first row is read, so if several parent links point to the node, the
                ' one returned depends on the row order the database gives.
                Return CInt(dt.Rows(0).Item("NODE_FROM"))
            End If
        Else
            Return 0
        End If
    End Function

    Public Function GetChildNodeForNode(ByVal NODE_NUM As Integer) As Integer
        'To get Childe node for a node
        Dim getDataRequest As New DataRequest(_Provider)
        Dim dt As New DataTable

        ' Mirror of the parent lookup: here the node is the NODE_FROM side of a 'P' link, and the
        ' NODE_TO of the first matching row is returned.
        getDataRequest.RequestCommand = "SELECT NODE_TO from MMNODESTRUCTURE Where NODE_FROM = " & NODE_NUM _
                                        & " AND LINK_TYPE= 'P'"

        getDataRequest.RequestCommandType = CommandType.Text

        dt = _Helper.ExecuteDataTable(getDataRequest)

        ' The inner row check repeats this condition, so a Nothing or empty table always falls to
        ' the Else branch and returns 0.
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            If dt.Rows.Count > 0 Then
                Return CInt(dt.Rows(0).Item("NODE_TO"))
            End If
        Else
            Return 0
        End If
    End Function

    Public Function GetNodeDescriptionForNode(ByVal Node_Num As Integer) As String
        'If for a node we want to get its description
        'For that we have to call this function
        Dim GetNodeDescriptionRequest As New DataRequest(_Provider)
        Dim dt As New DataTable

        ' Preset to an empty string so that an unknown node gives "" rather than Nothing.
        GetNodeDescriptionForNode = ""


        GetNodeDescriptionRequest.RequestCommand = "SEL_NODE_DISP_INFO"
        GetNodeDescriptionRequest.RequestCommandType = CommandType.StoredProcedure

        '*** Add Parameter
        GetNodeDescriptionRequest.AddParameter("NODE_NUM", Node_Num, DataRequest.datatype.integer)

        dt = _Helper.ExecuteDataTable(GetNodeDescriptionRequest)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                ' Only the first row's Node_Desc is used, and it is converted implicitly from the
                ' row's object value to String.
                GetNodeDescriptionForNode = dt.Rows(0).Item("Node_Desc")
            End If
        End If
    End Function


    Public Function DOCExistsInMMDOCHIST(ByVal DOC_NO As Integer, Optional ByVal VERSION As String = "") As Boolean

        Dim myDataRequest As New DataRequest(_Provider)
        Dim dt As DataTable
        Dim myCommand As String

        ' A blank or whitespace-only version drops the version filter, so the check then matches
        ' any history row for the document.
        If VERSION.Trim.Length > 0 Then
            ' Single quotes inside the version are doubled so the value stays one SQL literal,
            ' e.g. O'1 becomes 'O''1'.
            myCommand = "Select * from MMDOCHIST" & " Where DOC_NO = " & DOC_NO & " AND VERSION = '" & VERSION.Trim.Replace("'", "''") & "'"
        Else
            myCommand = "Select * from MMDOCHIST Where DOC_NO = " & DOC_NO
        End If

        myDataRequest.RequestCommand = myCommand
        myDataRequest.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(myDataRequest)

        ' When the helper returns Nothing, the function ends without a Return and yields False,
        ' the Boolean default.
        If Not dt Is Nothing Then
            ' IIf returns an Object that is converted back to Boolean on return; the result is
            ' True for one or more history rows.
            Return IIf(dt.Rows.Count > 0, True, False)
        End If
    End Function

    Public Function SELECT_DOCHIST_FOR_DOC_VERSION(ByVal DOC_NO As Integer, ByVal VERSION As String) As DataTable

        Dim myDataRequest As New DataRequest(_Provider)

        ' The version is required here: it is trimmed and its quotes doubled as in
        ' DOCExistsInMMDOCHIST, and a Nothing version throws on Trim before any query runs.
        myDataRequest.RequestCommand = "Select * from MMDOCHIST" & " Where DOC_NO = " & DOC_NO & " AND VERSION = '" & VERSION.Trim.Replace("'", "''") & "'"

        myDataRequest.RequestCommandType = CommandType.Text
        ' The table is returned unchecked, so callers see Nothing or an empty table themselves.
        Return _Helper.ExecuteDataTable(myDataRequest)

    End Function
    Public Function Select_Document_Status(ByVal DOC_NO As Integer) As String
        'To get the current state id of document 
        'Paramter passed is document number
        'Return string is the id of state of document on which it lies 
        'from MMSTATE_FLOW table

        Dim strStatus As String = ""
        Dim dt As New DataTable

        Dim dataRequestStatus As New DataRequest(_Provider)

        dataRequestStatus.RequestCommand = "SEL_DOC_STATUS"
        dataRequestStatus.RequestCommandType = CommandType.StoredProcedure

        '*** Add parameter for doc_class
        dataRequestStatus.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.integer)
        ' The status read runs outside a transaction, like the other read-only lookups that set
        ' this flag.
        dataRequestStatus.RequestTransactional = False

        dt = _Helper.ExecuteDataTable(dataRequestStatus)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                ' Only the first row's DOC_STATUS is taken; with no row the empty string set above
                ' is returned.
                strStatus = dt.Rows(0).Item("DOC_STATUS")
            End If
        End If

        Return strStatus

    End Function


    Public Function GetDocumentCreationDetails(ByVal USER_CODE As String, ByVal DOC_NO As Integer) As String
        Dim _Details = ""
        Dim dr As New DataRequest(_Provider)
        Dim dt As New DataTable

        dr.RequestCommandType = CommandType.StoredProcedure
        dr.RequestCommand = "SEL_DOC_CREATION_DETAIL"
        ' Only DOC_NO goes to the procedure.
        dr.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.integer)
        dr.RequestTransactional = False

        dt = _Helper.ExecuteDataTable(dr)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                ' Builds "<CREATION_DETAIL> by <USER_NAME>" from the first row; with no row or no
                ' table the result stays "".
                _Details = dt.Rows(0).Item("CREATION_DETAIL") & " by " & dt.Rows(0).Item("USER_NAME")

            End If
        End If
        Return _Details
    End Function

    Public Function GetDocumentSubmissionDetails(ByVal USER_CODE As String, ByVal DOC_NO As Integer) As String
        Dim _Details = ""
        Dim dr As New DataRequest(_Provider)
        Dim dt As New DataTable

        dr.RequestCommandType = CommandType.StoredProcedure
        dr.RequestCommand = "SEL_DOC_SUBMISSION_DETAIL"
        dr.AddParameter("USER_CODE", USER_CODE, DataRequest.datatype.char)
        ' Both the user code and the document number go to this procedure, unlike the creation
        ' lookup, which sends only DOC_NO.
        dr.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.integer)
        dr.RequestTransactional = False

        dt = _Helper.ExecuteDataTable(dr)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                ' Three columns are joined as "<SUBMISSION_DETAIL> by <USER_NAME> from:
                ' <SUBMISSION_URL>", so the text shows the submitted path as stored.
                _Details = dt.Rows(0).Item("SUBMISSION_DETAIL") & " by " & dt.Rows(0).Item("USER_NAME") & " from: " & dt.Rows(0).Item("SUBMISSION_URL")
            Else
                _Details = ""
            End If
        End If
        Return _Details
    End Function
    Public Function GetDOCForNODES(ByVal NodeNumList As String) As DataTable
        'This was created for working on same things in merge
        'So in getsourcetable method we call this function and comapre with documents 
        'that we have in current selected node
        Dim myDataRequest As New DataRequest(_Provider)

        ' The raw list never reaches the SQL text; FormatNodeNumList rebuilds it from parsed
        ' integers before it is placed inside IN (...).
        myDataRequest.RequestCommand = "SELECT DOC_NO,DOC_STATUS FROM MMDOCUMENT WHERE NODE_NUM IN (" & FormatNodeNumList(NodeNumList) & ")"
        myDataRequest.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(myDataRequest)
    End Function

    ''' <summary>
    ''' Splits on commas and reparses each item as an invariant-culture integer, e.g. " 12, +7 ,30"
    ''' becomes "12,7,30". An empty list, a trailing comma or any non-numeric item makes
    ''' Integer.Parse throw a FormatException, so no query is built.
    ''' </summary>
    Private Shared Function FormatNodeNumList(ByVal NodeNumList As String) As String
        'Rebuilds the comma separated list from its integer node numbers
        Dim items As String() = NodeNumList.Split(","c)
        For i As Integer = 0 To items.Length - 1
            items(i) = Integer.Parse(items(i).Trim(), System.Globalization.NumberStyles.Integer, _
                                     System.Globalization.CultureInfo.InvariantCulture) _
                                     .ToString(System.Globalization.CultureInfo.InvariantCulture)
        Next
        Return String.Join(",", items)
    End Function

    Public Function GetDocumentDetailForDoc(ByVal DOC_NO As Integer) As DataTable
        'This was created to get a current document
        Dim myDataRequest As New DataRequest(_Provider)

        myDataRequest.RequestCommand = "SEL_MMDOCUMENT_FOR_DOC"
        myDataRequest.RequestCommandType = CommandType.StoredProcedure
        myDataRequest.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.integer)
        ' Returns the procedure's table as given; an unknown DOC_NO yields whatever the helper
        ' returns, either Nothing or no rows.
        Return _Helper.ExecuteDataTable(myDataRequest)
    End Function
    Public Function GetDocumentLastStatusDetails(ByVal USER_CODE As String, ByVal DOC_NO As Integer) As String
        Dim dr As New DataRequest(_Provider)
        Dim dt As New DataTable

        dr.RequestCommandType = CommandType.StoredProcedure
        dr.RequestCommand = "SEL_DOC_LAST_STATUS_DETAIL"
        dr.AddParameter("USER_CODE", USER_CODE, DataRequest.datatype.char)
        dr.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.integer)
        dr.RequestTransactional = False

        dt = _Helper.ExecuteDataTable(dr)

        ' Either a Nothing table or no rows gives "", so callers can show the result directly.
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            ' Same "<detail> by <user>" form as the creation lookup, built from the first row of
            ' the last-status procedure.
            Return dt.Rows(0).Item("LAST_STATUS_DETAIL") & " by " & dt.Rows(0).Item("USER_NAME")
        Else
            Return ""
        End If
    End Function

    Public Function DocumentExistsInBLOB(ByVal DOC_NO As Integer) As Boolean

        Dim myDataRequest As New DataRequest(_Provider)
        Dim dt As New DataTable

        myDataRequest.RequestCommand = "SEL_DOC_IN_BLOB"
        myDataRequest.RequestCommandType = CommandType.StoredProcedure
        myDataRequest.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.integer)
        myDataRequest.RequestTransactional = False

        dt = _Helper.ExecuteDataTable(myDataRequest)

        ' Any row from the blob procedure counts as stored content for the document.
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            Return True
        End If

        Return False

    End Function

    Public Function DocumentExistsMMDOCTEXT(ByVal DOC_NO As Integer) As Boolean

        Dim myDataRequest As New DataRequest(_Provider)
        Dim dt As New DataTable

        myDataRequest.RequestCommand = "SEL_DOC_IN_MMDOCTEXT"
        myDataRequest.RequestCommandType = CommandType.StoredProcedure
        myDataRequest.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.integer)
        myDataRequest.RequestTransactional = False

        dt = _Helper.ExecuteDataTable(myDataRequest)

        ' Same pattern as the blob check, but against the text procedure; any returned row means
        ' text exists for the document.
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            Return True
        End If

        Return False

    End Function
    Public Function SEL_REVIEW_COMMENT(ByVal DOC_NO As Integer, ByVal Version As String) As Boolean
        'This function is used to check user have provided review commetns or not in doc detail page 
        Dim myDataRequest As New DataRequest(_Provider)
        Dim dt As DataTable

        dt = New DataTable

        myDataRequest.RequestCommand = "SEL_REVIEW_COMMENT"
        myDataRequest.RequestCommandType = CommandType.StoredProcedure
        myDataRequest.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.integer)
        ' The check is per document version: comments stored for another version of the same
        ' document do not count.
        myDataRequest.AddParameter("VERSION", Version, DataRequest.datatype.char)

        myDataRequest.RequestTransactional = False

        dt = _Helper.ExecuteDataTable(myDataRequest)

        ' True as soon as one comment row exists for this document and version.
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            Return True
        End If

        Return False


    End Function

    Public Function GetNumberOfUserDocuments(ByVal USER_ID As Integer) As String
        'get total document for a user

        'Return 0 if no doc found
        Dim dt As New DataTable
        Dim dr As New DataRequest(_Provider)

        dr.RequestCommand = "SEL_ALL_DOC_FOR_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.integer)
        dr.RequestTransactional = False
        ' Every row the procedure returns is treated as one document of the user, so 3 rows give
        ' "3".
        dt = _Helper.executeDataTable(dr)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Return dt.Rows.Count.ToString
            Else
                Return "0"
            End If
        End If

        ' Reached only when the helper returns Nothing, giving the same "0" as an empty result.
        Return "0"

    End Function


    Protected Sub Dispose(ByVal disposing As Boolean)

        ' The disposedValue guard makes a second call do nothing; the flag is still set even when
        ' disposing is False.
        If Not disposedValue Then
            If disposing Then
                ' Only the helper reference is dropped; any later lookup on this instance then
                ' reaches a Nothing helper.
                _Helper = Nothing
            End If

        End If
        disposedValue = True
    End Sub

    Public Function SELECT_MMDOCUMETNCLASS_ALL() As DataTable
        'returns all document classes in the system as datatable

        Dim myDataTable As New DataTable

        '*** Create instance of data request
        Dim myDataRequest As New DataRequest(_Provider)

        '*** Create Request Command for the Database connection to process
        '*** this maybe required to check if it has been created already.
        myDataRequest.RequestCommand = "SEL_MMDOCCLASS_ALL"
        myDataRequest.RequestCommandType = CommandType.StoredProcedure


        myDataRequest.RequestTransactional = False

        myDataTable = _Helper.ExecuteDataTable(myDataRequest)


        ' An empty class list is turned into Nothing rather than an empty table, so callers must
        ' test for Nothing before reading rows.
        If Not myDataTable Is Nothing AndAlso myDataTable.Rows.Count > 0 Then
            Return myDataTable
        End If

        Return Nothing
    End Function


    Public Function SEL_MMDOCBLOB_FOR_DOCNO(ByVal DOC_NO As Integer) As IDataReader


        Dim myDataRequest As New DataRequest(_Provider)


        myDataRequest.RequestCommand = "SEL_DOC_IN_BLOB"
        myDataRequest.RequestCommandType = CommandType.StoredProcedure
        ' This passes DOC_NO as a char parameter to the same procedure that DocumentExistsInBLOB
        ' calls with an integer parameter.
        myDataRequest.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.char)

        myDataRequest.RequestTransactional = False

        Dim dr As IDataReader

        ' The reader is returned open and is not closed here, so the caller owns it and must close
        ' it.
        dr = _Helper.ExecuteReader(myDataRequest)


        ' Both branches end up returning what the helper gave, so a Nothing reader is passed
        ' through as Nothing.
        If Not dr Is Nothing Then

            Return dr

        End If


        Return Nothing

    End Function

    ''' <summary>
    ''' Get all the files of a document from database 
    ''' </summary>
    ''' <param name="DOC_NO"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GET_DOC_BLOB(ByVal DOC_NO As Integer) As DataTable
        'fetches the stored files of the document in datatable

        '*** Create instance of data request
        Dim myDataRequest As New DataRequest(_Provider)

        '*** Create Request Command for the Database connection to process
        '*** this maybe required to check if it has been created already.
        myDataRequest.RequestCommand = "SEL_DOC_IN_BLOB"
        myDataRequest.RequestCommandType = CommandType.StoredProcedure
        ' Same procedure and char-typed DOC_NO as SEL_MMDOCBLOB_FOR_DOCNO, but the rows come back
        ' loaded into a table instead of a live reader.
        myDataRequest.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.char)
        myDataRequest.RequestTransactional = False

        Return _Helper.ExecuteDataTable(myDataRequest)

    End Function

    Public Function GetSubmittedFileName(ByVal Doc_No As Integer) As String
        'We should only return the file name without the 
        'path to be displayed on the document detail screen

        Dim svrSubUrl As String
        'to get submit file name
        Dim myDataRequest As New DataRequest(_Provider)
        myDataRequest.RequestCommandType = CommandType.Text
        myDataRequest.RequestCommand = "SELECT SUBMISSION_URL FROM MMDOCUMENT WHERE DOC_NO = " & Doc_No
        ' Reads the stored submission path; Len of Nothing is 0, so a missing value skips the loop
        ' below.
        svrSubUrl = _Helper.ExecuteAndReadString(myDataRequest, "SUBMISSION_URL")
        ' Scans from the end for the last backslash, e.g. "C:\a\b\file.doc" becomes "file.doc"; a
        ' path with no backslash, or with forward slashes only, is returned whole.
        For index As Integer = Len(svrSubUrl) To 1 Step -1
            If Mid(svrSubUrl, index, 1) = "\" Then
                ' Keeps at most 999 characters after the backslash, which is enough for the file
                ' name part.
                svrSubUrl = Mid(svrSubUrl, index + 1, 999)
                ' Setting the index to 1 lets Next step it to 0, which ends the loop right after
                ' the last backslash is handled.
                index = 1
            End If
        Next
        Return svrSubUrl
    End Function

    Public Function INSERT_MMDOCUMENTCLASS(ByVal DOC_CLASS As String, ByVal CLASS_DESC As String, _
                                           ByVal CLASS_ACTIVE As String, ByVal CREATE_DATE As DateTime, _
                                           ByVal CREATED_BY As String, ByVal DOC_TYPE As String) As Integer
        '*** return the number of rows affected

        '*** Create instance of data request
        Dim myDataRequest As New DataRequest(_Provider)

        '*** Create Request Command for the Database connection to process
        '*** this maybe required to check if it has been created already.
        myDataRequest.RequestCommand = "INS_MMDOCCLASS"
        myDataRequest.RequestCommandType = CommandType.StoredProcedure

        '*** Add parameters for INS_MMDOCCLASS
        myDataRequest.AddParameter("DOC_CLASS", DOC_CLASS.ToUpper, DataRequest.datatype.char)
        myDataRequest.AddParameter("CLASS_DESC", CLASS_DESC, DataRequest.datatype.char)
        ' The active flag is sent with the charboolean type, so the helper converts it to the
        ' column's character form of a Boolean.
        myDataRequest.AddParameter("CLASS_ACTIVE", CLASS_ACTIVE, DataRequest.datatype.charboolean)
        myDataRequest.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.datetime)
        myDataRequest.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.char)
        myDataRequest.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.char)
        myDataRequest.RequestTransactional = False


        ' Returns the affected-row count from ExecuteNonQuery, which is normally 1 for a
        ' successful insert.
        Return _Helper.ExecuteNonQuery(myDataRequest)


    End Function

End Class
