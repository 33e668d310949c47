' Wraps Oracle data access behind IOracleDataHelper: each Execute method opens a fresh
' OracleConnection from ConnectionString, builds an OracleCommand from a DataRequest's command
' text, command type and named parameters, runs it, and then releases the connection. The read
' methods always add an output ref cursor named RC1, so the command must be a procedure with an
' output parameter of that name. Failures are not rethrown: the exception is stored on
' request.RequestException and logged through WriteErrorLog, and the method returns an empty or
' sentinel value. Connection, Command and Transaction are instance fields that every call
' overwrites, so calls on one instance must not overlap.
Imports System.data
Imports Oracle.dataaccess.client
Imports PrivaNor
Imports PrivaNor.DataRequest
Imports MM_Exceptions.Error_

Public NotInheritable Class OracleDataHelper
    Implements IOracleDataHelper

#Region "Fields"
    'Member variables
    Private OracleConnectionString As String
    ''' <summary>
    ''' Replaced by each Execute call. ExecuteNonQueryMultiInstance keeps it open across several
    ''' calls until a request commits.
    ''' </summary>
    Private Connection As OracleConnection
    ''' <summary>
    ''' Reused between calls only by ExecuteNonQueryMultiInstance, which clears its parameters
    ''' instead of creating a new command.
    ''' </summary>
    Private Command As OracleCommand
    ''' <summary>
    ''' Set only when a request is transactional. It is cleared to Nothing after a commit, so the
    ''' rollback checks skip work that is already committed.
    ''' </summary>
    Private Transaction As OracleTransaction
#End Region

#Region "Properties"
    Public Property ConnectionString() As String Implements IOracleDataHelper.ConnectionString
        Get
            Return OracleConnectionString
        End Get
        Set(ByVal Value As String)
            OracleConnectionString = Value
        End Set
    End Property
#End Region

