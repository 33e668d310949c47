' Supplies data-entry lookups for the partial PseudoTables class. Every method follows the same
' path: build a DataRequest on the shared _Provider, set a command name or SQL text and its
' command type, attach typed parameters, then pass the request to the shared _Helper to execute.
' Results come back as a DataTable, an open IDataReader, or a single value read from the first
' row's COUNT column. The methods keep no state of their own beyond _Provider and _Helper, so they
' can be called in any order.
Imports System.Data
Imports System.Data.SqlClient
Imports PrivaNor
Partial Public Class PseudoTables
    Implements IDisposable
#Region " public Function Select_GroupName_DataEntry "
    Public Function Select_GroupName_DataEntry(ByVal TABLE_NO As Integer) As DataTable
        Dim Req As New DataRequest(_Provider)
        Req.RequestCommand = "SEL_GROUPNAME_TBLLAYOUT"
        Req.RequestCommandType = CommandType.StoredProcedure
        Req.AddParameter("TABLENO", TABLE_NO, DataRequest.datatype.number)
        Return _Helper.ExecuteDataTable(Req)
    End Function
#End Region
#Region " public Function Select_ColInfo_Not_In_MmtableLayout "
    Public Function Select_ColInfo_Not_In_MmtableLayout(ByVal TABLE_NO As Integer) As DataTable
        Dim Req As New DataRequest(_Provider)
        ' Returns MMCOLUMNDEF rows for the table whose COLUMN_NAME does not appear in
        ' MMTABLELAYOUT for the same table number. The integer is written into the text twice, so
        ' TABLE_NO 5 gives TABLENO=5 in both the subquery and the outer filter.
        Req.RequestCommand = "SELECT * FROM MMCOLUMNDEF WHERE COLUMN_NAME NOT IN (SELECT COLUMN_NAME FROM MMTABLELAYOUT WHERE TABLENO=" & TABLE_NO & ") AND TABLENO=" & TABLE_NO & ""
        Req.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteDataTable(Req)
    End Function
#End Region
#Region " public Function SEL_DATA_FROM_MMDATA "
    ''' <summary>
    ''' Returns a reader rather than a buffered table, so the caller receives the open result and
    ''' has to read it and then dispose it.
    ''' </summary>
    Public Function SEL_DATA_FROM_MMDATA(ByVal table_no As Integer, ByVal Col_Name As String) As IDataReader
        Dim Req As New DataRequest(_Provider)
        Req.RequestCommand = "SEL_MMDATA"
        Req.RequestCommandType = CommandType.StoredProcedure
        Req.AddParameter("TABLENO", table_no, DataRequest.datatype.number)
        Req.AddParameter("NAME", Col_Name, DataRequest.datatype.name)
        Return _Helper.ExecuteReader(Req)
    End Function
    ''' <summary>
    ''' Calls the same SEL_MMDATA procedure as the reader overload, but filters by TIMEPERIOD and ID
    ''' instead of NAME and buffers the result into a DataTable.
    ''' </summary>
    Public Function SEL_DATA_FROM_MMDATA(ByVal table_no As Integer, ByVal timeperod As String, ByVal id As String) As DataTable
        Dim Req As New DataRequest(_Provider)
        Req.RequestCommand = "SEL_MMDATA"
        Req.RequestCommandType = CommandType.StoredProcedure
        Req.AddParameter("TABLENO", table_no, DataRequest.datatype.number)
        Req.AddParameter("TIMEPERIOD", timeperod, DataRequest.datatype.name)
        Req.AddParameter("ID", id, DataRequest.datatype.name)
        Return _Helper.ExecuteDataTable(Req)
    End Function
#End Region

