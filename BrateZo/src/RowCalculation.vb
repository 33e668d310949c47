Imports System.Configuration
Imports MSScriptControl

''' <summary>
''' Keeps the calculated columns of one MMData row, keyed by table number, ID and time period,
''' consistent after an edit. Each formula from MMColumndef is evaluated with the row's current
''' values and the results are written back. Passes repeat until one changes nothing. Columns whose
''' stored value then differs from a snapshot taken before the edit are passed on to
''' ReRowCalculationUpTree.
''' </summary>
Public Class RowCalculation
    ''' <summary>
    ''' Calculation rows from GetColumnCalc: item 0 is the target column name, item 1 the formula,
    ''' item 2 the valid format. Its row order fixes the row order of DtOrgValues and DtTemp, which
    ''' are paired with it by index.
    ''' </summary>
    Dim DtMMColcalc As New DataTable
    Dim DtMMData_Initial As New DataTable
    ''' <summary>
    ''' Results of the current pass, one ColumnName/Value row per formula; it is cleared after each
    ''' write-back.
    ''' </summary>
    Dim DtTemp As New DataTable
    ''' <summary>
    ''' Snapshot of the calculated columns' stored values, read before the edited value is written,
    ''' so GetChangedCol can tell which columns the whole run changed.
    ''' </summary>
    Dim DtOrgValues As New DataTable
    Dim ArAllOperands As New ArrayList
    ''' <summary>
    ''' Names of columns whose value changed, starting with the edited column; handed to
    ''' ReRowCalculationUpTree at the end of Row_Calculation_Main.
    ''' </summary>
    Dim ArrChangedColumns As New ArrayList
    ''' <summary>
    ''' Collects error texts for the caller; Row_Calculation_Main returns this same list.
    ''' </summary>
    Public ArError As New ArrayList
    ''' <summary>
    ''' COM script control that EvaluateColCalc uses to evaluate formulas as VBScript.
    ''' </summary>
    Private _ScriptControl As ScriptControl = New ScriptControlClass
    Dim ObjRowCalcTree As ReRowCalculationUpTree
    ''' <summary>
    ''' Declared as Object, so ConnectionString, ExecuteNonQuery, ExecuteDataTable and the
    ''' ExecuteAndRead calls bind late at run time.
    ''' </summary>
    Private _Helper As Object
    Private _Provider As String
    Dim disposedValue As Boolean = False

