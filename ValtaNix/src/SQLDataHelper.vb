Imports System.Data.SqlClient
Imports PrivaNor
Imports MM_Exceptions

Public NotInheritable Class SQLDataHelper
    Implements ISQLDataHelper
#Region "Declaration"
    'Publix Variables
    Private SqlConnectionString As String

    'Private Variables
    Private Connection As SqlConnection
    ''' <summary>
    ''' Every Execute method assigns these fields, and ExecuteNonQueryMultiInstance relies on them
    ''' keeping the command, connection and transaction between calls, so calls on one instance must
    ''' not overlap.
    ''' </summary>
    Private Command As SqlCommand
    Private Transaction As SqlTransaction

#End Region

#Region "Properties"
    ''' <summary>
    ''' Connection String
    ''' </summary>
    Public Property ConnectionString() As String Implements ISQLDataHelper.ConnectionString
        Set(ByVal value As String)
            SqlConnectionString = value
        End Set
        Get
            Return SqlConnectionString
        End Get
    End Property

#End Region

#Region "Methods"
    Public Function TestConnectionString(ByVal ConnString As String) As Boolean Implements ISQLDataHelper.TestConnectionString
        'To test is the string is a correct one in order to start a connection.
        'In case of failure, exceptions are expeted

        Dim BoolTest As Boolean = False
        ' A malformed string throws from the constructor, outside the Try, so it reaches the
        ' caller instead of returning False. Only a SqlException from Open is turned into False.
        Dim TestConn As New SqlConnection(ConnString)

        Try
            'Open the connection
            TestConn.Open()
            BoolTest = True
        Catch Ex As SqlException
            BoolTest = False
            Error_.WriteErrorLog(Ex, Nothing) 'error log
        Finally
            TestConn.Close()
            TestConn.Dispose()
        End Try
        Return BoolTest
    End Function

    ''' <summary>
    ''' Maps the request's parameter type to a SqlDbType. When no case matches, the function returns
    ''' the default SqlDbType value, 0, which is BigInt.
    ''' </summary>
    Private Function CheckDatatype(ByVal dtype As Object) As SqlDbType
        'compare values
        Select Case dtype
            Case dtype._Integer
                Return SqlDbType.Int
            Case dtype._Clob_Text
                Return SqlDbType.Text
            Case dtype._BLob_Image
                Return SqlDbType.Binary
            Case dtype._varchar
                Return SqlDbType.VarChar
            Case dtype._Date
                Return SqlDbType.DateTime
            Case dtype._Char
                Return SqlDbType.Char
            Case dtype._nvarchar
                Return SqlDbType.NVarChar
        End Select
    End Function

    ''' <summary>
    ''' Returns a typed SQL null so that a missing value is sent as NULL with a type the parameter
    ''' can infer. Any type not listed falls back to a string null.
    ''' </summary>
    Private Function EmptyDataValue(ByVal dtype As Object) As Object
        Select Case dtype
            Case dtype._Integer
                Return SqlTypes.SqlInt32.Null
            Case dtype._Clob_Text
                Return SqlTypes.SqlString.Null
            Case dtype._BLob_Image
                Return SqlTypes.SqlBinary.Null
            Case dtype._varchar
                Return SqlTypes.SqlString.Null
            Case dtype._Date
                Return SqlTypes.SqlDateTime.Null
            Case dtype._Char
                Return SqlTypes.SqlChars.Null
            Case dtype._nvarchar
                Return SqlTypes.SqlString.Null
        End Select

        Return SqlTypes.SqlString.Null
    End Function

    ''' <summary>
    ''' On failure the exception is logged and stored in request.RequestException, and the DataSet
    ''' is returned empty or partly filled. Callers must check RequestException rather than expect
    ''' Nothing.
    ''' </summary>
    Public Function ExecuteDataSet(ByVal request As DataRequest) As DataSet Implements ISQLDataHelper.ExecuteDataSet
        'creat a new instance of the dataset
        Dim Dataset As New DataSet
        Dim Adapter As SqlDataAdapter = Nothing
        Try
            'set up the new connection 
            Connection = New SqlConnection
            'set up the command object
            Command = New SqlCommand

            'set the connection string
            Connection.ConnectionString = ConnectionString

            'open the connection
            Connection.Open()

            'set the comman'd acttions
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            'check to see if parameter as been detected
            If request.RequestParameters.Count > 0 Then
                For Each item As DataRequest.Parameter In request.RequestParameters
                    If item.ParamValue Is Nothing Then
                        ' The SqlDbType from CheckDatatype is only the initial value and is
                        ' replaced at once through .Value, so the parameter's type is inferred
                        ' from the value finally assigned. A Nothing value becomes the typed SQL
                        ' null from EmptyDataValue.
                        Command.Parameters.AddWithValue(item.ParamName, CheckDatatype(item.ParamType)).Value = EmptyDataValue(item.ParamType)
                    Else
                        Command.Parameters.AddWithValue(item.ParamName, CheckDatatype(item.ParamType)).Value = item.ParamValue
                    End If
                Next
            End If

            'Now set up a new data adapter using the existing command object as the selectcommand
            Adapter = New SqlDataAdapter(Command)

            'Fill the dataset
            Adapter.Fill(Dataset)

        Catch ex As SqlException
            request.RequestException = ex
            Error_.WriteErrorLog(ex, request)
        Catch ex As Exception
            request.RequestException = ex
            Error_.WriteErrorLog(ex, request)
        Finally
            'close and dispose of objects
            If Connection.State = ConnectionState.Open Then
                Connection.Close()
            End If
            Command.Dispose()
            If Adapter IsNot Nothing Then
                Adapter.Dispose()
            End If
            Connection.Dispose()
        End Try

        Return Dataset
    End Function

    ''' <summary>
    ''' Failures behave as in ExecuteDataSet: the table comes back empty or partly filled, with
    ''' RequestException set.
    ''' </summary>
    Public Function ExecuteDataTable(ByVal request As DataRequest) As DataTable Implements ISQLDataHelper.ExecuteDataTable
        'create a new instance of the data table
        Dim RequestDataTable As New DataTable
        Dim RequestAdapter As SqlDataAdapter = Nothing
        Try
            'set up the new connection
            Connection = New SqlConnection
            'set up the command object
            Command = New SqlCommand

            'set the connection string
            Connection.ConnectionString = ConnectionString
            'open the connection
            Connection.Open()

            'set the command actions
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            'check to see if parameter as been detected
            If request.RequestParameters.Count > 0 Then
                For Each item As DataRequest.Parameter In request.RequestParameters
                    If item.ParamValue Is Nothing Then
                        Command.Parameters.AddWithValue(item.ParamName, CheckDatatype(item.ParamType)).Value = EmptyDataValue(item.ParamType)
                    Else
                        Command.Parameters.AddWithValue(item.ParamName, CheckDatatype(item.ParamType)).Value = item.ParamValue
                    End If
                Next
            End If

            'N.B: 06/10/2011 - make sure always to call dispose() or close() methods for non-managed resources ---

            'now set up a new data adapter using the existing command object as the selecCommand()
            RequestAdapter = New SqlDataAdapter(Command)
            'fill the table with data
            RequestAdapter.Fill(RequestDataTable)

        Catch ex As SqlException
            request.RequestException = ex
            Error_.WriteErrorLog(ex, request)
        Catch ex As Exception
            request.RequestException = ex
            Error_.WriteErrorLog(ex, request)
        Finally
            'close and dispose of objects
            If Connection.State = ConnectionState.Open Then
                Connection.Close()
            End If
            Command.Dispose()
            If RequestAdapter IsNot Nothing Then
                RequestAdapter.Dispose()
            End If
            Connection.Dispose()
        End Try

        Return RequestDataTable
    End Function

    ''' <summary>
    ''' On success the reader is returned with its connection still open, and the connection and
    ''' command are closed here only on failure, when Nothing is returned. The next call on this
    ''' instance replaces the Connection and Command fields.
    ''' </summary>
    Public Function ExecuteReader(ByVal request As DataRequest) As IDataReader Implements ISQLDataHelper.ExecuteReader
        'create a new instance of a data reader
        Dim RequestReader As SqlDataReader = Nothing

        Try
            'set up the new connection
            Connection = New SqlConnection
            'set up a command object
            Command = New SqlCommand

            'set the connection string
            Connection.ConnectionString = ConnectionString
            'open the connection
            Connection.Open()

            'set the command actions
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            'check to see if parameter as been detected
            If request.RequestParameters.Count > 0 Then
                For Each Item As DataRequest.Parameter In request.RequestParameters
                    If Item.ParamValue Is Nothing Then
                        Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = EmptyDataValue(Item.ParamType)
                    Else
                        Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = Item.ParamValue
                    End If
                Next
            End If

            'Now execute the reader using the command object
            RequestReader = Command.ExecuteReader(CommandBehavior.CloseConnection)
        Catch ex As SqlException
            request.RequestException = ex
            If Not (Connection.State = ConnectionState.Closed) Then
                Connection.Close()
            End If
            Command.Dispose()
            Connection.Dispose()

            Error_.WriteErrorLog(ex, request)

        Catch ex As Exception
            request.RequestException = ex
            If Not (Connection.State = ConnectionState.Closed) Then
                Connection.Close()
            End If
            Command.Dispose()
            Connection.Dispose()

            Error_.WriteErrorLog(ex, request)
        End Try

        Return RequestReader
    End Function

    Public Function ExecuteAndReadString(ByVal request As DataRequest, ByVal fieldName As String) As String Implements ISQLDataHelper.ExecuteAndReadString
        'create a new instance of a data reader
        Dim RequestReader As SqlDataReader
        ' Only the first row is read. The result stays "" when there is no row, the field is
        ' DBNull, the field name is not in the result, or the call fails, so check
        ' request.RequestException to tell a failure apart.
        Dim fieldValue As String = ""
        Try
            'set up the new connection
            Connection = New SqlConnection
            'set up a command object
            Command = New SqlCommand

            'set the connection string
            Connection.ConnectionString = ConnectionString
            'open the connection
            Connection.Open()

            'set the command actions
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            'check to see if parameter as been detected
            If request.RequestParameters.Count > 0 Then
                For Each Item As DataRequest.Parameter In request.RequestParameters
                    If Item.ParamValue Is Nothing Then
                        Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = EmptyDataValue(Item.ParamType)
                    Else
                        Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = Item.ParamValue
                    End If
                Next
            End If

            'Now execute the reader using the command object
            RequestReader = Command.ExecuteReader()

            'Check and read data
            If RequestReader.Read Then
                'get value
                fieldValue = IIf(IsDBNull(RequestReader.Item(fieldName)), "", RequestReader.Item(fieldName))
            End If
            'close the reader
            RequestReader.Close()

        Catch ex As SqlException
            request.RequestException = ex
            Error_.WriteErrorLog(ex, request)
        Catch ex As Exception
            request.RequestException = ex
            Error_.WriteErrorLog(ex, request)
        Finally
            'close and dispose of objects
            If Not (Connection.State = ConnectionState.Closed) Then
                Connection.Close()
            End If
            Command.Dispose()
            Connection.Dispose()
            RequestReader = Nothing
        End Try

        Return fieldValue
    End Function

    Public Function ExecuteAndReadInteger(ByVal request As DataRequest, ByVal fieldName As String) As Integer Implements ISQLDataHelper.ExecuteAndReadInteger
        'create a new instance of a data reader
        Dim RequestReader As SqlDataReader
        ' -1 means no row or a failure. A DBNull field fails the Integer conversion and is handled
        ' as a failure, giving -1 with RequestException set.
        Dim fieldValue As Integer = -1
        Try
            'set up the new connection
            Connection = New SqlConnection
            'set up a command object
            Command = New SqlCommand

            'set the connection string
            Connection.ConnectionString = ConnectionString
            'open the connection
            Connection.Open()

            'set the command actions
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            'check to see if parameter as been detected
            If request.RequestParameters.Count > 0 Then
                For Each Item As DataRequest.Parameter In request.RequestParameters
                    If Item.ParamValue Is Nothing Then
                        Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = EmptyDataValue(Item.ParamType)
                    Else
                        Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = Item.ParamValue
                    End If
                Next
            End If

            'Now execute the reader using the command object
            RequestReader = Command.ExecuteReader()

            'Check and read data
            If RequestReader.Read Then
                'get value
                fieldValue = RequestReader.Item(fieldName)
            End If
            'close the reader
            RequestReader.Close()

        Catch ex As SqlException
            request.RequestException = ex
            Error_.WriteErrorLog(ex, request)
        Catch ex As Exception
            request.RequestException = ex
            Error_.WriteErrorLog(ex, request)
        Finally
            'close and dispose of objects
            If Not (Connection.State = ConnectionState.Closed) Then
                Connection.Close()
            End If
            Command.Dispose()
            Connection.Dispose()
            RequestReader = Nothing
        End Try

        Return fieldValue
    End Function

    Public Function ExecuteAndReadBoolean(ByVal request As DataRequest, ByVal fieldName As String) As Boolean Implements ISQLDataHelper.ExecuteAndReadBoolean
        'create a new instance of a data reader
        Dim RequestReader As SqlDataReader
        Dim blValue As Boolean
        Try
            'set up the new connection
            Connection = New SqlConnection
            'set up a command object
            Command = New SqlCommand

            'set the connection string
            Connection.ConnectionString = ConnectionString
            'open the connection
            Connection.Open()

            'set the command actions
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            'check to see if parameter as been detected
            If request.RequestParameters.Count > 0 Then
                For Each Item As DataRequest.Parameter In request.RequestParameters
                    If Item.ParamValue Is Nothing Then
                        Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = EmptyDataValue(Item.ParamType)
                    Else
                        Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = Item.ParamValue
                    End If
                Next
            End If

            'Now execute the reader using the command object
            RequestReader = Command.ExecuteReader()

            'Check and read data
            If RequestReader.Read Then
                'get value
                blValue = RequestReader.Item(fieldName)
            Else
                ' No row returns True, while a failure before a value is read leaves the default
                ' False, so False can mean either a stored False or an error.
                blValue = True
            End If
            'close the reader
            RequestReader.Close()

        Catch ex As SqlException
            request.RequestException = ex
            Error_.WriteErrorLog(ex, request)
        Catch ex As Exception
            request.RequestException = ex
            Error_.WriteErrorLog(ex, request)
        Finally
            'close and dispose of objects
            If Not (Connection.State = ConnectionState.Closed) Then
                Connection.Close()
            End If
            Command.Dispose()
            Connection.Dispose()
            RequestReader = Nothing
        End Try

        Return blValue
    End Function

    Public Function ExecuteNonQuery(ByVal request As DataRequest) As Integer Implements ISQLDataHelper.ExecuteNonQuery
        'create a new instance of a integer with a value
        Dim RequestTransaction As SqlTransaction
        ' SqlCommand.ExecuteNonQuery also returns -1 for statements that report no row count, so
        ' -1 here does not by itself mean failure.
        Dim rowsAffected As Integer
        Try
            'set up the new connection
            Connection = New SqlConnection
            'set up a new command object
            Command = New SqlCommand

            'set the connection string
            Connection.ConnectionString = ConnectionString
            'open the connection
            Connection.Open()

            'set the command actions
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            'check to see if parameter as been detected
            If request.RequestParameters.Count > 0 Then
                For Each Item As DataRequest.Parameter In request.RequestParameters
                    If Item.ParamValue Is Nothing Then
                        Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = EmptyDataValue(Item.ParamType)
                    Else
                        Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = Item.ParamValue
                    End If
                Next
            End If

            ' The transaction begins after the parameters are built and covers this one command
            ' only.
            If request.RequestTransactional Then
                ''create a new instance of the transaction object
                RequestTransaction = Connection.BeginTransaction
                ' A command on a connection with a pending local transaction must have Transaction
                ' set, or SqlClient throws when it executes.
                Command.Transaction = RequestTransaction

            End If

            'execute the command
            rowsAffected = Command.ExecuteNonQuery()

            If request.RequestTransactional Then
                'commit the trans
                RequestTransaction.Commit()
            End If

        Catch ex As SqlException
            ' This branch logs, sets request.RequestException and rolls back. The rollback runs
            ' only if a transaction was begun.
            request.RequestException = ex
            Error_.WriteErrorLog(ex, request)
            If request.RequestTransactional AndAlso RequestTransaction IsNot Nothing Then
                RequestTransaction.Rollback()
            End If
            rowsAffected = -1
        Catch ex As Exception
            request.RequestException = ex

            If request.RequestTransactional AndAlso RequestTransaction IsNot Nothing Then
                RequestTransaction.Rollback()
            End If
            rowsAffected = -1

            Error_.WriteErrorLog(ex, request)
        Finally
            'close and dispose of objects
            If Not (Connection.State = ConnectionState.Closed) Then
                Connection.Close()
            End If
            Command.Dispose()
            Connection.Dispose()
        End Try

        Return rowsAffected
    End Function

    Public Function ExecuteScalar(ByVal request As DataRequest) As Integer Implements ISQLDataHelper.ExecuteScalar
        'create a new instance of a integer with a value
        Dim RequestTransaction As SqlTransaction
        ' Holds the first column of the first row converted to Integer. No row gives 0, and a
        ' DBNull value fails the conversion and gives -1.
        Dim intIdentityValue As Integer
        Try
            'set up the new connection
            Connection = New SqlConnection
            'set up a new command object
            Command = New SqlCommand

            'set the connection string
            Connection.ConnectionString = ConnectionString
            'open the connection
            Connection.Open()

            'set the command actions
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            'check to see if parameter as been detected
            If request.RequestParameters.Count > 0 Then
                For Each Item As DataRequest.Parameter In request.RequestParameters
                    If Item.ParamValue Is Nothing Then
                        Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = EmptyDataValue(Item.ParamType)
                    Else
                        Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = Item.ParamValue
                    End If
                Next
            End If

            If request.RequestTransactional Then
                ''create a new instance of the transaction object
                RequestTransaction = Connection.BeginTransaction
                Command.Transaction = RequestTransaction
            End If

            'execute the command
            intIdentityValue = CType(Command.ExecuteScalar, Integer)

            If request.RequestTransactional Then
                'commit the trans
                RequestTransaction.Commit()
            End If

        Catch ex As SqlException
            ' As in ExecuteNonQuery, RequestException is set in this branch.
            request.RequestException = ex
            Error_.WriteErrorLog(ex, request)
            If request.RequestTransactional AndAlso RequestTransaction IsNot Nothing Then
                RequestTransaction.Rollback()
            End If
            intIdentityValue = -1
        Catch ex As Exception
            request.RequestException = ex

            If request.RequestTransactional AndAlso RequestTransaction IsNot Nothing Then
                RequestTransaction.Rollback()
            End If
            intIdentityValue = -1
            Error_.WriteErrorLog(ex, request)
        Finally
            'close and dispose of objects
            If Not (Connection.State = ConnectionState.Closed) Then
                Connection.Close()
            End If
            Command.Dispose()
            Connection.Dispose()
        End Try

        Return intIdentityValue
    End Function
    ''' <summary>
    ''' this is a function to support multiple command
    ''' when using this function, never forget to dispose the objects.
    ''' </summary>
    Public Function ExecuteNonQueryMultiInstance(ByVal request As DataRequest) As Integer Implements ISQLDataHelper.ExecuteNonQueryMultiInstance
        'create a new instance of a integer with a value
        Dim intIdentityValue As Integer
        Try
            ' Only a call with both RequestTransactional and RequestTransBegin creates the
            ' connection, command and transaction. Every later call in the sequence reuses the
            ' Command field and the connection and transaction attached to it, so nothing else may
            ' replace those fields in between.
            If request.RequestTransactional And request.RequestTransBegin Then
                'set up the new connection
                Connection = New SqlConnection
                'set up a new command object
                Command = New SqlCommand

                'set the connection string
                Connection.ConnectionString = ConnectionString
                'open the connection
                Connection.Open()

                Command.Connection = Connection

                ''create a new instance of the transaction object
                Transaction = Connection.BeginTransaction
                Command.Transaction = Transaction

            End If

            'set the command actions
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            'check to see if parameter as been detected
            Command.Parameters.Clear()
            If request.RequestParameters.Count > 0 Then
                ' Command.Parameters is cleared before each call, so parameters added by earlier
                ' requests in the same sequence do not stay on the shared command.
                For Each Item As DataRequest.Parameter In request.RequestParameters
                    If Item.ParamValue Is Nothing Then
                        Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = EmptyDataValue(Item.ParamType)
                    Else
                        Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = Item.ParamValue
                    End If
                Next
            End If

            'execute the command
            intIdentityValue = CType(Command.ExecuteScalar, Integer)

            ' The value kept is the first column of the first row from ExecuteScalar, not a row
            ' count, and no row gives 0. A transactional call commits and closes only when
            ' RequestCommit is also set; otherwise the connection stays open for the next call.
            If request.RequestTransactional And request.RequestCommit Then
                'commit the trans
                Transaction.Commit()
                If Not (Connection.State = ConnectionState.Closed) Then
                    Connection.Close() 'close connection on commiting
                End If
            Else
                ' A non-transactional call opens nothing itself and closes the connection after
                ' its command, so it depends on a connection and command left by an earlier call.
                If Not request.RequestTransactional Then
                    If Not (Connection.State = ConnectionState.Closed) Then
                        Connection.Close()
                    End If
                End If
            End If

        Catch ex As SqlException
            Error_.WriteErrorLog(ex, request)
            request.RequestException = ex
            ' After this rollback the connection is closed below, so the sequence cannot continue
            ' and must be started again with RequestTransBegin.
            If request.RequestTransactional AndAlso Transaction IsNot Nothing AndAlso Transaction.Connection IsNot Nothing Then
                Transaction.Rollback()
            End If
            If Not (Connection.State = ConnectionState.Closed) Then
                Connection.Close()
            End If
            intIdentityValue = -1


        Catch ex As Exception
            request.RequestException = ex
            If request.RequestTransactional AndAlso Transaction IsNot Nothing AndAlso Transaction.Connection IsNot Nothing Then
                Transaction.Rollback()
            End If
            If Not (Connection.State = ConnectionState.Closed) Then
                Connection.Close()
            End If
            intIdentityValue = -1
            Error_.WriteErrorLog(ex, request)

        End Try

        Return intIdentityValue
    End Function
    ''' <summary>
    ''' this is a function to support multiple command
    ''' when using this function, never forget to dispose the objects.
    ''' </summary>
    Public Function ExecuteNonQueryTransactional(ByVal TransactionItems As ArrayList) As Integer Implements ISQLDataHelper.ExecuteNonQueryTransactional
        'create a new instance of a integer with a value
        Dim rowsAffected As Integer
        Dim Request As DataRequest = Nothing
        'set up the new connection
        Connection = New SqlConnection
        Try
            ' All items share one connection and one transaction, both opened at index 0, so a
            ' failure in any item rolls back every uncommitted item before it.
            For transCount = 0 To TransactionItems.Count - 1
                Request = CType(TransactionItems.Item(transCount), DataRequest)
                If transCount = 0 Then
                    'set the connection string
                    Connection.ConnectionString = ConnectionString
                    'open the connection
                    Connection.Open()
                    ''create a new instance of the transaction object
                    Transaction = Connection.BeginTransaction
                End If
                'set up a new command object
                Command = New SqlCommand
                Command.Connection = Connection
                Command.Transaction = Transaction
                'set the command actions
                Command.CommandText = Request.RequestCommand
                Command.CommandType = Request.RequestCommandType

                'check to see if parameter as been detected
                If Request.RequestParameters.Count > 0 Then
                    For Each Item As DataRequest.Parameter In Request.RequestParameters
                        If Item.ParamValue Is Nothing Then
                            Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = EmptyDataValue(Item.ParamType)
                        Else
                            Command.Parameters.AddWithValue(Item.ParamName, CheckDatatype(Item.ParamType)).Value = Item.ParamValue
                        End If
                    Next
                End If

                ' CommandTimeout is in seconds, so 850 s is about 14 minutes, against the
                ' SqlCommand default of 30 s.
                Command.CommandTimeout = 850 'prevents timeout on query request

                'execute the command
                rowsAffected = Command.ExecuteNonQuery()

                ' The commit happens at the item carrying both RequestTransactional and
                ' RequestCommit. If no item carries both, nothing is committed, because closing
                ' the connection in Finally rolls a pending transaction back.
                If Request.RequestTransactional And Request.RequestCommit Then
                    'commit the tran
                    Transaction.Commit()
                End If

            Next
        Catch ex As SqlException
            If Transaction IsNot Nothing AndAlso Transaction.Connection IsNot Nothing Then
                Transaction.Rollback()
            End If
            rowsAffected = -1
            ' Request still holds the item that was running when the failure occurred, so the log
            ' names that item. RequestException is not set on any item in this method.
            Error_.WriteErrorLog(ex, Request)
            ' The Finally block still runs before this Return leaves the method.
            Return rowsAffected
        Catch ex As Exception
            Error_.WriteErrorLog(ex, Request)
            If Transaction IsNot Nothing AndAlso Transaction.Connection IsNot Nothing Then
                Transaction.Rollback()      'Rollback
            End If
            rowsAffected = -1
            Return rowsAffected
        Finally

            If Not (Connection.State = ConnectionState.Closed) Then
                Connection.Close()
                ' TransactionItems is passed ByVal, so this clears only the local reference and
                ' the caller's list is unchanged.
                TransactionItems = Nothing
            End If

            'dispose of objects
            If Command IsNot Nothing Then
                Command.Dispose()
            End If
            Connection.Dispose()
        End Try
        ' Returns the row count of the last command only, not a total: items affecting 3, 5 and 2
        ' rows return 2.
        Return rowsAffected
    End Function

#End Region

End Class
