' Reads and writes document records attached to table data, and manages temporary image files on
' disk. The constructor chooses an Oracle or SQL Server helper from the provider name, and every
' method then builds a DataRequest for that provider. Most lookups and the insert go through
' stored procedures with named parameters. The synopsis and image lookups instead concatenate an
' integer document number into SQL text. Images come back as an open data reader holding the
' submission URL and blob.
Option Explicit On

Imports MM_Oracle_DBConnection
Imports ValtaNix
Imports PrivaNor
Imports System.Drawing
Imports System.IO

Public Class DocumentData : Implements IDisposable
    Dim _Helper As Object
    Dim _Provider As String
    Private disposedValue As Boolean = False

    Public Sub New(ByVal Provider As String, ByVal connection As String)
        Select Case Provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New OracleDataHelper
                _Helper.ConnectionString = connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New SQLDataHelper
                _Helper.ConnectionString = connection
        End Select
    End Sub

    ''' <summary>
    ''' Returns True only when the procedure returns a table with at least one row. A Nothing result
    ''' or an empty table gives False.
    ''' </summary>
    Public Function TableHasActiveDocClass(ByVal TABLENO As Integer, Optional ByVal CLASS_ACTIVE As String = "Y") As Boolean
        Dim Result As Boolean = False
        Dim Dt As DataTable = Nothing
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_ACTV_TABLEDOCCLASS_FOR_TBL"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TABLENO", TABLENO, DataRequest.datatype.Int)
        objRequest.AddParameter("CLASS_ACTIVE", CLASS_ACTIVE, DataRequest.datatype.Str)
        Dt = CType(_Helper.ExecuteDataTable(objRequest), DataTable)
        If IsNothing(Dt) = False Then
            If Dt.Rows.Count > 0 Then
                Result = True
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' TABLENO is passed as a string here, though other methods use an integer. The count is read
    ''' from the first row's DOCCOUNT column, so the procedure is expected to return at least one
    ''' row. A Nothing table makes the function return 0.
    ''' </summary>
    Public Function GetDocCountForTable(ByVal TABLENO As String, ByVal ID As String, ByVal TIMEPERIOD As String) As Integer
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_DOCCOUNT_FOR_TABLE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TABLENO", TABLENO, DataRequest.datatype.Str)
        objRequest.AddParameter("TIMEPERIOD", TIMEPERIOD, DataRequest.datatype.Str)
        objRequest.AddParameter("ID", ID, DataRequest.datatype.Str)
        Dim Dt As DataTable = CType(_Helper.ExecuteDataTable(objRequest), DataTable)
        If IsNothing(Dt) = False Then
            Return CInt(Dt.Rows(0).Item("DOCCOUNT"))
        End If
    End Function

    ''' <summary>
    ''' Calls the same procedure as TableHasActiveDocClass with the active flag fixed to "Y", but
    ''' returns the table itself. The result may be Nothing.
    ''' </summary>
    Public Function GET_ALL_ACTIVE_DOCCLASS_FOR_TABLE(ByVal TABLENO As Integer) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_ACTV_TABLEDOCCLASS_FOR_TBL"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TABLENO", TABLENO, DataRequest.datatype.Int)
        objRequest.AddParameter("CLASS_ACTIVE", "Y", DataRequest.datatype.Str)
        Return CType(_Helper.ExecuteDataTable(objRequest), DataTable)
    End Function

    Public Function INS_DOCUMENT_FOR_DATA( _
        ByVal TABLENO As String, _
        ByVal ID As String, _
        ByVal TIMEPERIOD As String, _
        ByVal DATADOCCLASS As String, _
        ByVal DOC_DESC As String, _
        ByVal DOC_TYPE As Integer, _
        ByVal DOC_REF As String, _
        ByVal SUBMISSION_URL As String, _
        ByVal SUBMISSION_BY As String, _
        ByVal NODE_NUM As Integer, _
        ByVal Version As String, _
        Optional ByVal Synopsis As String = "") As Integer

        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "INS_DOCUMENT_FOR_DATA"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TABLENO", TABLENO, DataRequest.datatype.Str)
        objRequest.AddParameter("ID", ID, DataRequest.datatype.Str)
        objRequest.AddParameter("TIMEPERIOD", TIMEPERIOD, DataRequest.datatype.Str)
        objRequest.AddParameter("DATADOCCLASS", DATADOCCLASS, DataRequest.datatype.Str)
        objRequest.AddParameter("DOC_DESC", DOC_DESC, DataRequest.datatype.Str)
        objRequest.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.Int)
        objRequest.AddParameter("DOC_REF", DOC_REF, DataRequest.datatype.Str)
        objRequest.AddParameter("SUBMISSION_URL", SUBMISSION_URL, DataRequest.datatype.Long)
        ' The submission time is taken from the server clock when this method runs, not from the
        ' caller.
        objRequest.AddParameter("SUBMISSION_DATE", Now(), DataRequest.datatype.DateAndOrTime)
        objRequest.AddParameter("SUBMISSION_BY", SUBMISSION_BY, DataRequest.datatype.Str)
        ' New documents are always inserted with status "I".
        objRequest.AddParameter("DOC_STATUS", "I", DataRequest.datatype.Str)
        objRequest.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Int)
        objRequest.AddParameter("VERSION", Version, DataRequest.datatype.Str)

        ' SYNOPSIS is sent only when it has non-space text. An all-blank synopsis is left out, as
        ' if never given.
        If Synopsis.Trim.Length > 0 Then
            objRequest.AddParameter("SYNOPSIS", Synopsis, DataRequest.datatype.Str)
        End If

        ' Returns the DOCNO column read back from the procedure's result, which is taken to be the
        ' new document number.
        Return _Helper.ExecuteAndReadInteger(objRequest, "DOCNO")
    End Function

    ''' <summary>
    ''' Uses the same procedure as GetDocCountForTable, but adds a DATADOCCLASS parameter and
    ''' returns the whole table instead of a single count.
    ''' </summary>
    Public Function GET_DOCUMENT_FOR_DATA(ByVal TABLENO As String, ByVal TABID As String, ByVal TIMEPERIOD As String, ByVal DATADOCCLASS As String) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_DOCCOUNT_FOR_TABLE"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TABLENO", TABLENO, DataRequest.datatype.Str)
        objRequest.AddParameter("ID", TABID, DataRequest.datatype.Str)
        objRequest.AddParameter("TIMEPERIOD", TIMEPERIOD, DataRequest.datatype.Str)
        objRequest.AddParameter("DATADOCCLASS", DATADOCCLASS, DataRequest.datatype.Str)
        Return CType(_Helper.ExecuteDataTable(objRequest), DataTable)
    End Function

    ''' <summary>
    ''' Falls back to "No Synopsis" in four cases: no table, no row, a DBNull value, or an empty
    ''' string. Callers therefore never receive an empty synopsis.
    ''' </summary>
    Public Function GET_DOC_SYNOPSIS_TAB(ByVal DOCNo As Integer) As String
        Dim DTSynop As DataTable
        Dim SynopStr As String = "No Synopsis"
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SELECT SYNOPSIS FROM MMDocument WHERE DOC_NO = " & DOCNo
        objRequest.RequestCommandType = CommandType.Text
        DTSynop = CType(_Helper.ExecuteDataTable(objRequest), DataTable)
        If Not DTSynop Is Nothing Then
            If DTSynop.Rows.Count > 0 Then
                If Not IsDBNull(DTSynop.Rows(0).Item("SYNOPSIS")) Then
                    SynopStr = DTSynop.Rows(0).Item("SYNOPSIS").ToString
                    If SynopStr = "" Then SynopStr = "No Synopsis"
                End If
            End If
        End If
        Return SynopStr
    End Function

    Public Function GET_SINGLE_DOC_FOR_DATA(ByVal TABLENO As String, ByVal TABID As String, ByVal TIMEPERIOD As String) As DataTable
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "SEL_DOC_FOR_DATA"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        objRequest.AddParameter("TABLENO", TABLENO, DataRequest.datatype.Str)
        objRequest.AddParameter("ID", TABID, DataRequest.datatype.Str)
        objRequest.AddParameter("TIMEPERIOD", TIMEPERIOD, DataRequest.datatype.Str)
        Return CType(_Helper.ExecuteDataTable(objRequest), DataTable)
    End Function

    Public Function RemoveExistingImage(ByVal FileName As String, ByVal Extn As String) As Boolean
        Try
            ' Extn must include its dot. For example, FileName "12" and Extn ".jpg" target
            ' ajaxpro\temp\12.jpg under the application base directory.
            Dim FullFileName As String = AppDomain.CurrentDomain.BaseDirectory & "ajaxpro\temp\" & FileName & Extn
            If IO.File.Exists(FullFileName) = True Then
                System.IO.File.Delete(FullFileName)
                Return True
            Else
                ' A missing file also counts as success. False comes back only when the existence
                ' check or the delete throws.
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Joins MMDocument to mmdocblob on doc_no and returns the reader unread. The caller owns it
    ''' and must close it. Any failure while building or running the request returns Nothing.
    ''' </summary>
    Public Function GetImageFromDB(ByVal DocNo As Integer) As IDataReader
        Dim images As Image = Nothing
        Try
            Dim objRequest As New DataRequest(_Provider)
            objRequest.RequestCommand = "select SUBMISSION_URL, DOC_BLOB from MMDocument md, mmdocblob mbl where md.doc_no = mbl.doc_no and md.doc_no = " & DocNo
            objRequest.RequestCommandType = CommandType.Text
            Return CType(_Helper.ExecuteReader(objRequest), IDataReader)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Only sets the flag and suppresses finalization. The helper is not released here.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        disposedValue = True
        GC.SuppressFinalize(Me)
    End Sub

End Class
