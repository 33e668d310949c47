Imports System
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Text
Imports System.Data.Odbc
Imports System.Windows.Forms

Friend Module OdbcMMHelper


    ''' <summary>
    ''' No CharSet is given, so the StringBuilder buffers are marshalled as ANSI text.
    ''' </summary>
    <DllImport("odbc32.dll", EntryPoint:="SQLDataSources")>
    Private Function SQLDataSources(ByVal henv As IntPtr, ByVal fDirection As UShort, ByVal szDSN As System.Text.StringBuilder, ByVal cbDSNMax As Short, ByRef pcbDSN As Short, ByVal szDescription As System.Text.StringBuilder, ByVal cbDescriptionMax As Short, ByRef pcbDescription As Short) As Short
    End Function

    ' Declare the ODBC functions to be used to enumerate the ODBC
    ' data sources by providing the name of the entry point in the
    ' library and declaring the argument list.
    <DllImport("odbc32.dll", EntryPoint:="SQLAllocHandle")>
    Private Function SQLAllocHandle(ByVal hType As Short, ByVal inputHandle As IntPtr, ByRef outputHandle As IntPtr) As Short
    End Function

    <DllImport("odbc32.dll", EntryPoint:="SQLSetEnvAttr")>
    Private Function SQLSetEnvAttr(ByVal henv As IntPtr, ByVal attribute As Int32, ByVal valuePtr As IntPtr, ByVal strLength As Int32) As Short
    End Function

    <DllImport("odbc32.dll", EntryPoint:="SQLBrowseConnect")>
    Private Function SQLBrowseConnect(ByVal hconn As IntPtr, ByVal inString As StringBuilder, ByVal inStringLength As Short, ByVal outString As StringBuilder, ByVal outStringLength As Short, ByRef outLengthNeeded As Short) As Short
    End Function

    <DllImport("odbc32.dll", EntryPoint:="SQLFreeHandle")>
    Private Function SQLFreeHandle(ByVal inStringLength As Short, ByVal hconn As IntPtr) As Short
    End Function

    <DllImport("odbc32.dll", EntryPoint:="SQLDisconnect")>
    Private Function SQLDisconnect(ByVal hconn As IntPtr) As Short
    End Function


    Private Const SQL_HANDLE_ENV As Short = 1
    Private Const SQL_SUCCESS As Short = 0
    Private Const DEFAULT_RESULT_SIZE As Short = 1024
    Private Const SQL_FETCH_NEXT As UShort = 1
    ''' <summary>
    ''' Used as the buffer length for dsnName and dsnDescription, which were sized with DEFAULT_RESULT_SIZE;
    ''' it must not exceed that capacity.
    ''' </summary>
    Private Const SQL_MAX_DSN_LENGTH As Short = 1024
    Private Const SQL_ATTR_ODBC_VERSION As Int32 = 200
    Private Const SQL_OV_ODBC3 As Int32 = 3
    Private Const SQL_HANDLE_CON As Int16 = 2

    <DllImport("odbccp32.dll", EntryPoint:="SQLCreateDataSource")>
    Private Function SQLCreateDataSource(ByVal hwnd As IntPtr, ByVal szAttributes As String) As Int32
    End Function

    <DllImport("odbc32.dll", EntryPoint:="SQLDriverConnect")>
    Public Function SQLDriverConnect(ByVal hdbc As IntPtr, ByVal hwnd As IntPtr, ByVal szConnStrIn As String, ByVal cbConnStrIn As Short, ByVal szConnStrOut As StringBuilder, ByVal cbConnStrOutMax As Short, ByRef pcbConnStrOut As Short, ByVal fDriverCompletion As UShort) As Short
    End Function

    <DllImport("user32.dll", EntryPoint:="GetActiveWindow", SetLastError:=True)>
    Private Function GetActiveWindow() As IntPtr
    End Function

    Private Declare Function SQLConfigDataSource Lib "ODBCCP32.DLL" (ByVal hwndParent As IntPtr, ByVal fRequest As Short, ByVal lpszDriver As String, ByVal lpszAttributes As String) As Integer


    Private HandlerFrm As System.Windows.Forms.Form
    Private Hwnd As IntPtr
    Private Sub CreateHandler()


        HandlerFrm = New System.Windows.Forms.Form


        ' Reading Handle forces the native window to be created, so the hidden form can own
        ' the setup dialog without being shown.
        Hwnd = HandlerFrm.Handle


    End Sub
    Private Sub DisposeHandler()

        If HandlerFrm IsNot Nothing Then HandlerFrm.Dispose()
        HandlerFrm = Nothing

    End Sub



    ''' <summary>
    ''' Each call builds a new hidden owner form. The result is the installer's BOOL as an
    ''' integer: non-zero when a data source was created, zero on cancel or failure.
    ''' </summary>
    Friend Function CreateDataSource_Window(ByVal szAttributes As String)

        CreateHandler()

        Try
            Return SQLCreateDataSource(Hwnd, szAttributes)
        Finally
            DisposeHandler()
        End Try

    End Function
    ''' <summary>
    ''' Returns every data source name, comma separated, e.g. "A,B". The result is an empty
    ''' string when none exist or after the error message.
    ''' </summary>
    Public Function GetDSNLists() As String


        Dim hdlConn As IntPtr
        Dim intP As IntPtr
        Dim dsnName As New StringBuilder(DEFAULT_RESULT_SIZE)
        Dim dsnDescription As New StringBuilder(DEFAULT_RESULT_SIZE)
        Dim dsnNameLength, descriptionLength As Short
        Dim fetchResult As Object = SQL_SUCCESS
        Dim count As Integer = 0
        GetDSNLists = String.Empty

        hdlConn = System.IntPtr.Zero
        intP = System.IntPtr.Zero

        Try
            Dim res As Short

            ' An environment handle takes no parent, so the zero hdlConn serves as the input
            ' handle and is then overwritten with the new one.
            res = SQLAllocHandle(SQL_HANDLE_ENV, hdlConn, hdlConn)
            If (res = SQL_SUCCESS) Then

                ' Set the ODBC version environment attribute.
                res = SQLSetEnvAttr(hdlConn, _
                    SQL_ATTR_ODBC_VERSION, _
                    SQL_OV_ODBC3, _
                    0)

                ' The version attribute must be set before enumerating; for this integer
                ' attribute the value 3 travels in the pointer argument itself.
                If (res = SQL_SUCCESS) Then

                    ' Enumerate the data sources and add their names
                    ' to the list. Loop until SQLDataSources
                    ' returns a error.
                    While fetchResult = SQL_SUCCESS
                        fetchResult = SQLDataSources(hdlConn, _
                            SQL_FETCH_NEXT, _
                            dsnName, SQL_MAX_DSN_LENGTH, _
                            dsnNameLength, dsnDescription, _
                            SQL_MAX_DSN_LENGTH, descriptionLength)

                        ' If the error is that there are no more, break.
                        If (fetchResult <> SQL_SUCCESS) Then
                            ' Only SQL_SUCCESS keeps the loop going; SQL_NO_DATA at the end of
                            ' the list, or any other return code, stops it.
                            Exit While
                        End If
                        If count = 0 Then
                            GetDSNLists = dsnName.ToString
                        Else
                            GetDSNLists = GetDSNLists + "," + dsnName.ToString
                        End If
                        count = count + 1


                    End While
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Acquire SQL Server List Error")
            GetDSNLists = String.Empty
        Finally
            ' The handle is freed only if allocation produced one.
            If Not (hdlConn = System.IntPtr.Zero) Then

                SQLFreeHandle(SQL_HANDLE_ENV, hdlConn)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Returns only what the driver wrote into outConnstr, or an empty string when it wrote
    ''' nothing. driverCompletion decides whether the driver may prompt, using the active window
    ''' found below as owner.
    ''' </summary>
    Friend Function DriverConnect(ByVal connstr As String, ByVal driverCompletion As UShort) As String

        ' Initialize variables.
        Dim hDbc As IntPtr = New IntPtr()
        Dim hEnv As IntPtr = New IntPtr()
        Dim length As Int16 = 0
        ' Holds 2048 characters, the same number passed as cbConnStrOutMax below; keep the two
        ' equal.
        Dim outConnstr As StringBuilder = New StringBuilder(1024 * 2)

        ' Initialize out connection string.
        DriverConnect = connstr

        ' Initialize the environment handle.
        SQLAllocHandle(SQL_HANDLE_ENV, hEnv, hEnv)

        ' Set the ODBC version environment attribute.
        SQLSetEnvAttr(hEnv, SQL_ATTR_ODBC_VERSION, _
            SQL_OV_ODBC3, 0)

        ' Allocate the connection handle.
        SQLAllocHandle(SQL_HANDLE_CON, hEnv, hDbc)

        Dim window As IntPtr

        Try
            ' Get a window handle.
            window = GetActiveWindow()

            ' Call SQLDriverConnect.
            SQLDriverConnect(hDbc, window, connstr, _
                CType(connstr.Length, Int16), _
                outConnstr, 1024 * 2, length, driverCompletion)


            ' Return the out connection string.
            DriverConnect = outConnstr.ToString()
        Finally
            SQLDisconnect(hDbc)
            SQLFreeHandle(SQL_HANDLE_CON, hDbc)
            SQLFreeHandle(SQL_HANDLE_ENV, hEnv)
        End Try
    End Function




    ''' <summary>
    ''' Declared As String, so the Boolean returns come back as the text "True" or "False",
    ''' including the "False" after a rejected query.
    ''' </summary>
    Friend Function TestConnection(ByVal ConnStr As String, ByVal QueryStr As String) As String
        Dim objconn As New OdbcConnection()
        Dim dsSchema As New DataSet
        Dim oda As System.Data.Odbc.OdbcDataAdapter
        If Not (CheckQueryForSelect(QueryStr)) Then
            MsgBox("Only Select Statement is allowed in the query Window!!!", MsgBoxStyle.Information, "Lanmetec")
            Return False
        End If
        Try

            ' Create and open a connection.
            objconn.ConnectionString = ConnStr
            ' Create and DataSet Object to hold the schema.

            objconn.Open()
            ' Verify that the connection is open.
            If (objconn.State = ConnectionState.Open) Then
                'Extract the schema for the table using the Fill Schema method

                oda = New Odbc.OdbcDataAdapter(QueryStr, objconn)
                ' Fetches only the result shape, not rows, and no key information (asking the
                ' MariaDB ODBC driver for keys crashes the process under Mono). A statement with
                ' no result set gives a table without columns, and False.
                dsSchema.Tables.Add().Load(oda.SelectCommand.ExecuteReader(CommandBehavior.SchemaOnly))
                If dsSchema.Tables(0).Columns.Count > 0 Then
                    Return True
                ElseIf dsSchema.Tables(0).Columns.Count = 0 Then
                    Return False
                End If


            End If

        Catch ex As Exception
            Return False

        Finally
            ' Runs even after a Return inside Try, so every path closes the connection.
            If objconn.State = ConnectionState.Open Then objconn.Close()
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Same check as TestConnection without the statement filter; every failure is swallowed
    ''' and comes back as "False".
    ''' </summary>
    Friend Function TestConnectionInfo(ByVal ConnStr As String, ByVal QueryStr As String) As String
        Dim objconn As New OdbcConnection()
        Dim dsSchema As New DataSet
        Dim oda As System.Data.Odbc.OdbcDataAdapter

        Try

            ' Create and open a connection.
            objconn.ConnectionString = ConnStr
            ' Create and DataSet Object to hold the schema.

            objconn.Open()
            ' Verify that the connection is open.
            If (objconn.State = ConnectionState.Open) Then
                'Extract the schema for the table using the Fill Schema method

                oda = New Odbc.OdbcDataAdapter(QueryStr, objconn)
                dsSchema.Tables.Add().Load(oda.SelectCommand.ExecuteReader(CommandBehavior.SchemaOnly))
                If dsSchema.Tables(0).Columns.Count > 0 Then
                    Return True
                ElseIf dsSchema.Tables(0).Columns.Count = 0 Then
                    Return False
                End If


            End If

        Catch ex As Exception


        Finally
            If objconn.State = ConnectionState.Open Then objconn.Close()
        End Try
        Return False
    End Function


    Private Function CheckQueryForSelect(ByVal QueryString As String) As Boolean
        Dim myStr As String

        ' Only the first six characters after leading whitespace are compared, ignoring case:
        ' only a query starting with "SELECT" is accepted.
        myStr = UCase(Mid((QueryString & "").TrimStart(), 1, 6))

        Select Case myStr
            Case "INSERT"
                Return (False)
            Case "UPDATE"
                Return (False)
            Case "DELETE"
                Return (False)
        End Select

        Return (myStr = "SELECT")
    End Function
    Friend Function RetrivesColumnsName(ByVal ConnStr As String, ByVal QueryStr As String) As String
        Dim Cn As New OdbcConnection()
        Dim ds As New DataSet
        Dim oda As System.Data.Odbc.OdbcDataAdapter
        Dim i As Integer
        Dim xStr As String = ""

        Try

            ' Create and open a connection.
            Cn.ConnectionString = ConnStr

            ' Create and DataSet Object to hold the schema.

            Cn.Open()

            ' Verify that the connection is open.
            If (Cn.State = ConnectionState.Open) Then
                'Extract the schema for the table using the Fill Schema method

                oda = New Odbc.OdbcDataAdapter(QueryStr, Cn)
                ds.Tables.Add().Load(oda.SelectCommand.ExecuteReader(CommandBehavior.SchemaOnly))
                If ds.Tables(0).Columns.Count > 0 Then

                    For i = 0 To ds.Tables(0).Columns.Count - 1
                        If xStr = "" Then
                            xStr = ds.Tables(0).Columns(i).Caption
                        Else
                            ' Captions default to column names, so two columns give e.g.
                            ' "Id[##]Name". The error strings below also start with
                            ' "Error[##]", so splitting on "[##]" yields "Error" first.
                            xStr = xStr & "[##]" & ds.Tables(0).Columns(i).Caption
                        End If
                    Next

                Else
                    Return "Error[##]Error:Unable to retrieve column(s) information!!!"
                End If


            Else
                Return "Error[##]Error:Unable to retrieve column(s) information, Connection is close!!!"
            End If

        Catch ex As Exception
            Return "Error[##]Error:Unable to retrieve column(s) information!!!"
        Finally
            If Cn.State = ConnectionState.Open Then Cn.Close()
        End Try
        Return xStr
    End Function
    ''' <summary>
    ''' Only the SQL Server driver and the Access driver are handled; with any other driver an
    ''' empty string is returned.
    ''' </summary>
    Friend Function GetCatalogs(ByVal ConnStr As String) As String
        Dim Cn As New OdbcConnection()
        Dim xStr As String = ""
        Dim DR As IDataReader
        Dim OdbcCmd As OdbcCommand

        Try

            ' Create and open a connection.
            Cn.ConnectionString = ConnStr

            Cn.Open()

            ' Verify that the connection is open.
            If (Cn.State = ConnectionState.Open) Then
                'Query for the catalogs (database name)
                If UCase(Cn.Driver) = UCase("SQLSRV32.dll") Then
                    ' The batch switches to master first so that sysdatabases is read from
                    ' there.
                    OdbcCmd = New OdbcCommand("use master; select * from sysdatabases", Cn)
                    DR = OdbcCmd.ExecuteReader
                    While DR.Read
                        ' Every name is preceded by a comma, so the result looks like
                        ' ",master,tempdb" with a leading comma.
                        xStr = xStr & "," & DR.Item("name")

                    End While
                ElseIf UCase(Cn.Driver) = UCase("odbcjt32.dll") Then
                    xStr = Cn.Database
                End If

            End If

        Catch ex As Exception
            ' This is a comparison, not an assignment; its Boolean result is returned as the
            ' String "False" unless xStr already held the text "False".
            Return (xStr = "False")


        Finally
            If Cn.State = ConnectionState.Open Then Cn.Close()
        End Try


        Return xStr
    End Function
    ''' <summary>
    ''' No return type is declared, so the String comes back as Object. An empty string means
    ''' the open failed after the message was shown.
    ''' </summary>
    Friend Function AccessCatalogs(ByVal ConnStr As String)
        Dim Cn As New OdbcConnection()
        Dim xStr As String = ""
        Try

            ' Create and open a connection.
            Cn.ConnectionString = ConnStr

            Cn.Open()

            ' Verify that the connection is open.
            If (Cn.State = ConnectionState.Open) Then
                xStr = Cn.Database
            End If

        Catch ex As Exception
            MsgBox("Failed to extract database name," & ex.Message)

        Finally
            If Cn.State = ConnectionState.Open Then Cn.Close()
        End Try


        Return xStr
    End Function
    ''' <summary>
    ''' Same as AccessCatalogs: the database name, or an empty string after a failure message.
    ''' </summary>
    Friend Function ExcelCatalogs(ByVal ConnStr As String)
        Dim Cn As New OdbcConnection()
        Dim xStr As String = ""
        Try

            ' Create and open a connection.
            Cn.ConnectionString = ConnStr

            Cn.Open()

            ' Verify that the connection is open.
            If (Cn.State = ConnectionState.Open) Then
                xStr = Cn.Database
            End If

        Catch ex As Exception
            MsgBox("Failed to extract database name," & ex.Message)

        Finally
            If Cn.State = ConnectionState.Open Then Cn.Close()
        End Try


        Return xStr
    End Function

    ''' <summary>
    ''' Writes under HKEY_LOCAL_MACHINE, so the process needs write rights to that hive. The
    ''' Driver value is always the fixed sqlsrv32.dll path; Driver_Name is written only as the
    ''' entry in the ODBC Data Sources list.
    ''' </summary>
    Public Function CreateSystemDSN(ByVal Driver_Name As String, ByVal DSN As String, ByVal Server_Name As String, ByVal DB_Name As String) As Boolean

        Dim SQL_Server As String = "C:\Windows\System32\sqlsrv32.dll"

        Dim objckey As RegistryKey = Registry.LocalMachine

        Dim AddDsn As String = "SOFTWARE\ODBC\ODBC.INI\" & DSN

        Dim AddDsnSource As String = "SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources"

        Try

            Dim objzChild As RegistryKey = objckey.CreateSubKey(AddDsn)

            objzChild.SetValue("Database", DB_Name)

            objzChild.SetValue("Driver", SQL_Server)

            objzChild.SetValue("Server", Server_Name)

            objzChild.Close()
            objckey.Close()

            'Assign ODBC data source name to data driver version
            objzChild = objckey.CreateSubKey(AddDsnSource)

            objzChild.SetValue(DSN, Driver_Name)

            objzChild.Close()

            objckey.Close()
            CreateSystemDSN = True
        Catch ex As Exception
            ' Keys and values written before the failure stay in place; nothing is rolled
            ' back.
            CreateSystemDSN = False
        End Try


    End Function

    ''' <summary>
    ''' No statement filter is applied here. On any failure the table is returned as filled so
    ''' far, usually empty, and the error is not reported.
    ''' </summary>
    Public Function RetrivesDataOnSelectStatement(ByVal ConnStr As String, ByVal QueryStr As String) As DataTable
        Dim Cn As New OdbcConnection()
        Dim ds As New DataSet
        Dim oda As System.Data.Odbc.OdbcDataAdapter
        Dim xStr As String = ""
        Dim dst As New DataTable

        Try

            ' Create and open a connection.
            Cn.ConnectionString = ConnStr

            Cn.Open()

            ' Verify that the connection is open.
            If (Cn.State = ConnectionState.Open) Then

                oda = New Odbc.OdbcDataAdapter(QueryStr, Cn)
                oda.Fill(dst)
                Return dst


            End If

        Catch ex As Exception

        Finally
            If Cn.State = ConnectionState.Open Then Cn.Close()
        End Try
        Return dst
    End Function

End Module
