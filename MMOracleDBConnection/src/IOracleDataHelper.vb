' Declares the contract for a data helper: a connection string plus methods that each run a
' DataRequest and return the result as a DataSet, DataTable, reader, integer, or one named field
' read as string, integer or boolean.
Imports System.Data
Imports System.Collections
Imports PrivaNor

Public Interface IOracleDataHelper
    Property ConnectionString() As String

    Function TestConnectionString(ByVal connString As String) As Boolean

    Function ExecuteDataSet(ByVal request As DataRequest) As DataSet

    Function ExecuteDataTable(ByVal request As DataRequest) As DataTable

    Function ExecuteReader(ByVal request As DataRequest) As IDataReader

    ''' <summary>
    ''' The scalar result is typed Integer, so this contract offers no other scalar type.
    ''' </summary>
    Function ExecuteScalar(ByVal request As DataRequest) As Integer

    Function ExecuteNonQuery(ByVal request As DataRequest) As Integer

    Function ExecuteAndReadString(ByVal request As DataRequest, ByVal fieldName As String) As String

    Function ExecuteAndReadInteger(ByVal request As DataRequest, ByVal fieldName As String) As Integer

    Function ExecuteAndReadBoolean(ByVal request As DataRequest, ByVal fieldName As String) As Boolean

    Function ExecuteNonQueryMultiInstance(ByVal request As DataRequest) As Integer

    ''' <summary>
    ''' Takes an untyped ArrayList rather than a DataRequest, so the element type is not checked at
    ''' compile time.
    ''' </summary>
    Function ExecuteNonQueryTransactional(ByVal request As ArrayList) As Integer

End Interface
