Imports PrivaNor
''' <summary>
''' Builds SQL text for keyword searches over nodes, documents, table definitions, users, node
''' types, document classes and data rows. It runs that text through the helper chosen in the
''' constructor and returns the results as DataTables. The list helpers further down turn result
''' columns and ArrayLists into the comma-separated text that the IN clauses expect.
''' </summary>
Public Class Search
    Implements IDisposable
    ''' <summary>
    ''' Declared As Object, so ConnectionString and ExecuteDataTable are resolved at run time
    ''' against whichever helper class the constructor created.
    ''' </summary>
    Private _Helper As Object
    ''' <summary>
    ''' Copied into every DataRequest this class builds, so the request is tagged with the same
    ''' provider name the helper was chosen by.
    ''' </summary>
    Private _Provider As String

    Public Sub New(ByVal Provider As String, ByVal connection As String)
        ' Provider must be exactly "Oracle" or "SqlServer". Any other value leaves both _Helper
        ' and _Provider as Nothing.
        Select Case Provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New MM_Oracle_DBConnection.OracleDataHelper()
                _Helper.ConnectionString = connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New ValtaNix.SQLDataHelper()
                _Helper.ConnectionString = connection
        End Select
    End Sub

    Public Function Match_Node_Result(ByVal NodeList As String, ByVal SearchWord As String) As DataTable
        ' Doubles each apostrophe so the word stays inside the quoted LIKE literal, for example
        ' O'Neil becomes O''Neil. The LIKE wildcards % and _ are left as they are, so a word
        ' containing them still acts as a pattern.
        SearchWord = Replace(SearchWord, "'", "''")
        Dim request As DataRequest
        Dim retStr As String = ""
        request = New DataRequest(_Provider)
        Dim sqlStr As String = "SELECT NODE_NUM,NODE_DESC,NODE_TYPE,SYNOPSIS"
        ' Only active nodes ('A') whose description contains the word anywhere qualify, because
        ' the word is wrapped in % on both sides.
        sqlStr += " FROM MMNODES WHERE NODE_DESC LIKE '%" & SearchWord & "%' AND NODE_STATUS='A' AND NODE_NUM IN("
        ' NodeList is pasted in verbatim and must already be comma-separated numbers, such as
        ' "3,7,12" from MakeNodeList. An empty ArrayList there yields "0", giving IN(0).
        sqlStr += NodeList & ")"
        request.RequestCommand = sqlStr
        request.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(request)
    End Function

    ''' <summary>
    ''' Extends Match_Node_Result with optional filters. Each filter is appended only when its
    ''' argument asks for it, and the same filters are repeated inside the synopsis branch so both
    ''' halves of the OR are narrowed alike.
    ''' </summary>
    Public Function Match_Node_AdvResult(ByVal NodeList As String, ByVal SearchWord As String, ByVal SearchSynopsis As Boolean, ByVal IncludeDeleted As Boolean, ByVal OwnedBy As Integer, _
                                         ByVal FDate As String, ByVal SDate As String) As DataTable
        SearchWord = Replace(SearchWord, "'", "''")
        FDate = Replace(FDate, "'", "''")
        SDate = Replace(SDate, "'", "''")
        Dim request As DataRequest
        Dim retStr As String = ""
        request = New DataRequest(_Provider)
        Dim sqlStr As String = "SELECT NODE_NUM,NODE_DESC,NODE_TYPE,SYNOPSIS"
        sqlStr += " FROM MMNODES WHERE NODE_DESC LIKE '%" & SearchWord & "%'"
        ' With IncludeDeleted true the status test is omitted, so nodes of every status can match.
        If IncludeDeleted = False Then
            sqlStr += " AND NODE_STATUS='A'"
        End If
        ' Zero or a negative OwnedBy means no owner filter. A positive value, such as 12, adds
        ' OWNED_BY=12.
        If OwnedBy > 0 Then
            sqlStr += "AND OWNED_BY=" & OwnedBy
        End If
        ' The date range applies only when both FDate and SDate are non-empty; if either is blank,
        ' no date condition is added at all.
        If FDate <> "" And SDate <> "" Then
            ' Casting CREATE_DATE to VARCHAR(11) and back to smalldatetime keeps only the calendar
            ' day, so BETWEEN compares whole days and includes the end date itself.
            sqlStr += " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND  '" & SDate & "'"
        End If
        sqlStr += "AND NODE_NUM IN("
        sqlStr += NodeList & ")"
        ' Because AND binds tighter than OR, a row matches either the description group above or
        ' this parenthesised synopsis group, each with its own copy of the filters.
        If SearchSynopsis = True Then
            sqlStr += "OR (SYNOPSIS LIKE '%" & SearchWord & "%'"
            If IncludeDeleted = False Then
                sqlStr += " AND NODE_STATUS='A'"
            End If
            If OwnedBy > 0 Then
                sqlStr += "AND OWNED_BY=" & OwnedBy
            End If
            If FDate <> "" And SDate <> "" Then
                sqlStr += " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND  '" & SDate & "'"
            End If
            sqlStr += "AND NODE_NUM IN("
            sqlStr += NodeList & "))"
        End If
        request.RequestCommand = sqlStr
        request.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(request)
    End Function

    Public Function Match_Doc_Result(ByVal DocList As String, ByVal SearchWord As String) As DataTable
        SearchWord = Replace(SearchWord, "'", "''")
        Dim request As DataRequest
        Dim retStr As String = ""
        request = New DataRequest(_Provider)
        Dim sqlStr As String = "SELECT DOC_NO,DOC_DESC,DOC_REF,DOC_TYPE,DOC_STATUS,SUBMISSION_DATE,VERSION,SYNOPSIS"
        ' Statuses D and H are excluded, and TABLENO IS NULL keeps only documents not tied to a
        ' table definition. Since AND binds before OR, this description group and the DOC_REF
        ' group below are alternatives.
        sqlStr += " FROM MMDOCUMENT WHERE DOC_DESC LIKE '%" & SearchWord & "%' AND DOC_STATUS <>'D' AND DOC_STATUS <>'H' AND TABLENO IS NULL AND NODE_NUM IN("
        ' The second group repeats the status, TABLENO and node filters, so a match on DOC_REF is
        ' held to the same limits as a match on DOC_DESC.
        sqlStr += DocList & ") OR (DOC_REF LIKE '%" & SearchWord & "%' AND DOC_STATUS <>'D' AND DOC_STATUS <>'H' AND TABLENO IS NULL "
        sqlStr += "AND NODE_NUM IN("
        sqlStr += DocList & "))"
        request.RequestCommand = sqlStr
        request.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(request)
    End Function
    'SubMission Date--------------------------------
    Public Function Match_Doc_SpecResult(ByVal DocList As String, ByVal SearchWord As String) As DataTable
        SearchWord = Replace(SearchWord, "'", "''")
        Dim request As DataRequest
        Dim retStr As String = ""
        request = New DataRequest(_Provider)
        Dim sqlStr As String = "SELECT DOC_NO,DOC_DESC,DOC_REF,DOC_TYPE,DOC_STATUS,VERSION,SUBMISSION_DATE,SYNOPSIS"
        ' Unlike Match_Doc_Result, this filters on DOC_NO rather than NODE_NUM, so DocList here
        ' holds document numbers. It also applies no TABLENO test, so table-linked documents can
        ' match.
        sqlStr += " FROM MMDOCUMENT WHERE DOC_DESC LIKE '%" & SearchWord & "%' AND DOC_STATUS <>'D' AND DOC_STATUS <>'H' AND DOC_NO IN("
        sqlStr += DocList & ") OR (DOC_REF LIKE '%" & SearchWord & "%' AND DOC_STATUS <>'D' AND DOC_STATUS <>'H' "
        sqlStr += "AND DOC_NO IN("
        sqlStr += DocList & "))"
        request.RequestCommand = sqlStr
        request.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(request)
    End Function

    ''' <summary>
    ''' Builds two subqueries that return DOC_NO, one matching description, reference or synopsis,
    ''' the other matching MMDOCTEXT content. SearchMode then decides which of them go inside the
    ''' outer IN, and the outer query fetches the document columns for the surviving numbers.
    ''' </summary>
    Public Function Match_Doc_AdvResult(ByVal DocList As String, ByVal SearchWord As String, ByVal SearchSynopsis As Boolean, ByVal IncludeDeleted As Boolean, ByVal OwnedBy As Integer, _
                                        ByVal FDate As String, ByVal SDate As String, ByVal SearchDocData As Boolean, ByVal SearchMode As String, _
                                        ByVal SearchDocAndDocData As Boolean) As DataTable
        SearchWord = Replace(SearchWord, "'", "''")
        FDate = Replace(FDate, "'", "''")
        SDate = Replace(SDate, "'", "''")

        Dim request As DataRequest
        Dim retStr As String = ""
        request = New DataRequest(_Provider)

        ' Left open with "IN ( "; the closing parenthesis is added only when the final string is
        ' assembled at the end.
        Dim sqlMasterStr As String = "SELECT DOC_NO,DOC_DESC,DOC_REF,DOC_TYPE,SUBMISSION_DATE,DOC_STATUS,VERSION,SYNOPSIS,TABLENO FROM MMDOCUMENT WHERE DOC_NO IN ( "
        Dim sqlDocDescStr As String = " SELECT DOC_NO FROM MMDOCUMENT WHERE DOC_DESC LIKE '%" & SearchWord & "%'"
        ' The join to MMDOCTEXT means only documents with at least one text row containing the
        ' word can be returned by this branch.
        Dim sqlDocTextStr As String = " SELECT doc.DOC_NO FROM MMDOCUMENT doc INNER JOIN MMDOCTEXT doctext ON doc.DOC_NO = doctext.doc_no WHERE doctext.DOC_TEXT LIKE '%" & SearchWord & "%'"
        If IncludeDeleted = False Then
            sqlDocDescStr += " AND DOC_STATUS <>'D' AND DOC_STATUS <>'H' "
            sqlDocTextStr += " AND doc.DOC_STATUS <>'D' AND DOC_STATUS <>'H' "
        End If
        If OwnedBy > 0 Then
            sqlDocDescStr += " AND CREATED_BY=" & OwnedBy
            sqlDocTextStr += " AND doc.CREATED_BY=" & OwnedBy
        End If
        ' When SearchDocAndDocData is true, no TABLENO test is added, so both plain documents and
        ' table-linked ones qualify. Otherwise SearchDocData picks one kind: false gives TABLENO
        ' IS NULL, true gives IS NOT NULL.
        If SearchDocAndDocData = False Then
            'for document metadata?
            If SearchDocData = False Then
                sqlDocDescStr += " AND TABLENO IS NULL"
                sqlDocTextStr += " AND doc.TABLENO IS NULL"
            Else 'for document table data
                sqlDocDescStr += " AND TABLENO IS NOT NULL"
                sqlDocTextStr += " AND doc.TABLENO IS NOT NULL"
            End If
        End If
        ' Both dates must be non-empty for the range to apply. The double cast trims the time of
        ' day so whole days compare.
        If FDate <> "" And SDate <> "" Then
            sqlDocDescStr += " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND  '" & SDate & "'"
            sqlDocTextStr += " AND CAST(CAST(doc.CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND  '" & SDate & "'"
        End If
        sqlDocDescStr += " AND NODE_NUM IN("
        sqlDocTextStr += " AND doc.NODE_NUM IN("
        ' Closes the NODE_NUM list and opens the DOC_REF alternative. The filters that follow are
        ' repeated so the reference match is held to the same status, kind, owner, date and node
        ' limits.
        sqlDocDescStr += DocList & ") OR (DOC_REF LIKE '%" & SearchWord & "%' "
        sqlDocTextStr += DocList & ") OR (doc.DOC_REF LIKE '%" & SearchWord & "%' "
        If IncludeDeleted = False Then
            sqlDocDescStr += " AND DOC_STATUS <>'D' AND DOC_STATUS <>'H' "
            sqlDocTextStr += " AND doc.DOC_STATUS <>'D' AND DOC_STATUS <>'H' "
        End If
        If SearchDocAndDocData = False Then
            'for document metadata?
            If SearchDocData = False Then
                sqlDocDescStr += " AND TABLENO IS NULL"
                sqlDocTextStr += " AND doc.TABLENO IS NULL"
            Else 'for document table data
                sqlDocDescStr += " AND TABLENO IS NOT NULL"
                sqlDocTextStr += " AND doc.TABLENO IS NOT NULL"
            End If
        End If
        If OwnedBy > 0 Then
            sqlDocDescStr += " AND CREATED_BY=" & OwnedBy
            sqlDocTextStr += " AND doc.CREATED_BY=" & OwnedBy
        End If
        If FDate <> "" And SDate <> "" Then
            sqlDocDescStr += " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND  '" & SDate & "'"
            sqlDocTextStr += " AND CAST(CAST(doc.CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND  '" & SDate & "'"
        End If

        sqlDocDescStr += " AND NODE_NUM IN("
        sqlDocTextStr += " AND doc.NODE_NUM IN("

        ' Two closing parentheses: one ends the IN list, the other ends the DOC_REF group opened
        ' above.
        sqlDocDescStr += DocList & ")) "
        sqlDocTextStr += DocList & ")) "

        ' With SearchSynopsis true, a third OR group matches the word in SYNOPSIS under the same
        ' filters. Without it, the synopsis is never searched.
        If SearchSynopsis = True Then
            sqlDocDescStr += " OR (SYNOPSIS LIKE '%" & SearchWord & "%' "
            sqlDocTextStr += " OR (doc.SYNOPSIS LIKE '%" & SearchWord & "%' "
            If IncludeDeleted = False Then
                sqlDocDescStr += " AND DOC_STATUS <>'D' AND DOC_STATUS <>'H' "
                sqlDocTextStr += " AND doc.DOC_STATUS <>'D' AND DOC_STATUS <>'H' "
            End If
            If OwnedBy > 0 Then
                sqlDocDescStr += " AND CREATED_BY=" & OwnedBy
                sqlDocTextStr += " AND CREATED_BY=" & OwnedBy
            End If
            If FDate <> "" And SDate <> "" Then
                sqlDocDescStr += " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND '" & SDate & "'"
                sqlDocTextStr += " AND CAST(CAST(doc.CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND '" & SDate & "'"
            End If
            sqlDocDescStr += " AND NODE_NUM IN("
            sqlDocTextStr += " AND doc.NODE_NUM IN("
            sqlDocDescStr += DocList & "))"
            sqlDocTextStr += DocList & "))"
        End If

        ' Only "Documents" and "AllDocumentText" keep the description subquery. For example,
        ' "DocumentText" clears it, leaving only the text subquery.
        If Not SearchMode = "Documents" And Not SearchMode = "AllDocumentText" Then
            'to search with docdescription or docref or docmetadata
            sqlDocDescStr = ""
        End If

        ' The UNION prefix is decided after the description branch may have been cleared and
        ' before the text branch is, so it appears only when both subqueries survive. That case
        ' arises only for "AllDocumentText".
        If Not sqlDocDescStr = "" Then
            sqlDocTextStr = " UNION " & sqlDocTextStr
        End If

        ' Only "DocumentText" and "AllDocumentText" keep the text subquery. With "Documents", the
        ' UNION prefix added above is discarded together with this text.
        If Not SearchMode = "DocumentText" And Not SearchMode = "AllDocumentText" Then
            'to search with docuemnttext
            sqlDocTextStr = ""
        End If

        ' Any other SearchMode clears both subqueries, leaving nothing between the IN parentheses.
        Dim sqlStr As String = sqlMasterStr & sqlDocDescStr & sqlDocTextStr & ")"

        request.RequestCommand = sqlStr
        request.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(request)
    End Function

    Public Function Match_Tab_Result(ByVal TabList As String, ByVal SearchWord As String) As DataTable
        SearchWord = Replace(SearchWord, "'", "''")
        Dim request As New DataRequest(_Provider)
        Dim sqlStr As String = "SELECT TABLENO,TABLE_NAME,MULTI_REC,SHARABLE,SYNOPSIS"
        ' Matches active ('Y') table definitions whose node is listed in TabList, which holds node
        ' numbers here.
        sqlStr += " FROM MMTABLEDEF WHERE TABLE_NAME LIKE '%" & SearchWord & "%' AND ACTIVE='Y' AND NODE_NO IN("
        sqlStr += TabList & ")"
        ' Shareable active tables whose name matches are returned whatever node they belong to,
        ' since this group carries no node list.
        sqlStr += "OR (SHARABLE='Y' AND TABLE_NAME LIKE '%" & SearchWord & "%' AND ACTIVE='Y')"
        request.RequestCommand = sqlStr
        request.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(request)
    End Function

    Public Function Match_Tab_SpecResult(ByVal TabList As String, ByVal SearchWord As String) As DataTable
        SearchWord = Replace(SearchWord, "'", "''")
        Dim request As New DataRequest(_Provider)
        Dim sqlStr As String = "SELECT TABLENO,TABLE_NAME,MULTI_REC,SHARABLE,SYNOPSIS"
        ' Same as Match_Tab_Result except that TabList holds TABLENO values rather than node
        ' numbers.
        sqlStr += " FROM MMTABLEDEF WHERE TABLE_NAME LIKE '%" & SearchWord & "%' AND ACTIVE='Y' AND TABLENO IN("
        sqlStr += TabList & ")"
        sqlStr += "OR (SHARABLE='Y' AND TABLE_NAME LIKE '%" & SearchWord & "%' AND ACTIVE='Y')"
        request.RequestCommand = sqlStr
        request.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(request)
    End Function

    Public Function Match_User_SpecResult(ByVal SearchWord As String) As DataTable
        SearchWord = Replace(SearchWord, "'", "''")
        Dim request As New DataRequest(_Provider)
        Dim sqlStr As String = "SELECT USER_ID,USER_NAME,USER_CODE"
        ' Matches users whose code or name contains the word. There is no list restriction, so
        ' every matching user is returned.
        sqlStr += " FROM MMUSER WHERE USER_CODE LIKE '%" & SearchWord & "%' "
        sqlStr += "OR (USER_NAME LIKE '%" & SearchWord & "%')"
        request.RequestCommand = sqlStr
        request.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(request)
    End Function

    Public Function Match_NodeType_SpecResult(ByVal SearchWord As String) As DataTable
        SearchWord = Replace(SearchWord, "'", "''")
        Dim request As New DataRequest(_Provider)
        Dim sqlStr As String = "SELECT TYPE_CODE,TYPE_DESC"
        ' Matches node types by code or description, again with no list restriction.
        sqlStr += " FROM MMNODETYPE WHERE TYPE_CODE LIKE '%" & SearchWord & "%' "
        sqlStr += "OR (TYPE_DESC LIKE '%" & SearchWord & "%')"
        request.RequestCommand = sqlStr
        request.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(request)
    End Function
    'Doc Class-H------------------------------------
    Public Function Match_DocClass_SpecResult(ByVal DocClassList As String, ByVal SearchWord As String) As DataTable
        SearchWord = Replace(SearchWord, "'", "''")
        Dim request As New DataRequest(_Provider)
        Dim sqlStr As String = "SELECT DOC_CLASS,CLASS_DESC"
        ' DocClassList must already be quoted items, such as "'A','B'" from MakeDocClassList,
        ' because DOC_CLASS is compared as text. Both groups repeat the list so either match stays
        ' limited to it.
        sqlStr += " FROM MMDOCCLASS WHERE DOC_CLASS LIKE '%" & SearchWord & "%' AND DOC_CLASS in(" & DocClassList & ")"
        sqlStr += "OR (CLASS_DESC LIKE '%" & SearchWord & "%' AND DOC_CLASS in(" & DocClassList & "))"
        request.RequestCommand = sqlStr
        request.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(request)
    End Function

    Public Function Match_TableDocClass_SpecResult(ByVal TableDocClassList As String, ByVal SearchWord As String) As DataTable
        SearchWord = Replace(SearchWord, "'", "''")
        Dim request As New DataRequest(_Provider)
        Dim sqlStr As String = "SELECT DOC_CLASS, CLASS_DESC, TABLENO"
        ' Same pattern as Match_DocClass_SpecResult, but against MMTABLEDOCCLASS, and TABLENO is
        ' returned as the third column.
        sqlStr += " FROM MMTABLEDOCCLASS WHERE DOC_CLASS LIKE '%" & SearchWord & "%' AND DOC_CLASS in(" & TableDocClassList & ")"
        sqlStr += "OR (CLASS_DESC LIKE '%" & SearchWord & "%' AND DOC_CLASS in(" & TableDocClassList & "))"
        request.RequestCommand = sqlStr
        request.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(request)
    End Function

    Public Function Match_Tab_AdvResult(ByVal TabList As String, ByVal SearchWord As String, ByVal SearchSynopsis As Boolean, ByVal IncludeDeleted As Boolean, ByVal OwnedBy As Integer, _
                                         ByVal FDate As String, ByVal SDate As String) As DataTable
        SearchWord = Replace(SearchWord, "'", "''")
        FDate = Replace(FDate, "'", "''")
        SDate = Replace(SDate, "'", "''")
        Dim request As New DataRequest(_Provider)
        Dim sqlStr As String = "SELECT TABLENO,TABLE_NAME,MULTI_REC,SHARABLE,SYNOPSIS"
        ' The name match is parenthesised on its own, so the filters that follow are ANDed to it
        ' outside those parentheses.
        sqlStr += " FROM MMTABLEDEF WHERE (TABLE_NAME LIKE '%" & SearchWord & "%'"
        sqlStr += ")"
        ' IncludeDeleted true drops the ACTIVE='Y' test from this first group only. The shareable
        ' group at the end always requires ACTIVE='Y'.
        If IncludeDeleted = False Then
            sqlStr += " AND ACTIVE='Y' "
        End If
        ' For table definitions, the owner is checked against TABLE_OWNER, and only when OwnedBy
        ' is positive.
        If OwnedBy > 0 Then
            sqlStr += "AND TABLE_OWNER=" & OwnedBy
        End If
        If FDate <> "" And SDate <> "" Then
            sqlStr += " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND  '" & SDate & "'"
        End If

        sqlStr += "AND NODE_NO IN("
        sqlStr += TabList & ")"

        ' In the synopsis group, the ACTIVE test comes after the node list but still sits inside
        ' the same parentheses, so it binds to this group alone.
        If SearchSynopsis = True Then
            sqlStr += "OR (SYNOPSIS LIKE '%" & SearchWord & "%'"

            If OwnedBy > 0 Then
                sqlStr += "AND TABLE_OWNER=" & OwnedBy
            End If
            If FDate <> "" And SDate <> "" Then
                sqlStr += " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND '" & SDate & "'"
            End If

            sqlStr += " AND NODE_NO IN("
            sqlStr += TabList & ")"
            If IncludeDeleted = False Then
                sqlStr += " AND ACTIVE='Y' "
            End If
            sqlStr += ")"
        End If
        ' Always appended, so shareable active tables whose name matches are returned regardless
        ' of TabList. They are still subject to the owner and date filters.
        sqlStr += "OR (SHARABLE='Y' AND TABLE_NAME LIKE '%" & SearchWord & "%'"
        If OwnedBy > 0 Then
            sqlStr += "AND TABLE_OWNER=" & OwnedBy
        End If
        If FDate <> "" And SDate <> "" Then
            sqlStr += " AND CAST(CAST(CREATE_DATE AS VARCHAR(11)) as smalldatetime) BETWEEN '" & FDate & "' AND  '" & SDate & "'"
        End If
        sqlStr += " AND ACTIVE='Y'"
        sqlStr += ")"
        request.RequestCommand = sqlStr
        request.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(request)
    End Function

    Public Function Match_MMData_Result(ByVal TableList As ArrayList, ByVal SearchWord As String) As DataTable
        SearchWord = Replace(SearchWord, "'", "''")
        Dim request As New DataRequest(_Provider)
        Dim sqlStr As String
        ' TableList entries are joined unquoted, such as "4,9". An empty list gives "0", so the IN
        ' clause is never empty.
        Dim strTableList As String = MakeTableList(TableList)
        sqlStr = "SELECT TABLENO,NAME,TIMEPERIOD,ID"
        sqlStr += " FROM MMDATA WHERE NAME LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & ")"
        request.RequestCommand = sqlStr
        request.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(request)
    End Function

    Public Function Match_MMData_AdvResult(ByVal TableList As ArrayList, ByVal SearchWord As String) As DataTable
        SearchWord = Replace(SearchWord, "'", "''")
        Dim request As New DataRequest(_Provider)
        Dim sqlStr As String
        Dim strTableList As String = MakeTableList(TableList)
        sqlStr = "SELECT TABLENO,NAME,TIMEPERIOD,ID,NODE_NO,NAME "
        sqlStr += " FROM MMDATA WHERE NAME LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & ")"
        ' Each further column gets its own OR group that repeats the TABLENO list. A match in any
        ' of the five address, five notes or five reference columns returns the row, but only
        ' within the given tables.
        sqlStr += " OR(ADDRESS1 LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & "))"
        sqlStr += " OR(ADDRESS2 LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & "))"
        sqlStr += " OR(ADDRESS3 LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & "))"
        sqlStr += " OR(ADDRESS4 LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & "))"
        sqlStr += " OR(ADDRESS5 LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & "))"
        sqlStr += " OR(NOTES1 LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & "))"
        sqlStr += " OR(NOTES2 LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & "))"
        sqlStr += " OR(NOTES3 LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & "))"
        sqlStr += " OR(NOTES4 LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & "))"
        sqlStr += " OR(NOTES5 LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & "))"
        sqlStr += " OR(REF1 LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & "))"
        sqlStr += " OR(REF2 LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & "))"
        sqlStr += " OR(REF3 LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & "))"
        sqlStr += " OR(REF4 LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & "))"
        sqlStr += " OR(REF5 LIKE '%" & SearchWord & "%' AND TABLENO IN("
        sqlStr += strTableList & "))"
        request.RequestCommand = sqlStr
        request.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(request)
    End Function

    ''' <summary>
    ''' Runs the SEL_MMUSER_ALL stored procedure instead of building SQL text, so there is no search
    ''' word or list to prepare.
    ''' </summary>
    Public Function GetAllUser() As DataTable
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_MMUSER_ALL"
        request.RequestCommandType = CommandType.StoredProcedure
        Return _Helper.ExecuteDataTable(request)
    End Function

    ''' <summary>
    ''' Collects column 0 of every row, for example NODE_NUM or DOC_NO from the Match_ results or
    ''' TABLENO from Sel_TableList. A Nothing table yields an empty list rather than an error.
    ''' </summary>
    Public Function GetSerchItem(ByVal itemList As DataTable) As ArrayList
        Dim temp As New ArrayList
        If Not IsNothing(itemList) Then
            For i As Integer = 0 To itemList.Rows.Count - 1
                temp.Add(itemList.Rows(i)(0))
            Next
        End If
        Return temp
    End Function

    ''' <summary>
    ''' Collects column 1, which for the Match_Tab_ results is TABLE_NAME. Nothing gives an empty
    ''' list.
    ''' </summary>
    Public Function GetSerchTab(ByVal itemList As DataTable) As ArrayList
        Dim temp As New ArrayList
        If Not IsNothing(itemList) Then
            For i As Integer = 0 To itemList.Rows.Count - 1
                temp.Add(itemList.Rows(i)(1))
            Next
        End If
        Return temp
    End Function

    ''' <summary>
    ''' Collects column 2, which for Match_TableDocClass_SpecResult is TABLENO. A table with fewer
    ''' than three columns fails at the first row.
    ''' </summary>
    Public Function GetDocClassTemp(ByVal itemList As DataTable) As ArrayList
        Dim temp As New ArrayList
        If Not IsNothing(itemList) Then
            For i As Integer = 0 To itemList.Rows.Count - 1
                temp.Add(itemList.Rows(i)(2))
            Next
        End If
        Return temp
    End Function

    ''' <summary>
    ''' Joins column 0 with commas, for example three rows of 5, 8 and 11 give "5,8,11". Unlike the
    ''' Make list helpers, an empty or Nothing table gives "" rather than "0".
    ''' </summary>
    Public Function GetChildDoc(ByVal itemList As DataTable) As String
        Dim temp As String = ""
        If Not IsNothing(itemList) Then
            For i As Integer = 0 To itemList.Rows.Count - 1
                If i > 0 Then
                    temp = temp & "," & itemList.Rows(i)(0)
                Else
                    temp = temp & itemList.Rows(i)(0)
                End If
            Next
        End If
        Return temp
    End Function

    ''' <summary>
    ''' Joins items with commas, no quoting, for example {3,7,12} gives "3,7,12". ItemList must not
    ''' be Nothing, since Count is read without a check.
    ''' </summary>
    Public Function MakeNodeList(ByVal ItemList As ArrayList) As String
        Dim retStr As String = ""
        For i As Integer = 0 To ItemList.Count - 1
            If i > 0 Then
                retStr = retStr & "," & ItemList(i)
            Else
                retStr = retStr & ItemList(i)
            End If
        Next
        ' Returning "0" for an empty list keeps the IN clause written as IN(0) instead of IN().
        If retStr = "" Then retStr = "0"
        Return retStr
    End Function

    ''' <summary>
    ''' Wraps each item in single quotes, for example {"A","B"} gives "'A','B'". Apostrophes inside
    ''' an item are not doubled, and a Nothing list is treated like an empty one.
    ''' </summary>
    Public Function MakeDocClassList(ByVal ItemList As ArrayList) As String
        Dim retStr As String = ""
        If Not ItemList Is Nothing Then
            For i As Integer = 0 To ItemList.Count - 1
                If i > 0 Then
                    retStr = retStr & ",'" & ItemList(i) & "'"
                Else
                    retStr = retStr & "'" & ItemList(i) & "'"
                End If
            Next
        End If
        ' An empty or Nothing list falls back to an unquoted 0, matching the numeric helpers.
        If retStr = "" Then retStr = "0"
        Return retStr
    End Function

    ''' <summary>
    ''' Produces the same output as MakeDocClassList, for use with Match_TableDocClass_SpecResult.
    ''' </summary>
    Public Function MakeTableDocClassList(ByVal ItemList As ArrayList) As String
        Dim retStr As String = ""
        If Not ItemList Is Nothing Then
            For i As Integer = 0 To ItemList.Count - 1
                If i > 0 Then
                    retStr = retStr & ",'" & ItemList(i) & "'"
                Else
                    retStr = retStr & "'" & ItemList(i) & "'"
                End If
            Next
        End If
        If retStr = "" Then retStr = "0"
        Return retStr
    End Function

    ''' <summary>
    ''' Used by both MMDATA searches. Like MakeNodeList, it requires a non-Nothing list and yields
    ''' "0" when the list is empty.
    ''' </summary>
    Private Function MakeTableList(ByVal TabList As ArrayList) As String
        Dim retStr As String = ""
        For i As Integer = 0 To TabList.Count - 1
            If i > 0 Then
                retStr = retStr & "," & TabList(i)
            Else
                retStr = retStr & TabList(i)
            End If
        Next
        If retStr = "" Then retStr = "0"
        Return retStr
    End Function

    ''' <summary>
    ''' Returns the table numbers under the given nodes. GetSerchItem can turn these rows into the
    ''' ArrayList form that Match_MMData_Result takes.
    ''' </summary>
    Public Function Sel_TableList(ByVal NodeList As ArrayList) As DataTable
        Dim retStr As String = MakeNodeList(NodeList)
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "select tableno from mmtabledef where node_no in (" & retStr & ")"
        request.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(request)
    End Function


#Region " IDisposable Support "
    ''' <summary>
    ''' Stays True after the first Dispose call, so later calls skip the cleanup.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the reference to the helper is released. The helper itself is not disposed here.
        If Not Me.disposedValue Then
            If disposing Then
                _Helper = Nothing
            End If
        End If
        ' Set even when disposing is false, so any later call with disposing true will no longer
        ' clear _Helper.
        Me.disposedValue = True
    End Sub

    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the managed cleanup, then tells the runtime not to finalize this object.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
