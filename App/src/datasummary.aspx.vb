Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Configuration
Imports System.Collections
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports BrateZo
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class DataGridDataEntry_DataSummary
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Table number read from the "TabNo" query string. It is set only on the first request and is
    ''' also copied to hdnTableNo, so client script can send it back to the Ajax methods, which take
    ''' the table number as a parameter.
    ''' </summary>
    Protected TableNo As Integer
    ''' <summary>
    ''' Numeric user id taken from the authenticated identity name. It is filled only on the first
    ''' request, so only code reached from that path (TableActiveType through LoadGrid) sees a value
    ''' here.
    ''' </summary>
    Dim UserID As Integer
    Dim Provider As String
    Dim connection As String
    ''' <summary>
    ''' Built when the page object is created, from the same Provider and ConnectionString settings
    ''' used everywhere else. LoadGrid replaces it with a fresh instance before it reads the user's
    ''' node rows.
    ''' </summary>
    Dim XMLDoc As New ZenleVan.ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
    Dim oPseudoTable As BrateZo.PseudoTables
    Dim oDgDe As Data_Grid_Data_Entry
    Dim DtCol As DataTable
    Dim strTimePeriod As String
    Dim EditType As Integer
    ''' <summary>
    ''' Comma list of COLUMN_NAME values written by GetColumnList. LoadGrid treats an empty value as
    ''' a table with no column definitions and sends "0" to the client.
    ''' </summary>
    Dim ColumnList As String
    Dim ColumnWidthList As String
    ''' <summary>
    ''' Caret-separated display formats, one per column, filled by GetColumnList and saved in
    ''' Session("strFormatList"). The list starts empty and each column adds "^" before its format,
    ''' so element 0 of the split is empty and the format of column i sits at index i+1.
    ''' </summary>
    Dim strFormatList As String
    Dim ColAlignList As String
    Dim strColList As String
    ''' <summary>
    ''' Number of rows in the summary table that is currently used to compute paging.
    ''' </summary>
    Dim RowCount As Integer
    Dim OwnedBY As Integer
    Dim intNodeno As Integer
    Dim strEditTypeList As String
    Dim strFieldTypeList As String
    Dim dr As IDataReader
    Dim oTable As PseudoTables
    Dim ObjDataDoc As DocumentData
    ''' <summary>
    ''' Rows per grid page. It is copied to hdnPageSize so the client can pass it back on page
    ''' changes and filters.
    ''' </summary>
    Private Page_Size = 10

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registers this page class with AjaxPro so client script can call the methods marked
        ' AjaxMethod below. It runs on every request, postbacks included.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(DataGridDataEntry_DataSummary))

        ' Client-side ValidTimePeriod runs whenever the time period text changes, on every
        ' request.
        txtTimePeriod.Attributes.Add("onChange", "return ValidTimePeriod();")

        ' The grid and all hidden fields are built only on the first request. A postback just
        ' restores the time period text, because later grid changes go through the Ajax methods
        ' instead.
        If Not IsPostBack Then
            ' The identity name must be a numeric user id; CInt throws on anything else.
            UserID = CInt(Page.User.Identity.Name)

            btnShowAll.Attributes.Add("onclick", "return ShowAll()")

            Provider = ConfigurationManager.AppSettings("Provider")
            connection = ConfigurationManager.AppSettings("ConnectionString")

            ' Both helpers are created here and used by GetTimePeriod, GetColumnList, LoadGrid and
            ' TableActiveType later in this request, so they must exist before those calls.
            oPseudoTable = New BrateZo.PseudoTables(Provider, connection)
            oDgDe = New BrateZo.Data_Grid_Data_Entry(Provider, connection)

            Dim NodeHt As New Hashtable

            TableNo = CInt(Request.QueryString("TabNo"))
            hdnTableNo.Value = TableNo
            SummaryFilter1.TableNo = TableNo
            SummaryFilter1.Provider = Provider
            SummaryFilter1.ConnectionString = connection
            ' With no saved filter the control gets the empty Hashtable. Otherwise it gets the
            ' field-to-value map that Ajax_OnFilter stored on the last filter run, so the filter
            ' inputs show the previous values.
            If Session("SummaryFilter") Is Nothing Then
            Else
                NodeHt = CType(Session("SummaryFilter"), Hashtable)
            End If
            SummaryFilter1.SummaryFilter = NodeHt

            ' The edit type is pushed to the client here. TableEditableBy reads the same value
            ' again from the database when it decides button state and deletes.
            EditType = oDgDe.EDIT_TYPE_MMTABLEDEF(TableNo)
            hdnIntEditType.Value = EditType

            Title = "Lanmetec - " & oPseudoTable.GetTableDescription(TableNo) & " Filter Data Summary"
            lblWindowTitle.Text = oPseudoTable.GetTableDescription(TableNo) & " Filter"

            ' Order matters here. GetTimePeriod fills txtTimePeriod with the current period, and
            ' LoadGrid passes that text to SelMMData as the period to query.
            GetTimePeriod(TableNo)
            LoadGrid(TableNo)
        Else
            ' hdnOrgTP holds the period text kept on the client. Copying it back keeps
            ' txtTimePeriod in step after a postback.
            txtTimePeriod.Text = hdnOrgTP.Value
        End If
    End Sub

#Region "TableActiveType"
    ''' <summary>
    ''' An inactive table (ACTIVE_MMTABLEDEF returns 0) gets its New and Delete buttons disabled
    ''' outright. An active one defers to CheckEditable for the per-user decision, and
    ''' hdnTableActive carries "N" or "Y" to the client.
    ''' </summary>
    Public Sub TableActiveType(ByVal Table_No As Integer)
        If CheckTableActive(Table_No) = 0 Then
            hdnTableActive.Value = "N"
            btnDelete.Disabled = True
            btnNew.Disabled = True
        Else
            hdnTableActive.Value = "Y"
            ' Uses the page-level TableNo and UserID filled in Page_Load, not the Table_No
            ' argument.
            CheckEditable(TableNo, UserID)
        End If
    End Sub

    ''' <summary>
    ''' Returns the raw ACTIVE_MMTABLEDEF value; callers treat only 0 as inactive.
    ''' </summary>
    Public Function CheckTableActive(ByVal Table_No As Integer) As Integer
        Return oDgDe.ACTIVE_MMTABLEDEF(Table_No)
    End Function
#End Region

#Region "LoadGrid"
    ''' <summary>
    ''' Builds the first page of the summary grid and packs everything the client grid needs into
    ''' hidden fields. GetColumnList must run first, because it fills ColumnList, ColumnWidthList,
    ''' ColAlignList, strEditTypeList, strFieldTypeList and the session format list as side effects.
    ''' </summary>
    Private Sub LoadGrid(ByVal Table_No As Integer)
        lblmsg.Visible = False
        Dim IsPageChange As Boolean = False
        Dim Cur_Page As Integer = 1
        hdnPageSize.Value = Page_Size
        ' NodeNo is never assigned, so every SelMMData call in this method passes 0 for it.
        Dim NodeNo As Integer
        Dim PageSize As Integer = Page_Size
        strColList = ""
        strColList = GetColumnList(Table_No)
        Dim xmlGridString As String
        Dim dtNodes As DataTable
        Dim NodeNoList As String
        Dim drNode As DataRow
        Dim dtCheck As DataTable
        Dim divArray As Array

        If ColumnList <> "" Then
            dtNodes = New DataTable
            XMLDoc = New ZenleVan.ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
            ' Rows are fetched for the user id held in Session("UserID"), and column 0 of each row
            ' is taken as a node number.
            dtNodes = XMLDoc.XMLGridDataString(Session("UserID"), Nothing)
            NodeNoList = ""
            ' Builds a comma-terminated list; for example, nodes 3 and 7 give "3,7,". The hidden
            ' field is rewritten on each pass and ends with the full list, and it is left unset
            ' when there are no rows.
            For Each drNode In dtNodes.Rows
                NodeNoList = NodeNoList & drNode(0).ToString & ","
                hndNodeNoList.Value = NodeNoList
            Next

            ' When the user comes back from either datasheet page, the cached summary is reused so
            ' the user's filtered view survives. In that case the data is queried again only to
            ' compare row counts.
            If Not IsNothing(Request.UrlReferrer) Then
                If Request.UrlReferrer.AbsolutePath.ToUpper.Contains("EDITDATASHEET.ASPX") Or Request.UrlReferrer.AbsolutePath.ToUpper.Contains("TESTFORDATASHEET.ASPX") Then
                    ' There is no cached table yet, so the query runs as on a fresh load.
                    If IsNothing(SharedValues.SharedDataSummary) Then
                        SharedValues.SharedDgDe = New DataTable
                        SharedValues.SharedDataSummary = oDgDe.SelMMData(Table_No, ColumnList, txtTimePeriod.Text, NodeNo, 0, "", NodeNoList)
                        ' The client is told the column count less four; the same Columns.Count -
                        ' 4 expression bounds the cell loop in getTableXml.
                        hdnColumnCount.Value = SharedValues.SharedDataSummary.Columns.Count - 4
                        RowCount = SharedValues.SharedDataSummary.Rows.Count
                    Else
                        dtCheck = New DataTable
                        dtCheck = oDgDe.SelMMData(Table_No, ColumnList, txtTimePeriod.Text, NodeNo, 0, "", NodeNoList)
                        ' The check query passes an empty filter string. lblmsg appears when that
                        ' query returns more rows than the cached view, for example 13 fresh rows
                        ' against 12 cached ones.
                        If SharedValues.SharedDataSummary.Rows.Count < dtCheck.Rows.Count Then
                            lblmsg.Visible = True
                        End If
                        ' RowCount follows the cached table, so paging matches what getTableXml
                        ' will render.
                        RowCount = SharedValues.SharedDataSummary.Rows.Count
                    End If
                Else
                    ' Any other referrer rebuilds the cache without a filter.
                    SharedValues.SharedDgDe = New DataTable
                    SharedValues.SharedDataSummary = oDgDe.SelMMData(Table_No, ColumnList, txtTimePeriod.Text, NodeNo, 0, "", NodeNoList)
                    hdnColumnCount.Value = SharedValues.SharedDataSummary.Columns.Count - 4
                    RowCount = SharedValues.SharedDataSummary.Rows.Count
                End If
            ElseIf Session("ColumnList") Is Nothing And Session("strFilterList") Is Nothing Then
                SharedValues.SharedDgDe = New DataTable
                SharedValues.SharedDataSummary = oDgDe.SelMMData(Table_No, ColumnList, txtTimePeriod.Text, NodeNo, 0, "", NodeNoList)
                hdnColumnCount.Value = SharedValues.SharedDataSummary.Columns.Count - 4
                RowCount = SharedValues.SharedDataSummary.Rows.Count
            Else
                SharedValues.SharedDgDe = New DataTable
                SharedValues.SharedDataSummary = oDgDe.SelMMData(Table_No, Session("ColumnList"), txtTimePeriod.Text, NodeNo, 0, Session("strFilterList"), NodeNoList)
                hdnColumnCount.Value = SharedValues.SharedDataSummary.Columns.Count - 4
                RowCount = SharedValues.SharedDataSummary.Rows.Count
            End If

            Dim result As Double
            If SharedValues.SharedDataSummary.Rows.Count > 0 Then
                ' The page count is the ceiling of RowCount / PageSize. With 23 rows and 10 per
                ' page, 23 / 10 = 2.3; its text splits on "." to "2", plus 1 gives 3 pages, and
                ' the last page holds 23 Mod 10 = 3 rows.
                If RowCount Mod PageSize > 0 Then
                    result = RowCount / PageSize
                    Dim div As String = result.ToString()
                    divArray = div.Split(New Char() {"."c})
                    hdnTotPage.Value = divArray(0) + 1
                    hdnLastPageSize.Value = RowCount Mod PageSize
                Else
                    hdnTotPage.Value = RowCount / PageSize
                    hdnLastPageSize.Value = PageSize
                End If
                ' Always renders page 1. Later pages are fetched through Ajax_PageChange from the
                ' same cached table.
                xmlGridString = getTableXml(SharedValues.SharedDataSummary, Cur_Page, hdnPageSize.Value, strFieldTypeList)
                ' Button state is set only when there are rows, so an empty result leaves New and
                ' Delete untouched.
                TableActiveType(Table_No)
                hdnCurPage.Value = 1
                divPageList.InnerHtml = MakePageList(hdnCurPage.Value, hdnTotPage.Value)
            Else
                xmlGridString = ""
            End If
            ' A single "[##]"-separated payload for the client grid, in this order: rows XML,
            ' column labels, widths, alignments, edit types, field types, formats and row count.
            ' With no rows the XML part is empty, but the column metadata is still sent.
            hdnXmlString.Value = xmlGridString & "[##]" & strColList & "[##]" & ColumnWidthList & "[##]" & ColAlignList & "[##]" & strEditTypeList & "[##]" & strFieldTypeList & "[##]" & strFormatList & "[##]" & RowCount
        Else
            ' "0" tells the client that the table has no defined columns.
            hdnXmlString.Value = 0
        End If
        hdnFieldTypeList.Value = strFieldTypeList
    End Sub