#Region " public Function SEL_DATA_FROM_MMCOLUMNDEF "
    ''' <summary>
    ''' Also returns an IDataReader, which the caller has to consume and dispose.
    ''' </summary>
    Public Function SEL_DATA_FROM_MMCOLUMNDEF(ByVal table_no As Integer, ByVal Col_Name As String) As IDataReader
        Dim Req As New DataRequest(_Provider)
        Req.RequestCommand = "SEL_MMCOLUMNDEF"
        Req.RequestCommandType = CommandType.StoredProcedure
        Req.AddParameter("TABLENO", table_no, DataRequest.datatype.number)
        Req.AddParameter("COLNAME", Col_Name, DataRequest.datatype.name)
        Return _Helper.ExecuteReader(Req)
    End Function
#End Region

#Region " public Function SelectEditTypeAndStatus As DataTable"
    Public Function SelectEditTypeAndStatus(ByVal tableno As Integer) As DataTable
        Dim Req As New DataRequest(_Provider)
        Req.RequestCommand = "SEL_EDITTYPE"
        Req.RequestCommandType = CommandType.StoredProcedure
        ' The parameter name is passed in lowercase here, while the other procedures in this file
        ' receive an uppercase TABLENO.
        Req.AddParameter("tableno", tableno, DataRequest.datatype.number)
        Return _Helper.ExecuteDataTable(Req)
    End Function
#End Region

#Region " public Function SelectOwnedBy As DataTable"
    Public Function SelectOwnedBy(ByVal Node_Num As Integer) As DataTable
        Dim Req As New DataRequest(_Provider)
        Req.RequestCommand = "SEL_OWNEDBY"
        Req.RequestCommandType = CommandType.StoredProcedure
        Req.AddParameter("Node_Num", Node_Num, DataRequest.datatype.number)
        Return _Helper.ExecuteDataTable(Req)
    End Function
#End Region

#Region " public Function EXIST_METANAME_MMCOLUMNDEF As Int32 "
    Public Function EXIST_METANAME_MMCOLUMNDEF(ByVal Table_No As Integer, ByVal ColumnName As String) As Int32
        Dim dt As DataTable = Nothing
        Dim Req As New DataRequest(_Provider)
        Req.RequestCommand = "SEL_CHK_EXIST_METANAME"
        Req.RequestCommandType = CommandType.StoredProcedure
        Req.AddParameter("TABLENO", Table_No, DataRequest.datatype.number)
        ' COLUMN_NAME is sent with the value datatype, while the other column-name parameters in
        ' this file use the name datatype.
        Req.AddParameter("COLUMN_NAME", ColumnName, DataRequest.datatype.value)

        dt = _Helper.ExecuteDataTable(Req)
        If Not dt Is Nothing Then
            ' Takes COUNT from the first row and converts it to Int32 on return. The result table
            ' must hold at least one row, or Rows(0) throws.
            Return dt.Rows(0)("COUNT")
        End If
    End Function
#End Region

#Region " public Function TOPNODE_MMNODESTRUCTURE As Int32 "
    Public Function TOPNODE_MMNODESTRUCTURE(ByVal NODE_NUM As Integer) As Int32
        Dim dt As DataTable = Nothing
        Dim Req As New DataRequest(_Provider)
        Req.RequestCommand = "SEL_TOPNODE_DATASHEET"
        Req.RequestCommandType = CommandType.StoredProcedure
        Req.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.number)

        dt = _Helper.ExecuteDataTable(Req)
	    If Not dt Is Nothing Then
  		    If dt IsNot Nothing Then
			    ' The top-node result is also read from the COUNT column of the first row, so the
			    ' procedure's result needs at least one row that carries that column.
			    Return dt.Rows(0)("COUNT")
		    End If
	    End If
    End Function
#End Region
#Region " public SELECT_FILTERCOL_MMCOLUMNDEF As DataTable "
    Public Function SELECT_FILTERCOL_MMCOLUMNDEF(ByVal tableno As Integer) As DataTable
        Dim Req As New DataRequest(_Provider)
        Req.RequestCommand = "SEL_FILTERCOL_MMCOLUMNDEF"
        Req.RequestCommandType = CommandType.StoredProcedure
        Req.AddParameter("TABLENO", tableno, DataRequest.datatype.number)
        Return _Helper.ExecuteDataTable(Req)
    End Function
#End Region
End Class