#Region "Methods"

    ''' <summary>
    ''' Opens a throwaway connection with the given string instead of the stored ConnectionString.
    ''' Only an OracleException gives False. An exception from the constructor happens outside the
    ''' Try and reaches the caller.
    ''' </summary>
    Public Function TestConnectionString(ByVal ConnString As String) As Boolean Implements IOracleDataHelper.TestConnectionString

        Dim retValue As Boolean = False
        Dim Conn As New OracleConnection(ConnString)
        Try
            Conn.Open()
            retValue = True
        Catch oraExp As OracleException
            retValue = False
            MM_Exceptions.Error_.WriteErrorLog(oraExp, Nothing)
        Finally
            ' Runs on success and on failure, so the probe connection never stays open.
            Conn.Close()
            Conn.Dispose()
        End Try
        Return retValue

    End Function

    ''' <summary>Executes a DataSet for a request and returns the results.</summary>
    ''' <param name="request">The DataRequest object.</param>
    ''' <returns>A populated DataSet object.</returns>
    Public Function ExecuteDataSet(ByVal request As DataRequest) As DataSet Implements IOracleDataHelper.ExecuteDataSet

        Dim adt_Adapter As OracleDataAdapter = Nothing
        Dim DS As New DataSet
        Try
            Connection = New OracleConnection()
            Command = New OracleCommand()
            Connection.ConnectionString = Me.ConnectionString
            ' Open is inside the Try, so a bad connection string or an unreachable server ends in
            ' the catch blocks. The caller then gets an empty DataSet.
            Connection.Open()

            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType
            ' Parameters are matched by name, not by position, so ParamName must equal the
            ' procedure's parameter names. Their order in RequestParameters does not matter.
            Command.BindByName = True

            If request.RequestParameters.Count > 0 Then
                For Each p As Parameter In request.RequestParameters

                    ' A missing value is replaced by EmptyDataValue, which returns Nothing for
                    ' every type. The parameter is still added, so the procedure signature keeps
                    ' its full count.
                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, CheckDatatype(p.ParamType)).Value = EmptyDataValue(p.ParamType)
                    Else
                        Command.Parameters.Add(p.ParamName, CheckDatatype(p.ParamType)).Value = p.ParamValue
                    End If

                Next
            End If
            ' The procedure must return its rows through an output ref cursor named RC1. Fill
            ' reads the result set from that cursor.
            Command.Parameters.Add("RC1", OracleDbType.RefCursor)
            Command.Parameters("RC1").Direction = ParameterDirection.Output


            adt_Adapter = New OracleDataAdapter(Command)
            adt_Adapter.Fill(DS)

        Catch oraExp As OracleException
            request.RequestException = oraExp
            MM_Exceptions.Error_.WriteErrorLog(oraExp, request)

        Catch ex As Exception
            request.RequestException = ex
            MM_Exceptions.Error_.WriteErrorLog(ex, request)
        Finally
            ' Close is checked against State because Open may have failed. Dispose then runs on
            ' every path.
            If Connection.State = ConnectionState.Open Then Connection.Close()
            Command.Dispose()
            If adt_Adapter IsNot Nothing Then adt_Adapter.Dispose()
            Connection.Dispose()
        End Try

        Return DS
    End Function

    ''' <summary>
    ''' Same flow as ExecuteDataSet, except that the RC1 cursor is filled into a single DataTable.
    ''' On failure the table comes back empty, with the error on request.RequestException.
    ''' </summary>
    Public Function ExecuteDataTable(ByVal request As DataRequest) As DataTable Implements IOracleDataHelper.ExecuteDataTable


        Dim adt_Adapter As OracleDataAdapter = Nothing
        Dim DT As New DataTable
        Try
            Connection = New OracleConnection()
            Command = New OracleCommand()
            Connection.ConnectionString = Me.ConnectionString
            Connection.Open()

            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType
            Command.BindByName = True

            If request.RequestParameters.Count > 0 Then
                For Each p As Parameter In request.RequestParameters

                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, CheckDatatype(p.ParamType)).Value = EmptyDataValue(p.ParamType)
                    Else
                        Command.Parameters.Add(p.ParamName, CheckDatatype(p.ParamType)).Value = p.ParamValue
                    End If

                Next
            End If
            Command.Parameters.Add("RC1", OracleDbType.RefCursor)
            Command.Parameters("RC1").Direction = ParameterDirection.Output

            adt_Adapter = New OracleDataAdapter(Command)
            adt_Adapter.Fill(DT)

        Catch oraExp As OracleException
            request.RequestException = oraExp
            MM_Exceptions.Error_.WriteErrorLog(oraExp, request)

        Catch ex As Exception
            request.RequestException = ex
            MM_Exceptions.Error_.WriteErrorLog(ex, request)
        Finally
            If Connection.State = ConnectionState.Open Then Connection.Close()
            Command.Dispose()
            If adt_Adapter IsNot Nothing Then adt_Adapter.Dispose()
            Connection.Dispose()
        End Try

        Return DT


    End Function

    ''' <summary>
    ''' Returns a live reader. Because of CommandBehavior.CloseConnection, closing the reader closes
    ''' the connection, so the caller owns that cleanup. On failure it returns Nothing after closing
    ''' and disposing everything here.
    ''' </summary>
    Public Function ExecuteReader(ByVal request As DataRequest) As IDataReader Implements IOracleDataHelper.ExecuteReader

        Dim DR As OracleDataReader = Nothing
        Try
            Connection = New OracleConnection()
            Command = New OracleCommand()
            Connection.ConnectionString = Me.ConnectionString

            Connection.Open()
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand



            Command.CommandType = request.RequestCommandType


            Command.BindByName = True
            If request.RequestParameters.Count > 0 Then
                Dim p As Parameter
                For Each p In request.RequestParameters
                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, CheckDatatype(p.ParamType)).Value = EmptyDataValue(p.ParamType)
                    Else
                        Command.Parameters.Add(p.ParamName, CheckDatatype(p.ParamType)).Value = p.ParamValue
                    End If
                Next
            End If
            Command.Parameters.Add("RC1", OracleDbType.RefCursor)
            Command.Parameters("RC1").Direction = ParameterDirection.Output

            ' There is no Finally that closes anything on success. Disposing here would invalidate
            ' the reader before the caller reads it.
            DR = Command.ExecuteReader(CommandBehavior.CloseConnection)


        Catch oraExp As OracleException
            request.RequestException = oraExp
            ' The connection is closed only on the failure paths. On success it stays open for the
            ' returned reader.
            If Connection.State <> ConnectionState.Closed Then Connection.Close()
            Command.Dispose()
            Connection.Dispose()
            MM_Exceptions.Error_.WriteErrorLog(oraExp, request)

        Catch ex As Exception
            request.RequestException = ex
            MM_Exceptions.Error_.WriteErrorLog(ex, request)
            If Connection.State <> ConnectionState.Closed Then Connection.Close()
            Command.Dispose()
            Connection.Dispose()
        End Try

        Return DR
    End Function

    ''' <summary>
    ''' Runs the command and returns the first column of the first row as an Integer. A real -1
    ''' becomes 1, so -1 always means failure: for example, a result of -1 is returned as 1, while
    ''' an exception returns -1.
    ''' </summary>
    Public Function ExecuteScalar(ByVal request As DataRequest) As Integer Implements IOracleDataHelper.ExecuteScalar

        ' Reset so that a failure before BeginTransaction does not roll back a transaction left
        ' over from an earlier call.
        Transaction = Nothing
        Try
            Connection = New OracleConnection()
            Command = New OracleCommand()
            Connection.ConnectionString = Me.ConnectionString
            Connection.Open()
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType
            Command.BindByName = True
            If request.RequestParameters.Count > 0 Then
                For Each p As Parameter In request.RequestParameters
                    Dim oraParam As OracleParameter
                    ' Parameters are built as explicit Input parameters. No RC1 cursor is added
                    ' here, unlike the read methods.
                    oraParam = New OracleParameter(p.ParamName, CheckDatatype(p.ParamType), ParameterDirection.Input)
                    If p.ParamValue Is Nothing Then
                        oraParam.Value = EmptyDataValue(p.ParamType)
                    Else
                        oraParam.Value = p.ParamValue
                    End If

                    Command.Parameters.Add(oraParam)

                Next

            End If


            If request.RequestTransactional = True Then
                ' The transaction starts after the parameters are bound and just before execution.
                ' Any failure before this point leaves Transaction as Nothing.
                Transaction = Connection.BeginTransaction()
            End If
            ' ExecuteScalar returns an Object, which is converted implicitly to Integer. A
            ' non-numeric result throws here and lands in the generic catch.
            Dim scalarResult As Integer = Command.ExecuteScalar()
            If scalarResult = -1 Then
                scalarResult = 1
            End If
            ' Commit happens only after a successful execute. If execute throws, the catch rolls
            ' back.
            If request.RequestTransactional = True Then Transaction.Commit()
            ' The Finally block still runs after this Return, so the close happens before the
            ' caller gets the value.
            Return scalarResult


        Catch oraExp As OracleException
            request.RequestException = oraExp
            ' Rollback runs only if BeginTransaction was reached. The check on Transaction IsNot
            ' Nothing covers failures during Open or parameter binding.
            If request.RequestTransactional = True AndAlso Transaction IsNot Nothing Then Transaction.Rollback()

            ' Assigning to the function name sets the return value. Control then falls past End
            ' Try, so the caller gets -1.
            ExecuteScalar = -1

            MM_Exceptions.Error_.WriteErrorLog(oraExp, request)

        Catch ex As Exception
            request.RequestException = ex
            If request.RequestTransactional = True AndAlso Transaction IsNot Nothing Then Transaction.Rollback()

            ExecuteScalar = -1

            MM_Exceptions.Error_.WriteErrorLog(ex, request)
        Finally
            If Connection.State <> ConnectionState.Closed Then Connection.Close()
            Command.Dispose()
            Connection.Dispose()

        End Try
    End Function

    ''' <summary>
    ''' Reads fieldName from the first row of the RC1 cursor. It returns an empty string when there
    ''' are no rows or when the call fails, so those two cases look the same unless
    ''' request.RequestException is checked.
    ''' </summary>
    Public Function ExecuteAndReadString(ByVal request As DataRequest, ByVal fieldName As String) As String Implements IOracleDataHelper.ExecuteAndReadString
        Dim ReturnValue As String = ""
        Dim DR As OracleDataReader


        Try
            Connection = New OracleConnection()
            Command = New OracleCommand()
            Connection.ConnectionString = Me.ConnectionString
            Connection.Open()
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType
            Command.BindByName = True
            If request.RequestParameters.Count > 0 Then
                Dim p As Parameter
                For Each p In request.RequestParameters
                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, CheckDatatype(p.ParamType)).Value = EmptyDataValue(p.ParamType)
                    Else
                        Command.Parameters.Add(p.ParamName, CheckDatatype(p.ParamType)).Value = p.ParamValue
                    End If
                Next
            End If
            Command.Parameters.Add("RC1", OracleDbType.RefCursor)
            Command.Parameters("RC1").Direction = ParameterDirection.Output

            ' No CommandBehavior is passed, so the Finally block below has to close the connection
            ' itself.
            DR = Command.ExecuteReader


            If DR.Read Then
                ' The column value is converted implicitly to String, and only the first row is
                ' read. Any further rows are ignored.
                ReturnValue = DR(fieldName)
            End If

            DR.Close()
        Catch oraExp As OracleException
            request.RequestException = oraExp
            MM_Exceptions.Error_.WriteErrorLog(oraExp, request)

        Catch ex As Exception
            request.RequestException = ex
            MM_Exceptions.Error_.WriteErrorLog(ex, request)
        Finally
            If Connection.State <> ConnectionState.Closed Then Connection.Close()
            Command.Dispose()
            Connection.Dispose()
            DR = Nothing
        End Try
        Return ReturnValue

    End Function
    ''' <summary>
    ''' Reads an integer field from the first RC1 row. It starts at -1, so no row or a failure
    ''' returns -1. A stored value of -1 is changed to 1, which keeps -1 as the "nothing read"
    ''' signal.
    ''' </summary>
    Public Function ExecuteAndReadInteger(ByVal request As DataRequest, ByVal fieldName As String) As Integer Implements IOracleDataHelper.ExecuteAndReadInteger
        Dim ReturnValue As Integer = -1
        Dim DR As OracleDataReader


        Try
            Connection = New OracleConnection()
            Command = New OracleCommand()
            Connection.ConnectionString = Me.ConnectionString
            Connection.Open()
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType
            Command.BindByName = True
            If request.RequestParameters.Count > 0 Then
                Dim p As Parameter
                For Each p In request.RequestParameters
                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, CheckDatatype(p.ParamType)).Value = EmptyDataValue(p.ParamType)
                    Else
                        Command.Parameters.Add(p.ParamName, CheckDatatype(p.ParamType)).Value = p.ParamValue
                    End If
                Next
            End If
            Command.Parameters.Add("RC1", OracleDbType.RefCursor)
            Command.Parameters("RC1").Direction = ParameterDirection.Output

            DR = Command.ExecuteReader

            If DR.Read Then
                ReturnValue = DR(fieldName)
                ' Example: a field value of -1 is returned as 1, while a field value of 0 or 5 is
                ' returned unchanged.
                If ReturnValue = -1 Then
                    ReturnValue = 1
                End If
            End If

            DR.Close()
        Catch oraExp As OracleException
            request.RequestException = oraExp
            MM_Exceptions.Error_.WriteErrorLog(oraExp, request)

        Catch ex As Exception
            request.RequestException = ex
            MM_Exceptions.Error_.WriteErrorLog(ex, request)
        Finally
            If Connection.State <> ConnectionState.Closed Then Connection.Close()
            Command.Dispose()
            Connection.Dispose()
            DR = Nothing
        End Try
        Return ReturnValue

    End Function

    ''' <summary>
    ''' Reads a boolean field from the first RC1 row. An empty cursor returns True. A failure before
    ''' a row is read returns False, the default of the uninitialised local.
    ''' </summary>
    Public Function ExecuteAndReadBoolean(ByVal request As DataRequest, ByVal fieldName As String) As Boolean Implements IOracleDataHelper.ExecuteAndReadBoolean
        Dim ReturnValue As Boolean
        Dim DR As OracleDataReader

        Try
            Connection = New OracleConnection()
            Command = New OracleCommand()
            Connection.ConnectionString = Me.ConnectionString
            Connection.Open()
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType
            Command.BindByName = True
            If request.RequestParameters.Count > 0 Then
                Dim p As Parameter
                For Each p In request.RequestParameters
                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, CheckDatatype(p.ParamType)).Value = EmptyDataValue(p.ParamType)
                    Else
                        Command.Parameters.Add(p.ParamName, CheckDatatype(p.ParamType)).Value = p.ParamValue
                    End If
                Next
            End If
            Command.Parameters.Add("RC1", OracleDbType.RefCursor)
            Command.Parameters("RC1").Direction = ParameterDirection.Output

            DR = Command.ExecuteReader

            If DR.Read Then
                ReturnValue = DR(fieldName)
            Else
                ' When the cursor has no rows, the result is True, not False.
                ReturnValue = True
            End If

            DR.Close()
        Catch oraExp As OracleException
            request.RequestException = oraExp
            MM_Exceptions.Error_.WriteErrorLog(oraExp, request)

        Catch ex As Exception
            request.RequestException = ex
            MM_Exceptions.Error_.WriteErrorLog(ex, request)
        Finally
            If Connection.State <> ConnectionState.Closed Then Connection.Close()
            Command.Dispose()
            Connection.Dispose()
            DR = Nothing
        End Try
        Return ReturnValue

    End Function


    ''' <summary>
    ''' Runs a statement and returns its affected-row count. A count of -1, which ADO.NET reports
    ''' for statements that are not row-count DML, becomes 1, so -1 is returned only on failure.
    ''' Transactions follow the same begin, commit or rollback pattern as ExecuteScalar.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal request As DataRequest) As Integer Implements IOracleDataHelper.ExecuteNonQuery

        Transaction = Nothing
        Try
            Connection = New OracleConnection()
            Command = New OracleCommand()
            Connection.ConnectionString = Me.ConnectionString
            Connection.Open()
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType
            Command.BindByName = True
            If request.RequestParameters.Count > 0 Then
                For Each p As Parameter In request.RequestParameters

                    Dim oraParam As OracleParameter
                    oraParam = New OracleParameter(p.ParamName, CheckDatatype(p.ParamType), ParameterDirection.Input)
                    If p.ParamValue Is Nothing Then
                        oraParam.Value = EmptyDataValue(p.ParamType)
                    Else
                        oraParam.Value = p.ParamValue
                    End If

                    Command.Parameters.Add(oraParam)

                Next
            End If

            If request.RequestTransactional = True Then
                Transaction = Connection.BeginTransaction()
            End If

            ' Example: an update touching 3 rows returns 3, a statement reporting -1 returns 1,
            ' and any exception returns -1.
            Dim rowCount As Integer = Command.ExecuteNonQuery()
            If rowCount = -1 Then
                rowCount = 1
            End If
            If request.RequestTransactional = True Then Transaction.Commit()
            ' The Finally block still runs after this Return, so the close happens before the
            ' caller gets the row count.
            Return rowCount

        Catch oraExp As OracleException
            request.RequestException = oraExp
            If request.RequestTransactional = True AndAlso Transaction IsNot Nothing Then Transaction.Rollback()

            ' Sets the implicit return value. The function then ends after Finally and returns -1.
            ExecuteNonQuery = -1

            MM_Exceptions.Error_.WriteErrorLog(oraExp, request)

        Catch ex As Exception
            request.RequestException = ex
            If request.RequestTransactional = True AndAlso Transaction IsNot Nothing Then Transaction.Rollback()

            ExecuteNonQuery = -1

            MM_Exceptions.Error_.WriteErrorLog(ex, request)
        Finally
            If Connection.State <> ConnectionState.Closed Then Connection.Close()
            Command.Dispose()
            Connection.Dispose()

        End Try


    End Function

    ''' <summary>
    ''' Maps a parameter type value to an OracleDbType by comparing it with members read late-bound
    ''' from that same object. _String and _nvarchar both map to NVarchar2. With no Case Else, an
    ''' unmatched value returns the default OracleDbType value.
    ''' </summary>
    Public Function CheckDatatype(ByVal dtype As Object) As OracleDbType
        Select Case dtype
            Case dtype._Integer
                Return OracleDbType.Int32
            Case dtype._Clob_Text
                Return OracleDbType.Clob
            Case dtype._BLob_Image
                Return OracleDbType.Blob
            Case dtype._varchar
                Return OracleDbType.Varchar2
            Case dtype._Date
                Return OracleDbType.Date
            Case dtype._Char
                Return OracleDbType.Char
            Case dtype._nvarchar
                Return OracleDbType.NVarchar2
            Case dtype._String
                Return OracleDbType.NVarchar2
        End Select
    End Function


    ''' <summary>
    ''' Runs one step of a transaction that spans several calls on this instance. Call order
    ''' matters: the first request must have RequestTransactional and RequestTransBegin set to open
    ''' the connection and start the transaction. Later requests reuse Command and Connection. A
    ''' request with RequestCommit set commits and closes.
    ''' </summary>
    Public Function ExecuteNonQueryMultiInstance(ByVal request As DataRequest) As Integer Implements IOracleDataHelper.ExecuteNonQueryMultiInstance
        Try
            ' `And` evaluates both flags. Only when both are True is a new connection created.
            ' Otherwise the Command and Connection left by the previous call are used as they are.
            If request.RequestTransactional = True And request.RequestTransBegin = True Then
                Connection = New OracleConnection()
                Command = New OracleCommand()
                Connection.ConnectionString = Me.ConnectionString
                Transaction = Nothing
                Connection.Open()
                Transaction = Connection.BeginTransaction()
                Command.Connection = Connection
            End If

            ' The previous step's parameters are cleared, because Command is shared between calls
            ' of this sequence.
            Command.Parameters.Clear()
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType
            Command.BindByName = True
            If request.RequestParameters.Count > 0 Then
                For Each p As Parameter In request.RequestParameters

                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, CheckDatatype(p.ParamType)).Value = EmptyDataValue(p.ParamType)
                    Else
                        Command.Parameters.Add(p.ParamName, CheckDatatype(p.ParamType)).Value = p.ParamValue
                    End If
                Next
            End If

            ' This runs through ExecuteScalar even though it is named NonQuery, so the return
            ' value is the first column of the first row converted to Integer. It is not a row
            ' count.
            Dim result As Integer = Command.ExecuteScalar()

            ' A transactional request without RequestCommit leaves the transaction and connection
            ' open for the next call.
            If request.RequestTransactional = True And request.RequestCommit = True Then
                Transaction.Commit()
                Transaction = Nothing
                If Connection.State <> ConnectionState.Closed Then
                    Connection.Close()
                End If

            ElseIf request.RequestTransactional = False Then
                If Connection.State <> ConnectionState.Closed Then
                    Connection.Close()
                End If

            End If

            Return result
        Catch oraExp As OracleException
            request.RequestException = oraExp

            MM_Exceptions.Error_.WriteErrorLog(oraExp, request)

            ' On failure, any pending transaction is rolled back and the connection closed. A
            ' sequence that fails partway must restart with a RequestTransBegin request.
            If request.RequestTransactional AndAlso Transaction IsNot Nothing Then
                Transaction.Rollback()
            End If

            If Connection.State <> ConnectionState.Closed Then Connection.Close()
            Return -1

        Catch ex As Exception
            request.RequestException = ex

            MM_Exceptions.Error_.WriteErrorLog(ex, request)

            If request.RequestTransactional AndAlso Transaction IsNot Nothing Then
                Transaction.Rollback()
            End If


            If Connection.State <> ConnectionState.Closed Then Connection.Close()

            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Runs a list of DataRequests in order on one connection, with one transaction opened by the
    ''' first item. A new command is built per item, and the method returns the last item's
    ''' affected-row count. An empty list never opens the connection and returns 0.
    ''' </summary>
    Public Function ExecuteNonQueryTransactional(ByVal TransactionItems As ArrayList) As Integer Implements IOracleDataHelper.ExecuteNonQueryTransactional
        Dim i As Integer
        Dim oRequest As DataRequest = Nothing
        Dim result As Integer

        Connection = New OracleConnection()
        Transaction = Nothing

        Try
            For i = 0 To TransactionItems.Count - 1
                oRequest = CType(TransactionItems(i), DataRequest)
                ' The connection and transaction are set up only for the first item. Every later
                ' item reuses them.
                If (i = 0) Then
                    Connection.ConnectionString = Me.ConnectionString
                    Connection.Open()
                    Transaction = Connection.BeginTransaction()
                End If

                Command = New OracleCommand()
                Command.Connection = Connection
                Command.CommandText = oRequest.RequestCommand
                Command.CommandType = oRequest.RequestCommandType
                Command.BindByName = True
                If oRequest.RequestParameters.Count > 0 Then
                    Dim Param As Parameter
                    For Each Param In oRequest.RequestParameters
                        If Param.ParamValue Is Nothing Then
                            Command.Parameters.Add(Param.ParamName, CheckDatatype(Param.ParamType)).Value = EmptyDataValue(Param.ParamType)
                        Else
                            Command.Parameters.Add(Param.ParamName, CheckDatatype(Param.ParamType)).Value = Param.ParamValue
                        End If

                    Next
                End If
                result = Command.ExecuteNonQuery()
                Command.Dispose()
                ' Commits as soon as an item has both RequestTransactional and RequestCommit set.
                ' Items after that point run with Transaction as Nothing, so a later failure has
                ' nothing to roll back.
                If (oRequest.RequestTransactional And oRequest.RequestCommit) Then
                    Transaction.Commit()
                    Transaction = Nothing
                End If
            Next

        Catch oraExp As OracleException
            ' Rolls back only if no item has committed yet. This catch does not set
            ' RequestException, so the error is only logged against the failing request.
            If Transaction IsNot Nothing Then Transaction.Rollback()
            result = -1
            MM_Exceptions.Error_.WriteErrorLog(oraExp, oRequest)
            Return result
        Catch ex As Exception
            MM_Exceptions.Error_.WriteErrorLog(ex, oRequest)
            If Transaction IsNot Nothing Then Transaction.Rollback()
            result = -1
            Return result
        Finally
            If (result = -1) Then
                result = 1
            End If
            If Connection.State <> ConnectionState.Closed Then
                Connection.Close()
                TransactionItems = Nothing
            End If
            Connection.Dispose()
        End Try
        Return result
    End Function


#End Region
#Region "HelperMethods"

    ' Returns Null if object equals a null stored procedure parameter.
    Private Function EmptyDataValue(ByVal dtype As Object) As Object

        ' Every branch, including Case Else, returns Nothing, so a parameter with no value is
        ' always bound with a value of Nothing, whatever its declared type.
        Select Case dtype

            Case dtype._Integer
                Return Nothing

            Case dtype._Clob_Text
                Return Nothing

            Case dtype._BLob_Image
                Return Nothing

            Case dtype._varchar
                Return Nothing

            Case dtype._Date
                Return Nothing

            Case dtype._Char
                Return Nothing

            Case dtype._nvarchar
                Return Nothing

            Case dtype._String
                Return Nothing

            Case Else
                Return Nothing


        End Select


    End Function

#End Region


End Class
