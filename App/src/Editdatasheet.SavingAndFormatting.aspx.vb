Imports System.Data
Imports MM.Controls
Imports MM.Dbase
Imports MM.Search
Imports System.Data.DataTable
Imports AjaxPro
Imports System
Imports System.Configuration
Imports innovation
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports RKLib.ExportData

Partial Class Table_Editdatasheet
    Inherits System.Web.UI.Page
#Region "Recalculation"
    Function RequiredFormat(ByVal DateFormat As String, ByVal DateValue As Object)
        Return DateValue
    End Function

    ''' <summary>
    ''' Looks up the column's Valid_Format from the first row of its column definition. It hands the
    ''' edited cell and that format to BrateZo.RowCalculation.Start_RowCalculation for table tabno,
    ''' row tid and period TP. The constant "0" is returned whatever the calculation does.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
            Public Function RowCalulation(ByVal tabno As Integer, ByVal tid As String, ByVal TP As String, ByVal ColName As String, ByVal ColValue As String) As String
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        Dim RowCalcObj As New BrateZo.RowCalculation(Me.Provider, Me.Connection)
        Dim Valid_Format As String
        Dim myColumns As Object = New BrateZo.PseudoTables(Me.Provider, Me.Connection)
        Dim rdr As IDataReader = myColumns.SEL_DATA_FROM_MMCOLUMNDEF(tabno, ColName)
        rdr.Read()
        Valid_Format = ""
        Valid_Format = rdr("Valid_Format").ToString()
        rdr.Dispose()
        RowCalcObj.Start_RowCalculation(tabno, tid, TP, ColName, ColValue, Valid_Format)
        Return "0"
    End Function
    ''' <summary>
    ''' Buffers a sub-grid cell in the Shared SubGridTD table instead of writing it; SaveDataSheet
    ''' later writes every buffered row and clears the table. A row is matched on TableNo, ColId and
    ''' ColTimePeriod only, so ColumnName and NodeNo play no part in finding it. A match gets the
    ''' new ColumnValue; with no match, a row holding all six values is appended.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
            Public Function StoreSubGrid(ByVal tabno As Integer, ByVal tid As String, ByVal TP As String, ByVal ColName As String, ByVal ColValue As String, ByVal nodeno As String) As String
        ' Empty keys are stored as the fixed strings "-1" for the id and "-2" for the period, so
        ' an edit with an empty id and period matches an earlier one that was also empty.
        If tid = "" Then
            tid = "-1"
        End If
        If TP = "" Then
            TP = "-2"
        End If
        Dim Flag As Integer = 0
        If SubGridTD.Rows.Count > 0 Then
            Dim i As Integer
            For i = 0 To SubGridTD.Rows.Count - 1
                ' The buffered TableNo is text while tabno is an Integer, so VB converts the text
                ' to a number before comparing: stored "7" matches tabno 7. The loop does not stop
                ' at a match, so every row with the same three keys gets the value.
                If SubGridTD.Rows(i)("TableNo").ToString = tabno And SubGridTD.Rows(i)("ColId").ToString = tid And SubGridTD.Rows(i)("ColTimePeriod").ToString = TP Then
                    SubGridTD.Rows(i)("ColumnValue") = ColValue
                    SubGridTD.AcceptChanges()
                    Flag = 1
                End If
            Next
            ' Flag stays 0 only when no row matched, so each call appends at most one row.
            If Flag = 0 Then
                Dim dr As DataRow
                dr = SubGridTD.NewRow()
                dr("TableNo") = tabno
                dr("ColumnName") = ColName
                dr("ColId") = tid
                dr("ColTimePeriod") = TP
                dr("ColumnValue") = ColValue
                dr("NodeNo") = nodeno
                SubGridTD.Rows.Add(dr)
                SubGridTD.AcceptChanges()
            End If
        Else
            Dim dr As DataRow
            dr = SubGridTD.NewRow()
            dr("TableNo") = tabno
            dr("ColumnName") = ColName
            dr("ColId") = tid
            dr("ColTimePeriod") = TP
            dr("ColumnValue") = ColValue
            dr("NodeNo") = nodeno
            SubGridTD.Rows.Add(dr)
            SubGridTD.AcceptChanges()
        End If
        Return ""
    End Function
    ' Save Data: the sheet's cells (pairs of column name and value) into its row, then the sub-grid cells kept in SubGridTD.
    <AjaxPro.AjaxMethod()> _
            Public Function SaveDataSheet(ByVal tabno As Integer, ByVal tid As String, ByVal TP As String, ByVal Arr As AjaxPro.JavaScriptArray) As String
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        oTable = New BrateZo.PseudoTables(Provider, Connection)
        ' The three fixed keys name the row to update. A browser pair named TABLENO, TIMEPERIOD or
        ' ID is written after them and replaces them, and a repeated name keeps only its last
        ' value.
        Dim Values As New Hashtable
        Values("TABLENO") = tabno
        Values("TIMEPERIOD") = TP
        Values("ID") = tid
        For i As Integer = 0 To Arr.Count - 1
            Values(Arr(i)(0).ToString) = Arr(i)(1).ToString
            'a date is read in its column's format, as the sheet shows it
            If Arr(i)(0).ToString.Contains("DATE") And Arr(i)(1).ToString <> "" Then Values(Arr(i)(0).ToString) = DataGridDataEntry_DataGridDataEntry.TypedDate(Arr(i)(1).ToString,
                New BrateZo.Data_Grid_Data_Entry(Provider, Connection).FORMAT_MMCOLUMNDEF(tabno, Arr(i)(0).ToString)).ToString("dd MMM yyyy")
            'an emptied date is stored empty, as a sub-grid cell is (UPD_MMDATA would store '' as 01/01/1900)
            If Arr(i)(0).ToString.Contains("DATE") And Arr(i)(1).ToString = "" Then Values.Remove(Arr(i)(0).ToString) : oTable.UPDATE_SUBGRID(tabno, tid, TP, Arr(i)(0).ToString, "")
        Next
        ' The main row is written first, then every buffered sub-grid row, whatever table, id or
        ' period each carries. Only then is the table recalculated, so UPDATE_RECALC runs after
        ' both writes.
        oTable.UPDATE_DATASHEET_INTO_MMDATA(Values)
        For Each dr As DataRow In SubGridTD.Rows
            oTable.UPDATE_SUBGRID(dr("TableNo"), dr("ColId"), dr("ColTimePeriod"), dr("ColumnName"), dr("ColumnValue"))
        Next
        ' Emptying the buffer keeps the same rows from being written again by the next save.
        SubGridTD.Clear()
        Call New BrateZo.Data_Grid_Data_Entry(Provider, Connection).UPDATE_RECALC(tabno)
        Return ""
    End Function
#End Region
#Region "Formating the format valid function"
    ''' <summary>
    ''' Walks ColFormat from its last character to its first; each run enclosed in double quotes is
    ''' a literal, and every occurrence of it anywhere in Colvalue is removed. Example: format
    ''' NNN"kg" with value 123kg collects kg and returns 123. A quote with no partner collects
    ''' everything back to the start of the format.
    ''' </summary>
    Function NewColValue(ByVal Colvalue As String, ByVal ColFormat As String) As String
        Dim rtnVaule As String = ""
        Dim NewColForm As String = ""
        Dim i, j, k As Integer
        i = ColFormat.Length
        Do While i > 0
            Dim Newchar As Char = ColFormat.Chars(i - 1)
            Select Case Newchar.ToString
                Case Chr(34)
                    i = i - 1
                    Do While i > 0
                        Newchar = ColFormat.Chars(i - 1)
                        If Newchar.ToString = Chr(34) Then
                            Exit Do
                        End If
                        Newchar = ColFormat.Chars(i - 1)
                        rtnVaule = Newchar.ToString & rtnVaule
                        i -= 1
                    Loop
                    If rtnVaule <> "" Then
                        Colvalue = Colvalue.ToString().Replace(rtnVaule, "")
                    End If
                    rtnVaule = ""
            End Select
            i -= 1
        Loop
        Return Colvalue
    End Function
    ''' <summary>
    ''' Strips the format's quoted literals from the entry, then rebuilds it. An empty format gives
    ''' an empty string. A format starting with # is applied as a .NET numeric format to Val of the
    ''' text, so 1234.5 with #,##0.00 becomes 1,234.50 where the culture uses those separators, and
    ''' text Val cannot read becomes 0. The listed date and time formats go through CDate in the
    ''' current culture and Format. Any other format is a character mask filled from the right.
    ''' </summary>
    Function FormatedColValue(ByVal CtrlText As String, ByVal Valid_Format As String) As String
        ' The upper bound is Valid_Format.Length, so the array has one slot more than the format
        ' has characters; slots never set stay Nothing and are skipped when the result is joined.
        Dim FormatList(Valid_Format.Length) As String
        'get the value without format
        CtrlText = NewColValue(CtrlText, Valid_Format)
        Dim CtrlArr As Array = CtrlText.ToCharArray
        Dim CtrlLen As Integer = CtrlArr.Length
        Dim FmtLen As Integer = Valid_Format.Length
        Dim FmtStr As String = ""
        Dim j As Integer
        If Valid_Format.Length > 0 Then
            'Format String
            If Valid_Format.IndexOf("#") = 0 Then
                FmtStr = Val(CtrlText).ToString(Valid_Format)
            Else
                Select Case Valid_Format.ToUpper()
                    Case "DD/MM/YY"
                        FmtStr = Format(CDate(CtrlText), "dd/MM/yy")
                    Case "DD/MM/YYYY"
                        FmtStr = Format(CDate(CtrlText), "dd/MM/yyyy")
                    Case "MM/DD/YY"
                        FmtStr = Format(CDate(CtrlText), "MM/dd/yy")
                    Case "MM/DD/YYYY"
                        FmtStr = Format(CDate(CtrlText), "MM/dd/yyyy")
                    Case "DD MMM YY"
                        FmtStr = Format(CDate(CtrlText), "dd MMM yy")
                    Case "DD MMM YYYY"
                        FmtStr = Format(CDate(CtrlText), "dd MMM yyyy")
                    Case "MM DD YY"
                        FmtStr = Format(CDate(CtrlText), "MM dd yy")
                    Case "MM DD YYYY"
                        FmtStr = Format(CDate(CtrlText), "MM dd yyyy")
                    Case "HH:MM:SS"
                        FmtStr = Format(CDate(CtrlText), "HH:mm:ss")
                    Case "HH:MM"
                        FmtStr = Format(CDate(CtrlText), "HH:mm")
                    Case Else
                        ' Lines the entry up with the format from the right: its last character
                        ' goes into the format's last slot, and so on leftwards. Extra leading
                        ' characters of a longer entry are dropped, and the leftmost slots of a
                        ' shorter one stay Nothing.
                        For FmtLen = Valid_Format.Length To 1 Step -1
                            If CtrlLen > 0 Then
                                FormatList(FmtLen - 1) = CtrlArr(CtrlLen - 1)
                                CtrlLen -= 1
                            End If
                        Next
                        'reset FmtLen to the original len so that further loops can occur with correct lenght
                        FmtLen = Valid_Format.Length
                        ' Blanks the slots under each quoted run so the next pass can place the
                        ' literal there. The index used is FmtLen, one to the right of the
                        ' character being examined, so the closing quote's slot is blanked as
                        ' well.
                        Do While FmtLen > 0
                            Select Case Valid_Format.Chars(FmtLen - 1).ToString
                                Case Chr(34)
                                    FmtLen -= 1
                                    Do While FmtLen > 0
                                        If Valid_Format.Chars(FmtLen - 1).ToString = Chr(34) Then
                                            Exit Do
                                        End If
                                        FormatList(FmtLen) = ""
                                        FmtLen -= 1
                                    Loop
                            End Select
                            FmtLen -= 1
                        Loop
                        'reset FmtLen to the original len so that further loops can occur correctly
                        FmtLen = Valid_Format.Length
                        ' Writes the quoted literals back into their places and pads # slots.
                        ' Example: format "AB"NN (quotes included) with entry AB12 is stripped to
                        ' 12, placed as 1 and 2 in the last two slots, and rebuilt as AB12.
                        Do While FmtLen > 0
                            Select Case Valid_Format.Chars(FmtLen - 1).ToString
                                Case "A"
                                Case "N"
                                Case "#"
                                    ' In VB a Nothing string equals "", so a # slot left empty by
                                    ' a short entry is padded too: format N## with entry 7 gives
                                    ' 07.
                                    If FormatList(FmtLen - 1) = "" Then
                                        FormatList(FmtLen - 1) = 0
                                    End If
                                Case Chr(34)
                                    FmtLen -= 1
                                    Do While FmtLen > 0
                                        If Valid_Format.Chars(FmtLen - 1).ToString = Chr(34) Then
                                            Exit Do
                                        End If
                                        FormatList(FmtLen - 1) = Valid_Format.Chars(FmtLen - 1).ToString
                                        FmtLen -= 1
                                    Loop
                            End Select
                            FmtLen -= 1
                        Loop
                End Select
                'Concatenate string values in FormatList
                For j = 0 To FormatList.Length - 1
                    ' In the numeric and date branches no slot was set, so this join leaves FmtStr
                    ' unchanged.
                    If Not IsNothing(FormatList(j)) Then
                        FmtStr = FmtStr + FormatList(j)
                    End If
                Next
            End If
        End If
        Return FmtStr
    End Function

#End Region
#Region "Page Events"
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' Any unhandled error during page processing ends in a redirect instead of an error page.
        Response.Redirect("../External/Exception.aspx")
    End Sub
#End Region
    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' tableno is set by Page_Load only when the query string has TableNo, which the postback
        ' keeps; without it the summary opens with TabNo=0.
        Response.Redirect("../DataGridDataEntry/DataSummary.aspx?TabNo=" & tableno & "")

    End Sub
End Class
