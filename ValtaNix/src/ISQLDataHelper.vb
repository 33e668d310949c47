Imports System.Data
Imports System.Data.SqlClient
Imports PrivaNor


''' <summary>
''' Shared contract for running stored-procedure requests; callers depend only on these members, so
''' any helper that implements them can be used in its place.
''' </summary>
Public Interface ISQLDataHelper

    Property ConnectionString() As String

    ''' <summary>
    ''' Takes the string as an argument rather than reading ConnectionString, so a candidate can be
    ''' checked before it is assigned.
    ''' </summary>
    Function TestConnectionString(ByVal connString As String) As Boolean

    ' Execute a stored procedure, taking in a command object and paramaters, return a dataset
    Function ExecuteDataSet(ByVal request As DataRequest) As DataSet

    ' Execute a stored procedure, taking in a command object and paramaters, return a datatable
    Function ExecuteDataTable(ByVal request As DataRequest) As DataTable

    ' Execute a stored procedure, taking in a command object and paramaters, return a dataReader
    Function ExecuteReader(ByVal request As DataRequest) As IDataReader

    ' Execute a stored procedure, taking in a command object and paramaters, return a number
    Function ExecuteScalar(ByVal request As DataRequest) As Integer

    ' Execute a storpro without return
    Function ExecuteNonQuery(ByVal request As DataRequest) As Integer

    'Execute a storpro without return but for several instances
    Function ExecuteNonQueryMultiInstance(ByVal request As DataRequest) As Integer

    'Execute a storpro without return for several instances into a transaction
    Function ExecuteNonQueryTransactional(ByVal TransactionItems As ArrayList) As Integer

    ''' <summary>
    ''' Returns the value of the named field; the Integer and Boolean variants below do the same for
    ''' other types.
    ''' </summary>
    Function ExecuteAndReadString(ByVal request As DataRequest, ByVal fieldName As String) As String

    Function ExecuteAndReadInteger(ByVal request As DataRequest, ByVal fieldName As String) As Integer

    Function ExecuteAndReadBoolean(ByVal request As DataRequest, ByVal fieldName As String) As Boolean

End Interface
