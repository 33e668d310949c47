Imports MM_CommonFunctions
Imports PrivaNor
Imports System
Imports System.Data
Imports System.Configuration
Imports System.Data.SqlClient
Imports MM_Mail
Imports Microsoft.VisualBasic

''' <summary>
''' Pushes changed column values of one MMData row up to the rows they are linked to through
''' MMColumndef meta link-up settings, writes the value into the linked row, stamps new linked rows
''' with review, owner and node data, and then reruns RowCalculation on the linked row. A missing
''' linked ID or a non-numeric value raises an error alert for the table owner.
''' </summary>
Public Class ReRowCalculationUpTree

    Private disposedValue As Boolean = False

    ''' <summary>
    ''' Set only by the constructor. Every query in the class builds a DataRequest for this provider
    ''' and runs it through _Helper, which is typed Object, so its members are bound late at run
    ''' time.
    ''' </summary>
    Private _Provider As String
    Private _Helper As Object

    Dim ObjRowCalc As RowCalculation

    Dim ObjCommFunction As CommonFunctions
    ''' <summary>
    ''' Node list handed to DiffLevels_Calc. Row_Calculation_Tree clears it and seeds it with the
    ''' linked row's node as an Integer, and FillAllParentNodes then appends each ancestor as a
    ''' String.
    ''' </summary>
    Dim ArrLstNodeNum As New ArrayList
    ''' <summary>
    ''' Queue of parent node numbers, held as strings, still waiting for their own parents to be
    ''' looked up. It is shared by FillAllParentNodes and FindChildNode and is never cleared here,
    ''' so it is only empty again once FindChildNode has drained it.
    ''' </summary>
    Dim ArrTemp As New ArrayList
    Dim ObjDiffLevels As DiffLevels
    ''' <summary>
    ''' SMTPHost and AdminMailID are passed to the mail call in MiscellaneousEntries as the host and
    ''' the sender.
    ''' </summary>
    Dim SMTPHost As String = ""
    Dim AdminMailID As String = ""
    Dim ObjMail As Mail

    ''' <summary>
    ''' Chooses the data helper from the provider name. Any value other than "Oracle" or "SqlServer"
    ''' leaves _Provider and _Helper as Nothing.
    ''' </summary>
    Public Sub New(ByVal Provider As String, ByVal connection As String)
        Select Case Provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New MM_Oracle_DBConnection.OracleDataHelper()
                _Helper.ConnectionString = connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New ValtaNix.SQLDataHelper()
                _Helper.ConnectionString = connection
        End Select
    End Sub

    'This sub acts as main calling function in re row calculation tree
    Public Sub Row_Calculation_Tree(ByVal TableNo As Integer, ByVal ID As String, ByVal ArrChangedColumns As ArrayList)

        ' For each changed column, the method resolves the linked column and row, maps this row's
        ' time period onto the linked table, works out the value, then updates or inserts it in
        ' MMData and recalculates the linked row. A failure in one column ends the loop for all
        ' later columns.
        Dim ColumnName As String
        Dim DtMetaRef As New DataTable
        Dim i As Integer = 0

        Try
            ' Built from the application settings rather than the constructor arguments. It is
            ' reused for each column, both to load the linked row and to recalculate it.
            ObjRowCalc = New RowCalculation(ConfigurationSettings.AppSettings("Provider"), ConfigurationSettings.AppSettings("ConnectionString"))


            'Get all the columns varified
            For i = 0 To ArrChangedColumns.Count - 1
                ColumnName = CType(ArrChangedColumns(i), String)

                ' META_LINK_UP holds the Meta_Name of the target column. META_LINK_UP_ID holds the
                ' name of the column in this row whose value is the target row's ID. Both lookups
                ' return "" on error.
                Dim Meta_Link_up = Get_META_LINK_UP(TableNo, ColumnName)
                Dim Meta_Link_up_ID = Get_META_LINK_UP_ID(TableNo, ColumnName)
                If IsNothing(Meta_Link_up) Then
                    Meta_Link_up = 0
                End If
                ' An empty link-up value, including the "" returned after a failed read, skips
                ' this column.
                If Not IsNothing(Meta_Link_up) And Meta_Link_up.Length <> 0 Then
                    ' Only the first matching row is used, giving the target table number in
                    ' column 0 and the target column name in column 1. Any further rows are
                    ' ignored.
                    DtMetaRef = Ref_MMColumnCalc(Meta_Link_up)
                    If DtMetaRef.Rows.Count > 0 Then

                        Dim TableNoRef = CType(CStr(DtMetaRef.Rows(0)(0)), Integer)
                        Dim ColumnNameRef = CType(DtMetaRef.Rows(0)(1), String)
                        ' GetOperandValue is called without a time period, so this reads the ID
                        ' column from whichever row of this ID the helper returns.
                        Dim IdRefValue As String = GetOperandValue(TableNo, ID, Meta_Link_up_ID)
                        ' Converts this row's TIMEPERIOD into the target table's granularity. For
                        ' example, a monthly source value "05-YYYY" linked to a quarterly table
                        ' becomes "Q2-YYYY".
                        Dim TimePeriodRef As String = CalcTimePeriod_Tree(TableNo, TableNoRef, GetOperandValue(TableNo, ID, "TIMEPERIOD"))

                        ' With no linked ID, an alert is raised and nothing is written or
                        ' recalculated for this column.
                        If IsNothing(IdRefValue) Or IdRefValue = "" Then

                            MiscellaneousEntries(TableNo, ID, TimePeriodRef, Meta_Link_up_ID, "MissingID")
                            Continue For
                        End If
                        ' A non-numeric ID throws here, and the Catch below rethrows it, which
                        ' stops the remaining columns.
                        Dim IdRef = CType(IdRefValue, Integer)

                        'Fill Data in RowCalculation
                        ObjRowCalc.Fill_Data(TableNoRef, IdRef, TimePeriodRef)

                        ' NodeNos is never assigned on the cross-table path, so it stays 0 there.
                        ' Update_TableINFO_DiffTbl then relies on the node number it looks up
                        ' itself.
                        Dim NodeNos As Integer
                        ' Linking to another table copies the raw column value. Linking within the
                        ' same table computes the value with DiffLevels over the target node and
                        ' all of its ancestors.
                        If TableNoRef <> TableNo Then

                            'Now check whether Instance of TableNoRef, Id(record with id) and Time Period AL READY EXISTS
                            Dim ColumnValueRef As String = GetOperandValue(TableNo, ID, ColumnName)
                            'Check whether value is to be updated is numeric or not
                            If Not IsNumeric(ColumnValueRef) Then
                                ' A non-numeric value only raises an alert. The value is still
                                ' written below.
                                MiscellaneousEntries(TableNo, ID, TimePeriodRef, Meta_Link_up_ID, "NotNumeric")
                            End If

                            ' An existing target row is updated. A new row is inserted and then
                            ' stamped with review, owner and node data, a step that only happens
                            ' on the insert path.
                            If IFEntryExists(TableNoRef, IdRef, ColumnNameRef, TimePeriodRef) = True Then
                                Update_MetaINFO(TableNoRef, IdRef, TimePeriodRef, ColumnNameRef, ColumnValueRef)
                            Else
                                Insert_MetaINFO(TableNoRef, IdRef, TimePeriodRef, ColumnNameRef, ColumnValueRef)
                                Update_TableINFO_DiffTbl(TableNoRef, IdRef, TimePeriodRef, NodeNos)
                            End If


                        Else

                            ' Node of the target row. It seeds the ancestor walk and also selects
                            ' the row in the existence check below.
                            NodeNos = GetNodeNo(TableNoRef, IdRef, TimePeriodRef)

                            ArrLstNodeNum.Clear()
                            ArrLstNodeNum.Add(NodeNos)
                            ' Walks up the node structure recursively, adding every ancestor of
                            ' NodeNos to ArrLstNodeNum.
                            FillAllParentNodes(NodeNos)
                            ObjDiffLevels = New DiffLevels(ConfigurationSettings.AppSettings("Provider"), ConfigurationSettings.AppSettings("ConnectionString"))
                            ' The source table and ID are passed together with the target column
                            ' name. The result becomes the value stored in the target row.
                            Dim ColumnValueRef As String = ObjDiffLevels.DiffLevels_Calc(TableNo, ID, ColumnNameRef, ArrLstNodeNum)

                            'Check whether value is to be updated is numeric or not
                            If Not IsNumeric(ColumnValueRef) Then
                                MiscellaneousEntries(TableNo, ID, TimePeriodRef, Meta_Link_up_ID, "NotNumeric")
                            End If

                            ' With a non-zero NodeNos, IFEntryExists matches on NODE_NO in place
                            ' of TIMEPERIOD. A NodeNos of 0 falls back to the time-period match.
                            If IFEntryExists(TableNoRef, IdRef, ColumnNameRef, TimePeriodRef, NodeNos) = True Then
                                Update_MetaINFO(TableNoRef, IdRef, TimePeriodRef, ColumnNameRef, ColumnValueRef)

                            Else
                                Insert_MetaINFO(TableNoRef, IdRef, TimePeriodRef, ColumnNameRef, ColumnValueRef)
                                Update_TableINFO_DiffTbl(TableNoRef, IdRef, TimePeriodRef, NodeNos)

                            End If

                        End If

                        'Row Calculation for Ref Row
                        ObjRowCalc.Row_Calculation_Main(TableNoRef, IdRef, TimePeriodRef)

                    End If
                End If
            Next
        Catch ex As Exception
            ' Rethrows with the original stack. Most helpers below catch their own errors, so the
            ' exceptions that reach this point come mainly from conversions and from the calls
            ' that are not wrapped in Try.
            Throw
        Finally
            ' Only the table held at the end is disposed. Tables from earlier iterations were
            ' replaced when DtMetaRef was reassigned.
            DtMetaRef.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Single quotes in the value, ID and period are doubled, while the column name is inserted as
    ''' given. Errors are swallowed and the affected-row count is not checked, so a failed update is
    ''' silent.
    ''' </summary>
    Private Sub Update_MetaINFO(ByVal TableNo As Integer, ByVal ID As String, ByVal TimePeriod As String, ByVal ColumnName As String, ByVal ColumnValue As String)

        Dim Request As New DataRequest(_Provider)
        Dim ReturnValue As String

        Try

            Request.RequestCommand = "Update MMData set " + ColumnName + " = '" + Replace(ColumnValue, "'", "''") + "' Where TableNo = " & TableNo & " And ID = '" & Replace(ID, "'", "''") & "' And TIMEPERIOD = '" & Replace(TimePeriod, "'", "''") & "'"
            Request.RequestCommandType = CommandType.Text
            ReturnValue = CType(_Helper.ExecuteNonQuery(Request), String)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs after an insert to fill VISIT_FREQ_DAYS from MMColumnDef.DEFAULT_REVIEW,
    ''' ASSIGNED_USER_ID from TABLE_OWNER, NEXT_VISIT_DATE as now plus that many days, and NODE_NO.
    ''' Any error leaves the row unchanged.
    ''' </summary>
    Private Sub Update_TableINFO_DiffTbl(ByVal Table_NO As Integer, ByVal ID As String, ByVal TimePrd As String, ByVal Node_No As Integer)

        Dim VISIT_FREQ_DAYS As String
        Dim ASSIGNED_USER_ID As String
        Dim NEXT_VISIT_DATE As String
        Dim ColumnValue As Integer = 0

        Try

            VISIT_FREQ_DAYS = GetVISIT_FREQ_DAYS(Table_NO)
            ASSIGNED_USER_ID = GetASSIGNED_USER_ID(Table_NO)
            ' A non-numeric review value throws in CInt, and the catch then skips the whole
            ' update. The date is stored as text in the current culture's default format.
            NEXT_VISIT_DATE = Now.AddDays(CInt(VISIT_FREQ_DAYS))
            ' A looked-up node of 0 falls back to the caller's node. For example, a lookup of 0
            ' with Node_No 7 writes 7.
            ColumnValue = GetNodeNo(Table_NO, ID, TimePrd)

            If ColumnValue = 0 Then
                ColumnValue = Node_No
            End If
            Update_INFO(Table_NO, ID, TimePrd, VISIT_FREQ_DAYS, ASSIGNED_USER_ID, NEXT_VISIT_DATE, ColumnValue)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Filters MMColumnDef by table only, so the helper reads DEFAULT_REVIEW from one of that
    ''' table's column rows. On error the function returns Nothing.
    ''' </summary>
    Private Function GetVISIT_FREQ_DAYS(ByVal TableNo As Integer) As String

        Dim Request As New DataRequest(_Provider)
        Dim ReturnValue As String

        Try
            Request.RequestCommand = "Select DEFAULT_REVIEW  from MMColumnDef where TableNo = " & TableNo
            Request.RequestCommandType = CommandType.Text
            ReturnValue = CType(_Helper.ExecuteAndReadString(Request, "DEFAULT_REVIEW"), String)

            GetVISIT_FREQ_DAYS = ReturnValue

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Same lookup for TABLE_OWNER, returning "" on error. MiscellaneousEntries converts the result
    ''' with CInt.
    ''' </summary>
    Private Function GetASSIGNED_USER_ID(ByVal TableNo As Integer) As String

        Dim Request As New DataRequest(_Provider)
        Dim ReturnValue As String
        'TABLE_OWNER

        Try
            Request.RequestCommand = "Select TABLE_OWNER  from MMColumnDef where TableNo = " & TableNo
            Request.RequestCommandType = CommandType.Text
            ReturnValue = CType(_Helper.ExecuteAndReadString(Request, "TABLE_OWNER"), String)
            GetASSIGNED_USER_ID = ReturnValue
        Catch ex As Exception
            GetASSIGNED_USER_ID = ""
        End Try

    End Function

    ''' <summary>
    ''' Writes the review, owner, next-visit and node fields for one TableNo, ID and TIMEPERIOD. The
    ''' string values are placed inside quotes as they are given. Errors are swallowed.
    ''' </summary>
    Private Sub Update_INFO(ByVal Table_NO As Integer, ByVal ID As String, ByVal TimePrd As String, _
    ByVal VISIT_FREQ_DAYS As String, ByVal ASSIGNED_USER_ID As String, ByVal NEXT_VISIT_DATE As String, ByVal NODENO As Integer)

        Dim Request As New DataRequest(_Provider)
        Dim ReturnValue As String

        Try

            Request.RequestCommand = "Update MMData set VISIT_FREQ_DAYS ='" + VISIT_FREQ_DAYS + "', ASSIGNED_USER_ID = '" + ASSIGNED_USER_ID + "', NEXT_VISIT_DATE = '" + NEXT_VISIT_DATE + "', NODE_NO = " & NODENO & " Where TableNo = " & Table_NO & " And ID = '" & ID & "' And TIMEPERIOD = '" & TimePrd & "'"
            Request.RequestCommandType = CommandType.Text
            ReturnValue = CType(_Helper.ExecuteNonQuery(Request), String)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Inserts only the key columns and the one target column, so every other column takes its
    ''' database default. Errors are swallowed.
    ''' </summary>
    Private Sub Insert_MetaINFO(ByVal TableNo As Integer, ByVal ID As String, ByVal TimePeriod As String, ByVal ColumnName As String, ByVal ColumnValue As String)

        Dim Request As New DataRequest(_Provider)
        Dim ReturnValue As String

        Try

            Request.RequestCommand = "Insert into MMData (TableNo, ID,TIMEPERIOD, " + ColumnName + ")VALUES (" & TableNo & ",'" + Replace(ID, "'", "''") + "','" + Replace(TimePeriod, "'", "''") + "','" + Replace(ColumnValue, "'", "''") + "')"
            Request.RequestCommandType = CommandType.Text
            ReturnValue = _Helper.ExecuteNonQuery(Request)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns the NODE_NO as an Integer. If the read or the CInt conversion fails, the default 0
    ''' is returned, which is the value Update_TableINFO_DiffTbl tests for.
    ''' </summary>
    Private Function GetNodeNo(ByVal TableNo As Integer, ByVal ID As String, ByVal Time_Period As String) As Integer

        Dim Request As New DataRequest(_Provider)
        Dim ReturnValue As String

        Try
            Request.RequestCommand = "Select NODE_NO from MMData where TableNo = " & TableNo & " And ID = '" & ID & "' And Timeperiod = '" & Time_Period & "'"
            Request.RequestCommandType = CommandType.Text
            ReturnValue = _Helper.ExecuteAndReadString(Request, "NODE_NO")
            GetNodeNo = CInt(ReturnValue)
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' NodeType 1 is passed as the string "1". Each parent in column 0 is added to both the result
    ''' list and the queue, and FindChildNode then calls back into this method for each queued
    ''' parent, so the walk climbs until no parents are left.
    ''' </summary>
    Private Sub FillAllParentNodes(ByVal NodeNo As Integer)


        Dim DtNode As New DataTable
        Dim NodeType As Integer = 1
        'Get all the parents of ID passed and fill the Node and Parent NodeNo

        Try
            ObjCommFunction = New CommonFunctions(ConfigurationSettings.AppSettings("Provider"), ConfigurationSettings.AppSettings("ConnectionString"))
            DtNode = ObjCommFunction.SELECT_MMNODESTRUCTURE_PARENTNODES(NodeNo, CStr(NodeType))

            If DtNode.Rows.Count > 0 Then
                ' There is no duplicate check. A node reached by two paths is queued and added to
                ' ArrLstNodeNum once for each path.
                For i = 0 To DtNode.Rows.Count - 1
                    ArrLstNodeNum.Add(DtNode.Rows(i)(0).ToString)
                    ArrTemp.Add(DtNode.Rows(i)(0).ToString)
                Next
            End If
            If ArrTemp.Count <> 0 Then
                FindChildNode(ArrTemp)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Pops the head of the queue by finding the string form of its integer value, then expands it.
    ''' The parameter refers to the same ArrayList as the field, so nested calls push onto the very
    ''' queue this loop drains.
    ''' </summary>
    Private Sub FindChildNode(ByVal ArrTemp As ArrayList)

        If ArrTemp.Count <> 0 Then
            Do While ArrTemp.Count <> 0
                Dim Node As Integer
                Dim Index As Integer
                If ArrTemp.Count <> 0 Then
                    Node = CType(ArrTemp(0), Integer)
                    Index = ArrTemp.IndexOf(CStr(Node))
                    ArrTemp.RemoveAt(Index)
                    FillAllParentNodes(Node)
                End If
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Looks up the target Meta_Name for one column of one table, returning "" on error.
    ''' </summary>
    Private Function Get_META_LINK_UP(ByVal TableNo As Integer, ByVal ColumnName As String) As String

        Dim Request As New DataRequest(_Provider)
        Dim ReturnValue As String

        Try
            Request.RequestCommand = "Select Meta_Link_Up from MMColumndef where  Column_Name = '" + (ColumnName) + "' And TableNo = " & TableNo
            Request.RequestCommandType = CommandType.Text
            ReturnValue = CType(_Helper.ExecuteAndReadString(Request, "Meta_Link_Up"), String)
            Get_META_LINK_UP = ReturnValue
        Catch ex As Exception
            Get_META_LINK_UP = ""
        End Try

    End Function


    ''' <summary>
    ''' Looks up the name of the column that holds the linked row's ID, returning "" on error.
    ''' </summary>
    Private Function Get_META_LINK_UP_ID(ByVal TableNo As Integer, ByVal ColumnName As String) As String

        Dim Request As New DataRequest(_Provider)
        Dim ReturnValue As String

        Try
            Request.RequestCommand = "Select Meta_Link_up_ID from MMColumndef where  Column_Name = '" + (ColumnName) + "' And TableNo = " & TableNo
            Request.RequestCommandType = CommandType.Text
            ReturnValue = CType(_Helper.ExecuteAndReadString(Request, "Meta_Link_up_ID"), String)
            Get_META_LINK_UP_ID = ReturnValue
        Catch ex As Exception
            Get_META_LINK_UP_ID = ""
        End Try

    End Function

    ''' <summary>
    ''' Reads one column for a row matched on table, numeric ID and period, with the ID compared
    ''' unquoted. On error the function returns Nothing.
    ''' </summary>
    Private Function FindMetaData(ByVal TableNo As Integer, ByVal ID As Integer, ByVal Timeperiod As String, ByVal ColumnName As String) As String

        Dim Request As New DataRequest(_Provider)
        Dim ReturnValue As String

        Try
            Request.RequestCommand = "Select " & ColumnName & " from MMData where TableNo = " & TableNo & "And ID =" & ID & "And TIMEPERIOD='" + Timeperiod + "'"
            Request.RequestCommandType = CommandType.Text
            ReturnValue = CType(_Helper.ExecuteAndReadString(Request, ColumnName), String)
            FindMetaData = ReturnValue

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Finds the table and column whose Meta_Name equals the link-up value. On error it returns
    ''' Nothing, and the caller's Rows access then raises.
    ''' </summary>
    Private Function Ref_MMColumnCalc(ByVal MetaLinkUpEntry As String) As DataTable

        Dim Request As New DataRequest(_Provider)

        Try
            Request.RequestCommand = "Select TableNo,Column_Name from MMColumndef where  Meta_Name = '" + (MetaLinkUpEntry) + "'"
            Request.RequestCommandType = CommandType.Text
            Return CType(_Helper.ExecuteDataTable(Request), DataTable)

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Builds one of three queries: by TableNo and ID; with TIMEPERIOD added when one is given; or,
    ''' if NodeNO is non-zero, by NODE_NO, which replaces the earlier query. An error returns False.
    ''' </summary>
    Private Function IFEntryExists(ByVal Table_No As Integer, ByVal ID As String, ByVal ColumnName As String, Optional ByVal TimePeriod As String = "", Optional ByVal NodeNO As Integer = 0) As Boolean

        Dim Dt As New DataTable
        Dim Request As New DataRequest(_Provider)

        Try

            If TimePeriod = "" Then
                Request.RequestCommand = "Select * from MMData where  TableNo = " & (Table_No) & " And ID = '" + (ID) + "'"
            Else
                Request.RequestCommand = "Select * from MMData where  TableNo = " & (Table_No) & " And ID = '" + (ID) + "' And TIMEPERIOD = '" + (TimePeriod) + "'"
            End If
            If NodeNO <> 0 Then
                Request.RequestCommand = "Select * from MMData where  TableNo = " & (Table_No) & " And ID = '" + (ID) + "' And NODE_NO = " & (NodeNO) & ""
            End If

            Request.RequestCommandType = CommandType.Text
            Dt = CType(_Helper.ExecuteDataTable(Request), DataTable)
            If Dt.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Period codes come from MMTableDef.TIME_PERIOD: Y, Q, M, W or I. Values look like
    ''' "part-year", where Split index 1 is the year part. Mapping is allowed only from a finer to
    ''' an equal or coarser period, or to I. Other pairs jump to last1 and return Nothing.
    ''' </summary>
    Private Function CalcTimePeriod_Tree(ByVal Table_Main As String, ByVal Table_Ref As String, ByVal TP_Main As String) As String

        Dim TimePeriod_Main As String
        Dim TimePeriod_Ref As String
        Dim mainvalue As String = ""
        Dim refvalue As String = ""

        Try

            'Based on Time Periods of Table_Main and Table_Ref , Return Desired Time Period
            TimePeriod_Main = GetTimePeriod(CInt(Table_Main))
            TimePeriod_Ref = GetTimePeriod(CInt(Table_Ref))


            ' If either table has no period code, the function returns Nothing, and the Fill_Data
            ' and MMData calls run with that value.
            If TimePeriod_Main <> "" And TimePeriod_Ref <> "" Then
                If TimePeriod_Main = "Y" Then

                    If TimePeriod_Ref = "Y" Then
                        mainvalue = TP_Main
                        Return mainvalue
                    ElseIf TimePeriod_Ref = "I" Then
                        mainvalue = "I"
                        Return mainvalue
                    Else
                        GoTo last1
                    End If

                ElseIf TimePeriod_Main = "Q" Then
                    If TimePeriod_Ref = "Y" Then
                        ' Quarter to year keeps the year part, so "Q3-YYYY" becomes "YYYY".
                        mainvalue = Split(TP_Main, "-")(1)
                        Return mainvalue
                    ElseIf TimePeriod_Ref = "Q" Then
                        mainvalue = TP_Main
                        Return mainvalue
                    ElseIf TimePeriod_Ref = "I" Then
                        mainvalue = "I"
                        Return mainvalue
                    Else
                        GoTo last1
                    End If

                ElseIf TimePeriod_Main = "M" Then
                    If TimePeriod_Ref = "Y" Then
                        Return Split(TP_Main, "-")(1)
                    ElseIf TimePeriod_Ref = "Q" Then
                        refvalue = Split(TP_Main, "-")(1)
                        ' Each month is matched by its "NN-" prefix. Month text matching none of
                        ' them returns mainvalue, which is still "" at this point.
                        If TP_Main.Contains("01-") Or TP_Main.Contains("02-") Or TP_Main.Contains("03-") Then
                            Return ("Q1" & "-" & refvalue)
                        ElseIf TP_Main.Contains("04-") Or TP_Main.Contains("05-") Or TP_Main.Contains("06-") Then
                            Return "Q2" & "-" & refvalue
                        ElseIf TP_Main.Contains("07-") Or TP_Main.Contains("08-") Or TP_Main.Contains("09-") Then
                            Return "Q3" & "-" & refvalue
                        ElseIf TP_Main.Contains("10-") Or TP_Main.Contains("11-") Or TP_Main.Contains("12-") Then
                            Return "Q4" & "-" & refvalue
                        Else
                            Return mainvalue
                        End If
                    ElseIf TimePeriod_Ref = "M" Then
                        mainvalue = TP_Main
                        Return mainvalue
                    ElseIf TimePeriod_Ref = "I" Then
                        mainvalue = "I"
                        Return mainvalue
                    Else
                        GoTo last1
                    End If


                ElseIf TimePeriod_Main = "W" Then
                    If TimePeriod_Ref = "Y" Then
                        mainvalue = Split(TP_Main, "-")(1)
                        Return mainvalue
                    ElseIf TimePeriod_Ref = "Q" Then

                        refvalue = Split(TP_Main, "-")(1)
                        ' Week bands resolve by the first branch taken: weeks 1 to 12 give Q1, 13
                        ' to 25 give Q2, 26 to 38 give Q3, and 39 or more give Q4. For example,
                        ' "30-YYYY" becomes "Q3-YYYY". A week of 0 or less returns Nothing.
                        Dim Week As Integer = CInt(Split(TP_Main, "-")(0))

                        If Week > 0 Then
                            If Week <= 12 Then
                                mainvalue = "Q1" & "-" & refvalue
                                Return mainvalue
                            ElseIf Week <= 25 And Week >= 12 Then
                                mainvalue = "Q2" & "-" & refvalue
                                Return mainvalue
                            ElseIf Week <= 38 And Week >= 25 Then
                                mainvalue = "Q3" & "-" & refvalue
                                Return mainvalue
                            ElseIf Week >= 38 Then
                                mainvalue = "Q4" & "-" & refvalue
                                Return mainvalue
                            End If
                        Else
                            GoTo last1
                        End If
                    ElseIf TimePeriod_Ref = "M" Then
                        refvalue = Split(TP_Main, "-")(1)
                        Dim TP As String = TP_Main.Substring(0, TP_Main.IndexOf("-"))
                        Dim WeekDate As Date
                        ' The text "01/01/year" is parsed with the current culture. Adding week
                        ' times 7 days gives the month: week 5 adds 35 days, landing in February,
                        ' so the result is "02-YYYY".
                        Dim strDate As String = "01/01/" & refvalue
                        WeekDate = CDate(strDate)
                        Dim NoofDays As Integer = CInt(TP) * 7
                        WeekDate = WeekDate.AddDays(NoofDays)
                        Dim Month As Integer = WeekDate.Month
                        mainvalue = Format(Month, "00") + "-" + refvalue
                        Return mainvalue
                    ElseIf TimePeriod_Ref = "W" Then
                        mainvalue = TP_Main
                        Return mainvalue
                    ElseIf TimePeriod_Ref = "I" Then
                        mainvalue = "I"
                        Return mainvalue
                    Else
                        GoTo last1
                    End If


                ElseIf TimePeriod_Main = "I" Then
                    If TimePeriod_Ref = "I" Then
                        mainvalue = TimePeriod_Main
                        Return mainvalue
                    Else
                        GoTo last1
                    End If

                End If
            Else
                Return Nothing
            End If


            ' This is reached only when the main code is none of Y, Q, M, W or I. It and the last1
            ' jumps end without a return value, so those paths return Nothing, as any caught
            ' exception does too.
            GoTo Last