#End Region

    ''' <summary>
    ''' Renders one page of a summary table as a &lt;rows&gt; XML document for the client grid. Each
    ''' &lt;row&gt; gets a leading empty cell for the checkbox column, one formatted cell per data
    ''' column and a final cell of linked-document links. Row ids restart at 1 on every page, so the
    ''' ids the client selects are positions within the page, which Ajax_OnDelete turns back into
    ''' table rows.
    ''' </summary>
    Function getTableXml(ByVal DataTab As DataTable, ByVal cur_page As Integer, ByVal PageSize As Integer, ByVal strFieldTypeList As String, Optional ByVal Tab_No As String = "", Optional ByVal FormatList As String = "") As String
        Dim strRowXml As New StringBuilder
        Dim NoOfGridRow As Integer
        Dim StartInd As Integer
        Dim FinishInd As Integer
        Dim FieldName As String
        Dim FieldType As String
        Dim FieldTypeAll As Array
        Dim FieldValueStr As String = ""
        Dim FieldDataAll As Array
        Dim FieldData As String
        Dim MMType As String = ""
        Dim RowID As Integer
        Dim FieldFormat() As String
        Dim intRow As Integer
        Dim intCol As Integer
        Dim Doc_Count As Integer
        Dim strArray() As String
        Dim TableNo As String

        FieldData = ""

        ' A non-empty Tab_No selects the table for the document count; otherwise the "TABNO" query
        ' string value is used.
        MMType = Tab_No

        Dim separator As Char() = New [Char](0) {","}
        ' Field types for data columns are indexed from 1, because entry 0 is the "chk" checkbox
        ' type added by GetColumnList.
        FieldTypeAll = strFieldTypeList.Split(separator)

        ' The session copy from GetColumnList wins, and the FormatList argument is used only when
        ' the session has none. Both are "^"-separated, with the format of column i at index i+1.
        strFormatList = Session("strFormatList")
        If Not IsNothing(strFormatList) Then
            Dim separator1 As Char() = New [Char](0) {"^"}
            FieldDataAll = strFormatList.Split(separator1)
        Else
            Dim separator2 As Char() = New [Char](0) {"^"}
            FieldDataAll = FormatList.Split(separator2)
        End If

        ObjDataDoc = New DocumentData(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))

        NoOfGridRow = DataTab.Rows.Count
        ' For page 3 with 10 per page over 23 rows, StartInd = 21 and FinishInd = 30, clamped to
        ' 23, so zero-based rows 20 to 22 are rendered with ids 1 to 3. A page past the end gives
        ' a StartInd beyond FinishInd and an empty <rows></rows>.
        StartInd = ((cur_page - 1) * PageSize) + 1

        'need to get the total page number and obtain StartInd and FinishInd 
        FinishInd = StartInd + PageSize - 1
        If FinishInd > NoOfGridRow Then
            FinishInd = NoOfGridRow
        End If
        strRowXml.Append("<rows>")
        Dim Display_ID As Integer = 1
        'populate the row
        For intRow = (StartInd - 1) To (FinishInd - 1)
            strRowXml.Append("<row id=" & Chr(34) & Display_ID & Chr(34) & ">")
            strRowXml.Append("<cell></cell>")
            ' Column intCol reads its type and its format at index intCol + 1, which skips the
            ' checkbox entry.
            For intCol = 0 To DataTab.Columns.Count - 4
                ' A null value always gives an empty cell, whatever the type list says.
                If IsDBNull(DataTab.Rows(intRow)(intCol)) Then
                    strRowXml.Append("<cell></cell>")
                Else

                    ' A cell is written only when the type list has an entry for this column;
                    ' columns beyond the list produce no cell at all.
                    If FieldTypeAll.Length - 1 > intCol Then
                        Dim str As String
                        ' Flag columns show "Y" and "N" (after trimming) as Yes and No. Any other
                        ' value is shown as stored.
                        If FieldTypeAll(intCol + 1) = "F" Then
                            If DataTab.Rows(intRow)(intCol).ToString.Trim = "Y" Then
                                FieldData = "Yes"
                            ElseIf DataTab.Rows(intRow)(intCol).ToString.Trim = "N" Then
                                FieldData = "No"
                            Else
                                FieldData = DataTab.Rows(intRow)(intCol)
                            End If
                        ElseIf FieldTypeAll(intCol + 1) = "D" Or FieldTypeAll(intCol + 1) = "T" Then
                            FieldData = DataTab.Rows(intRow)(intCol)
                            If (FieldDataAll(intCol + 1) <> "") Then
                                If (FieldDataAll(intCol + 1).ToString.ToUpper = "DD/MM/YY") Then
                                    FieldData = Format(DataTab.Rows(intRow)(intCol), "dd/MM/yy")
                                ElseIf (FieldDataAll(intCol + 1).ToString.ToUpper = "DD/MM/YYYY") Then
                                    FieldData = Format(DataTab.Rows(intRow)(intCol), "dd/MM/yyyy")
                                ElseIf (FieldDataAll(intCol + 1).ToString.ToUpper = "MM/DD/YY") Then
                                    FieldData = Format(DataTab.Rows(intRow)(intCol), "MM/dd/yy")
                                ElseIf (FieldDataAll(intCol + 1).ToString.ToUpper = "MM/DD/YYYY") Then
                                    FieldData = Format(DataTab.Rows(intRow)(intCol), "MM/dd/yyyy")
                                ElseIf (FieldDataAll(intCol + 1).ToString.ToUpper = "DD MMM YY") Then
                                    FieldData = Format(DataTab.Rows(intRow)(intCol), "dd MMM yy")
                                ElseIf (FieldDataAll(intCol + 1).ToString.ToUpper = "DD MMM YYYY") Then
                                    FieldData = Format(DataTab.Rows(intRow)(intCol), "dd MMM yyyy")
                                ElseIf (FieldDataAll(intCol + 1).ToString.ToUpper = "MM DD YY") Then
                                    FieldData = Format(DataTab.Rows(intRow)(intCol), "MM dd yy")
                                ElseIf (FieldDataAll(intCol + 1).ToString.ToUpper = "MM DD YYYY") Then
                                    FieldData = Format(DataTab.Rows(intRow)(intCol), "MM dd yyyy")
                                ElseIf (FieldDataAll(intCol + 1).ToString.ToUpper = "HH:MM:SS") Then
                                    FieldData = Format(DataTab.Rows(intRow)(intCol), "HH:mm:ss")
                                ElseIf (FieldDataAll(intCol + 1).ToString.ToUpper = "HH:MM") Then
                                    FieldData = Format(DataTab.Rows(intRow)(intCol), "HH:mm")
                                End If
                            ElseIf FieldTypeAll(intCol + 1) = "D" Then
                                FieldData = Format(DataTab.Rows(intRow)(intCol), "dd/MM/yyyy")
                            End If
                        ElseIf (FieldTypeAll(intCol + 1) = "FT" And (FieldDataAll(intCol + 1) <> "")) Then
                            FieldData = DataTab.Rows(intRow)(intCol)
                            ' There is one slot per mask character plus one, because the VB array
                            ' bound is the length. Slots that stay unfilled remain Nothing and are
                            ' dropped when the result is joined.
                            FieldFormat = New String((FieldDataAll(intCol + 1).Length)) {}
                            Dim chararray() As Char = FieldData.ToCharArray
                            Dim inti As Integer = chararray.Length
                            Dim inte As Integer
                            Dim strFormat As String
                            inte = FieldDataAll(intCol + 1).ToString.Length
                            strFormat = FieldDataAll(intCol + 1)
                            Dim strRet As String = ""
                            If (strFormat(0).ToString = "#") Then
                                ' Val parses the leading number and Double.ToString applies the
                                ' pattern. For example, "1234.5" with "#,##0.00" gives "1,234.50"
                                ' under a culture that groups with commas and uses "." as the
                                ' decimal point.
                                FieldData = Val(FieldData).ToString(strFormat)
                            Else
                                ' The first pass copies the value's characters right-aligned into
                                ' the mask slots and stops when the value runs out. A value longer
                                ' than the mask loses its leftmost characters.
                                While inte > 0
                                    If inti > 0 Then
                                        FieldFormat(inte - 1) = chararray(inti - 1)
                                        inti = inti - 1
                                    Else
                                        Exit While
                                    End If
                                    inte = inte - 1
                                End While
                                inte = FieldDataAll(intCol + 1).ToString.Length
                                ' The second pass walks the mask from the right and blanks slots
                                ' inside each double-quoted run, so data characters copied there
                                ' are not kept.
                                While inte > 0
                                    Dim strChar As String
                                    strChar = strFormat(inte - 1).ToString()
                                    If strChar = Chr(34) Then
                                        inte = inte - 1
                                        While inte > 0
                                            If strFormat(inte - 1).ToString = Chr(34) Then
                                                Exit While
                                            End If
                                            FieldFormat(inte) = ""
                                            inte = inte - 1
                                        End While
                                    End If
                                    inte = inte - 1
                                End While

                                inte = FieldDataAll(intCol + 1).ToString.Length
                                ' In the third pass, "A" and "N" slots keep whatever data
                                ' character landed there. "#" slots that are still empty become
                                ' "0", since Nothing compares equal to "" in VB, and quoted
                                ' literal characters are written into their own slots.
                                While inte > 0
                                    Dim strChar As String
                                    strChar = strFormat(inte - 1).ToString()
                                    If strChar = "A" Then
                                    ElseIf strChar = "N" Then
                                    ElseIf strChar = "#" Then
                                        If FieldFormat(inte - 1) = "" Then
                                            FieldFormat(inte - 1) = 0
                                        End If
                                    ElseIf strChar = Chr(34) Then
                                        inte = inte - 1
                                        While inte > 0
                                            If strFormat(inte - 1).ToString = Chr(34) Then
                                                Exit While
                                            End If
                                            FieldFormat(inte - 1) = strFormat(inte - 1).ToString
                                            inte = inte - 1
                                        End While
                                    End If
                                    inte = inte - 1
                                End While
                                strFormat = ""
                                Dim i As Integer

                                ' For example, mask "A##" with value "5" puts "5" in slot 2, fills
                                ' slot 1 with zero and leaves slot 0 and the extra slot as
                                ' Nothing, which yields "05".
                                For i = 0 To FieldFormat.Length() - 1
                                    If Not IsNothing(FieldFormat(i)) Then
                                        strFormat = strFormat & FieldFormat(i)
                                    End If
                                Next
                                FieldData = strFormat
                            End If
                        Else
                            ' Only this branch escapes the value. "&" is replaced first so that
                            ' the "&lt;" and "&gt;" produced next are not escaped a second time.
                            FieldData = DataTab.Rows(intRow)(intCol)

                            FieldData = FieldData.Replace("&", "&amp;")
                            FieldData = FieldData.Replace("<", "&lt;")
                            FieldData = FieldData.Replace(">", "&gt;")
                        End If

                        strRowXml.Append(("<cell>" & FieldData & "</cell>"))
                    End If

                End If
            Next
            ' Counts the documents for this row by its TAB_ID and TAB_TIMEPERIOD, so every row of
            ' the summary table must carry those columns. This costs one database lookup per
            ' rendered row.
            If MMType <> "" Then
                Doc_Count = ObjDataDoc.GetDocCountForTable(MMType, DataTab.Rows(intRow)("TAB_ID"), DataTab.Rows(intRow)("TAB_TIMEPERIOD"))
            Else
                Doc_Count = ObjDataDoc.GetDocCountForTable(Request.QueryString.Get("TABNO"), DataTab.Rows(intRow)("TAB_ID"), DataTab.Rows(intRow)("TAB_TIMEPERIOD"))
            End If

            ' The last cell is CDATA-wrapped HTML. A count of 0 gives only an Add link, 1 adds a
            ' single-document icon calling TrapLinkedDocClick('S'), and any other count adds a
            ' multi-document icon with 'M'; every case keeps the Add link ('A').
            If Doc_Count = 0 Then
                strRowXml.Append(("<cell><![CDATA[<table><tr><td valign=" & Chr(34) & "top" & Chr(34) & "><a title=" & Chr(34) & "Click to add new document." & Chr(34) & " valign=" & Chr(34) & "top" & Chr(34) & " onclick=" & Chr(34) & "javascript:TrapLinkedDocClick('A');" & Chr(34) & " href=" & Chr(34) & "#" & Chr(34) & " " & Chr(34) & "class=" & Chr(34) & "gText" & Chr(34) & ">Add</a></td></tr></table>]]></cell>"))
            ElseIf Doc_Count = 1 Then
                strRowXml.Append(("<cell><![CDATA[<table><tr><td><a href=" & Chr(34) & "#" & Chr(34) & "><img border=" & Chr(34) & "0" & Chr(34) & " height=" & Chr(34) & "14px" & Chr(34) & " width=" & Chr(34) & "14px" & Chr(34) & " onclick=" & Chr(34) & "javascript:TrapLinkedDocClick('S');" & Chr(34) & " src=" & Chr(34) & "SingleDoc.gif" & Chr(34) & " alt=" & Chr(34) & "Click to see attached document tagged with data." & Chr(34) & "></img></a></br></td>" & "<td valign=" & Chr(34) & "top" & Chr(34) & " >" & "<a title=" & Chr(34) & "Click to add new document." & Chr(34) & " valign=" & Chr(34) & "top" & Chr(34) & " onclick=" & Chr(34) & "javascript:TrapLinkedDocClick('A');" & Chr(34) & " href=" & Chr(34) & "#" & Chr(34) & " " & Chr(34) & "class=" & Chr(34) & "gText" & Chr(34) & ">Add</a></td></tr></table>]]></cell>"))
            Else
                strRowXml.Append(("<cell><![CDATA[<table><tr><td><a href=" & Chr(34) & "#" & Chr(34) & "><img border=" & Chr(34) & "0" & Chr(34) & " height=" & Chr(34) & "16px" & Chr(34) & " width=" & Chr(34) & "16px" & Chr(34) & " onclick=" & Chr(34) & "javascript:TrapLinkedDocClick('M');" & Chr(34) & " src=" & Chr(34) & "MultDoc.gif" & Chr(34) & " alt=" & Chr(34) & "Click to see attached documents tagged with data." & Chr(34) & "></img></a></br></td>" & "<td valign=" & Chr(34) & "top" & Chr(34) & " >" & "<a title=" & Chr(34) & "Click to add new document." & Chr(34) & " valign=" & Chr(34) & "top" & Chr(34) & " onclick=" & Chr(34) & "javascript:TrapLinkedDocClick('A');" & Chr(34) & " href=" & Chr(34) & "#" & Chr(34) & " " & Chr(34) & "class=" & Chr(34) & "gText" & Chr(34) & ">Add</a></td></tr></table>]]></cell>"))
            End If

            strRowXml.Append("</row>")
            Display_ID = Display_ID + 1
        Next
        strRowXml.Append("</rows>")

        Return strRowXml.ToString
    End Function

#Region "GetColumnList"
    ' ****************Get Column List****************
    Public Function GetColumnList(ByVal Table_No As Integer) As String
        ' Reads the table's column definitions and builds parallel lists for the client grid:
        ' labels (returned), widths, alignments, field types, edit types and "^" formats. Every
        ' list except ColumnList is seeded with an entry for the checkbox column, so data column i
        ' sits at position i+1 in each.
        Dim dtColumndef As New DataTable
        Dim acolName As String = ""
        Dim ColumnName As String
        Dim dtdocData As DocumentData

        dtColumndef = oDgDe.SelColumnsMMColumndef(Table_No)
        dtdocData = New DocumentData(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))

        ' Reset on each call. ColumnList has no checkbox entry and no leading comma, unlike the
        ' other lists.
        ColumnList = ""
        ColumnWidthList = "40"
        ColAlignList = "center"
        strFieldTypeList = "chk"
        strEditTypeList = "ch"

        For intcol As Integer = 0 To dtColumndef.Rows.Count - 1
            ' Labels get a leading comma, so columns "Name" and "Age" give ",Name,Age", and the
            ' empty first entry lines up with the checkbox column.
            acolName = acolName & "," & dtColumndef.Rows(intcol)("COLUMN_LABEL")

            ' Width in pixels: a maximum length under 10 gives 60, over 40 gives 240, and anything
            ' else gives 6 per character, so a maximum length of 25 gives 150.
            If dtColumndef.Rows(intcol)("COLUMN_MAXLEN") < 10 Then
                ColumnWidthList = ColumnWidthList & "," & 60
            ElseIf dtColumndef.Rows(intcol)("COLUMN_MAXLEN") > 40 Then
                ColumnWidthList = ColumnWidthList & "," & 240
            Else
                ColumnWidthList = ColumnWidthList & "," & dtColumndef.Rows(intcol)("COLUMN_MAXLEN") * 6
            End If

            If ColumnList = "" Then
                ColumnList = dtColumndef.Rows(intcol)("COLUMN_NAME")
            Else
                ColumnList = ColumnList & "," & dtColumndef.Rows(intcol)("COLUMN_NAME")
            End If
            ' Rewritten on each pass and ends holding the full list.
            hdnColumnList.Value = ColumnList

            Dim strColFormat As String
            Dim ColumnNam As String
            strColFormat = FormatList(Table_No, dtColumndef.Rows(intcol)("COLUMN_NAME"))
            ' An empty format still adds "^", which keeps each column's format at its index.
            strFormatList = strFormatList & "^" & strColFormat

            hdnFormatList.Value = strFormatList
            ColAlignList = ColAlignList & "," & ColAllign(dtColumndef.Rows(intcol)("COLUMN_NAME"))
            ColumnName = dtColumndef.Rows(intcol)("COLUMN_NAME").ToString
            ' hdnTPColDefined becomes 1 once a TIMEPERIOD column is seen and is reset to 0 only on
            ' the first column, so a TIMEPERIOD in any position leaves it at 1.
            If ColumnName = "TIMEPERIOD" Then
                hdnTPColDefined.Value = 1
            ElseIf intcol = 0 Then
                hdnTPColDefined.Value = 0
            End If
            ' The field type is picked from the column name, and the first match wins. NAME, ID
            ' and names starting with FAX, URL or REF are free text. DONE_MARKER and names
            ' starting with FLAGS are flags. SCHEDULED_START, SCHEDULED_FINISH and names starting
            ' with DATE are dates. The TIME test compares the first four characters only for
            ' five-character names and the whole name otherwise, so "TIME" and "TIME1" are times
            ' but "TIMEPERIOD" is free text.
            If ColumnName = "NAME" Or ColumnName = "ID" Then
                strFieldTypeList = strFieldTypeList & ",FT"
            ElseIf If(ColumnName.Length >= 3, ColumnName.Substring(0, 3), ColumnName) = "FAX" Or If(ColumnName.Length >= 3, ColumnName.Substring(0, 3), ColumnName) = "URL" Or If(ColumnName.Length >= 3, ColumnName.Substring(0, 3), ColumnName) = "REF" Then
                strFieldTypeList = strFieldTypeList & ",FT"
            ElseIf ColumnName = "DONE_MARKER" Or If(ColumnName.Length >= 5, ColumnName.Substring(0, 5), ColumnName) = "FLAGS" Then
                strFieldTypeList = strFieldTypeList & ",F"
            ElseIf ColumnName = "SCHEDULED_START" Or ColumnName = "SCHEDULED_FINISH" Or If(ColumnName.Length >= 4, ColumnName.Substring(0, 4), ColumnName) = "DATE" Then
                strFieldTypeList = strFieldTypeList & ",D"
            ElseIf If(ColumnName.Length = 5, ColumnName.Substring(0, 4), ColumnName) = "TIME" Then
                strFieldTypeList = strFieldTypeList & ",T"
            Else
                strFieldTypeList = strFieldTypeList & ",FT"
            End If
            ' Every data column is read-only in the grid.
            strEditTypeList = strEditTypeList & ",ro"
        Next intcol

        ' When the table has an active document class, an extra "Linked Doc" column is added to
        ' every list, including an empty format, so the final document cell from getTableXml has
        ' matching metadata. Its cell index is the data column count plus 1 for the checkbox
        ' column.
        If dtdocData.TableHasActiveDocClass(Request.QueryString("TabNo"), "Y") Then
            acolName = acolName & "," & "Linked Doc"
            ColumnWidthList = ColumnWidthList & "," & 100
            strFormatList = strFormatList & "^"
            ColAlignList = ColAlignList & "," & "center"
            strFieldTypeList = strFieldTypeList & ",FT"
            strEditTypeList = strEditTypeList & ",ro"
            hdnLinkedDocCellID.Value = dtColumndef.Rows.Count + 1
        End If


        ' getTableXml reads this session value on later Ajax page changes.
        Session("strFormatList") = strFormatList
        SharedValues.SharedDDColumnNameList = acolName

        Return acolName
    End Function
#End Region

#Region "FormatList"
    ' ****************Get Format List****************
    Private Function FormatList(ByVal TableNo As Integer, ByVal ColumnName As String) As String
        Return oDgDe.FORMAT_MMCOLUMNDEF(TableNo, ColumnName)
    End Function
#End Region

#Region "ColAllign"
    ''' <summary>
    ''' Names longer than five characters align right for LINE_NO or a VALUE prefix, centre for a
    ''' FLAGS prefix, and left otherwise. Names of five characters or fewer are always left, so
    ''' "VALUE" is left but "VALUE1" is right.
    ''' </summary>
    Function ColAllign(ByVal ColName As String) As String
        If ColName.Length > 5 Then
            If ColName = "LINE_NO" Then
                ColAllign = "right"
            ElseIf ColName.Substring(0, 5) = "VALUE" Then
                ColAllign = "right"
            ElseIf ColName.Substring(0, 5) = "FLAGS" Then
                ColAllign = "center"
            Else
                ColAllign = "left"
            End If
        Else
            ColAllign = "left"
        End If
    End Function
