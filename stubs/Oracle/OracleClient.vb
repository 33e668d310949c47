' Stand-in for Oracle's ODP.NET driver (Oracle.DataAccess.Client), which is not served for .NET Framework here.
' It holds what 062 MM_Oracle_DBConnection sets on it, but no Oracle server can be had on this machine:
' opening a connection, and every command or fill that needs one, fails with an OracleException.
' The SqlServer provider serves every job.
Namespace Oracle.DataAccess.Client

    Public Enum OracleDbType
        Blob
        [Char]
        Clob
        [Date]
        Int32
        NVarchar2
        RefCursor
        Varchar2
    End Enum

    Public Class OracleException
        Inherits System.Data.Common.DbException
        Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class OracleConnection
        Implements IDisposable
        Public Property ConnectionString As String
        ''' <summary>
        ''' State stays Closed here, while the driver's connection reports Open after a successful
        ''' Open.
        ''' </summary>
        Public ReadOnly Property State As ConnectionState = ConnectionState.Closed

        Sub New()
        End Sub
        Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Sub Open()
            Throw New OracleException("Cannot connect to Oracle (" & ConnectionString & "): no Oracle server or client can be had on this machine; use the SqlServer provider.")
        End Sub

        Public Function BeginTransaction() As OracleTransaction
            Throw New OracleException("The Oracle connection is not open.")
        End Function

        Public Sub Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OracleTransaction
        Private Sub New()
        End Sub
        Public Sub Commit()
        End Sub
        Public Sub Rollback()
        End Sub
    End Class

    Public Class OracleParameter
        Public Property ParameterName As String
        Public Property OracleDbType As OracleDbType
        Public Property Direction As ParameterDirection = ParameterDirection.Input
        Public Property Value As Object

        Sub New(ByVal name As String, ByVal type As OracleDbType, ByVal direction As ParameterDirection)
            ParameterName = name : OracleDbType = type : Me.Direction = direction
        End Sub
    End Class

    Public Class OracleParameterCollection
        Inherits List(Of OracleParameter)

        Public Overloads Function Add(ByVal name As String, ByVal type As OracleDbType) As OracleParameter
            Return Add(New OracleParameter(name, type, ParameterDirection.Input))
        End Function
        Public Overloads Function Add(ByVal p As OracleParameter) As OracleParameter
            MyBase.Add(p)
            Return p
        End Function
        Default Public Overloads ReadOnly Property Item(ByVal name As String) As OracleParameter
            Get
                Return Find(Function(p) p.ParameterName = name)
            End Get
        End Property
    End Class

    Public Class OracleCommand
        Implements IDisposable
        Public Property CommandText As String
        Public Property CommandType As CommandType = CommandType.Text
        Public Property Connection As OracleConnection
        ''' <summary>
        ''' BindByName is stored but never read; in the driver it makes parameters bind by name
        ''' instead of by position.
        ''' </summary>
        Public Property BindByName As Boolean
        Public ReadOnly Property Parameters As New OracleParameterCollection

        Sub New()
        End Sub
        Sub New(ByVal sql As String, ByVal conn As OracleConnection)
            CommandText = sql : Connection = conn
        End Sub

        Private Sub NeedOpenConnection()
            If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then Throw New OracleException("The Oracle connection is not open.")
        End Sub
        Public Function ExecuteNonQuery() As Integer
            NeedOpenConnection()
            Return 0
        End Function
        Public Function ExecuteScalar() As Object
            NeedOpenConnection()
            Return Nothing
        End Function
        Public Function ExecuteReader() As OracleDataReader
            NeedOpenConnection()
            Return Nothing
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OracleDataReader
        Private ReadOnly Rows As DataTableReader
        Private Sub New(ByVal table As DataTable)
            Rows = table.CreateDataReader()
        End Sub
        Public Function Read() As Boolean
            Return Rows.Read()
        End Function
        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return Rows(name)
            End Get
        End Property
        Public Sub Close()
            Rows.Close()
        End Sub
    End Class

    Public Class OracleDataAdapter
        Implements IDisposable
        Private ReadOnly SelectCommand As OracleCommand

        Sub New(ByVal cmd As OracleCommand)
            SelectCommand = cmd
        End Sub
        ''' <summary>
        ''' Fill runs ExecuteNonQuery on the select command, so it throws while the connection is
        ''' closed, whereas a data adapter opens a closed connection itself, fills, and closes it
        ''' again.
        ''' </summary>
        Public Function Fill(ByVal ds As DataSet) As Integer
            Return SelectCommand.ExecuteNonQuery()
        End Function
        Public Function Fill(ByVal dt As DataTable) As Integer
            Return SelectCommand.ExecuteNonQuery()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
