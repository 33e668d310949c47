Imports System.Data

' The test database (LANMETEC_DB, else the started site's), through the project's own data layer: a statement's values
' are its parameters @p0, @p1, ...
Public Module TestDb
    Private ReadOnly Db As New ValtaNix.SQLDataHelper With {.ConnectionString = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")}

    Private Function Request(text As String, values As Object()) As PrivaNor.DataRequest
        Dim r As New PrivaNor.DataRequest("SqlServer") With {.RequestCommand = text, .RequestCommandType = CommandType.Text}
        For i = 0 To values.Length - 1
            r.AddParameter("p" & i, values(i))
        Next
        Return r
    End Function

    Public Sub Sql(text As String, ParamArray values As Object())
        Db.ExecuteNonQuery(Request(text, values))
    End Sub

    Public Function Query(text As String, ParamArray values As Object()) As DataTable
        Return Db.ExecuteDataTable(Request(text, values))
    End Function

    ''' <summary>The rows joined by ";", each row's values by ",".</summary>
    Public Function QueryText(text As String, ParamArray values As Object()) As String
        Return String.Join(";", Query(text, values).Rows.Cast(Of DataRow)().Select(Function(r) String.Join(",", r.ItemArray)))
    End Function
End Module