#End Region

#Region "MakePageList"
    ''' <summary>
    ''' Builds pager HTML that shows up to four pages before the current one and up to five after
    ''' it. For page 7 of 9 the numbers are 3 to 9; for page 1 of 3 they are 1 to 3.
    ''' </summary>
    Function MakePageList(ByVal Cur_Page As Integer, ByVal Tot_Page As Integer) As String
        Dim PageList As String = ""
        If Cur_Page - 4 > 0 Then
            PageList = (Cur_Page - 4).ToString & "," & (Cur_Page - 3).ToString & "," & (Cur_Page - 2).ToString & "," & (Cur_Page - 1).ToString & "," & Cur_Page
        ElseIf Cur_Page - 3 > 0 Then
            PageList = (Cur_Page - 3).ToString & "," & (Cur_Page - 2).ToString & "," & (Cur_Page - 1).ToString & "," & Cur_Page
        ElseIf Cur_Page - 2 > 0 Then
            PageList = (Cur_Page - 2).ToString & "," & (Cur_Page - 1).ToString & "," & Cur_Page
        ElseIf Cur_Page - 1 > 0 Then
            PageList = (Cur_Page - 1).ToString & "," & Cur_Page
        ElseIf Cur_Page = 1 Then
            PageList = Cur_Page
        End If


        ' Only pages that exist are added after the current page.
        If Tot_Page >= Cur_Page + 5 Then
            PageList = PageList & "," & (Cur_Page + 1).ToString & "," & (Cur_Page + 2).ToString & "," & (Cur_Page + 3).ToString & "," & (Cur_Page + 4).ToString & "," & (Cur_Page + 5).ToString
        ElseIf Tot_Page >= Cur_Page + 4 Then
            PageList = PageList & "," & (Cur_Page + 1).ToString & "," & (Cur_Page + 2).ToString & "," & (Cur_Page + 3).ToString & "," & (Cur_Page + 4).ToString
        ElseIf Tot_Page >= Cur_Page + 3 Then
            PageList = PageList & "," & (Cur_Page + 1).ToString & "," & (Cur_Page + 2).ToString & "," & (Cur_Page + 3).ToString
        ElseIf Tot_Page >= Cur_Page + 2 Then
            PageList = PageList & "," & (Cur_Page + 1).ToString & "," & (Cur_Page + 2).ToString
        ElseIf Tot_Page >= Cur_Page + 1 Then
            PageList = PageList & "," & (Cur_Page + 1).ToString
        End If
        Dim separator As Char() = New [Char](0) {","}
        Dim strArray() As String = PageList.Split(separator)

        Dim Sbuilder As New StringBuilder
        Dim intjk As Integer
        ' The First and Last links are always active; the client's PageChange handles "F", "L",
        ' "P" and "N".
        Sbuilder.Append("<a href='#' onclick='PageChange(" & Chr(34) & "F" + Chr(34) + ")' class='NextPrev' TITLE='First Page'><b><<</b></a>" & "&nbsp;" & "&nbsp;")
        If Cur_Page = 1 Then
            Sbuilder.Append("<a href='#'  class='NextPrev'  disabled='true'><b><</b></a>" & "&nbsp;" & "&nbsp;")
        Else
            Sbuilder.Append("<a href='#' onclick='PageChange(" & Chr(34) & "P" + Chr(34) + ")' class='NextPrev' TITLE='Prev Page'><b><</b></a>" & "&nbsp;" & "&nbsp;")
        End If

        For intjk = 0 To strArray.Length - 1
            ' The current page is shown as coloured text instead of a link, and the list entry is
            ' compared numerically with Cur_Page.
            If strArray(intjk) = Cur_Page Then
                Sbuilder.Append("<font color='#0000FF'>" & strArray(intjk) & "</font>" & "&nbsp;" & "&nbsp;")
            Else
                Sbuilder.Append("<a href='#' onclick='PageChange(" & strArray(intjk) + ")' class='pagelink'>" + strArray(intjk) + "</a>" & "&nbsp;" & "&nbsp;")
            End If
        Next
        ' Next is disabled on the last page, just as Prev is disabled on page 1.
        If Cur_Page = Tot_Page Then
            Sbuilder.Append("<a href='#' disabled='true' class='NextPrev' ><b>></b></a>" & "&nbsp;" & "&nbsp;")
        Else
            Sbuilder.Append("<a href='#' onclick='PageChange(" & Chr(34) & "N" + Chr(34) & ")' class='NextPrev' TITLE='Next Page'><b>></b></a>" & "&nbsp;" & "&nbsp;")
        End If
        Sbuilder.Append("<a href='#' onclick='PageChange(" & Chr(34) & "L" + Chr(34) & ")' class='NextPrev' TITLE='Last Page'><b>>></b></a>")
        Return Sbuilder.ToString
    End Function