line1:

        Catch e As Exception

        End Try

last1:
Last:

    End Function

    ''' <summary>
    ''' Returns "" when the read fails, which makes CalcTimePeriod_Tree return Nothing.
    ''' </summary>
    Private Function GetTimePeriod(ByVal TableNO As Integer) As String
        Dim Value As String = ""
        Dim Request As New DataRequest(_Provider)
        Try
            Request.RequestCommand = "Select TIME_PERIOD from MMTableDef where TableNo = " & TableNO
            Request.RequestCommandType = CommandType.Text
            Value = CType(_Helper.ExecuteAndReadString(Request, "TIME_PERIOD"), String)
            Return Value
        Catch ex As Exception
            Return Value
        End Try

    End Function


    ''' <summary>
    ''' The operand is inserted as a column name. Every caller in this class leaves out TimePeriod,
    ''' so the query matches all periods of the ID. An error returns "".
    ''' </summary>
    Private Function GetOperandValue(ByVal TableNo As Integer, ByVal ID As String, ByVal operand As String, Optional ByVal TimePeriod As String = "") As String

        'Returns Id in particular TableNo and all
        Dim Request As New DataRequest(_Provider)

        Try

            If TimePeriod = "" Then
                'Porform calculation for all Time periods
                Request.RequestCommand = "Select " & operand & " from MMData where TableNo = " & TableNo & "  And ID ='" & ID & "'"
            Else
                Request.RequestCommand = "Select " & operand & " from MMData where TableNo = " & TableNo & "  And ID ='" & ID & "'  And TIMEPERIOD = '" & TimePeriod & "'"
            End If
            Request.RequestCommandType = CommandType.Text
            Return CType(_Helper.ExecuteAndReadString(Request, operand), String)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Raises one error alert for the table owner and emails it. Any earlier alert with the same
    ''' user, type and reference is removed first, so repeated failures leave one alert.
    ''' </summary>
    Private Sub MiscellaneousEntries(ByVal Table_NO As Integer, ByVal ID As String, ByVal TimePrd As String, ByVal MetaLinkUpId As String, ByVal strid As String, Optional ByVal Column_Name As String = "")

        Dim VARIANCEKEY As String
        Dim VARIANCEDATE As DateTime
        Dim BatchName As String
        Dim TableName As String
        Dim AlertRef As String

        Dim ASSIGNED_USER_ID As String = GetASSIGNED_USER_ID(Table_NO)
        Dim AlertType As String = "E" 'Error Alert

        ' For example, table 4, period "Q2-YYYY" and link column PARENT_ID give the reference
        ' "4^Q2-YYYY^PARENT_ID".
        AlertRef = Table_NO & "^" & TimePrd & "^" & MetaLinkUpId

        'Required Missing data alert 
        If strid = "MissingID" Then
            VARIANCEKEY = "Cannot flow meta data up tree as specified ID of " & MetaLinkUpId & " does not contains any data"
        Else
            ' This call sits outside the Try, so a failure here propagates to Row_Calculation_Tree
            ' and is rethrown.
            TableName = GetTableName(Table_NO)
            VARIANCEKEY = "Cannot flow meta data up tree is not numeric so cannot be amended. Data with not numeric data is on table " & _
            TableName & "," & TimePrd & " with ID of " & MetaLinkUpId
        End If

        VARIANCEDATE = Now
        BatchName = ""

        Dim Emails As String()
        Dim ErrorBody As String
        Dim ErrorSubject As String

        Try

            ' An owner ID that is empty or non-numeric fails in CInt. The catch then drops the
            ' alert and the mail.
            If If_EntryExists(CInt(ASSIGNED_USER_ID), AlertType, AlertRef) Then

                SMTP_DELETE_MMALERT_FOR_USER(CInt(ASSIGNED_USER_ID), AlertRef)
            End If

                ' For an inactive user the old alert has already been deleted, but no new alert or
                ' mail is produced.
                If GetUser_Active(CInt(ASSIGNED_USER_ID)) = "N" Then
                    Exit Sub
                End If

                SMTP_INSERT_MMALERT_FOR_USER(CInt(ASSIGNED_USER_ID), AlertType, AlertRef, VARIANCEKEY, VARIANCEDATE, BatchName)

                If GetEmail(CInt(ASSIGNED_USER_ID)) <> "" Then
                    ' The stored email field may hold several addresses separated by semicolons.
                    Emails = GetEmail(CInt(ASSIGNED_USER_ID)).Split(";"c)
                    ErrorSubject = VARIANCEKEY
                    ErrorBody = VARIANCEKEY

                    ObjMail = New MM_Mail.Mail
                    ObjMail.SendMailToMultipleReceipent(SMTPHost, AdminMailID, Emails, Nothing, ErrorSubject, ErrorBody, Nothing, 25)
                End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' There is no Try here, so errors reach the caller.
    ''' </summary>
    Function GetTableName(ByVal TableNO As Integer) As String

        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "select " & " TABLE_NAME" & " from MMTABLEDEF where TABLENO = " & TableNO
        Request.RequestCommandType = CommandType.Text
        Return CType(_Helper.ExecuteAndReadString(Request, "TABLE_NAME"), String)

    End Function

    ''' <summary>
    ''' Inserts the alert through a stored procedure with typed parameters. MiscellaneousEntries
    ''' passes its empty BatchName as VERSION.
    ''' </summary>
    Public Function SMTP_INSERT_MMALERT_FOR_USER(ByVal USER_ID As Integer, ByVal ALERT_TYPE As String, ByVal ALERT_REF As String, ByVal ALERT_DESC As String, ByVal CREATE_DATE As DateTime, ByVal VERSION As String) As Integer

        Dim Request As DataRequest

        Request = New DataRequest(_Provider)
        Request.RequestCommand = "SMTP_INS_MMALERT_FOR_USER"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Int)
        Request.AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.VarChar)
        Request.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.VarChar)
        Request.AddParameter("ALERT_DESC", ALERT_DESC, DataRequest.datatype.VarChar)
        Request.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.DateTime)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.VarChar)
        Return CInt(_Helper.ExecuteNonQuery(Request))

    End Function

    ''' <summary>
    ''' Only the user and the reference are passed, so the alert type plays no part in this call.
    ''' </summary>
    Public Function SMTP_DELETE_MMALERT_FOR_USER(ByVal USER_ID As Integer, ByVal ALERT_REF As String) As Integer

        Dim Request As DataRequest

        Request = New DataRequest(_Provider)
        Request.RequestCommand = "SMTP_DEL_MMALERT_FOR_USER"
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Int)
        Request.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.VarChar)
        Return CInt(_Helper.ExecuteNonQuery(Request))

    End Function

    ''' <summary>
    ''' A Nothing table counts as no entry and returns False.
    ''' </summary>
    Public Function If_EntryExists(ByVal User_ID As Integer, ByVal AlertType As String, ByVal AlertRef As String) As Boolean

        Dim Request As DataRequest
        Dim ReturnValue As Boolean = False
        Dim Dt As DataTable = Nothing

        Request = New DataRequest(_Provider)
        Request.RequestCommand = "select * from MMAlerts where USER_ID = " & User_ID & " And ALERT_TYPE = '" & AlertType & "' And ALERT_REF ='" & AlertRef & "'"
        Request.RequestCommandType = CommandType.Text
        Dt = CType(_Helper.ExecuteDataTable(Request), DataTable)

        If Not Dt Is Nothing Then
            If Dt.Rows.Count > 0 Then
                ReturnValue = True
            Else
                ReturnValue = False
            End If
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' MiscellaneousEntries treats a value of "N" as inactive.
    ''' </summary>
    Function GetUser_Active(ByVal User_ID As Integer) As String

        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "select " & " USER_ACTIVE" & " from MMUSER where USER_ID = " & User_ID
        Request.RequestCommandType = CommandType.Text
        Return CType(_Helper.ExecuteAndReadString(Request, "USER_ACTIVE"), String)

    End Function

    ''' <summary>
    ''' Returns the raw email field, which may list several addresses separated by semicolons.
    ''' </summary>
    Function GetEmail(ByVal User_ID As Integer) As String

        Dim Request As New DataRequest(_Provider)

        Request.RequestCommand = "select " & " email" & " from MMUSER where USER_ID = " & User_ID
        Request.RequestCommandType = CommandType.Text
        Return CType(_Helper.ExecuteAndReadString(Request, "email"), String)

    End Function
End Class
