Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports BrateZo
Imports ZenleVan
Imports ASP
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Table_Editdatasheet
    Inherits System.Web.UI.Page

    '''<summary>
    '''lblWindowTitle control.
    '''</summary>
    Protected WithEvents lblWindowTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DrpDataNode control.
    '''</summary>
    Protected WithEvents DrpDataNode As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''EditDataSheetDataEntry1 control.
    '''</summary>
    Protected WithEvents EditDataSheetDataEntry1 As Global.ZenleVan.EditDataSheetDataEntry

    '''<summary>
    '''controldiv control.
    '''</summary>
    Protected WithEvents controldiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''MMDocTab control.
    '''</summary>
    Protected WithEvents MMDocTab As Global.ASP.controls_editsheetdatadoctab_ascx

    '''<summary>
    '''DocDataDiv control.
    '''</summary>
    Protected WithEvents DocDataDiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnCancel control.
    '''</summary>
    Protected WithEvents btnCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''hdnTableNo control.
    '''</summary>
    Protected WithEvents hdnTableNo As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnProtected control.
    '''</summary>
    Protected WithEvents hdnProtected As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdntimeperiod control.
    '''</summary>
    Protected WithEvents hdntimeperiod As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnid control.
    '''</summary>
    Protected WithEvents hdnid As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnAssignUserId control.
    '''</summary>
    Protected WithEvents hdnAssignUserId As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnDataChangedInDataSheet control.
    '''</summary>
    Protected WithEvents hdnDataChangedInDataSheet As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    Dim Provider As String
    Dim Connection As String
    Dim oTable As PseudoTables
    Dim ObjDocData As DocumentData
    ''' <summary>
    ''' Filled from the signed-in user's name, which VB converts to an Integer, so the name must be
    ''' numeric or Page_Load throws.
    ''' </summary>
    Private UserId As Integer
    Dim tableno, nodeno As Integer
    Dim dr As IDataReader
    Dim XMLDoc As New ControlsXMLDocument(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
    Dim Dtable As DataTable
    Dim DOCXMLDataSource As XmlDataSource
    Dim editType, OwnedBy, Tablestatus As String
    Dim DT As DataTable
    Dim tPeriod, Tbl_ID As String

    ''' <summary>
    ''' Shared, so one table serves every request and user of this page in the application.
    ''' StoreSubGrid adds to it, and SaveDataSheet writes and clears it. Each Page_Load with a
    ''' TableNo replaces it with an empty table, dropping edits buffered by any session.
    ''' </summary>
    Public Shared SubGridTD As DataTable
    Protected ActiveDocClasssForTable As Boolean
    Dim ActiveDocCLassDT As DataTable
    Dim TotalCtrlCount As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        UserId = Page.User.Identity.Name
        ' Registers the page class with AjaxPro so browser script can call the methods marked
        ' AjaxMethod.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Table_Editdatasheet))
        ObjDocData = New DocumentData(Provider, Connection)

        ' Everything below runs only when the query string carries TableNo; otherwise the controls
        ' keep their markup defaults and SubGridTD is not replaced.
        If Request.QueryString("TableNo") <> "" Then

            ' CInt throws on a missing or non-numeric value, so NodeNo must come with TableNo.
            ' TimePeriod and ID may be absent and then become empty strings.
            tableno = CInt(Request.QueryString("TableNo"))
            nodeno = CInt(Request.QueryString("NodeNo"))
            tPeriod = CStr(Request.QueryString("TimePeriod"))
            Tbl_ID = CStr(Request.QueryString("ID"))

            oTable = New PseudoTables(Provider, Connection)

            ' The title uses the Name column of the first data row, which is queried a second time
            ' for it.
            If oTable.SEL_DATA_FROM_MMDATA(tableno, tPeriod, Tbl_ID).Rows.Count > 0 Then
                Me.Title = "Lanmetec - " & Server.HtmlEncode(Tbl_ID) & ", " & Server.HtmlEncode(CStr(oTable.SEL_DATA_FROM_MMDATA(tableno, tPeriod, Tbl_ID).Rows(0).Item("Name"))) & "   Data sheet"
            End If

            ActiveDocClasssForTable = False

            ' With active document classes, the document panel is shown and the two divs share the
            ' height. With none, it is hidden and the control div gets 380px. A Nothing result
            ' skips both branches, leaving the markup sizes.
            ActiveDocCLassDT = ObjDocData.GET_ALL_ACTIVE_DOCCLASS_FOR_TABLE(tableno)
            If Not IsNothing(ActiveDocCLassDT) Then
                If ActiveDocCLassDT.Rows.Count > 0 Then
                    Me.DocDataDiv.Visible = True
                    DocDataDiv.Style.Add("height", "180px")
                    controldiv.Style.Add("height", "200px")
                Else
                    DocDataDiv.Visible = False
                    DocDataDiv.Style.Add("height", "0px")
                    controldiv.Style.Add("height", "380px")
                End If
            End If

            ' The hidden fields hand the row key and user id to browser script; the Ajax methods
            ' receive these back as arguments.
            hdnTableNo.Value = CStr(tableno)
            hdntimeperiod.Value = tPeriod
            hdnid.Value = Tbl_ID
            hdnAssignUserId.Value = CStr(UserId)


            EditDataSheetDataEntry1.TableNo = tableno
            EditDataSheetDataEntry1.NODE_NO = nodeno
            EditDataSheetDataEntry1.MMDATA_ID = Tbl_ID
            EditDataSheetDataEntry1.TIMEPERIOD = tPeriod

            oTable = New PseudoTables(Provider, Connection)
            ' The first row's first two columns are the edit type and the table status; with no
            ' row for tableno, Rows(0) throws.
            DT = oTable.SelectEditTypeAndStatus(tableno)
            editType = DT.Rows(0).Item(0).ToString
            Tablestatus = DT.Rows(0).Item(1).ToString
            Dim dtCOll As DataTable
            ' With no owner row, OwnedBy stays Nothing. OwnedBy is text and UserId an Integer, so
            ' the checks below compare them as numbers.
            dtCOll = oTable.SelectOwnedBy(nodeno)
            If dtCOll.Rows.Count > 0 Then
                OwnedBy = dtCOll.Rows(0).Item(0).ToString
            End If

            ' The first condition that holds sets the message: an inactive table, then edit type
            ' 0, then edit types 1 and 2 when the node's owner is not this user. An empty value
            ' means none applied.
            If Tablestatus = "N" Then
                Me.hdnProtected.Value = "ERROR:Table is no longer active.!!!"
            ElseIf editType = "0" Then
                Me.hdnProtected.Value = "ERROR:Table data cannot be changed.!!!"
            ElseIf editType = "1" And OwnedBy <> UserId Then
                Me.hdnProtected.Value = "ERROR:This does not belong to you.!!!"
            ElseIf editType = "2" And OwnedBy <> UserId Then
                Me.hdnProtected.Value = "ERROR:This does not belong to you.!!!"
            Else
                Me.hdnProtected.Value = ""
            End If

            EditDataSheetDataEntry1.Provider = Provider
            EditDataSheetDataEntry1.ConnectionString = Connection

            DOCXMLDataSource = New XmlDataSource
            ' With caching off, the node list is rebuilt from the database on each load.
            DOCXMLDataSource.CacheDuration = 0
            DOCXMLDataSource.EnableCaching = False
            DOCXMLDataSource.ID = "MMXmlDocument"

            XMLDoc = New ControlsXMLDocument(Provider, Connection)
            DOCXMLDataSource.Data = XMLDoc.XMLComboDataStringOnlyShowingNodes(UserId, True, False)

            DrpDataNode.DataSource = DOCXMLDataSource
            DrpDataNode.DataTextField = "Name"
            DrpDataNode.DataValueField = "ID"
            ' Any exception from binding or from building SubGridTD is swallowed; a failed bind
            ' leaves the previous shared SubGridTD in place.
            Try
                DrpDataNode.DataBind()
                ' SelectedValue is set only when the node is in the list, since a value missing
                ' from the items throws.
                If DrpDataNode.Items.FindByValue(CStr(nodeno)) IsNot Nothing Then
                    DrpDataNode.SelectedValue = nodeno
                End If
                DOCXMLDataSource = Nothing

                SubGridTD = New DataTable

                ' Columns added by name only are String columns, so every buffered value is held
                ' as text.
                SubGridTD.Columns.Add("TableNo")
                SubGridTD.Columns.Add("ColumnName")
                SubGridTD.Columns.Add("ColId")
                SubGridTD.Columns.Add("ColTimePeriod")
                SubGridTD.Columns.Add("ColumnValue")
                SubGridTD.Columns.Add("NodeNo")

            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Validates one typed cell against its column definition. It returns a message starting with
    ''' "Error:", or the entry rewritten in the column's format. Otherwise it returns an empty
    ''' string.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
        Public Function Column_Validation(ByVal tabNo As Integer, ByVal ColumnName As String, ByVal CtrlText As String) As String

        Dim MandatoryFlag As String = ""
        Dim strreturn As String
        Dim MaxLen As Integer

        Dim DateStr As String = ""

        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        oTable = New PseudoTables(Provider, Connection)

        ' Only the first definition row is read. Database nulls become an empty mandatory flag, an
        ' empty format and a maximum length of Integer.MaxValue, so a null length never rejects an
        ' entry.
        dr = oTable.SEL_DATA_FROM_MMCOLUMNDEF(tabNo, ColumnName)
        Dim ColumnFormat As String = ""
        Try
            dr.Read()

            MandatoryFlag = IIf(IsDBNull(dr("Column_Mandatory")), "", dr("Column_Mandatory"))
            ColumnFormat = IIf(IsDBNull(dr("Valid_Format")), "", dr("Valid_Format"))
            MaxLen = CInt(IIf(IsDBNull(dr("Column_MaxLen")), Integer.MaxValue, dr("Column_MaxLen")))
        Finally
            dr.Dispose()
        End Try

        ' The checks stop at the first failure: a missing mandatory value, then length, then
        ' format. With a limit of 5, abcdef fails on length before its format is examined.
        If CtrlText = "" And MandatoryFlag = "Y" Then
            strreturn = "Error: Mandatory Error !!!"

        ElseIf CtrlText.Length > MaxLen Then

            strreturn = "Error: Entry exceeds maximum length of " & MaxLen & "characters -entry truncated."

        ElseIf ColumnFormat <> "" And CtrlText <> "" Then

            If ColumnFormat IsNot System.DBNull.Value Then

                ' Only these exact strings, after trimming, count as date or time formats; any
                ' other format goes to the mask check below.
                If Trim(ColumnFormat) = "MM/DD/YY" Or _
                    Trim(ColumnFormat) = "MM/DD/YYYY" Or _
                    Trim(ColumnFormat) = "DD/MM/YY" Or _
                    Trim(ColumnFormat) = "DD/MM/YYYY" Or _
                    Trim(ColumnFormat) = "HH:MM" Or _
                    Trim(ColumnFormat) = "HH:MM:SS" Or _
                    Trim(ColumnFormat) = "DD MMM YY" Or _
                    Trim(ColumnFormat) = "DD MMM YYYY" Or _
                    Trim(ColumnFormat) = "MM DDD YY" Or _
                    Trim(ColumnFormat) = "MM DDD YYYY" Then


                    Dim tempDate As Date
                    ' read in the column's format, as the datasheet shows it
                    If Not Date.TryParseExact(CtrlText, DataGridDataEntry_DataGridDataEntry.DatePattern(ColumnFormat), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, tempDate) Then
                        strreturn = "Error: Entry is not a valid date."
                    Else

                        ' The parsed value is written back in the column's own format, so a
                        ' one-digit day or month gains a leading zero.
                        If Trim(ColumnFormat) = "MM/DD/YY" Then
                            DateStr = Format((tempDate), "MM/dd/yy")
                        End If

                        If Trim(ColumnFormat) = "MM/DD/YYYY" Then
                            DateStr = Format((tempDate), "MM/dd/yyyy")
                        End If

                        If Trim(ColumnFormat) = "DD/MM/YY" Then
                            DateStr = Format((tempDate), "dd/MM/yy")
                        End If

                        If Trim(ColumnFormat) = "DD/MM/YYYY" Then
                            DateStr = Format((tempDate), "dd/MM/yyyy")
                        End If

                        ' Time formats are re-read from the raw text with CDate in the current
                        ' culture rather than taken from tempDate; 9:05 with HH:MM comes back as
                        ' 09:05.
                        If Trim(ColumnFormat) = "HH:MM" Then
                            DateStr = Format(CDate(CtrlText), "HH:mm")
                        End If


                        If Trim(ColumnFormat) = "HH:MM:SS" Then
                            DateStr = Format(CDate(CtrlText), "HH:mm:ss")
                        End If

                        If Trim(ColumnFormat) = "DD MMM YY" Then
                            DateStr = Format((tempDate), "dd MMM yy")
                        End If

                        If Trim(ColumnFormat) = "DD MMM YYYY" Then
                            DateStr = Format((tempDate), "dd MMM yyyy")
                        End If


                        ' For MM DDD YY and MM DDD YYYY none of the branches above sets DateStr,
                        ' so a parsed entry returns an empty string.
                        strreturn = DateStr

                    End If

                Else

                    ' Other formats are masks: the entry must first match the regex
                    ' CheckTextFreeEntry builds, and only a match is rebuilt by FormatedColValue.
                    If CheckTextFreeEntry(CtrlText, ColumnFormat) = False Then
                        strreturn = "Error: Entry does not match format  " & CtrlText & ", Where  " & ColumnFormat & "  is the format recorded in VALID_FORMAT "
                    Else
                        DateStr = FormatedColValue(CtrlText, ColumnFormat)
                        strreturn = DateStr
                    End If
                End If
            End If
        Else
            ' Reached when the entry is empty and not mandatory, or the column has no format; the
            ' empty result means no error and nothing to rewrite.
            strreturn = ""
        End If

        Return strreturn

    End Function

    ''' <summary>
    ''' Turns a mask into an anchored, case-insensitive regex. A is a letter, N a digit, - an
    ''' optional dash, and space, dot and slash stand for themselves. A quoted run becomes an
    ''' optional group, # runs become digits, and other characters add nothing. Example: AN-NN gives
    ''' ^[A-Z][0-9][-]{0,1}[0-9][0-9]$, which accepts b1-23 and b123.
    ''' </summary>
    Public Function CheckTextFreeEntry(ByVal txt As String, ByVal format As String) As Boolean
        Dim flag As Boolean = False
        Dim strRegex As String
        Dim i, m, indx, indx2 As Integer
        Dim PatternText As String

        indx = format.IndexOf("#")
        indx2 = format.LastIndexOf("#")
        PatternText = "^"

        ' Column_Validation calls this only with a non-empty format; with an empty one the pattern
        ' stays ^ and matches any text.
        If format.Length > 0 Then
            For i = 0 To format.Length - 1
                Select Case format.Chars(i).ToString
                    Case "A"
                        PatternText = PatternText & "[A-Z]"
                    Case "N"
                        PatternText = PatternText & "[0-9]"
                    Case "#"
                        ' A format starting with # accepts one unsigned decimal number such as
                        ' 12.5 or .5 but not 12., and the rest of the format is ignored.
                        If indx = 0 Then
                            PatternText = PatternText & "([0-9]*[.]?[0-9]+)"

                            'this is because only # used
                            Exit For
                        Else

                            ' Every character from the first # to the last becomes up to that many
                            ' digits, and i jumps past them. A#,### has # at positions 1 and 5, so
                            ' it gives [A-Z][0-9]{0,5}.
                            PatternText = PatternText & "[0-9]" & "{" & "0," & indx2 - indx + 1 & "}"
                            i = i + indx2 - indx
                        End If
                    Case "-"
                        PatternText = PatternText & "[-]{0,1}"
                    Case " ", ".", "/"
                        PatternText = PatternText & Regex.Escape(format.Chars(i).ToString)
                    ' The quoted run becomes an optional group and i moves to the closing quote:
                    ' "kg" adds (kg)?. Without a closing quote, the group takes the rest of the
                    ' format.
                    Case """"
                        strRegex = "("
                        For m = i + 1 To format.Length - 1
                            If format.Chars(m).ToString = """" Then
                                Exit For
                            End If
                            strRegex = strRegex & format.Chars(m).ToString
                        Next
                        strRegex += ")?"
                        PatternText = PatternText & strRegex
                        i = m
                End Select
            Next
            PatternText = PatternText & "$"
        End If


        Dim Pattern As Regex = New Regex(PatternText, RegexOptions.IgnoreCase)

        ' With # and a comma in the format, commas are removed from the entry first, so B1,234 is
        ' checked as B1234 against the A#,### pattern.
        If format.IndexOf("#") > -1 And format.IndexOf(",") > -1 Then
            flag = Pattern.IsMatch(txt.Replace(",", ""))

        Else
            flag = Pattern.IsMatch(txt)

        End If

        Return flag

    End Function

    ''' <summary>
    ''' Checks an entry against a fixed regex for each known date or time format; an unknown format
    ''' returns False. Four-digit years must start with 19 or 20. In the DD MMM forms the month may
    ''' be a three-letter English abbreviation, and in the MM DDD forms the day may be a weekday
    ''' abbreviation.
    ''' </summary>
    Public Function CheckDateAndTime(ByVal txt As String, ByVal format As String) As Boolean

        Dim flag As Boolean = False
        Select Case format.ToUpper.Trim

            Case "MM/DD/YY"
                Dim Pattern As Regex = New Regex("^(0?[1-9]|1[012])[/](0?[1-9]|[12][0-9]|3[01])[/][0-9][0-9]$", RegexOptions.IgnoreCase)
                flag = Pattern.IsMatch(txt)
            Case "MM/DD/YYYY"
                Dim Pattern As Regex = New Regex("^(0?[1-9]|1[012])[/](0?[1-9]|[12][0-9]|3[01])[/](19|20)[0-9][0-9]$")
                flag = Pattern.IsMatch(txt)

            Case "DD/MM/YY"
                Dim Pattern As Regex = New Regex("^(0?[1-9]|[12][0-9]|3[01])[/](0?[1-9]|1[012])[/][0-9][0-9]$")
                flag = Pattern.IsMatch(txt)
            Case "DD/MM/YYYY"
                Dim Pattern As Regex = New Regex("^(0?[1-9]|[12][0-9]|3[01])[/](0?[1-9]|1[012])[/](19|20)[0-9][0-9]$")
                flag = Pattern.IsMatch(txt)

            Case "HH:MM"
                Dim Pattern As Regex = New Regex("^((?:0?[0-9]|1[0-9]|2[0-3]):[0-5][0-9])$")
                flag = Pattern.IsMatch(txt)

            Case "HH:MM:SS"
                Dim Pattern As Regex = New Regex("^((?:0?[0-9]|1[0-9]|2[0-3]):[0-5][0-9]:[0-5][0-9])$")
                flag = Pattern.IsMatch(txt)
            Case "DD MMM YY"
                ' The DD MMM and MM DDD patterns end with \b rather than $, so text following the
                ' year after a word break still matches.
                Dim Pattern As Regex = New Regex("^(0?[1-9]|[12][0-9]|3[01])[- /.](0?[1-9]|1[012]|jan|feb|mar|apr|may|jun|jul|aug|sep|oct|nov|dec)[- /.][0-9][0-9]\b", RegexOptions.IgnoreCase)
                flag = Pattern.IsMatch(txt)
            Case "DD MMM YYYY"
                Dim Pattern As Regex = New Regex("^(0?[1-9]|[12][0-9]|3[01])[- /.](0?[1-9]|1[012]|jan|feb|mar|apr|may|jun|jul|aug|sep|oct|nov|dec)[- /.](19|20)[0-9][0-9]\b", RegexOptions.IgnoreCase)
                flag = Pattern.IsMatch(txt)

            Case "MM DDD YY"
                Dim Pattern As Regex = New Regex("^(0?[1-9]|1[012])[- /.](0?[1-9]|[12][0-9]|3[01]|sun|mon|tue|wed|thu|fri|sat)[- /.][0-9][0-9]\b", RegexOptions.IgnoreCase)
                flag = Pattern.IsMatch(txt)

            Case "MM DDD YYYY"
                Dim Pattern As Regex = New Regex("^(0?[1-9]|1[012])[- /.](0?[1-9]|[12][0-9]|3[01]|sun|mon|tue|wed|thu|fri|sat)[- /.](19|20)[0-9][0-9]\b", RegexOptions.IgnoreCase)
                flag = Pattern.IsMatch(txt)

        End Select
        Return flag

    End Function
End Class