#End Region

#Region "GetTimePeriod"
    ' ****************GET TIME PERIOD****************
    Public Sub GetTimePeriod(ByVal Table_No As Integer)

        ' Fills txtTimePeriod with the current period in the form that the table's period code
        ' implies, and LoadGrid then queries that period. "I" hides the period controls, "Y" gives
        ' the year, "M" gives "MM-yyyy", "Q" gives "Qn-yyyy" and "W" gives "WW-yyyy".
        strTimePeriod = oPseudoTable.GetTimePeriod(Table_No)
        ' Stored so the client knows the period code.
        hdnTimePeriod.Value = strTimePeriod
        Dim WeeknValue As Integer = CInt(Math.Truncate(Date.Now.DayOfYear / 7))
        Dim monthnvalue As Integer
        Dim WholeWeeks As Integer


        If strTimePeriod = "I" Then
            lblTimePeriod.Visible = False
            txtTimePeriod.Style("display") = "None"
            btnless.Visible = False
            btngreater.Visible = False
        ElseIf strTimePeriod = "Y" Then
            txtTimePeriod.Text = Date.Now.Year

        ElseIf strTimePeriod = "M" Then
            ' Months below 10 get a leading zero, so March gives "03-" followed by the year.
            If Date.Now.Month < 10 Then
                txtTimePeriod.Text = "0" & Date.Now.Month & "-" & Date.Now.Year
            Else
                txtTimePeriod.Text = Date.Now.Month & "-" & Date.Now.Year
            End If
        ElseIf strTimePeriod = "Q" Then


            monthnvalue = Date.Now.Month

            ' Months 1 to 3 are Q1, 4 to 6 are Q2, 7 to 9 are Q3 and 10 to 12 are Q4.
            If monthnvalue > 0 And monthnvalue <= 3 Then
                txtTimePeriod.Text = "Q1" & "-" & Date.Now.Year
            ElseIf monthnvalue > 3 And monthnvalue <= 6 Then
                txtTimePeriod.Text = "Q2" & "-" & Date.Now.Year
            ElseIf monthnvalue > 6 And monthnvalue <= 9 Then
                txtTimePeriod.Text = "Q3" & "-" & Date.Now.Year
            ElseIf monthnvalue > 9 And monthnvalue <= 12 Then
                txtTimePeriod.Text = "Q4" & "-" & Date.Now.Year
            End If
        ElseIf strTimePeriod = "W" Then
            ' The week number is DayOfYear / 7 rounded up. Days 1 to 7 are week 1, day 14 is week
            ' 2, and day 15 gives 2.14, which becomes week 3.
            WholeWeeks = CInt(Math.Truncate(Date.Now.DayOfYear / 7))
            WeeknValue = IIf((Date.Now.DayOfYear / 7) > WholeWeeks, WholeWeeks + 1, WholeWeeks)
            If WeeknValue < 10 Then
                txtTimePeriod.Text = "0" & WeeknValue & "-" & Date.Now.Year
            Else
                txtTimePeriod.Text = WeeknValue & "-" & Date.Now.Year
            End If
        End If

    End Sub