#Region "Constructor"

    ''' <summary>
    ''' Picks the data helper for the provider. Any name other than "Oracle" or "SqlServer" leaves
    ''' _Helper and _Provider as Nothing; GetColumnCalc then catches the failure and returns an
    ''' empty table, so Start_RowCalculation does nothing.
    ''' </summary>
    Public Sub New(ByVal Provider As String, ByVal connection As String)
        Select Case Provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New MM_Oracle_DBConnection.OracleDataHelper
                _Helper.ConnectionString = connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New ValtaNix.SQLDataHelper
                _Helper.ConnectionString = connection
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' Entry point for one edited cell. Fill_Data runs before UpdateValue so the snapshot in
    ''' DtOrgValues still holds the pre-edit values. When the table has no calculated columns, the
    ''' edited value is not written at all.
    ''' </summary>
    Public Sub Start_RowCalculation(ByVal TableNO As Integer, ByVal ID As String, ByVal Timeperiod As String, ByVal Column_Name As String, ByVal Value As String, ByVal Format As String)
        ArrChangedColumns.Add(Column_Name)
        Create_Datatable()
        Fill_Data(TableNO, ID, Timeperiod)
        If DtMMColcalc.Rows.Count > 0 Then
            If Format <> "" Then
                Value = NewColValue(Value, Format)
            End If
            UpdateValue(TableNO, ID, Timeperiod, Column_Name, Value)
            Row_Calculation_Main(TableNO, ID, Timeperiod)
        End If
    End Sub

    ''' <summary>
    ''' Strips display formatting from a value before it is stored. A format starting with "#" only
    ''' drops a ".00" fraction: "12.00" becomes "12", while "12.50" stays. Any other format is
    ''' scanned right to left and every double-quoted literal in it is removed from the value: with
    ''' format 0.00" kg" the value "5.00 kg" becomes "5.00".
    ''' </summary>
    Public Function NewColValue(ByVal Colvalue As String, ByVal ColFormat As String) As String
        '_________Funtion to get the Format changes from DWS_MMColumndef\VALID_FORMAT
        Dim strDelimiters As String = ""
        Dim intFormLength As Integer = ColFormat.Length
        If ColFormat.IndexOf("#") = 0 Then
            If Colvalue.Contains(".") Then
                Dim strArray As System.Array
                strArray = Colvalue.Split(".")
                If strArray(1).ToString = "00" Then Colvalue = strArray(0).ToString
            End If
        Else
            Do While intFormLength > 0
                Dim FormChar As Char
                FormChar = ColFormat.Chars(intFormLength - 1)
                ' On a closing quote, the inner loop walks left and prepends each character until
                ' the opening quote, so the literal text is collected in its original order.
                If FormChar.ToString = """" Then
                    intFormLength = intFormLength - 1
                    Do While intFormLength > 0
                        FormChar = ColFormat.Chars(intFormLength - 1)
                        If FormChar.ToString = """" Then Exit Do
                        FormChar = ColFormat.Chars(intFormLength - 1)
                        strDelimiters = FormChar.ToString() + strDelimiters
                        intFormLength = intFormLength - 1
                    Loop
                    If strDelimiters <> "" Then Colvalue = Colvalue.Replace(strDelimiters, "")
                    strDelimiters = ""
                End If
                ' Steps past the current character; after a literal this also skips its opening
                ' quote.
                intFormLength = intFormLength - 1
            Loop

        End If
        Return Colvalue
    End Function


    ''' <summary>
    ''' Gives each run fresh two-column tables so rows from a previous call on this instance do not
    ''' carry over.
    ''' </summary>
    Private Sub Create_Datatable()
        ' From DtMMColcalc We are getting the Columns with the column calculationss
        ' in that Column we are checking for the occurance of the Column Names || The column names
        ' which are being used for calculation will be replaced with the respective column value
        'This data is stored in the DtOrgValues

        DtOrgValues = CreateDataTable() 'to old the original value form MMData table
        DtTemp = CreateDataTable() 'to store values which need to change
    End Sub

    ''' <summary>
    ''' Loads the operand list and the table's formulas; the snapshot is only taken when there is at
    ''' least one formula.
    ''' </summary>
    Sub Fill_Data(ByVal Table_NO As Integer, ByVal ID As String, ByVal TimePrd As String)
        ArAllOperands = GetOperands()
        DtMMColcalc = GetColumnCalc(Table_NO)

        If Not DtMMColcalc.Rows.Count = 0 Then
            DtOrgValues = FillOrgMMData(Table_NO, ID, TimePrd)
        End If

    End Sub

    ''' <summary>
    ''' Each pass evaluates every formula against the values currently stored in the row and
    ''' collects the results in DtTemp. If all stored values already equal the results, the loop
    ''' stops. Otherwise the results are written and another pass runs, so formulas that read other
    ''' calculated columns settle over several passes. Returns ArError, or Nothing when there are no
    ''' formulas.
    ''' </summary>
    Public Function Row_Calculation_Main(ByVal TableNo As Integer, ByVal ID As String, ByVal Timeprd As String) As ArrayList

        'Variables
        Dim ix_this_Row As Integer = 0
        Dim strColumnName As String
        Dim strColumnCalc As String
        Dim strColumnValue As String
        Dim DateTime As DateTime
        Dim i_main As Integer = 0   'Loop
        Dim ColValue As String = ""
        Dim strColumnValue1 As String = ""
        Dim intNoOfCalculations As Integer          'No Of Calculations to be done
        Dim strTimePrdCalc As String = ""
        Dim strTimePeriod As String = ""
        strColumnName = ""
        strColumnCalc = ""
        strColumnValue = ""
        intNoOfCalculations = 0


        Try

            ' Caps the run at 199 passes, so formulas that keep changing each other still end.
            While (ix_this_Row <> 199)       'Increasing the value to be deleted
                'Loops through the datatable.
                'For every row in DtMMColcalc 
                If DtMMColcalc.Rows.Count > 0 Then
                    For i_main = 0 To DtMMColcalc.Rows.Count - 1
                        strColumnName = CStr(DtMMColcalc.Rows(i_main).Item(0))
                        strColumnCalc = CStr(DtMMColcalc.Rows(i_main).Item(1))
                        strColumnValue = DtMMColcalc.Rows(i_main).Item(2).ToString
                        ColValue = ExpressionCalculation(TableNo, ID, Timeprd, strColumnCalc)

                        ' A TIMEPERIOD formula yields a date, which is turned into the table's
                        ' period code. If the text is no date, CDate throws; the error is logged
                        ' and the raw result is kept.
                        If String.Compare(strColumnName, "TIMEPERIOD") = 0 Then
                            Try
                                If IsDate(CDate(ColValue)) = True Then
                                    DateTime = CDate(ColValue)
                                    strTimePeriod = CalcTimePeriod(DateTime, TableNo)
                                    ' Only Nothing keeps the date text; an empty code from
                                    ' CalcTimePeriod does replace it.
                                    If Not IsNothing(strTimePeriod) Then
                                        ColValue = strTimePeriod
                                    End If
                                End If
                            Catch ex As Exception
                                ArError.Add("Error:" + ex.Message + " on Calculation " + strColumnCalc + " for column" + strColumnName)
                            End Try


                        End If
                        ' A formula whose result is Nothing adds no row to DtTemp in this pass.
                        If Not IsNothing(ColValue) Then AddDataToTable(DtTemp, strColumnName, ColValue)
                        ColValue = ""
                        strColumnValue = ""
                    Next
                Else
                    Return Nothing
                End If
                ' IsValueChanged returns True when nothing differs, so True ends the run.
                If IsValueChanged(TableNo, ID, Timeprd) Then ' if the values of the Temp Table and the DB table are same,
                    ' then the calculation will stop
                    Exit While
                Else
                    UpdateTableValues(TableNo, ID, Timeprd)
                    DtTemp.Clear()
                End If
                ix_this_Row = ix_this_Row + 1
            End While

            ' Compares the end state with the snapshot and appends every differing column to
            ' ArrChangedColumns.
            GetChangedCol(TableNo, ID, Timeprd, ArrChangedColumns)
            Row_Calculation_Main = ArError
            Exit Function

        Catch ex As Exception
            ArError.Add("Error:" + ex.Message + " on Calculation " + strColumnCalc + " for column" + strColumnName)
            Exit Function
        Finally
            ' The condition holds whenever the list exists. Finally runs on every exit from the
            ' Try, so the hand-off also happens after a caught error or the early Return Nothing.
            If Not (IsNothing(ArrChangedColumns) = True) Or ArrChangedColumns.Count > 0 Then

                DtOrgValues.Clear()
                DtMMColcalc.Clear()
                DtMMData_Initial.Clear()
                DtTemp.Clear()
                ' Builds the up-tree calculator from the application settings Provider and
                ' ConnectionString, not from the values given to this class's constructor.
                ObjRowCalcTree = New ReRowCalculationUpTree(ConfigurationSettings.AppSettings("Provider"), ConfigurationSettings.AppSettings("ConnectionString"))
                ObjRowCalcTree.Row_Calculation_Tree(TableNo, ID, ArrChangedColumns)
            End If
        End Try


    End Function

    ''' <summary>
    ''' Replaces operand names in a formula with the row's stored values, then evaluates it.
    ''' Operands are tried from the end of GetOperands backwards, so VALUE10 to VALUE19 are replaced
    ''' before VALUE1 and DATE10 before DATE1, and a shorter name never matches inside a longer one.
    ''' Evaluation happens as soon as no operand name is left, which may be on the first iteration.
    ''' Returns Nothing if names remain after the whole list, and "" on an error.
    ''' </summary>
    Private Function ExpressionCalculation(ByVal TableNo As Integer, ByVal Id As String, ByVal TimePeriod As String, ByVal Expression As String) As String
        'variables used for Function Calculation
        Dim Operand As String = ""
        Dim OperandValue As String = ""
        Dim Value As String = ""
        Dim ColValue As String = ""
        Try
            Value = Expression
            'Checking whether it is multiduer
            If Left(Expression, 1) = "=" Then
                Expression = Mid(Expression, 2, 9999)
            End If

            For i As Integer = ArAllOperands.Count - 1 To 0 Step -1
                If Expression.Contains(CStr(ArAllOperands.Item(i))) Then
                    Operand = CStr(ArAllOperands.Item(i))
                    OperandValue = GetOperandValue(TableNo, Id, TimePeriod, Operand)
                    'a stored value that is no number or date goes in as a quoted text, not as script; an empty one as before
                    If OperandValue <> "" And Not IsNumeric(OperandValue) And Not IsDate(OperandValue) Then OperandValue = """" & OperandValue.Replace("""", """""") & """"

                    ' Replace changes every occurrence of the operand in the formula.
                    Expression = Expression.Replace(Operand, OperandValue)
                End If
                If HasOperand(Expression) = False Then
                    ' Example: VALUE1*2 with VALUE1 stored as 3 becomes 3*2 and evaluates to 6.
                    Expression = CnvrtTOVbScript(Expression)
                    ' Formulas whose original text mentions VALUE go to the script engine; all
                    ' others are treated as a date text and pass through CDate.
                    If Value.IndexOf("VALUE") <> "-1" Then
                        ColValue = EvaluateColCalc(Expression)
                    Else
                        ColValue = CType(CDate(Expression), String)
                    End If
                    ExpressionCalculation = ColValue
                    Exit Function
                End If
            Next
            Exit Function
        Catch ex As Exception
            ExpressionCalculation = ColValue
        End Try
    End Function

    ''' <summary>
    ''' True when any operand name still occurs anywhere in the text, by plain substring search
    ''' against a freshly built operand list.
    ''' </summary>
    Private Function HasOperand(ByVal Expression As String) As String
        Dim i As Integer = 0
        Dim OperandCnt As ArrayList
        OperandCnt = GetOperands()
        For i = 0 To OperandCnt.Count - 1
            If Expression.Contains(CStr(OperandCnt(i))) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds an empty table with string columns ColumnName and Value, the shape shared by
    ''' DtOrgValues and DtTemp.
    ''' </summary>
    Private Function CreateDataTable() As DataTable
        Dim myTable As New DataTable
        Dim dc As New DataColumn

        Try

            dc = New DataColumn
            dc.DataType = System.Type.GetType("System.String")
            dc.ColumnName = "ColumnName"
            myTable.Columns.Add(dc)

            dc = New DataColumn
            dc.DataType = System.Type.GetType("System.String")
            dc.ColumnName = "Value"
            myTable.Columns.Add(dc)

            Return myTable
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Appends one row; an empty name or value leaves that cell DBNull instead of "". Errors are
    ''' swallowed, so a failed add just leaves the row out.
    ''' </summary>
    Private Sub AddDataToTable(ByVal myTable As DataTable, ByVal ColumnName As String, ByVal ColumnValue As String)
        Try
            Dim dr As DataRow
            dr = myTable.NewRow()
            If ColumnName.Length Then
                dr.Item("ColumnName") = ColumnName
            End If
            If ColumnValue.Length Then
                dr.Item("Value") = ColumnValue
            End If
            myTable.Rows.Add(dr)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads the stored value of every calculated column in DtMMColcalc order and appends it to
    ''' DtOrgValues, so row i of the snapshot belongs to formula i. A Nothing value becomes "",
    ''' which AddDataToTable stores as DBNull.
    ''' </summary>
    Private Function FillOrgMMData(ByVal TableNo As Integer, ByVal ID As String, ByVal TimePrd As String) As DataTable
        Dim i As Integer = 0
        Dim ColName As String
        Dim ColValue As String
        For i = 0 To DtMMColcalc.Rows.Count - 1
            ColName = CStr(DtMMColcalc.Rows(i).Item(0))
            ColValue = GetOperandValue(TableNo, ID, TimePrd, ColName)
            If IsNothing(ColValue) Then ColValue = ""
            AddDataToTable(DtOrgValues, ColName, ColValue)
            ColValue = ""
        Next
        Return DtOrgValues
    End Function

    ''' <summary>
    ''' Doubles each single quote so the text fits inside a single-quoted SQL literal; Nothing
    ''' passes through unchanged.
    ''' </summary>
    Private Function SqlText(ByVal Text As String) As String
        If Text Is Nothing Then Return Text
        Return Text.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Accepts only names that start with a letter and contain letters, digits and underscores,
    ''' because UpdateValue puts the name straight into the SQL text.
    ''' </summary>
    Private Function IsColumnName(ByVal Name As String) As Boolean
        If String.IsNullOrEmpty(Name) OrElse Not Char.IsLetter(Name(0)) Then Return False
        For Each c As Char In Name
            If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes one column of the MMData row. Returns the helper's result, or 0 when the name is
    ''' rejected or the write throws, since Nothing converts to 0 for an Integer.
    ''' </summary>
    Private Function UpdateValue(ByVal TableNo As Integer, ByVal ID As String, ByVal TimePeriod As String, ByVal ColName As String, ByVal Value As String) As Integer
        Dim _DataRequest As New PrivaNor.DataRequest(_Provider)

        Try
            If Not IsColumnName(ColName) Then Return Nothing
            _DataRequest.RequestCommand = "Update  MMDATA set " + ColName + " = '" + SqlText(Value) + "' where TABLENO = " & TableNo & " And ID = '" & SqlText(ID) & "'And TIMEPERIOD = '" & SqlText(TimePeriod) + "'"
            _DataRequest.RequestCommandType = CommandType.Text
            Return _Helper.ExecuteNonQuery(_DataRequest)
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Pairs row i of DtMMColcalc with row i of DtOrgValues, rereads the stored value and adds the
    ''' column name when it differs. String.Compare returns nonzero on a difference, which converts
    ''' to True. A DBNull snapshot counts as "".
    ''' </summary>
    Private Sub GetChangedCol(ByVal TableNo As Integer, ByVal ID As String, ByVal TimePeriod As String, ByRef ArrList As ArrayList)
        Dim ColName As String
        For idx_main As Integer = 0 To DtMMColcalc.Rows.Count - 1
            ColName = CStr(DtMMColcalc.Rows(idx_main).Item(0))

            Dim ColValue As String
            Dim ColValue1 As String
            If DtOrgValues.Rows.Count > 0 Then   'check whether the data Table has a data
                If Not IsDBNull(DtOrgValues.Rows(idx_main).Item(1)) Then
                    ColValue1 = CStr(DtOrgValues.Rows(idx_main).Item(1))
                Else
                    ColValue1 = ""
                End If
                ColValue = GetOperandValue(TableNo, ID, TimePeriod, ColName)
                If String.Compare(ColValue, ColValue1) Then ArrList.Add(ColName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the table's formulas as name, formula and format. The empty-text filter is only
    ''' added for SQL Server, since Oracle stores '' as NULL. On an error the empty table comes
    ''' back, and the caller sees no formulas.
    ''' </summary>
    Public Function GetColumnCalc(ByVal TableNO As Integer) As DataTable
        Dim DT As New DataTable
        Dim _DataRequest As New PrivaNor.DataRequest(_Provider)

        Try
            If _Provider = "Oracle" Then
                _DataRequest.RequestCommand = "Select Column_Name,Column_Calc, valid_format from MMColumndef where  TableNo = " + CStr(TableNO) + "   And Column_Calc is NOT Null"
            Else
                _DataRequest.RequestCommand = "Select Column_Name,Column_Calc, valid_format from MMColumndef where  TableNo = " + CStr(TableNO) + "   And Column_Calc is NOT Null And Column_Calc Not Like ''"
            End If

            _DataRequest.RequestCommandType = CommandType.Text
            DT = _Helper.ExecuteDataTable(_DataRequest)
            Return DT
        Catch ex As Exception
            Return DT
        End Try
    End Function

    ''' <summary>
    ''' The fixed set of operand names a formula may use. ExpressionCalculation depends on this
    ''' order: every longer name sharing a prefix with a shorter one sits after it, so the backward
    ''' loop reaches it first.
    ''' </summary>
    Private Function GetOperands() As ArrayList
        Dim ArrOperand As New ArrayList
        ArrOperand.Add("VALUE1")
        ArrOperand.Add("VALUE2")
        ArrOperand.Add("VALUE3")
        ArrOperand.Add("VALUE4")
        ArrOperand.Add("VALUE5")
        ArrOperand.Add("VALUE6")
        ArrOperand.Add("VALUE7")
        ArrOperand.Add("VALUE8")
        ArrOperand.Add("VALUE9")
        ArrOperand.Add("VALUE10")

        ArrOperand.Add("DATE1")
        ArrOperand.Add("DATE2")
        ArrOperand.Add("DATE3")
        ArrOperand.Add("DATE4")
        ArrOperand.Add("DATE5")
        ArrOperand.Add("DATE6")
        ArrOperand.Add("DATE7")
        ArrOperand.Add("DATE8")
        ArrOperand.Add("DATE9")
        ArrOperand.Add("DATE10")
        ArrOperand.Add("VALUE11")
        ArrOperand.Add("VALUE12")
        ArrOperand.Add("VALUE13")
        ArrOperand.Add("VALUE14")
        ArrOperand.Add("VALUE15")
        ArrOperand.Add("VALUE16")
        ArrOperand.Add("VALUE17")
        ArrOperand.Add("VALUE18")
        ArrOperand.Add("VALUE19")
        ArrOperand.Add("VALUE20")
        ArrOperand.Add("TIMEPERIOD")

        Return ArrOperand
    End Function

    ''' <summary>
    ''' Reads one column of the MMData row as text. The column name goes into the SQL unchanged and
    ''' is either an operand or a name from MMColumndef. Errors are rethrown to the caller.
    ''' </summary>
    Private Function GetOperandValue(ByVal TableNo As Integer, ByVal ID As String, ByVal TimePeriod As String, ByVal operand As String) As String
        Dim _DataRequest As New PrivaNor.DataRequest(_Provider)

        Try
            _DataRequest.RequestCommand = "Select " + operand + " from MMData where TableNo = " & TableNo & "  And ID ='" & SqlText(ID) & "'  And TIMEPERIOD = '" & SqlText(TimePeriod) + "'"
            _DataRequest.RequestCommandType = CommandType.Text
            Return _Helper.ExecuteAndReadString(_DataRequest, operand)
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Reads the table's period code from MMTableDef; on an error it returns Nothing, which matches
    ''' no case in CalcTimePeriod.
    ''' </summary>
    Private Function GetTimePeriod(ByVal TableNO As Integer) As String
        Dim _DataRequest As New PrivaNor.DataRequest(_Provider)

        Try
            _DataRequest.RequestCommand = "Select TIME_PERIOD from MMTableDef where TableNo = " + CStr(TableNO)
            _DataRequest.RequestCommandType = CommandType.Text
            Return _Helper.ExecuteAndReadString(_DataRequest, "TIME_PERIOD")
        Catch ex As Exception
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Sets the language before each Eval, then converts the result to text. Script errors
    ''' propagate to ExpressionCalculation, which catches them.
    ''' </summary>
    Private Function EvaluateColCalc(ByVal strToEval As String) As String
        '_____________Function to evaluate Column Calculation

        _ScriptControl.Language = "VBScript"
        Return CStr(_ScriptControl.Eval(strToEval))
    End Function

    Private Function CalcTimePeriod(ByVal Date_TP As DateTime, ByVal TableNO As Integer) As String
        Dim TimePrd As String = ""
        Dim Year1 As String = Format(Date_TP, "yyyy")
        Dim Month As String = Format(Date_TP, "MM")
        Dim _DataRequest As New PrivaNor.DataRequest(_Provider)
        Dim iCount As Integer

        Try
            Dim Period = GetTimePeriod(TableNO)
            ' If reading the year start fails this is 0, so under Y every month counts toward its
            ' own year.
            Dim Period_Yr_Start As Integer = Get_TIME_PERIOD_YEAR_START(TableNO)
            Dim DayofWeek As Integer
            Select Case Period
                Case "I"
                    TimePrd = Year1
                    TimePrd = Format(TimePrd, "yyyy")
                    Return TimePrd
                Case "Y"
                    If CInt(Month) >= Period_Yr_Start Then
                        TimePrd = Year1
                        Return TimePrd
                    Else
                        TimePrd = CStr(CDbl(Year1) - 1)
                        TimePrd = Format(TimePrd, "yyyy")
                        Return TimePrd
                    End If
                Case "Q"
                    If CInt(Month) = 1 Or CInt(Month) = 2 Or CInt(Month) = 3 Then
                        TimePrd = "Q1" + Year1
                        TimePrd = Format(TimePrd, "yyyy")
                        Return TimePrd
                    End If
                    If CInt(Month) = 4 Or CInt(Month) = 5 Or CInt(Month) = 6 Then
                        TimePrd = "Q2" + Year1
                        TimePrd = Format(TimePrd, "yyyy")
                        Return TimePrd
                    End If
                    If CInt(Month) = 7 Or CInt(Month) = 8 Or CInt(Month) = 9 Then
                        TimePrd = "Q3" + Year1
                        TimePrd = Format(TimePrd, "yyyy")
                        Return TimePrd
                    End If
                    If CInt(Month) = 10 Or CInt(Month) = 11 Or CInt(Month) = 12 Then
                        TimePrd = "Q4" + Year1
                        TimePrd = Format(TimePrd, "yyyy")
                        Return TimePrd
                    End If
                Case "M"
                    TimePrd = Month + Year1
                    Return TimePrd
                Case "W"
                    ' Example: week 7 becomes "7" followed by the four-digit year, without a
                    ' leading zero.
                    DayofWeek = DatePart(DateInterval.WeekOfYear, Date_TP, FirstDayOfWeek.Sunday)
                    TimePrd = CStr(DayofWeek) + Year1
                    Return TimePrd
            End Select
            Return TimePrd
        Catch ex As Exception
            Return TimePrd
        End Try

    End Function

    ''' <summary>
    ''' Reads the first month of the period year; returns 0 on any error.
    ''' </summary>
    Private Function Get_TIME_PERIOD_YEAR_START(ByVal TableNo As Integer) As Integer

        Dim _DataRequest As New PrivaNor.DataRequest(_Provider)
        Try
            _DataRequest.RequestCommand = "Select TIME_PERIOD_YEAR_START from MMTableDef where TableNo = " + CStr(TableNo)
            _DataRequest.RequestCommandType = CommandType.Text
            Return _Helper.ExecuteAndReadInteger(_DataRequest, "TIME_PERIOD_YEAR_START")
        Catch ex As Exception
            Exit Function
        End Try
    End Function


    ''' <summary>
    ''' Rewrites date functions in a formula into VBScript form, handling only the first DATEDIFF,
    ''' DAY and MONTH. DATEDIFF(a,b,i) becomes DATEDIFF(i,"a","b"), so the interval moves to the
    ''' front. Day and month arguments are quoted unless they are NOW or TODAY, and an added or
    ''' subtracted number stays outside: DAY(X+2) becomes DAY("X")+2. Returns Nothing if parsing
    ''' throws.
    ''' </summary>
    Private Function CnvrtTOVbScript(ByVal Expression As String) As String
        Dim strBefExpr As String = ""
        Dim strDayExpr As String = ""
        Dim strAftExpr As String = ""
        Dim strLhsDay As String = ""
        Dim strRhsDay As String = ""
        Dim strBeforeAdd As String = ""
        Dim strAfterAdd As String = ""
        Dim strExpr As String = ""
        Try
            If Expression.Contains("DATEDIFF") Then
                strBefExpr = Expression.Substring(0, Expression.IndexOf("DATEDIFF"))
                strDayExpr = Expression.Substring(Expression.IndexOf("DATEDIFF"))
                strAftExpr = strDayExpr.Substring(strDayExpr.IndexOf(")") + 1)
                strLhsDay = strDayExpr.Substring(strDayExpr.IndexOf("(") + 1, strDayExpr.IndexOf(",", 0) - strDayExpr.IndexOf("(", 0) - 1)
                If Not strLhsDay = "NOW" And Not strLhsDay = "TODAY" Then strLhsDay = """" & strLhsDay & """"
                strRhsDay = strDayExpr.Substring(strDayExpr.IndexOf(",") + 1, strDayExpr.IndexOf(",", strDayExpr.IndexOf(",") + 1) - strDayExpr.IndexOf(",", 0) - 1)
                If Not strRhsDay = "NOW" And Not strRhsDay = "TODAY" Then strRhsDay = """" & strRhsDay & """"
                strExpr = Split(strDayExpr, ",")(2)
                strExpr = strExpr.Substring(0, strExpr.IndexOf(")"))
                strDayExpr = "DATEDIFF(" + strExpr + "," + strLhsDay + "," + strRhsDay + ")"
                Expression = strBefExpr + strDayExpr + strAftExpr

            End If
            ' Runs after the DATEDIFF step, which leaves TODAY unquoted so it can become NOW here.
            If Expression.Contains("TODAY") Then
                Expression = Expression.Replace("TODAY", "NOW")
            End If

            ' TODAY has already become NOW, so this search does not stop inside it.
            If Expression.Contains("DAY") Then
                strBefExpr = Expression.Substring(0, Expression.IndexOf("DAY"))
                strDayExpr = Expression.Substring(Expression.IndexOf("DAY"))
                strLhsDay = strDayExpr.Substring(strDayExpr.IndexOf("(") + 1)
                strRhsDay = strLhsDay.Substring(0, strLhsDay.IndexOf(")"))
                If strRhsDay.Contains("+") Then
                    strBeforeAdd = strRhsDay.Substring(0, strRhsDay.IndexOf("+"))
                    strAfterAdd = strRhsDay.Substring(strRhsDay.IndexOf("+"))
                    If Not strBeforeAdd = "NOW" And Not strBeforeAdd = "TODAY" Then strBeforeAdd = """" & strBeforeAdd & """"
                    strExpr = "DAY(" + strBeforeAdd + ")" + strAfterAdd
                ElseIf strRhsDay.Contains("-") Then
                    strBeforeAdd = strRhsDay.Substring(0, strRhsDay.IndexOf("-"))
                    strAfterAdd = strRhsDay.Substring(strRhsDay.IndexOf("-"))
                    If Not strBeforeAdd = "NOW" And Not strBeforeAdd = "TODAY" Then strBeforeAdd = """" & strBeforeAdd & """"
                    strExpr = "DAY(" + strBeforeAdd + ")" + strAfterAdd
                Else
                    If Not strRhsDay = "NOW" And Not strRhsDay = "TODAY" Then strRhsDay = """" & strRhsDay & """"
                    strExpr = "DAY(" + strRhsDay + ")"
                End If
                strAftExpr = strDayExpr.Substring(strDayExpr.IndexOf(")") + 1)
                Expression = strBefExpr + strExpr + strAftExpr
            End If


            If Expression.Contains("MONTH") Then
                strBefExpr = Expression.Substring(0, Expression.IndexOf("MONTH"))
                strDayExpr = Expression.Substring(Expression.IndexOf("MONTH"))
                strLhsDay = strDayExpr.Substring(strDayExpr.IndexOf("(") + 1)
                strRhsDay = strLhsDay.Substring(0, strLhsDay.IndexOf(")"))
                If strRhsDay.Contains("+") Then
                    strBeforeAdd = strRhsDay.Substring(0, strRhsDay.IndexOf("+"))
                    strAfterAdd = strRhsDay.Substring(strRhsDay.IndexOf("+"))
                    If Not strBeforeAdd = "NOW" And Not strBeforeAdd = "TODAY" Then strBeforeAdd = """" & strBeforeAdd & """"
                    strExpr = "MONTH(" + strBeforeAdd + ")" + strAfterAdd
                ElseIf strRhsDay.Contains("-") Then
                    strBeforeAdd = strRhsDay.Substring(0, strRhsDay.IndexOf("-"))
                    strAfterAdd = strRhsDay.Substring(strRhsDay.IndexOf("-"))
                    If Not strBeforeAdd = "NOW" And Not strBeforeAdd = "TODAY" Then strBeforeAdd = """" & strBeforeAdd & """"
                    strExpr = "MONTH(" + strBeforeAdd + ")" + strAfterAdd
                Else
                    If Not strRhsDay = "NOW" And Not strRhsDay = "TODAY" Then strRhsDay = """" & strRhsDay & """"
                    strExpr = "MONTH(" + strRhsDay + ")"
                End If
                strAftExpr = strDayExpr.Substring(strDayExpr.IndexOf(")") + 1)
                Expression = strBefExpr + strExpr + strAftExpr
            End If

            Return Expression

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Writes every result of the pass to the row; each column goes through UpdateValue and its
    ''' name check.
    ''' </summary>
    Private Sub UpdateTableValues(ByVal Table_No As Integer, ByVal ID As String, ByVal Timeperiod As String)
        Dim ColName As String = ""
        Dim ColValue As String = ""
        For i As Integer = 0 To DtTemp.Rows.Count - 1
            UpdateValue(Table_No, ID, Timeperiod, CStr(DtTemp.Rows(i).Item(0)), CStr(DtTemp.Rows(i).Item(1)))
        Next
    End Sub

    ''' <summary>
    ''' Returns True only when every calculated column's stored value equals the DtTemp value at the
    ''' same index, meaning the pass changed nothing; the first difference returns False. It expects
    ''' DtTemp to hold one row per formula in DtMMColcalc order. Errors are rethrown.
    ''' </summary>
    Private Function IsValueChanged(ByVal Table_No As Integer, ByVal ID As String, ByVal TimePeriod As String) As Boolean
        Dim ColValue As String
        Dim idx As Integer = 0
        Try
            For idx = 0 To DtMMColcalc.Rows.Count - 1
                ColValue = GetOperandValue(Table_No, ID, TimePeriod, CStr(DtMMColcalc.Rows(idx).Item(0)))
                If String.Compare(ColValue, CStr(DtTemp.Rows(idx).Item(1))) Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            Throw
        End Try

    End Function

End Class
