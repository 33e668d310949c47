' Sums numeric cells from the MMData table across a list of node numbers for one table number,
' record ID and column. The constructor picks an Oracle or SQL Server helper from the provider
' name, and that name is also passed to every request. DiffLevels_Calc calls GetOperandValue once
' per node. Each call first reads MMData's column list to check the requested column, then selects
' that column's value for the node.
Option Explicit On

Imports MM_Oracle_DBConnection
Imports ValtaNix
Imports PrivaNor

Public Class DiffLevels
    Dim _Helper As Object
    Dim _Provider As String

    ''' <summary>
    ''' The provider match is case-sensitive. Any other string leaves _Helper and _Provider unset.
    ''' </summary>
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
    ''' Adds each node's value into a Decimal and returns the total as a String. For example, nodes
    ''' holding 3.5 and 1.5 give 5.0. If an exception is raised partway through, the sum gathered so
    ''' far is returned rather than an error.
    ''' </summary>
    Public Function DiffLevels_Calc(ByVal TableNo As Integer, ByVal ID As String, ByVal ColumnName As String, ByVal ArrNodeLst As ArrayList) As String
        Dim sumArgs As Decimal = 0.0
        Dim argCount As Integer
        Try
            For argCount = 0 To ArrNodeLst.Count - 1
                sumArgs += GetOperandValue(TableNo, ID, ArrNodeLst(argCount), ColumnName)
            Next

            Return sumArgs
        Catch Ex As Exception
            Return sumArgs
        End Try
    End Function

Private Function GetOperandValue(ByVal TableNo As Integer, ByVal ID As String, ByVal NodeNo As Integer, ByVal Column_Name As String) As Decimal
Dim strValue As String
Dim objRequest As New DataRequest(_Provider)
Try
Dim objColumns As New DataRequest(_Provider)
' This condition matches no rows, so the result carries only MMData's column schema. The caller's
' column name can then be checked against real columns before it is put into SQL text.
objColumns.RequestCommand = "Select * From MMData Where 1 = 0"
objColumns.RequestCommandType = CommandType.Text
Dim dtColumns As DataTable = CType(_Helper.ExecuteDataTable(objColumns), DataTable)
' Returns 0 when the schema can't be read, the name is Nothing, or the column doesn't exist.
If dtColumns Is Nothing OrElse Column_Name Is Nothing OrElse Not dtColumns.Columns.Contains(Column_Name) Then
	Return 0
End If
' The column name comes from the schema, and single quotes in ID are doubled inside the literal.
objRequest.RequestCommand = "Select " & dtColumns.Columns(Column_Name).ColumnName & " From MMData Where TableNo = " & TableNo & " And ID = '" & Replace(ID, "'", "''") & "'" & " And NODE_NO = " & NodeNo
objRequest.RequestCommandType = CommandType.Text
strValue = _Helper.ExecuteAndReadString(objRequest, Column_Name)
' The text is converted to Decimal on return. A value that cannot convert is
' caught, and the function then returns 0.
Return strValue
Catch ex As Exception
End Try
End Function
End Class