#End Region

#Region "CheckEditable"
    ''' <summary>
    ''' Sets hdnCheckEditable and the New and Delete buttons from TableEditableBy; it is reached
    ''' only for active tables.
    ''' </summary>
    Sub CheckEditable(ByVal Table_No As Integer, ByVal uid As Integer)
        'Check Table WhichType Editable or Not  
        Dim str As String = ""
        ' A fresh helper is created here, so this method does not depend on oDgDe having been set
        ' earlier in the request.
        oDgDe = New BrateZo.Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))

        If TableEditableBy(Table_No, uid) Then
            hdnCheckEditable.Value = "Y"
        Else
            hdnCheckEditable.Value = "N"
        End If

        If hdnCheckEditable.Value = "N" Then
            btnDelete.Disabled = True
            btnNew.Disabled = True
        Else
            btnDelete.Disabled = False
            btnNew.Disabled = False
        End If
    End Sub

    ' Edit type 0 is not editable, 1 only by the owner of the table's node, any other by everyone.
    Function TableEditableBy(ByVal Table_No As Integer, ByVal uid As Integer) As Boolean
        ' AndAlso means the owner lookup runs only for edit type 1. With edit type 1 and owner 5,
        ' uid 5 is allowed and uid 6 is refused; edit type 2 allows everyone.
        Dim intEdittype As Integer = oDgDe.EDIT_TYPE_MMTABLEDEF(Table_No)
        Return intEdittype <> 0 AndAlso Not (intEdittype = 1 AndAlso oDgDe.OWNEDBY_MMNODES(Table_No) <> uid)
    End Function
