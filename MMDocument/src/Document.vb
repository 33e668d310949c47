' Reads and writes document records in MMDOCUMENT, along with their BLOB content, synopsis text,
' version-history rows and a separate employee table, through one late-bound data helper chosen in
' the constructor. Each data method builds a new DataRequest tagged with the stored provider name.
' It then sets either a stored procedure with named, typed parameters or a literal SQL text, and
' passes it to the helper's ExecuteNonQuery, ExecuteScalar, ExecuteDataTable or a related call.
' The constructor must have created the helper before any of these methods or the Connection
' property is used. UpdateMMDocBlobForCheckIn is the one method that does not execute: it adds its
' request to a list the caller owns.
Imports System.Data
Imports PrivaNor
Imports ValtaNix
Imports MM_Oracle_DBConnection

Partial Public NotInheritable Class Document
    Implements IDisposable


#Region "Private Members"
    ''' <summary>
    ''' Typed As Object, so every call on it is resolved at run time, and the Oracle and SQL Server
    ''' helper classes must both expose each member used here.
    ''' </summary>
    Private _Helper As Object
    ''' <summary>
    ''' Holds "Oracle" or "SqlServer" and is passed to each DataRequest this class creates.
    ''' </summary>
    Private _Provider As String

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Only the strings "Oracle" and "SqlServer" match a Case; for any other value neither field is
    ''' assigned. The connection string goes straight onto the new helper.
    ''' </summary>
    Public Sub New(ByVal Provider As String, ByVal Connection As String)
        Select Case Provider

            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New OracleDataHelper
                _Helper.ConnectionString = Connection

            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New SQLDataHelper
                _Helper.ConnectionString = Connection

        End Select

    End Sub

#End Region
#Region "Public Properties"

    ''' <summary>
    ''' The setter changes only the name given to later DataRequests; the helper created in the
    ''' constructor stays in place.
    ''' </summary>
    Public Property Provider()
        Get
            Return _Provider
        End Get
        Set(ByVal Value)
            _Provider = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the helper's ConnectionString directly, so this class keeps no copy of its
    ''' own.
    ''' </summary>
    Public Property Connection()
        Get
            Return _Helper.ConnectionString()
        End Get
        Set(ByVal Value)
            _Helper.ConnectionString = Value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Runs the DEL_MMDOCUMENT procedure with DOC_NO as a numeric parameter and returns whatever
    ''' the helper's ExecuteNonQuery returns.
    ''' </summary>
    Public Function Delete_MMDocument(ByVal DOC_NO As Integer) As Integer

        Dim obj As New DataRequest(_Provider)
        obj.RequestCommand = "DEL_MMDOCUMENT"
        obj.RequestCommandType = CommandType.StoredProcedure
        obj.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.Number)
        obj.RequestTransactional = False

        Return _Helper.ExecuteNonQuery(obj)

    End Function

    ''' <summary>
    ''' Returns True when a row with this VERSION and NODE_NUM exists, and also when the helper
    ''' returns Nothing, so a failed lookup counts as an existing version. Single quotes are
    ''' doubled, so a version of 1'a is sent as '1''a'.
    ''' </summary>
    Public Function chkversionnumber(ByVal VERSION As String, ByVal NODE_NUM As Integer) As Boolean

        Dim ChkVersionExit As Boolean

        Dim obj As New DataRequest(_Provider)
        ' The closing quote of the literal sits directly before "and", as in ...='2.0'and
        ' NODE_NUM=5, and the statement still parses because the quote ends the token.
        obj.RequestCommand = "SELECT VERSION FROM MMDOCUMENT WHERE VERSION ='" & Replace(VERSION, "'", "''") & "'and NODE_NUM=" & NODE_NUM
        obj.RequestCommandType = CommandType.Text
        Dim dstData As DataSet = New DataSet()
        dstData = _Helper.executeDataSet(obj)
        If (dstData Is Nothing) Then
            ChkVersionExit = True
        ElseIf dstData.Tables(0).Rows.Count > 0 Then
            ChkVersionExit = True
        Else
            ChkVersionExit = False
        End If
        Return ChkVersionExit
    End Function

    ''' <summary>
    ''' Returns every column of documents whose status is one of I, R, A, H, C or D and whose
    ''' DOCPROCESSED is still null. UPD_PROCESSED_MMDOCUMENT sets DOCPROCESSED to 'Y', which drops
    ''' that row from this result.
    ''' </summary>
    Public Function GETDOCUMENT_MMDOCTEXT() As DataTable
        Dim obj As DataRequest
        Dim GETMMDOC_STR As String = ""

        obj = New DataRequest(_Provider)
        GETMMDOC_STR = "SELECT * FROM MMDOCUMENT WHERE (DOC_STATUS = 'I' OR DOC_STATUS = 'R' OR DOC_STATUS = 'A' OR DOC_STATUS = 'H' OR DOC_STATUS = 'C' OR DOC_STATUS = 'D') AND (DOCPROCESSED is null)"
        obj.RequestCommand = GETMMDOC_STR
        obj.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(obj)
    End Function

    Public Function UPD_SYNOPSIS_MMDOCUMENT(ByVal SYNOPSIS As String, ByVal DOC_NO As Integer) As Integer

        Dim obj As DataRequest
        Dim sSql As String = ""

        obj = New DataRequest(_Provider)
        ' The synopsis is embedded as a quoted literal with its quotes doubled, and the integer
        ' DOC_NO is concatenated unquoted.
        sSql = "UPDATE MMDOCUMENT SET SYNOPSIS=" & "'" & Replace(SYNOPSIS, "'", "''") & "' WHERE DOC_NO=" & DOC_NO
        obj.RequestCommand = sSql
        obj.RequestCommandType = CommandType.Text

        Return _Helper.ExecuteNonQuery(obj)

    End Function

    ''' <summary>
    ''' DOC_NO arrives as a string and goes through Val, which reads only the leading number: "42"
    ''' and "42abc" both give 42, and "abc" gives 0. Both sizes are stored as quoted text, and the
    ''' row is flagged as processed.
    ''' </summary>
    Public Function UPD_PROCESSED_MMDOCUMENT(ByVal DOCSIZE As String, ByVal STORESIZE As String, ByVal DOC_NO As String) As Integer

        Dim obj As DataRequest
        Dim sSql As String = ""

        obj = New DataRequest(_Provider)
        sSql = "UPDATE MMDOCUMENT SET DOC_SIZE = '" & Replace(DOCSIZE, "'", "''") & "', " & _
                "STORE_SIZE = '" & Replace(STORESIZE, "'", "''") & "', " & _
                "DOCPROCESSED = 'Y' " & _
                "WHERE DOC_NO=" & Val(DOC_NO)
        obj.RequestCommand = sSql
        obj.RequestCommandType = CommandType.Text

        Return _Helper.ExecuteNonQuery(obj)

    End Function

    ''' <summary>
    ''' Runs DELETE_MMDocBLOB for one DOC_NO and returns the helper's ExecuteNonQuery result.
    ''' </summary>
    Public Function Delete_MMDocBLOB(ByVal DOC_NO As Integer) As Integer

        Dim obj As New DataRequest(_Provider)
        obj.RequestCommand = "DELETE_MMDocBLOB"
        obj.RequestCommandType = CommandType.StoredProcedure
        obj.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.Number)
        obj.RequestTransactional = False

        Return _Helper.ExecuteNonQuery(obj)

    End Function

    ''' <summary>
    ''' Checks only rows whose TABLENO is null. It returns True when one or more match and False
    ''' when none do; if the helper returns Nothing, the function ends without a Return and yields
    ''' the Boolean default, False.
    ''' </summary>
    Public Function DocReferenceExitsInMMDOCUMENT(ByVal DOC_REF As String) As Boolean

        Dim obj As New DataRequest(_Provider)
        obj.RequestCommand = "SELECT DOC_REF FROM MMDOCUMENT WHERE DOC_REF ='" & Replace(DOC_REF, "'", "''") & "'" & _
                            " AND TABLENO IS NULL"
        obj.RequestCommandType = CommandType.Text
        obj.RequestTransactional = False

        Dim dt As DataTable = _Helper.ExecuteDataTable(obj)
        If Not (dt Is Nothing) Then
            ' IIf returns Object, which is converted back to Boolean here; the result equals the
            ' comparison itself.
            Return (IIf(dt.Rows.Count > 0, True, False))
        End If

    End Function

    Public Function Insert_Emp(ByVal EmpID As String, ByVal JoinDate As String) As Integer
        Dim obj As DataRequest

        obj = New DataRequest(_Provider)

        ' Both values are sent as quoted text with their quotes doubled, so JoinDate must already
        ' be in a format the database accepts for JoinTime.
        obj.RequestCommand = "Insert into tblEmp(EmpID,JoinTime) Values('" & Replace(EmpID, "'", "''") & "','" & Replace(JoinDate, "'", "''") & "')"

        obj.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteNonQuery(obj)

    End Function

    ''' <summary>
    ''' Returns the helper's table unchanged in every case, whether it is populated, empty or
    ''' Nothing; the early return and the final return give the same object.
    ''' </summary>
    Public Function GetMMDOCHISTForDocument(ByVal DOC_NO As Integer) As DataTable
        Dim dtDocHist As New DataTable
        Dim obj As New DataRequest(_Provider)
        obj.RequestCommand = "SEL_MMDOCHIST_FOR_DOC"
        obj.RequestCommandType = CommandType.StoredProcedure
        obj.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.Number)
        dtDocHist = _Helper.ExecuteDataTable(obj)

        If Not (dtDocHist Is Nothing) AndAlso dtDocHist.Rows.Count > 0 Then
            Return dtDocHist
        End If


        Return dtDocHist
    End Function

    ''' <summary>
    ''' Runs the same query twice, reading one column each time through ExecuteAndReadString. A
    ''' result is built only when both values are non-empty: DOC_REF "A12" and DOC_DESC "Manual"
    ''' give "Version History for: A12 - Manual". Otherwise the result is "".
    ''' </summary>
    Public Function GetDocRefAndDescriptionForDOCHist(ByVal DOC_NO As Integer) As String

        Dim strDocDetail As String = ""
        Dim strDocRef As String = ""
        Dim strDocDesc As String = ""

        Dim obj As New DataRequest(_Provider)
        obj.RequestCommand = "SELECT DOC_REF, DOC_DESC FROM MMDOCUMENT WHERE DOC_NO = " & DOC_NO
        obj.RequestCommandType = CommandType.Text

        strDocRef = _Helper.ExecuteAndReadString(obj, "DOC_REF")
        strDocDesc = _Helper.ExecuteAndReadString(obj, "DOC_DESC")

        ' Len of Nothing is 0, so a missing value also leads to the empty result.
        If (Len(strDocRef) > 0 And Len(strDocDesc) > 0) Then
            strDocDetail = "Version History for: " & strDocRef & " - " & strDocDesc
        End If

        Return strDocDetail

    End Function

    ''' <summary>
    ''' Removes the history row keyed by both DOC_NO and VERSION through DEL_MMDOCHIST.
    ''' </summary>
    Public Function Delete_MMDOCHIST(ByVal DOC_NO As Integer, ByVal VERSION As String) As Integer

        Dim obj As New DataRequest(_Provider)
        obj.RequestCommand = "DEL_MMDOCHIST"
        obj.RequestCommandType = CommandType.StoredProcedure
        obj.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.Number)
        obj.AddParameter("VERSION", VERSION, DataRequest.datatype.VarChar)
        obj.RequestTransactional = False

        Return _Helper.ExecuteNonQuery(obj)

    End Function

    ''' <summary>
    ''' The Object-typed arguments are passed unchanged to AddParameter, and their conversion to the
    ''' declared data type is left to DataRequest. Parameters are matched by name, so their order
    ''' here differs from the signature.
    ''' </summary>
    Public Function INSERT_MMDOCUMENT(ByVal DOC_REF As String, _
                                      ByVal DOC_DESC As String, _
                                      ByVal DOC_TYPE As Integer, _
                                      ByVal DOC_CLASS As String, _
                                      ByVal VERSION As Object, _
                                      ByVal SYNOPSIS As Object, _
                                      ByVal CREATE_DATE As DateTime, _
                                      ByVal CREATED_BY As String, _
                                      ByVal SUBMISSION_URL As Object, _
                                      ByVal SUBMISSION_DATE As Object, _
                                      ByVal SUBMISSION_BY As Object, _
                                      ByVal DOC_STATUS As Object, _
                                      ByVal DOC_DATETIME As Object, _
                                      ByVal DOC_STATUS_BY As Object, _
                                      ByVal NODE_NUM As Integer, _
                                      ByVal SERVICE_DONE As Object, _
                                      Optional ByVal Ret_DocNo As Boolean = False) As Integer

        Dim obj As DataRequest
        Dim iRecordAffected As Integer = 0

        obj = New DataRequest(_Provider)
        obj.RequestCommand = "INS_MMDOCUMENT"


        obj.RequestCommandType = CommandType.StoredProcedure
        obj.AddParameter("DOC_REF", DOC_REF, DataRequest.datatype.VarChar)
        obj.AddParameter("DOC_DESC", DOC_DESC, DataRequest.datatype.VarChar)
        obj.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.Number)
        obj.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.VarChar)
        obj.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.DateTime)
        obj.AddParameter("DOC_STATUS", DOC_STATUS, DataRequest.datatype.VarChar)
        ' CREATED_BY is the only parameter sent as Char rather than VarChar.
        obj.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.Char)
        obj.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Number)
        obj.AddParameter("VERSION", VERSION, DataRequest.datatype.VarChar)
        obj.AddParameter("SYNOPSIS", SYNOPSIS, DataRequest.datatype.LongText)
        obj.AddParameter("SUBMISSION_URL", SUBMISSION_URL, DataRequest.datatype.VarChar)
        obj.AddParameter("SUBMISSION_DATE", SUBMISSION_DATE, DataRequest.datatype.DateTime)
        obj.AddParameter("SUBMISSION_BY", SUBMISSION_BY, DataRequest.datatype.VarChar)
        obj.AddParameter("DOC_DATETIME", DOC_DATETIME, DataRequest.datatype.DateTime)
        obj.AddParameter("DOC_STATUS_BY", DOC_STATUS_BY, DataRequest.datatype.VarChar)
        obj.AddParameter("SERVICE_DONE", SERVICE_DONE, DataRequest.datatype.DateTime)
        obj.RequestTransactional = False

        ' When Ret_DocNo is False the result is the helper's ExecuteNonQuery value. When it is
        ' True, the result is the scalar the procedure returns, converted to Integer on
        ' assignment.
        If Ret_DocNo = False Then
            iRecordAffected = _Helper.ExecuteNonQuery(obj)
        Else
            ' The late-bound scalar converts implicitly, so a null or non-numeric value throws at
            ' this assignment.
            iRecordAffected = _Helper.ExecuteScalar(obj)
        End If

        Return iRecordAffected

    End Function

    Public Function Insert_MMDocBLOB(ByVal DOC_NO As Integer, ByVal BLOB() As Byte) As Integer

        Dim obj As New DataRequest(_Provider)
        obj.RequestCommand = "INS_MMDOCBLOB"
        obj.RequestCommandType = CommandType.StoredProcedure
        obj.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.Number)
        obj.AddParameter("DOC_BLOB", BLOB, DataRequest.datatype.Blob)
        obj.RequestTransactional = False

        Return _Helper.ExecuteNonQuery(obj)

    End Function

    ''' <summary>
    ''' True selects INS_SYNOPSIS and False selects UPD_SYNOPSIS. Only DOC_NO and the synopsis text
    ''' are sent, and the helper's return value is discarded.
    ''' </summary>
    Public Sub InsertTextForSynopsis(ByVal DOC_NO As Integer, _
                                     ByVal Synopsis As String, _
                                     ByVal Blob As Object, _
                                     ByVal CheckSynopsisExists As Boolean)

        Dim obj As New DataRequest(_Provider)
        If CheckSynopsisExists = True Then
            obj.RequestCommand = "INS_SYNOPSIS"
        Else
            obj.RequestCommand = "UPD_SYNOPSIS"
        End If


        obj.RequestCommandType = CommandType.StoredProcedure
        obj.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.Number)
        obj.AddParameter("DOC_TEXT", Synopsis, DataRequest.datatype.Text)
        _Helper.ExecuteNonQuery(obj)

    End Sub

    ''' <summary>
    ''' Builds an insert when the document has no BLOB row yet and an update otherwise, then only
    ''' appends the request to RequestObjList. The caller must supply an existing list and run the
    ''' queued requests later.
    ''' </summary>
    Public Sub UpdateMMDocBlobForCheckIn(ByVal DOC_NO As Integer, _
                                         ByVal DOC_BLOB() As Byte, _
                                         ByVal DocumentInMMDocBlob As Boolean, _
                                         ByRef RequestObjList As ArrayList)

        Dim obj As New DataRequest(_Provider)
        If DocumentInMMDocBlob = False Then
            obj.RequestCommand = "INS_MMDOCBLOB"
        Else
            obj.RequestCommand = "UPD_MMDOCBLOB"
        End If

        obj.RequestCommandType = CommandType.StoredProcedure
        obj.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.Number)
        obj.AddParameter("DOC_BLOB", DOC_BLOB, DataRequest.datatype.Blob)
        RequestObjList.Add(obj)

    End Sub

    Public Function GetDocNoForDocument() As Integer

        Dim DOC_NO As Integer
        Dim dtDocHist As New DataTable

        Dim obj As New DataRequest(_Provider)
        obj.RequestCommand = "SELECT @@IDENTITY AS DOCNO FROM MMDOCUMENT"
        obj.RequestCommandType = CommandType.Text
        obj.RequestTransactional = False

        dtDocHist = _Helper.ExecuteDataTable(obj)
        If Not (dtDocHist Is Nothing) AndAlso dtDocHist.Rows.Count > 0 Then
            DOC_NO = dtDocHist.Rows(0).Item("DOCNO")
        Else
            DOC_NO = 0
        End If
        Return DOC_NO
    End Function

    Public Function Insert_MMDOCHIST(ByVal DOC_NO As Integer, _
                                      ByVal VERSION As String, _
                                      ByVal DOC_REF As String, _
                                      ByVal DOC_DESC As String, _
                                      ByVal DOC_TYPE As Integer, _
                                      ByVal CREATE_DATE As DateTime, _
                                      ByVal CREATED_BY As String, _
                                      ByVal SUBMISSION_URL As String, _
                                      ByVal SUBMISSION_DATE As DateTime, _
                                      ByVal SUBMISSION_BY As String, _
                                      ByVal NODE_NUM As Integer, _
                                      ByVal BLOB As BitArray) As Integer

        Dim obj As New DataRequest(_Provider)
        obj.RequestCommand = "INS_MMDOCHIST"
        obj.RequestCommandType = CommandType.StoredProcedure
        obj.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.Number)
        obj.AddParameter("VERSION", VERSION, DataRequest.datatype.VarChar)
        obj.AddParameter("DOC_REF", DOC_REF, DataRequest.datatype.VarChar)
        obj.AddParameter("DOC_DESC", DOC_DESC, DataRequest.datatype.VarChar)
        obj.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.Number)
        obj.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.DateTime)
        ' The parameter name here is CREATE_BY, and it must match the INS_MMDOCHIST procedure's
        ' own name.
        obj.AddParameter("CREATE_BY", CREATED_BY, DataRequest.datatype.VarChar)
        obj.AddParameter("SUBMISSION_URL", SUBMISSION_URL, DataRequest.datatype.VarChar)
        obj.AddParameter("SUBMISSION_DATE", SUBMISSION_DATE, DataRequest.datatype.DateTime)
        obj.AddParameter("SUBMISSION_BY", SUBMISSION_BY, DataRequest.datatype.VarChar)
        obj.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Number)
        Dim BlobBytes() As Byte = Nothing
        If Not (BLOB Is Nothing) Then
            ' Sizes the array to hold every bit, rounding up: 10 bits give (10 + 7) \ 8 = 2 bytes,
            ' indexes 0 and 1. CopyTo then packs eight bits per byte with the lowest index in the
            ' low bit. A Nothing BitArray sends Nothing as DOC_BLOB.
            ReDim BlobBytes((BLOB.Length + 7) \ 8 - 1)
            BLOB.CopyTo(BlobBytes, 0)
        End If
        obj.AddParameter("DOC_BLOB", BlobBytes, DataRequest.datatype.Blob)
        obj.RequestTransactional = False

        Return _Helper.ExecuteNonQuery(obj)

    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls
#End Region

End Class
