Imports BrateZo.PseudoTables
Imports MM_DbActions.Database
Imports MM_XMLParser.XMLParser
Imports MM_Constants.Constants
Imports System.Web.UI.WebControls
Imports ZenleVan
Imports ZenleVan.ControlHelper
Imports ZenleVan.ControlsXMLDocument
Imports System.Xml.Serialization
Imports BrateZo.RowCalculation
Imports System.Configuration
Imports System.Web.UI

Partial Public Class Table_TestforDatasheet
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' The grid control, node list and both hidden inputs are filled in Page_Load only when the
    ''' query string carries a TableNo; the hidden inputs expose the table number and user number to
    ''' the rendered page.
    ''' </summary>
    Protected WithEvents lblWindowTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DrpDataNode As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents DataSheetDataEntry1 As Global.ZenleVan.DataSheetDataEntry
    Protected WithEvents btnCancel As Global.System.Web.UI.WebControls.Button
    Protected WithEvents hdnTableNo As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnAssignUserId As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' Each Ajax method reloads Provider and Connection from app settings itself rather than
    ''' relying on values set in Page_Load.
    ''' </summary>
    Dim Provider As String
    Dim Connection As String
    Dim oTable As BrateZo.PseudoTables
    ''' <summary>
    ''' Set from the identity name and the query string by implicit conversion, which throws on
    ''' non-numeric text.
    ''' </summary>
    Dim UserId As Integer
    Dim tableno As Integer

    Dim dr As IDataReader
    ''' <summary>
    ''' Built from app settings when the page object is constructed; Page_Load replaces it with a
    ''' new instance before binding.
    ''' </summary>
    Dim XMLDoc As New ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))

    Dim Dtable As DataTable
    Dim DOCXMLDataSource As XmlDataSource
    Public MsgCount As Integer = 0
    ''' <summary>
    ''' Reassigned with the operand list before each column calculation in MakeEditPage and passed
    ''' on to ExpressionCalculation.
    ''' </summary>
    Public ArAllOperands As ArrayList
    Dim PID As String
    ''' <summary>
    ''' One script engine per page instance; EvaluateColCalc sets its language and options again
    ''' before every evaluation.
    ''' </summary>
    Dim _ScriptControl As MSScriptControl.ScriptControl = New MSScriptControl.ScriptControlClass

    ''' <summary>
    ''' Typed views of the request's profile and application objects, obtained by casting the
    ''' context's members.
    ''' </summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Provider = ConfigurationManager.AppSettings("Provider")
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        ' The identity name must be numeric or this implicit conversion throws.
        UserId = Me.Page.User.Identity.Name


        AjaxPro.Utility.RegisterTypeForAjax(GetType(Table_TestforDatasheet))
        ' Every load stores a new empty table named "TempTable" in the session; MakeEditPage
        ' treats that name as the sign that no edit row exists yet, so reloading the page discards
        ' any edit in progress.
        Dim Temp As New DataTable
        Temp.TableName = "TempTable"
        Session("TempTable") = Temp
        If Request.QueryString("TableNo") <> "" Then
            tableno = Request.QueryString("TableNo")
            hdnTableNo.Value = tableno
            hdnAssignUserId.Value = UserId

            DataSheetDataEntry1.TableNo = tableno
            DataSheetDataEntry1.Provider = Provider
            DataSheetDataEntry1.ConnectionString = Connection

            DOCXMLDataSource = New XmlDataSource
            ' With caching off, the node list is regenerated for the current user on each load.
            DOCXMLDataSource.CacheDuration = 0
            DOCXMLDataSource.EnableCaching = False
            DOCXMLDataSource.ID = "MMXmlDocument"


            XMLDoc = New ControlsXMLDocument(Provider, Connection)


            DOCXMLDataSource.Data = XMLDoc.XMLComboDataStringOnlyShowingNodes(UserId, True, False)

            ' Each XML node's Name attribute becomes the item text and its ID attribute the item
            ' value.
            DrpDataNode.DataSource = DOCXMLDataSource
            DrpDataNode.DataTextField = "Name"
            DrpDataNode.DataValueField = "ID"
            DrpDataNode.DataBind()

            DOCXMLDataSource = Nothing

        End If
    End Sub

    ''' <summary>
    ''' Returns "" when the entry passes with nothing to change, a message starting "Error:" when it
    ''' fails, or otherwise the entry rewritten into the column's VALID_FORMAT; the rules come from
    ''' the column-definition row read below.
    ''' </summary>
    <AjaxPro.AjaxMethod()> Public Function Column_Validation(ByVal tabNo As Integer, ByVal ColumnName As String, ByVal CtrlText As String) As String
        Column_Validation = ""
        Dim vColumn_Mandatory As String = ""

        Dim vColumn_MaxLen As Integer
        Dim Update_Calc_return_Value As String = ""
        Connection = ConfigurationManager.AppSettings("ConnectionString")

        Provider = ConfigurationManager.AppSettings("Provider")
        oTable = New BrateZo.PseudoTables(Provider, Connection)
        dr = oTable.SEL_DATA_FROM_MMCOLUMNDEF(tabNo, ColumnName)
        Dim vValid_Format As String = ""
        Try
            ' The Finally block disposes the reader even when a field read throws.
            dr.Read()
            vColumn_Mandatory = IIf(IsDBNull(dr("Column_Mandatory")), "", dr("Column_Mandatory"))
            vValid_Format = IIf(IsDBNull(dr("Valid_Format")), "", dr("Valid_Format"))
            ' A null maximum length becomes Integer.MaxValue, so the length check below never
            ' fires for such a column.
            vColumn_MaxLen = IIf(IsDBNull(dr("Column_MaxLen")), Integer.MaxValue, dr("Column_MaxLen"))
        Finally
            dr.Dispose()
        End Try
        ' The mandatory check runs first, so an empty mandatory entry reports only that error.
        If CtrlText = "" And vColumn_Mandatory = "Y" Then
            Column_Validation = "Error: Mandatory error !!!"
            Exit Function
        End If
        If CtrlText.Length > vColumn_MaxLen Then
            Column_Validation = "Error: Entry exceeds maximum length of (" & vColumn_MaxLen & ") Characters - entry truncated."
            Exit Function
        End If

        ' With no format or no text the entry is accepted unchanged and the function still holds
        ' its initial "".
        If vValid_Format = "" Or CtrlText = "" Then Exit Function
        If vValid_Format Is DBNull.Value Then Exit Function
        ' Only these ten exact formats, after trimming, take the date and time path; any other
        ' format goes to the free-text rules below.
        If Trim(vValid_Format) = "DD/MM/YY" Or Trim(vValid_Format) = "DD/MM/YYYY" Or
           Trim(vValid_Format) = "HH:MM" Or Trim(vValid_Format) = "HH:MM:SS" Or
           Trim(vValid_Format) = "DD MMM YY" Or Trim(vValid_Format) = "DD MMM YYYY" Or
           Trim(vValid_Format) = "MM/DD/YY" Or Trim(vValid_Format) = "MM/DD/YYYY" Or
           Trim(vValid_Format) = "MMM DD YY" Or Trim(vValid_Format) = "MMM DD YYYY" Then
            If CheckDateAndTime(CtrlText, vValid_Format) = False Then
                Column_Validation = "Error: Entry does not match format (" & CtrlText & "), Where  " & vValid_Format & "  is the format recorded in VALID_FORMAT "
                Exit Function
            End If
            Dim MyFormat As String = ""
            Dim olddatachar As String = ""
            ' Translates VALID_FORMAT tokens into a .NET format string, and the order of tests
            ' matters, e.g. "MMM/" is tried before "MM/". Trace "DD/MM/YYYY": "DD/" gives "dd/",
            ' "MM/" gives "MM/", "YYYY" gives "yyyy", so the result is "dd/MM/yyyy"; "HH:MM" gives
            ' "HH" then ":mm".
            For i As Int16 = 1 To Len(vValid_Format)
                olddatachar = Mid(vValid_Format, i, 99)
                If Mid(vValid_Format, i, 4) = "YYYY" Then
                    MyFormat = MyFormat & "yyyy"
                    ' Changing i inside the loop body skips the rest of the matched token; the For
                    ' step then adds one more.
                    i = i + 3
                ElseIf Mid(vValid_Format, i, 4) = "MMM " Then
                    MyFormat = MyFormat & "MMM "
                    i = i + 3
                ElseIf Mid(vValid_Format, i, 4) = "MMM/" Then
                    MyFormat = MyFormat & "MMM/"
                    i = i + 3
                ElseIf Mid(vValid_Format, i, 3) = "DD " Then
                    MyFormat = MyFormat & "dd "
                    i = i + 2
                ElseIf Mid(vValid_Format, i, 3) = "DD/" Then
                    MyFormat = MyFormat & "dd/"
                    i = i + 2
                ElseIf Mid(vValid_Format, i, 2) = "YY" Then
                    MyFormat = MyFormat & "yy"
                    i = i + 1
                ElseIf Mid(vValid_Format, i, 3) = "HH " Then
                    MyFormat = MyFormat & "HH "
                    i = i + 2
                ElseIf Mid(vValid_Format, i, 3) = "HH:" Then
                    MyFormat = MyFormat & "HH"
                    i = i + 1
                ElseIf Mid(vValid_Format, i, 3) = ":SS" Then
                    MyFormat = MyFormat & ":ss"
                    i = i + 2
                ElseIf Mid(vValid_Format, i, 3) = " MM" Then
                    MyFormat = MyFormat & " MM"
                    i = i + 2
                ElseIf Mid(vValid_Format, i, 3) = "MM/" Then
                    MyFormat = MyFormat & "MM/"
                    i = i + 2
                ElseIf Mid(vValid_Format, i, 3) = "DD " Then
                    MyFormat = MyFormat & "dd "
                    i = i + 2
                ElseIf Mid(vValid_Format, i, 3) = "DD/" Then
                    MyFormat = MyFormat & "dd/"
                    i = i + 2
                ElseIf Mid(vValid_Format, i, 3) = ":MM" Then
                    MyFormat = MyFormat & ":mm"
                    i = i + 2
                End If
            Next
            ' The entry is parsed with its own format and rendered back through MyFormat, so the
            ' caller gets it in the normalized layout.
            Return DataGridDataEntry_DataGridDataEntry.TypedDate(CtrlText, vValid_Format).ToString(MyFormat)
        End If
        ' For free-text formats the entry must pass CheckTextFreeEntry before NewColValue and the
        ' character layout below reshape it.
        If CheckTextFreeEntry(CtrlText, vValid_Format) = False Then
            Column_Validation = "Error: Entry does not match format  (" & CtrlText & "), Where  " & vValid_Format & "  is the format recorded in VALID_FORMAT "
            Exit Function
        Else
            ' Declared with upper bound Length, so it has one slot more than the format has
            ' characters; that last slot is never written and is skipped as Nothing when joining.
            Dim arFinal(vValid_Format.Length) As String
            CtrlText = NewColValue(CtrlText, vValid_Format)

            Dim strText As Array
            Dim idx, j, StrLength As Integer
            Dim strTemp As String
            strText = CtrlText.ToCharArray()
            StrLength = strText.Length
            j = vValid_Format.Length
            strTemp = ""

            If vValid_Format.Length > 0 Then
                ' A format starting with "#" is numeric: commas are stripped, Val parses the rest
                ' and the number is rendered with the format, e.g. "1,234.5" with "#,##0.00" gives
                ' "1,234.50" under a culture using comma and point as separators.
                If vValid_Format.IndexOf("#") = 0 Then
                    Return Val(CtrlText.Replace(",", "")).ToString(vValid_Format)
                End If

                ' Right-aligns the entry against the format, each slot taking the character at the
                ' same distance from the end; a 3-character entry against a 5-character format
                ' fills slots 2 to 4 and leaves 0 and 1 as Nothing, while a longer entry loses its
                ' leading characters.
                Do While j > 0
                    If StrLength > 0 Then
                        arFinal(j - 1) = strText(StrLength - 1)
                        StrLength = StrLength - 1
                    End If
                    j -= 1
                Loop
                j = vValid_Format.Length
                Dim ch1 As Char
                ' Scans right to left for quoted sections in the format and blanks the slots along
                ' each one, dropping the entry's characters there.
                While j > 0
                    ch1 = vValid_Format.Chars(j - 1)
                    Select Case ch1.ToString()
                        Case """"
                            j = j - 1
                            Do While j > 0

                                If vValid_Format.Chars(j - 1).ToString() = """" Then
                                    Exit Do
                                End If
                                arFinal(j) = ""
                                j = j - 1
                            Loop
                    End Select
                    j = j - 1
                End While

                j = vValid_Format.Length
                ' Right to left again: "#" slots that are empty or unfilled get "0", and the
                ' characters between each pair of quotes are written into their own slots, so
                ' literal text replaces the entry there; "A" and "N" slots keep the entry's
                ' character.
                While j > 0
                    ch1 = vValid_Format.Chars(j - 1)
                    Select Case ch1.ToString()
                        Case "A"
                        Case "N"
                        Case "#"
                            If arFinal(j - 1) = "" Then
                                arFinal(j - 1) = 0
                            End If
                        Case """"
                            j = j - 1
                            Do While j > 0
                                ch1 = vValid_Format.Chars(j - 1)
                                If ch1.ToString() = """" Then
                                    Exit Do
                                End If
                                arFinal(j - 1) = ch1.ToString()
                                j = j - 1
                            Loop
                    End Select
                    j = j - 1
                End While

                ' Joins the slots left to right, skipping unfilled ones; blanked slots add
                ' nothing.
                For idx = 0 To arFinal.Length - 1
                    If (Not IsNothing(arFinal(idx))) Then
                        strTemp = strTemp + arFinal(idx)
                    End If
                Next
                Update_Calc_return_Value = strTemp
            End If
            Return Update_Calc_return_Value
        End If
    End Function

    ''' <summary>
    ''' Session access is ReadWrite because the method reads and replaces the edit table kept in
    ''' Session("TempTable").
    ''' </summary>
    <AjaxPro.AjaxMethod(AjaxPro.HttpSessionStateRequirement.ReadWrite)>
    Public Function MakeEditPage(ByVal tableno As Integer, ByVal Id As String, ByVal Tp As String,
                                 ByVal NodeNo As String, ByVal UserId As String,
                                 ByVal ColName As String, ByVal ColValue As String) As String
        Connection = ConfigurationManager.AppSettings("ConnectionString")

        Provider = ConfigurationManager.AppSettings("Provider")
        oTable = New BrateZo.PseudoTables(Provider, Connection)
        ' With no period given, a random non-negative integer becomes the period text.
        If Tp = "" Then
            Dim NewRandom As Object = New Random()
            Dim i As Integer = NewRandom.next()

            Tp = i
        End If
        ' A missing Id becomes a day-month-year-hour:minute:second:millisecond timestamp without
        ' zero padding, the same form SaveDataSheet uses.
        If Id = "" Then
            Id = Now.Day & "-" & Now.Month & "-" & Now.Year & "-" & Now.Hour & ":" & Now.Minute & ":" & Now.Second & ":" & Now.Millisecond
        End If
        Dim Dtable As DataTable = oTable.SEL_DATA_FROM_MMDATA(tableno, Tp, Id)
        Dim dr As DataRow
        ' If the lookup found rows, the first is removed and the removal accepted before the table
        ' is reused as the edit table.
        If Dtable.Rows.Count > 0 Then
            Dtable.Rows.RemoveAt(0)
            Dtable.AcceptChanges()
        End If

        Dtable.TableName = "Marlowe"
        Dim TempTab As New DataTable
        TempTab = Session("TempTable")
        ' The placeholder name marks the first call since Page_Load; the table stored next is
        ' named "Marlowe", so later calls skip this block and keep editing the stored row.
        If TempTab.TableName = "TempTable" Then
            dr = Dtable.NewRow
            dr("TABLENO") = tableno
            dr("TIMEPERIOD") = Tp
            dr("ID") = Id
            dr.Item(ColName) = ColValue
            dr("NODE_NO") = NodeNo
            dr("ASSIGNED_USER_ID") = UserId


            Dtable.Rows.Add(dr)
            Session("TempTable") = Dtable
        End If


        ' Runs on every call, including the first: row 0 gets the current period and Id, and the
        ' edited column is set, an empty value becoming DBNull.
        TempTab = Session("TempTable")
        TempTab.Rows(0)("TIMEPERIOD") = Tp
        TempTab.Rows(0)("ID") = Id

        TempTab.Rows(0).Item(ColName) = IIf(ColValue = "", DBNull.Value, ColValue)

        TempTab.AcceptChanges()

        Dim oWCol As New BrateZo.RowCalculation(Provider, Connection)
        Dim DtWCol As DataTable = oWCol.GetColumnCalc(tableno)

        Dim vColumnCalc As String = ""
        Dim ColumnName As String = ""
        Dim returnListText As String = ""

        Dim Update_Calc_return_Value As String

        ' Calculated columns are evaluated in table order against the edit row, each result
        ' written back before the next, so later formulas see earlier results.
        For i = 0 To DtWCol.Rows.Count - 1
            If DtWCol.Rows(i).Item("Column_Calc").ToString() <> "" Then
                vColumnCalc = DtWCol.Rows(i).Item("Column_Calc").ToString()
                ColumnName = DtWCol.Rows(i).Item("Column_Name").ToString()

                ArAllOperands = GetOperands()

                Update_Calc_return_Value = ExpressionCalculation(tableno, Id, Tp, vColumnCalc, ArAllOperands, TempTab)
                ' A result of "0", and any column whose name contains DATE, is neither stored nor
                ' reported; the reply lists the rest as name#value pairs joined by "##", e.g.
                ' "VALUE3#12##VALUE4#30".
                If Update_Calc_return_Value <> "0" And ColumnName.Contains("DATE") = False Then
                    TempTab.Rows(0).Item(ColumnName) = IIf(Update_Calc_return_Value = "", DBNull.Value, Update_Calc_return_Value)
                    TempTab.AcceptChanges()
                    If returnListText = "" Then
                        returnListText = ColumnName & "#" & Update_Calc_return_Value
                    Else
                        returnListText = returnListText & "##" & ColumnName & "#" & Update_Calc_return_Value
                    End If

                End If
            End If
        Next
        ' Stores the edited table back so the next call continues from it.
        Session("TempTable") = TempTab
        MakeEditPage = returnListText
    End Function

    ' Save Data: a new row of the node from the sheet's cells (pairs of column name and value), in the table's current period.
    <AjaxPro.AjaxMethod()> Public Function SaveDataSheet(ByVal tableno As Integer, ByVal NodeNo As String, ByVal Arr As AjaxPro.JavaScriptArray) As String
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        oTable = New BrateZo.PseudoTables(Provider, Connection)
        Dim Values As New Hashtable
        Values("TABLENO") = tableno
        ' The period comes from GetTP applied to the TIME_PERIOD type in the table's first
        ' definition row.
        Values("TIMEPERIOD") = GetTP(oTable.Select_Column_MMTableDef(tableno).Rows(0)("TIME_PERIOD").ToString)
        Values("ID") = Now.Day & "-" & Now.Month & "-" & Now.Year & "-" & Now.Hour & ":" & Now.Minute & ":" & Now.Second & ":" & Now.Millisecond
        Values("NODENO") = NodeNo
        Values("ASSIGNED_USER_ID") = Me.Page.User.Identity.Name
        ' Each element of Arr is a pair: element 0 the column name, element 1 the cell text.
        For i As Integer = 0 To Arr.Count - 1
            'an empty cell is stored as the entry grid stores it: a text '', a number or date NULL
            If Arr(i)(1).ToString = "" And Not Regex.IsMatch(Arr(i)(0).ToString, "^(NAME|ADDRESS|COUNTRY|URL|EMAIL|FAX|PHONE|MOBILE|VERSION|STATUS|NOTES)\d*$") Then Continue For
            Values(Arr(i)(0).ToString) = Arr(i)(1).ToString
            'a date is read in its column's format, as the sheet shows it
            If Arr(i)(0).ToString.Contains("DATE") Then Values(Arr(i)(0).ToString) = DataGridDataEntry_DataGridDataEntry.TypedDate(Arr(i)(1).ToString,
                New BrateZo.Data_Grid_Data_Entry(Provider, Connection).FORMAT_MMCOLUMNDEF(tableno, Arr(i)(0).ToString)).ToString("dd MMM yyyy")
        Next
        ' After the insert, UPDATE_RECALC runs for the whole table; the method always returns "".
        oTable.INSERT_DATASHEET_INTO_MMDATA(Values)
        Call New BrateZo.Data_Grid_Data_Entry(Provider, Connection).UPDATE_RECALC(tableno)
        Return ""
    End Function

    ''' <summary>
    ''' Substitutes the edit row's values for operands in Expression and evaluates it once none
    ''' remain: expressions mentioning VALUE through the script engine, all others as a date via
    ''' CDate. It returns Nothing when an exception is caught or operands remain after the loop, and
    ''' MakeEditPage then stores DBNull for the column and reports it with an empty value.
    ''' </summary>
    Public Function ExpressionCalculation(ByVal TableNo As Integer, ByVal Id As String, ByVal TimePeriod As String, ByVal Expression As String, ByVal ArAllOperands As ArrayList, ByVal TempTable As DataTable) As String
        Dim strOperand As String = ""
        Dim NewOperand As String = ""
        Dim NewOperand_Value As String = ""
        Dim returnValue As String = ""
        Try
            Dim oldexpression As String = ""
            oldexpression = Expression
            For i As Integer = ArAllOperands.Count - 1 To 0 Step -1 ' VALUE10 and up before VALUE1, DATE10 before DATE1
                If Expression.Contains(ArAllOperands.Item(i)) = True Then
                    strOperand = ArAllOperands.Item(i)
                    ' A null operand is substituted as 0.
                    NewOperand = IIf(IsDBNull(TempTable.Rows(0).Item(strOperand)), 0, TempTable.Rows(0).Item(strOperand))
                    ' In expressions that mention VALUE, text operands are quoted by
                    ' ToScriptOperand so the script engine reads them as strings.
                    If oldexpression.IndexOf("VALUE") <> -1 Then
                        NewOperand = ToScriptOperand(NewOperand)
                    End If
                    Expression = Expression.Replace(strOperand, NewOperand)
                End If
                ' Checked after every operand, so evaluation happens as soon as the last operand
                ' is replaced, and the method returns from inside the loop.
                If HasOperand(Expression) = False Then
                    Expression = CnvrtTOVbScript(Expression)
                    If oldexpression.IndexOf("VALUE") <> "-1" Then
                        NewOperand_Value = EvaluateColCalc(Expression)
                    Else
                        NewOperand_Value = CDate(Expression)

                    End If
                    Return NewOperand_Value
                End If
            Next
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Leaves the value bare when every character is a digit or one of space . , / : - +, e.g.
    ''' "12.5" or "3/4"; anything else is wrapped in double quotes with inner quotes doubled, so
    ''' ab"c becomes "ab""c". An empty value is returned empty.
    ''' </summary>
    Private Function ToScriptOperand(ByVal value As String) As String
        For Each c As Char In value
            If Not (Char.IsDigit(c) OrElse " .,/:-+".IndexOf(c) >= 0) Then
                Return """" & value.Replace("""", """""") & """"
            End If
        Next
        Return value
    End Function

    ''' <summary>
    ''' Sets the engine to VBScript with UseSafeSubset on before each call; the Eval result is
    ''' converted to String on return.
    ''' </summary>
    Private Function EvaluateColCalc(ByVal strToEval As String) As String
        _ScriptControl.Language = "VBScript"
        _ScriptControl.UseSafeSubset = True
        Return _ScriptControl.Eval(strToEval)
    End Function
End Class