#End Region

#Region "Ajax Function"
#Region "Ajax_PageChange"
    ''' <summary>
    ''' Renders the requested page from the cached summary and returns the pager HTML and rows XML
    ''' joined by "[##]", with "0" in place of the XML when the cache is empty. ReadWrite session
    ''' access lets getTableXml read Session("strFormatList"), and CInt throws if Cur_page or
    ''' Tot_page is not numeric.
    ''' </summary>
    <AjaxPro.AjaxMethod(AjaxPro.HttpSessionStateRequirement.ReadWrite)> _
    Public Function Ajax_PageChange(ByVal Cur_page As String, ByVal Tot_page As String, ByVal strFieldTypeList As String, ByVal Pagesize As Integer, Optional ByVal Tab_No As String = "") As String
        Dim IsPageChange As Boolean = False

        Dim aPageList As String
        Dim ATableXml As String
        Dim str As String

        ATableXml = ""
        If SharedValues.SharedDataSummary.Rows.Count > 0 Then
            ATableXml = getTableXml(SharedValues.SharedDataSummary, CInt(Cur_page), Pagesize, strFieldTypeList, Tab_No)
        Else
            ATableXml = CStr(0)
        End If

        aPageList = MakePageList(CInt(Cur_page), CInt(Tot_page))
        Return aPageList & "[##]" & ATableXml
    End Function
#End Region

#Region "Ajax_OnDelete"
    ''' <summary>
    ''' Deletes the checked rows of the current page. It checks activity and edit rights again on
    ''' the server before any delete and throws UnauthorizedAccessException when either fails.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function Ajax_OnDelete(ByVal strDeleteRow As String, ByVal Cur_page As Integer, ByVal pageSize As Integer, ByVal intTabNo As Integer) As String
        Dim separator As Char() = New [Char](0) {","}
        ' strDeleteRow is a comma list of row ids within the page, as produced by getTableXml,
        ' starting at 1.
        Dim strChk() As String = strDeleteRow.Split(separator)
        oDgDe = New BrateZo.Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        If CheckTableActive(intTabNo) = 0 OrElse Not TableEditableBy(intTabNo, CInt(HttpContext.Current.User.Identity.Name)) Then
            Throw New UnauthorizedAccessException("This table is not editable by the current user.")
        End If
        Dim InTable As Integer
        Dim rowno As Integer
        Dim i As Integer
        Dim TableNo As Integer
        Dim TabID As String
        Dim TP As String
        ' For example, on page 2 with 10 rows per page, checked id 3 gives row index (10 + 3) - 1
        ' = 12 of the cached table, and that row's TAB_ID and TAB_TIMEPERIOD identify the record
        ' to delete.
        For i = 0 To strChk.Length - 1
            ' Check Grid Page Number and Selected Check Box to calc Actual Row Position
            rowno = (((Cur_page - 1) * pageSize) + (strChk(i))) - 1

            ' Get Column values from the shared data summary
            TableNo = intTabNo
            TabID = SharedValues.SharedDataSummary.Rows(rowno)("TAB_ID")
            TP = SharedValues.SharedDataSummary.Rows(rowno)("TAB_TIMEPERIOD")

            ' Call Delete Method 
            oDgDe.DeleteMMData(TableNo, TabID, TP)
        Next
        ' Check For Inter Table 
        InTable = oDgDe.META_INTABLE(TableNo)
        ' A positive META_INTABLE result flags the table for recalculation through
        ' SET_RECALC_MMTABLEDEF after the deletes.
        If InTable > 0 Then
            oDgDe.SET_RECALC_MMTABLEDEF(TableNo)
        End If
        ' "0" is returned on success; failures reach the caller as exceptions.
        Return CStr(0)
    End Function
#End Region

#Region "Filter "
    ''' <summary>
    ''' Builds an SQL condition string from parallel ";"-separated field and value lists, reloads
    ''' the cached summary and renders page 1. It saves the column list, the condition and the
    ''' field-to-value map in session, so LoadGrid and Page_Load can restore the filter later.
    ''' </summary>
    <AjaxPro.AjaxMethod(AjaxPro.HttpSessionStateRequirement.ReadWrite)> _
    Public Function Ajax_OnFilter(ByVal Table_No As Integer, ByVal ColumnList As String, ByVal TimePeriod As String, ByVal NodeNo As Integer, ByVal IncludeComplete As String, ByVal FilterFieldList As String, ByVal FilterValueList As String, ByVal pageSize As Integer, ByVal FieldTypeList As String, ByVal NodeNoList As String, ByVal FormatList As String) As String
        Dim IsPageChange As Boolean = False
        Dim Tp As Integer
        Dim FilterString As String = ""
        Dim NxmlGridString As String = ""
        Dim NPageList As String = ""
        Dim NReturnValue As String = ""
        Dim DtNdoc As DataTable
        Dim DtDataTable As New DataTable
        Dim NodeHt As New Hashtable
        Dim intTot_Page As Integer
        Dim intLastPageSize As Integer
        Try
            ' The field and value lists are split the same way, and each field pairs with the
            ' value at its position.
            If FilterFieldList <> "" Then
                Dim separator As Char() = New [Char](0) {";"}
                Dim strFieldList As Array = FilterFieldList.Split(separator)
                Dim strValueList As Array = FilterValueList.Split(separator)

                For intij As Integer = 0 To strFieldList.Length - 1
                    ' Every field is recorded for the filter control, even one whose name fails
                    ' the check below. A repeated field name makes Hashtable.Add throw, which the
                    ' Catch turns into an empty result.
                    NodeHt.Add(strFieldList(intij), strValueList(intij))
                    ' Only names made of letters, digits and underscores are put into the SQL
                    ' text; other names are skipped.
                    If Not Regex.IsMatch(strFieldList(intij).ToString, "^[A-Za-z0-9_]+$") Then
                        Continue For
                    End If
                    ' Single quotes are doubled before the value is placed inside a quoted SQL
                    ' literal.
                    Dim strFilterValue As String = strValueList(intij).ToString.Replace("'", "''")
                    If strFieldList(intij).ToString.Contains("DATE") Then
                        ' A DATE field's value is parsed with that column's format, found at the
                        ' field's position in ColumnList plus one in FormatList. With ColumnList
                        ' "NAME,DATE_DUE", the format for DATE_DUE is FormatList.Split("^")(2),
                        ' and the date is rewritten as "dd MMM yyyy" for the CAST comparison. A
                        ' blank date adds no condition.
                        If strValueList(intij).ToString.Trim.Length > 0 Then
                            'read in the column's format
                            strFilterValue = DataGridDataEntry_DataGridDataEntry.TypedDate(strFilterValue, FormatList.Split("^")(Array.IndexOf(ColumnList.Split(","), strFieldList(intij)) + 1)).ToString("dd MMM yyyy")
                            FilterString = FilterString & " AND " & strFieldList(intij) & " = " & "CAST('" & strFilterValue & "' AS DATETIME)"
                        End If
                    ElseIf strFieldList(intij).ToString.Contains("FLAG") Then
                        If Convert.ToString(strValueList(intij)).ToUpper = "Y" Then
                            FilterString = FilterString & " AND " & strFieldList(intij) & " LIKE " & "'%" & strFilterValue & "%'"
                        End If
                    ElseIf strFieldList(intij).ToString.Contains("VISIT_FREQ_DAYS") Then
                        If strValueList(intij) > 0 Then
                            FilterString = FilterString & " AND " + strFieldList(intij) & " LIKE " & "'%" & strFilterValue & "%'"
                        End If
                    ElseIf Not strFieldList(intij).ToString.Contains("hdnLinkedDocCellID") Then
                        If strValueList(intij).ToString.Trim.Length > 0 Then
                            FilterString = FilterString & " AND " + strFieldList(intij) & " LIKE " & "'%" & strFilterValue & "%'"
                        End If
                    End If
                Next
            End If
            oDgDe = New BrateZo.Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
            ' An empty NodeNoList uses the SelMMData overload that takes no node list.
            If NodeNoList <> "" Then
                SharedValues.SharedDataSummary = oDgDe.SelMMData(Table_No, ColumnList, TimePeriod, NodeNo, IncludeComplete, FilterString, NodeNoList)
            Else
                SharedValues.SharedDataSummary = oDgDe.SelMMData(Table_No, ColumnList, TimePeriod, NodeNo, IncludeComplete, FilterString)
            End If

            ' LoadGrid reads both keys back when no datasheet referrer is present.
            Session("ColumnList") = ColumnList
            Session("strFilterList") = FilterString

            RowCount = SharedValues.SharedDataSummary.Rows.Count

            If SharedValues.SharedDataSummary.Rows.Count > 0 Then

                ' This is the same ceiling division as in LoadGrid: 23 rows at 10 per page give 3
                ' pages, with 3 rows on the last.
                If RowCount Mod pageSize > 0 Then

                    Dim result As Double = RowCount / pageSize
                    Dim div As String = result.ToString()
                    Dim divarray As String() = div.Split(New Char() {"."c})
                    intTot_Page = divarray(0) + 1
                    intLastPageSize = RowCount Mod pageSize
                Else
                    intTot_Page = RowCount / pageSize
                    intLastPageSize = pageSize
                End If

                NxmlGridString = getTableXml(SharedValues.SharedDataSummary, 1, pageSize, FieldTypeList, CStr(Table_No), FormatList)
                NPageList = MakePageList(1, intTot_Page)
            End If
            ' Returns rows XML, total pages, last page size, pager HTML and row count, joined by
            ' "[##]". With no rows, the XML and pager are empty and both totals are 0.
            NReturnValue = NxmlGridString & "[##]" & intTot_Page & "[##]" & intLastPageSize & "[##]" & NPageList & "[##]" & RowCount
            Session("SummaryFilter") = NodeHt
            Return NReturnValue
        Catch ex As Exception
            ' Any exception returns NReturnValue as it stands, which is empty unless only the
            ' session write failed.
            Return NReturnValue

        End Try
    End Function
#End Region

#Region "OpenDataSheetPanel"
    ''' <summary>
    ''' Reads row RowNo of the cached summary, used as a zero-based index into the whole table.
    ''' Returns "table[#]period[#]TAB_ID[#]NODE_NO", for example "12[#]&lt;period&gt;[#]A7[#]3".
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function Ajax_OpenDataSheetPanel(ByVal Table_No As Integer, ByVal RowNo As Integer) As String
        Dim NodeNo As Integer
        Dim TimePeriod As String
        Dim TabID As String

        oDgDe = New BrateZo.Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        'Get Respective Values from the DataTable
        NodeNo = SharedValues.SharedDataSummary.Rows(RowNo)("NODE_NO")
        TimePeriod = SharedValues.SharedDataSummary.Rows(RowNo)("TAB_TIMEPERIOD")
        TabID = SharedValues.SharedDataSummary.Rows(RowNo)("TAB_ID")
        Ajax_OpenDataSheetPanel = Table_No & "[#]" & TimePeriod & "[#]" & TabID & "[#]" & NodeNo
    End Function
#End Region

#Region "OpenDefineDocumentData"
    ''' <summary>
    ''' Performs the same lookup and gives the same "[#]" reply as Ajax_OpenDataSheetPanel.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function Ajax_OpenDefineDocumentData(ByVal Table_No As Integer, ByVal RowNo As Integer) As String
        Dim NodeNo As Integer
        Dim TimePeriod As String
        Dim TabID As String

        'Get Respective Values from the DataTable
        NodeNo = SharedValues.SharedDataSummary.Rows(RowNo)("NODE_NO")
        TimePeriod = SharedValues.SharedDataSummary.Rows(RowNo)("TAB_TIMEPERIOD")
        TabID = SharedValues.SharedDataSummary.Rows(RowNo)("TAB_ID")

        Ajax_OpenDefineDocumentData = Table_No & "[#]" & TimePeriod & "[#]" & TabID & "[#]" & NodeNo

    End Function
#End Region

#Region "Ajax_OpenDataDocTab"
    ''' <summary>
    ''' Performs the same lookup and gives the same "[#]" reply as Ajax_OpenDataSheetPanel.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function Ajax_OpenDataDocTab(ByVal Table_No As Integer, ByVal RowNo As Integer) As String
        Dim NodeNo As Integer
        Dim TimePeriod As String
        Dim TabID As String


        'Get Respective Values from the DataTable
        NodeNo = SharedValues.SharedDataSummary.Rows(RowNo)("NODE_NO")
        TimePeriod = SharedValues.SharedDataSummary.Rows(RowNo)("TAB_TIMEPERIOD")
        TabID = SharedValues.SharedDataSummary.Rows(RowNo)("TAB_ID")

        Return Table_No & "[#]" & TimePeriod & "[#]" & TabID & "[#]" & NodeNo
    End Function
#End Region

#Region "OPen Data Document in New Window"
    ''' <summary>
    ''' Builds a DataDocTab.aspx address with table, period and id in the query string, and
    ''' registers a window.open startup script once per page under the key "OpenDocDataTab". It
    ''' returns Nothing, so the caller gets no data back.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function Ajax_OpenDocDataTabNewWin(ByVal TabNo As Integer, ByVal ID As Integer, ByVal TP As String) As Object
        Dim strOpenWinScript As String
        Dim strWinLoc As String
        Dim cs As ClientScriptManager
        strWinLoc = "../document/DataDocTab.aspx?TabNo=" & TabNo & "&TP=" & TP & "&ID=" & ID
        cs = Page.ClientScript
        If (Not cs.IsStartupScriptRegistered(Me.GetType, "OpenDocDataTab")) Then
            cs.RegisterStartupScript(Me.GetType, "OpenDocDataTab", "javascript:window.open('" & strWinLoc & "'height=100px,width=400px,status=yes,toolbar=no,menubar=no,location=no,resizable=yes,scrolling=yes');", True)
        End If
        Return Nothing
    End Function

#End Region

#Region "Ajax_OpenDataDocBlobContent"
    ''' <summary>
    ''' Finds the single document tagged to a row and reports whether it is an image. The reply has
    ''' the same four "[#]" values as the lookups above, plus "G" for .jpg, .jpeg, .bmp or .tif and
    ''' "NG" for anything else.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function Ajax_OpenDataDocBlobContent(ByVal Table_No As Integer, ByVal RowNo As Integer) As String
        Dim NodeNo As Integer
        Dim TimePeriod As String
        Dim TabID As String
        Dim tempstr As String = ""
        Dim strFormat As String = ""
        Dim DtDoc As DataTable

        ObjDataDoc = New DocumentData(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        'Get Respective Values from the DataTable
        NodeNo = SharedValues.SharedDataSummary.Rows(RowNo)("NODE_NO")
        TimePeriod = SharedValues.SharedDataSummary.Rows(RowNo)("TAB_TIMEPERIOD")
        TabID = SharedValues.SharedDataSummary.Rows(RowNo)("TAB_ID")

        DtDoc = ObjDataDoc.GET_SINGLE_DOC_FOR_DATA(Table_No, TabID, TimePeriod)

        If Not IsNothing(DtDoc) Then
            ' When no document row is found, the empty string is returned.
            If DtDoc.Rows.Count > 0 Then
                ' The extension is everything from the last dot and is compared case-sensitively.
                ' "scan.jpg" gives ".jpg" and "G", while "scan.JPG" or "report.pdf" give "NG"; a
                ' null or dotless address leaves "" and also gives "NG".
                If Not IsDBNull(DtDoc.Rows(0)("SUBMISSION_URL")) Then
                    strFormat = DtDoc.Rows(0)("SUBMISSION_URL").ToString
                    strFormat = If(strFormat.LastIndexOf(".") >= 0, strFormat.Substring(strFormat.LastIndexOf("."), strFormat.Length - strFormat.LastIndexOf(".")), "")
                End If

                If Not IsNothing(strFormat) Then
                    If (strFormat <> ".jpg") And (strFormat <> ".jpeg") And (strFormat <> ".bmp") And (strFormat <> ".tif") Then
                        tempstr = Table_No & "[#]" & TimePeriod & "[#]" & TabID & "[#]" & NodeNo & "[#]" & "NG"
                    Else
                        tempstr = Table_No & "[#]" & TimePeriod & "[#]" & TabID & "[#]" & NodeNo & "[#]" & "G"
                    End If
                End If
            End If
        End If

        Ajax_OpenDataDocBlobContent = tempstr
    End Function
#End Region

#Region "Column Validation"
    ''' <summary>
    ''' Validates one entered value against its MMCOLUMNDEF row and returns "" when it passes or an
    ''' error message when it fails. The checks run in this order: mandatory, maximum length, then
    ''' VALID_FORMAT.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function Column_Validation(ByVal tabNo As Integer, ByVal ColumnName As String, ByVal CtrlText As String) As String

        Dim MsgStr As String = ""
        Dim Maxlen As Integer

        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        oTable = New PseudoTables(Provider, connection)

        ' The reader is disposed in Finally once the three values have been read.
        dr = oTable.SEL_DATA_FROM_MMCOLUMNDEF(tabNo, ColumnName)
        Dim FormatString As String = ""
        Try
            dr.Read()
            MsgStr = IIf(IsDBNull(dr("Column_Mandatory")), "", dr("Column_Mandatory"))
            FormatString = IIf(IsDBNull(dr("Valid_Format")), "", dr("Valid_Format"))
            ' A null maximum length becomes Integer.MaxValue, so the length check never fails for
            ' that column.
            Maxlen = IIf(IsDBNull(dr("Column_MaxLen")), Integer.MaxValue, dr("Column_MaxLen"))
        Finally
            dr.Dispose()
        End Try
        ' Empty text passes when the column is not marked "Y", and empty text is never
        ' format-checked.
        If CtrlText = "" And MsgStr = "Y" Then
            Return "ERROR: Mandatory error !!!"
        ElseIf Not CtrlText.Length <= Maxlen Then
            Return "Error: Entry exceeds maximum length of " & Maxlen & "characters -entry truncated."

        End If

        If FormatString <> "" And CtrlText <> "" Then
            If FormatString IsNot DBNull.Value Then
                ' Known date and time patterns go to CheckDateAndTime; any other format is treated
                ' as a character mask for CheckTextFreeEntry.
                If Trim(FormatString) = "MM/DD/YY" Or Trim(FormatString) = "MM/DD/YYYY" Or Trim(FormatString) = "DD/MM/YY" Or Trim(FormatString) = "DD/MM/YYYY" Or Trim(FormatString) = "HH:MM" Or Trim(FormatString) = "HH:MM:SS" Or Trim(FormatString) = "DD MMM YY" Or Trim(FormatString) = "DD MMM YYYY" Or Trim(FormatString) = "MM DDD YY" Or Trim(FormatString) = "MM DDD YYYY" Then
                    If Not CheckDateAndTime(CtrlText, FormatString) Then
                        Return "Error: Entry does not match format  " & CtrlText & ", Where  " & FormatString & "  is the format recorded in VALID_FORMAT "
                    Else
                        Return ""
                    End If
                Else
                    If Not CheckTextFreeEntry(CtrlText, FormatString) Then
                        Return "Error: Entry does not match format  " & CtrlText & ", Where  " & FormatString & "  is the format recorded in VALID_FORMAT "
                    Else
                        Return ""
                    End If
                End If
            End If
        Else
            Return ""
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Turns a mask into an anchored, case-insensitive regular expression and tests the text
    ''' against it.
    ''' </summary>
    Public Function CheckTextFreeEntry(ByVal txt As String, ByVal format As String) As Boolean
        CheckTextFreeEntry = False
        Dim matchString As String
        Dim ch As Char
        Dim ch1 As Char
        Dim brac As String
        Dim tempstr As String
        Dim inti As Integer
        Dim T As Integer

        Dim FirstIndex As Integer
        Dim LastIndex As Integer

        FirstIndex = format.IndexOf("#")
        LastIndex = format.LastIndexOf("#")

        matchString = "^"
        If (format.Length > 0) Then
            For inti = 0 To format.Length - 1
                ' "A" becomes a letter, "N" a digit, "-" an optional hyphen and a double-quoted
                ' run an optional literal group. Other mask characters add nothing to the pattern.
                Select Case format.Substring(inti, 1)
                    Case "A"
                        matchString = matchString & "[A-Z]"
                    Case "N"
                        matchString = matchString & "[0-9]"
                    Case "#"
                        ' When the mask starts with "#", every "#" adds an optional decimal number
                        ' group. Otherwise the whole run from the first to the last "#" becomes
                        ' one group of up to that many digits, and the loop skips past it. For
                        ' example, "AA-###" gives ^[A-Z][A-Z][-]{0,1}[0-9]{0,3}$, so "ab-12"
                        ' matches.
                        If FirstIndex = 0 Then
                            matchString = matchString & "([0-9]*[.]?[0-9]*)"
                        Else
                            matchString = matchString & "[0-9]" & "{0," & CStr(LastIndex - FirstIndex + 1) & "}"
                            inti = inti + (LastIndex - FirstIndex)
                        End If
                    Case "-"
                        matchString = matchString & "[-]{0,1}"
                    ' Copies characters up to the closing quote into "(...)?" and sets inti to
                    ' that quote, so the loop's Next moves past it. An unclosed quote takes the
                    ' rest of the mask.
                    Case Chr(34)
                        brac = "("
                        For T = inti + 1 To (format.Length - 1)
                            ch1 = format.Substring(T, 1)
                            If ch1.ToString = Chr(34) Then
                                Exit For
                            Else
                                brac = brac & format.Substring(T, 1)
                            End If
                        Next
                        brac = brac & ")?"
                        matchString = matchString & brac
                        inti = T
                End Select

            Next
            matchString = matchString & "$"
        End If

        Dim regex_1 As Regex = New Regex(matchString, RegexOptions.IgnoreCase)
        ' When the mask contains both "#" and ",", commas are removed from the text first, so
        ' "1,234" is tested as "1234".
        If format.IndexOf("#") > -1 And format.IndexOf(",") > -1 Then
            CheckTextFreeEntry = regex_1.IsMatch(txt.Replace(",", ""))
        Else
            CheckTextFreeEntry = regex_1.IsMatch(txt)
        End If
        Return CheckTextFreeEntry
    End Function


    ''' <summary>
    ''' Checks the text against a fixed pattern chosen by the upper-cased format name, and formats
    ''' not listed return False. Day and month are checked only by range with optional leading
    ''' zeros, and four-digit years must start with 19 or 20.
    ''' </summary>
    Public Function CheckDateAndTime(ByVal txt As String, ByVal format As String) As Boolean
        CheckDateAndTime = False
        Select Case format.ToUpper
            Case "MM/DD/YY"
                Dim regex_1 As Regex = New Regex("^(0?[1-9]|1[012])[/](0?[1-9]|[12][0-9]|3[01])[/][0-9][0-9]$", RegexOptions.IgnoreCase)
                CheckDateAndTime = regex_1.IsMatch(txt)
            Case "MM/DD/YYYY"
                Dim regex_1 As Regex = New Regex("^(0?[1-9]|1[012])[/](0?[1-9]|[12][0-9]|3[01])[/](19|20)[0-9][0-9]$")
                CheckDateAndTime = regex_1.IsMatch(txt)
            Case "DD/MM/YY"
                Dim regex_1 As Regex = New Regex("^(0?[1-9]|[12][0-9]|3[01])[/](0?[1-9]|1[012])[/][0-9][0-9]$")
                CheckDateAndTime = regex_1.IsMatch(txt)
            Case "DD/MM/YYYY"
                Dim regex_1 As Regex = New Regex("^(0?[1-9]|[12][0-9]|3[01])[/](0?[1-9]|1[012])[/](19|20)[0-9][0-9]$")
                CheckDateAndTime = regex_1.IsMatch(txt)
            Case "HH:MM"
                Dim regex_1 As Regex = New Regex("^((?:0?[0-9]|1[0-9]|2[0-3]):[0-5][0-9])$")
                CheckDateAndTime = regex_1.IsMatch(txt)
            Case "HH:MM:SS"
                Dim regex_1 As Regex = New Regex("^((?:0?[0-9]|1[0-9]|2[0-3]):[0-5][0-9]:[0-5][0-9])$")
                CheckDateAndTime = regex_1.IsMatch(txt)
            Case "DD MMM YY"
                ' The month may be a number or a three-letter English abbreviation, and the
                ' separators may be "-", a space, "/" or ".". The pattern ends at a word boundary
                ' rather than at the end of the text.
                Dim regex_1 As Regex = New Regex("^(0?[1-9]|[12][0-9]|3[01])[- /.](0?[1-9]|1[012]|jan|feb|mar|apr|may|jun|jul|aug|sep|oct|nov|dec)[- /.][0-9][0-9]\b", RegexOptions.IgnoreCase)
                CheckDateAndTime = regex_1.IsMatch(txt)
            Case "DD MMM YYYY"
                Dim regex_1 As Regex = New Regex("^(0?[1-9]|[12][0-9]|3[01])[- /.](0?[1-9]|1[012]|jan|feb|mar|apr|may|jun|jul|aug|sep|oct|nov|dec)[- /.](19|20)[0-9][0-9]\b", RegexOptions.IgnoreCase)
                CheckDateAndTime = regex_1.IsMatch(txt)
            Case "MM DDD YY"
                ' For "MM DDD", the middle part accepts a day number or a three-letter weekday
                ' abbreviation.
                Dim regex_1 As Regex = New Regex("^(0?[1-9]|1[012])[- /.](0?[1-9]|[12][0-9]|3[01]|sun|mon|tue|wed|thu|fri|sat)[- /.][0-9][0-9]\b", RegexOptions.IgnoreCase)
                CheckDateAndTime = regex_1.IsMatch(txt)
            Case "MM DDD YYYY"
                Dim regex_1 As Regex = New Regex("^(0?[1-9]|1[012])[- /.](0?[1-9]|[12][0-9]|3[01]|sun|mon|tue|wed|thu|fri|sat)[- /.](19|20)[0-9][0-9]\b", RegexOptions.IgnoreCase)
                CheckDateAndTime = regex_1.IsMatch(txt)
        End Select
        Return CheckDateAndTime
    End Function
#End Region

#End Region

End Class
