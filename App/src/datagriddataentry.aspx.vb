Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Data
Imports BrateZo
Imports System.Configuration
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports AjaxPro

''' <summary>
''' Grid data-entry page for one table, chosen by the TabNo query value. The first load turns the
''' table's column metadata and its rows for the current period and node into hidden fields for the
''' client grid. The AjaxPro methods of the same class then reload, extend, check, calculate, delete
''' and save rows. Between calls the rows are held in SharedValues.SharedDgDe. Each grid column
''' number is one more than the data column index, because the grid has an extra leading column.
''' </summary>
Public Class DataGridDataEntry_DataGridDataEntry
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents PHeader As ASP.main_controls_header_ascx
    Protected WithEvents Navigationbar As ASP.main_controls_navigationbar_ascx
    Protected WithEvents lblWindowTitle As System.Web.UI.WebControls.Label
    Protected WithEvents lblTimePeriod As System.Web.UI.WebControls.Label
    Protected WithEvents txtTimePeriod As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnless As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btngreater As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblDataNode As System.Web.UI.WebControls.Label
    Protected WithEvents drpDataNode As System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnNewRow As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnSave As System.Web.UI.WebControls.Button
    Protected WithEvents btnDelete As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents PFooter As ASP.main_controls_footer_ascx
    ''' <summary>
    ''' Receives the ten-field payload, separated by '[##]', that LoadGrid builds. Grid_Reload and
    ''' Addrow return the same layout, so the client parses all three the same way.
    ''' </summary>
    Protected WithEvents hdnXmlString As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnTimePeriod As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnCurrentTPeriod As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnTableNo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnColumnCount As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnEditType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnTableActive As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnUid As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnEditable As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnFieldType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnComboOption As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnIntEditType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnIntOwnedBY As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnNodeNo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnMandatory As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnRowCount As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnIsValid As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnFormatList As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnStrEditType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnFieldName As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnComboValue As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnVTableNoList As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnVDisplayList As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnValidColumnList As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnColumnList As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnMaxLength As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnIntialWidth As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnColAllign As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnTPColDefined As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnOrgTP As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnDeleteList As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hndAllGridRecords As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hndNodeNoList As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Set from the query string only on the first load. MakeOptionString reads it to fetch
    ''' validation lists, so it must be set before LoadGrid runs.
    ''' </summary>
    Protected TableNo As Integer
    ''' <summary>
    ''' Parsed from the authenticated identity name only in the first-load branch of Page_Load.
    ''' ListDocumentNode and CheckEditable read it.
    ''' </summary>
    Private UserID As Integer
    Dim Provider As String
    Dim connection As String
    Dim oPseudoTable As PseudoTables
    Dim oDgDe As Data_Grid_Data_Entry
    Dim oRowcalc As RowCalculation
    Dim DtCol As DataTable
    Private oTable As PseudoTables
    Public ArAllOperands As ArrayList
    ''' <summary>
    ''' A new script control is created with each page instance. EvaluateColCalc sets its options
    ''' and language before every evaluation.
    ''' </summary>
    Private _ScriptControl As MSScriptControl.ScriptControl = New MSScriptControl.ScriptControlClass
    ''' <summary>
    ''' Built from the same Provider and ConnectionString settings as the other helpers when the
    ''' page object is constructed. ListDocumentNode reads the node list for the dropdown from it.
    ''' </summary>
    Dim XMLDoc As New ZenleVan.ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
    Dim DOCXMLDataSource As XmlDataSource

    ''' <summary>
    ''' GetColumnList fills these parallel lists, one entry per column. The edit type, field type,
    ''' width, alignment, label, max length and format lists start with an extra entry for the
    ''' leading grid column, so data column j sits at index j + 1. ColumnList, strValidColumn,
    ''' strVDisplay, strVTableNo and strMandatoryList have no extra entry, so column j sits at index
    ''' j. Every reader of these lists depends on this offset.
    ''' </summary>
    Dim ColumnList, MaxLengthList, ColumnWidthList, ColAlignList, strColList, strEditTypeList, strFieldTypeList, strMandatoryList, TPColDefined, strFormatList, strValidColumn As String
    ''' <summary>
    ''' strEditMsg is filled by getTableXml and strTimePeriod by GetTimePeriod. strVTableNo and
    ''' strVDisplay are filled by GetColumnList with one entry per column.
    ''' </summary>
    Dim StrXml, strVTableNo, strTimePeriod, strEditMsg, strVDisplay As String
    ''' <summary>
    ''' Read from the table definition on first load and handed to getTableXml for the edit checks.
    ''' The client gets them through hidden fields and sends them back to Grid_Reload and Addrow.
    ''' </summary>
    Dim EditType, OwnedBY, intNodeno As Integer
    ''' <summary>
    ''' Number of rows loaded for the grid. It is sent to the client as the ninth payload field.
    ''' </summary>
    Dim RowCount As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs on every request, postbacks included, so AjaxPro emits the client proxies for this
        ' page's AjaxMethod functions each time the page is served.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(DataGridDataEntry_DataGridDataEntry))
        'Remove Temp table if available in session
        Dim dt As New DataTable
        ' Every load, postbacks too, stores a fresh empty table named TempTable in the session.
        ' MakeEditPage only builds its working row when the session table has exactly this name.
        dt.TableName = "TempTable"
        Session("TempTable") = dt
        ' Only a first request builds the grid. The identity name is converted with CInt, so the
        ' login name must be numeric or the first load throws.
        If Not IsPostBack Then
            'get User Id
            UserID = CInt(Me.Page.User.Identity.Name)
            'Assign User ID to Hidden Textbox
            hdnUid.Value = UserID

            'Pseduotable Object
            Provider = ConfigurationManager.AppSettings("Provider")
            ' Helpers are built here from the two settings. Methods reached by other paths create
            ' their own from the same settings.
            connection = ConfigurationManager.AppSettings("ConnectionString")
            oPseudoTable = New PseudoTables(Provider, connection)
            oRowcalc = New RowCalculation(Provider, connection)
            oDgDe = New Data_Grid_Data_Entry(Provider, connection)

            '*****added for Grid EDIT***
            txtTimePeriod.Attributes.Add("onChange", "return ValidTimePeriod();")
            drpDataNode.Attributes.Add("onChange", "ReloadGrid()")
            ' A false return from the client OnSave function stops the button's postback, so
            ' client checks can cancel the save.
            btnSave.Attributes.Add("onClick", "return OnSave()")
            ' CInt turns a missing TabNo (Nothing) into 0. A non-numeric value throws.
            TableNo = CInt(Request.QueryString("TabNo"))
            hdnTableNo.Value = TableNo
            ' Edit type, owner and node are stored in fields for getTableXml during this load, and
            ' in hidden fields so the client can pass them back to the Ajax methods.
            EditType = oDgDe.EDIT_TYPE_MMTABLEDEF(TableNo)
            hdnIntEditType.Value = EditType
            OwnedBY = oDgDe.OWNEDBY_MMNODES(TableNo)
            hdnIntOwnedBY.Value = OwnedBY
            intNodeno = oDgDe.NODENO_MMTABLEDEF(TableNo)
            hdnNodeNo.Value = intNodeno

            Me.Title = "Lanmetec - " & oPseudoTable.GetTableDescription(TableNo) & "  Data Grid "
            lblWindowTitle.Text = oPseudoTable.GetTableDescription(TableNo) & " -- Data Maintenance"

            'If Request Form Data Entry Screen Open with Bookmark and click time period back button in browser then  display selected node in Data Node DropDowm
            If Request.QueryString("NodeNo") <> "" Then
                ' The value is set before the list has items. A DropDownList keeps it and selects
                ' the matching item when ListDocumentNode binds the list, and LoadGrid then reads
                ' it as the node filter.
                drpDataNode.SelectedValue = Request.QueryString("NodeNo")
            End If

            ' Emptied before LoadGrid refills it, so no rows from an earlier grid remain if the
            ' load finds no columns.
            SharedValues.SharedDgDe = New DataTable
            ' Must run before LoadGrid. It fills txtTimePeriod with the current period, which
            ' LoadGrid passes to SelMMData, and sets strTimePeriod, which MakeOptionString uses.
            GetTimePeriod(TableNo)

            'Load Node to Data node Dropdown
            ListDocumentNode()
            'Load Grid
            LoadGrid(TableNo)

            'assign format type to hidden field.
            hdnFormatList.Value = strFormatList

            'assign maxlength type to hidden field.
            hdnMaxLength.Value = MaxLengthList

        End If
    End Sub

    Sub TableActiveType(ByVal Table_No As Integer)
        ' An inactive table (a result of 0) hides the new-row button and reports N to the client.
        ' LoadGrid calls this only when rows exist, so for an empty grid hdnTableActive stays
        ' blank and the button stays visible.
        If CheckTableActive(Table_No) = 0 Then
            btnNewRow.Visible = False
            hdnTableActive.Value = "N"
        Else
            hdnTableActive.Value = "Y"
        End If
    End Sub

    Function CheckTableActive(ByVal Table_No As Integer) As Integer
        ' The stored flag is passed through unchanged. TableActiveType treats 0 as inactive and
        ' any other value as active.
        Return oDgDe.ACTIVE_MMTABLEDEF(Table_No) 'Boolian
    End Function

    ''' <summary>
    ''' Walks the table's column definitions in order and appends one entry per column to each
    ''' parallel list in the fields. It returns the labels with a leading comma, which gives the
    ''' leading grid column an empty label. Grid_Reload and Addrow call it on every request before
    ''' getTableXml, because getTableXml and MakeOptionString read the lists it builds.
    ''' </summary>
    Function GetColumnList(ByVal Table_No As Integer) As String
        Dim dt As DataTable
        Dim i As Integer
        Dim strList, strMandList, strValiTableList, strValiType As String
        strList = ""
        dt = oDgDe.SelColumnsMMColumndef(Table_No)
        ' These seeds are the leading grid column's entries: width 40, centred, field type chk and
        ' edit type ch. Data columns are appended after them.
        ColumnList = ""
        ColumnWidthList = "40"
        ColAlignList = "center"
        strFieldTypeList = "chk"
        strEditTypeList = "ch"
        For i = 0 To dt.Rows.Count - 1
            strList = strList & "," & dt.Rows(i)("COLUMN_LABEL")
            ' Width is six units per allowed character, clamped to 10 to 40 characters. A max
            ' length of 5 gives 60, 25 gives 150 and 80 gives 240.
            If dt.Rows(i)("COLUMN_MAXLEN") < 10 Then
                ColumnWidthList = ColumnWidthList & "," & 6 * 10
            ElseIf dt.Rows(i)("COLUMN_MAXLEN") > 40 Then
                ColumnWidthList = ColumnWidthList & "," & 6 * 40
            Else
                ColumnWidthList = ColumnWidthList & "," & dt.Rows(i)("COLUMN_MAXLEN") * 6
            End If
            ' These two start empty and are only appended to, so they begin with an empty entry,
            ' such as ',12,40'. That gives them the same leading slot as the type lists.
            MaxLengthList = MaxLengthList & "," & dt.Rows(i)("COLUMN_MAXLEN")
            '*****check first column to avoid starting comma(,) in  ColumnList
            If ColumnList = "" Then
                ColumnList = dt.Rows(i)("COLUMN_NAME")
            Else
                '**** add other column
                ColumnList = ColumnList & "," & dt.Rows(i)("COLUMN_NAME")
            End If

            '*****ADDED for validation in NextTableNo
            If i = 0 Then
                ' DBNull becomes an empty entry, so positions still match column indexes.
                ' dataLookup splits one column's display entry on commas, so display entries are
                ' separated by '#' and MakeOptionString splits them that way.
                strValidColumn = IIf(Not IsDBNull(dt.Rows(i)("VALID_COLUMN")), dt.Rows(i)("VALID_COLUMN"), "")
            Else
                strValidColumn = strValidColumn & "," & IIf(Not IsDBNull(dt.Rows(i)("VALID_COLUMN")), dt.Rows(i)("VALID_COLUMN"), "")
            End If
            If i = 0 Then
                strVDisplay = IIf(Not IsDBNull(dt.Rows(i)("VALID_DISPLAY")), dt.Rows(i)("VALID_DISPLAY"), "")
            Else
                strVDisplay = strVDisplay & "#" & IIf(Not IsDBNull(dt.Rows(i)("VALID_DISPLAY")), dt.Rows(i)("VALID_DISPLAY"), "")
            End If

            '*****added for mandatory list
            strMandList = MandatoryList(Table_No, dt.Rows(i)("COLUMN_NAME"))
            ' No leading slot here. SaveData reads the mandatory flag of column n at index n and
            ' treats Y as required.
            If i = 0 Then
                strMandatoryList = strMandList
            Else
                strMandatoryList = strMandatoryList & "," & strMandList
            End If

            '****added for format list
            Dim strFormatType As String
            strFormatType = FormatList(Table_No, dt.Rows(i)("COLUMN_NAME"))
            ' Formats are joined with '^' because a format can contain commas, as in '#,##0.00'.
            ' SaveData, getTableXml and Addrow all split on '^'.
            strFormatList = strFormatList & "^" & strFormatType

            ' ColAlignList always holds the centred seed at this point, so every column is
            ' appended after it.
            If ColAlignList = "" Then
                ColAlignList = ColAllign(dt.Rows(i)("COLUMN_NAME"))
            Else
                ColAlignList = ColAlignList & "," & ColAllign(dt.Rows(i)("COLUMN_NAME"))
            End If

            '**** added to determine edit/field  type from valid table no.
            If Not IsDBNull(dt.Rows(i)("VALID_TABLE")) Then
                ' A positive VALID_TABLE makes the column a lookup (edit coro, field lookup).
                ' Otherwise a non-empty validation list makes it a fixed combo (coro and coro).
                ' Only when neither applies, and strValiType is empty, does the column name pick
                ' the types below.
                If dt.Rows(i)("VALID_TABLE") > 0 Then
                    strValiType = "coro"
                    strValiTableList = "lookup"
                Else
                    strValiType = ValidationList(Table_No, dt.Rows(i)("COLUMN_NAME"))
                    strValiTableList = "coro"
                End If
            Else
                strValiType = ValidationList(Table_No, dt.Rows(i)("COLUMN_NAME"))
                strValiTableList = "coro"
            End If

            'format combo option add in hidden field
            '****added for combo option Lookup
            If i = 0 Then
                ' The lookup table number is kept per column, empty when null, with no leading
                ' slot. MakeOptionString and the client read it by data column index.
                strVTableNo = IIf(IsDBNull(dt.Rows(i)("VALID_TABLE")), "", dt.Rows(i)("VALID_TABLE"))
            Else
                strVTableNo = strVTableNo & "," & IIf(IsDBNull(dt.Rows(i)("VALID_TABLE")), "", dt.Rows(i)("VALID_TABLE"))

            End If

            If strValiType <> "" Then
                If strEditTypeList = "" Then
                    strEditTypeList = strValiType
                Else
                    strEditTypeList = strEditTypeList & "," & strValiType
                End If
                If strFieldTypeList = "" Then
                    strFieldTypeList = strValiTableList
                Else
                    strFieldTypeList = strFieldTypeList & "," & strValiTableList
                End If
            Else
                Dim strFType As String
                ' The name picks the type. NAME, ID and names starting FAX, URL or REF are text
                ' (FT). DONE_MARKER or a FLAGS prefix is a flag (F). SCHEDULED_START,
                ' SCHEDULED_FINISH or a DATE prefix get a calendar editor and type D. TIME, or a
                ' five-letter name starting with TIME such as TIME2, is T. Everything else is FT;
                ' TIMEPERIOD is ten letters long, so it also ends up as FT.
                strFType = dt.Rows(i)("COLUMN_NAME").ToString
                ' Every column that reaches this branch overwrites TPColDefined, so the last such
                ' column decides the value sent as the tenth payload field.
                If strFType = "TIMEPERIOD" Then
                    TPColDefined = "1"
                Else
                    TPColDefined = "0"
                End If

                '*****read only
                If strFType = "NAME" Or strFType = "ID" Then
                    If strEditTypeList = "" Then
                        If dt.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = "ed"
                        Else
                            strEditTypeList = "ed"
                        End If
                    Else
                        If dt.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = strEditTypeList & "," & "ed"
                        Else
                            strEditTypeList = strEditTypeList & "," & "ed"
                        End If
                    End If
                    If strFieldTypeList = "" Then
                        strFieldTypeList = "FT"
                    Else
                        strFieldTypeList = strFieldTypeList & "," & "FT"
                    End If
                ElseIf IIf(strFType.Length >= 3, strFType.Substring(0, 3), strFType) = "FAX" Or IIf(strFType.Length >= 3, strFType.Substring(0, 3), strFType) = "URL" Or IIf(strFType.Length >= 3, strFType.Substring(0, 3), strFType) = "REF" Then
                    If strEditTypeList = "" Then
                        If dt.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = "ed"
                        Else
                            strEditTypeList = "ed"
                        End If
                    Else
                        If dt.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = strEditTypeList & "," & "ed"
                        Else
                            strEditTypeList = strEditTypeList & "," & "ed"
                        End If
                    End If
                    If strFieldTypeList = "" Then
                        strFieldTypeList = "FT"
                    Else
                        strFieldTypeList = strFieldTypeList & "," & "FT"
                    End If

                    '**** flage / done_markers
                ElseIf strFType = "DONE_MARKER" Or IIf(strFType.Length >= 5, strFType.Substring(0, 5), strFType) = "FLAGS" Then
                    If strEditTypeList = "" Then
                        If dt.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = "ed"
                        Else
                            strEditTypeList = "ed"
                        End If
                    Else
                        If dt.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = strEditTypeList & "," & "ed"
                        Else
                            strEditTypeList = strEditTypeList & "," & "ed"
                        End If
                    End If
                    If strFieldTypeList = "" Then
                        strFieldTypeList = "F"
                    Else
                        strFieldTypeList = strFieldTypeList & "," & "F"
                    End If
                ElseIf strFType = "SCHEDULED_START" Or strFType = "SCHEDULED_FINISH" Or IIf(strFType.Length >= 4, strFType.Substring(0, 4), strFType) = "DATE" Then
                    If strEditTypeList = "" Then
                        strEditTypeList = "calendar"
                    Else
                        strEditTypeList = strEditTypeList & "," & "calendar"
                    End If
                    If strFieldTypeList = "" Then
                        strFieldTypeList = "D"
                    Else
                        strFieldTypeList = strFieldTypeList & "," & "D"
                    End If

                ElseIf IIf(strFType.Length = 5, strFType.Substring(0, 4), strFType) = "TIME" Then
                    If strEditTypeList = "" Then
                        If dt.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = "ed"
                        Else
                            strEditTypeList = "ed"
                        End If
                    Else
                        If dt.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = strEditTypeList & "," & "ed"
                        Else
                            strEditTypeList = strEditTypeList & "," & "ed"
                        End If
                    End If
                    If strFieldTypeList = "" Then
                        strFieldTypeList = "T"
                    Else
                        strFieldTypeList = strFieldTypeList & "," & "T"
                    End If

                    '*****Normal Edit and normal field Type
                Else
                    If strEditTypeList = "" Then
                        If dt.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = "ed"
                        Else
                            strEditTypeList = "ed"
                        End If
                    Else
                        If dt.Rows(i)("COLUMN_MAXLEN") > 40 Then
                            strEditTypeList = strEditTypeList & "," & "ed"
                        Else
                            strEditTypeList = strEditTypeList & "," & "ed"
                        End If
                    End If
                    If strFieldTypeList = "" Then
                        strFieldTypeList = "FT"
                    Else
                        strFieldTypeList = strFieldTypeList & "," & "FT"
                    End If
                End If

            End If
        Next
        SharedValues.SharedDDColumnNameList = strList

        Return strList
    End Function

    '***** added for getting valid column
    Sub ValidColumnList(ByVal strVTableNo As String, ByVal strVDisplay As String, ByVal strValidColumn As String)
        ' Publishes the three lookup lists for the client. It must run after GetColumnList,
        ' because the arguments passed are the fields that GetColumnList fills and that these
        ' parameters shadow.
        hdnVTableNoList.Value = strVTableNo
        hdnVDisplayList.Value = strVDisplay
        hdnValidColumnList.Value = strValidColumn
    End Sub

    ''' <summary>
    ''' Returns coro when the column has a non-empty validation list, otherwise an empty string.
    ''' GetColumnList reads the empty string as 'choose the type by name'.
    ''' </summary>
    Private Function ValidationList(ByVal TableNo As Integer, ByVal ColumnName As String) As String
        Dim str As String
        str = ""
        str = oDgDe.VALIDATIONLIST_MMCOLUMNDEF(TableNo, ColumnName)
        If str <> "" Then
            ValidationList = "coro"
        Else
            ValidationList = ""
        End If
    End Function

    ''' <summary>
    ''' The stored format text, possibly empty. It feeds strFormatList, which getTableXml,
    ''' ValidEntry and SaveData interpret.
    ''' </summary>
    Private Function FormatList(ByVal TableNo As Integer, ByVal ColumnName As String) As String
        Return oDgDe.FORMAT_MMCOLUMNDEF(TableNo, ColumnName)
    End Function

    'A date or time typed in its column's VALID_FORMAT (DD/MM/YYYY where the column has none), as the data pages show it
    Public Shared Function DatePattern(ByVal format As String) As String
        ' Upper-cases the stored format, then lowers DD, YY, SS and any MM that follows a colon.
        ' Month MM therefore stays and minutes become mm: dd/mm/yyyy gives dd/MM/yyyy, hh:mm gives
        ' HH:mm (24-hour) and dd mmm yy gives dd MMM yy.
        Return If(format = "", "dd/MM/yyyy", format.ToUpper.Replace("DD", "dd").Replace("YY", "yy").Replace(":MM", ":mm").Replace("SS", "ss"))
    End Function

    Public Shared Function TypedDate(ByVal txt As String, ByVal format As String) As Date
        ' Leading and trailing spaces are trimmed, then the text is parsed exactly with the
        ' invariant culture. Month names must be English abbreviations, and a text that does not
        ' fit the pattern throws FormatException to the caller.
        Return Date.ParseExact(txt.Trim, DatePattern(format), System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function MandatoryList(ByVal TableNo As Integer, ByVal ColumnName As String) As String
        ' Returns the column's mandatory flag as stored. SaveData compares it with Y.
        Return oDgDe.MANDATORY_MMCOLUMNDEF(TableNo, ColumnName)
    End Function

    Private Sub LoadGrid(ByVal Table_No As Integer)
        ' First-load grid builder. GetColumnList fills the metadata, the rows for the shown period
        ' and node are loaded into SharedValues.SharedDgDe and rendered as XML, and the combo
        ' options are built. The result is packed into hdnXmlString in this order: xml, labels,
        ' widths, alignments, edit types, field types, mandatory flags, edit messages, row count,
        ' TPColDefined.
        Dim DtTable As DataTable
        DtTable = New DataTable
        Dim NodeNo As Integer
        Dim ColDetail As String
        ColDetail = ""
        'This part is not active but kept here for future possible requirements
        Dim IncludeCompleted As Boolean
        IncludeCompleted = False
        strColList = ""
        strColList = GetColumnList(Table_No)
        hdnColumnList.Value = ColumnList

        '*****calling valid column funcation which add value in hiddenfield.
        ValidColumnList(strVTableNo, strVDisplay, strValidColumn)

        If ColumnList <> "" Then
            ' An empty selection, as when no nodes were bound, loads the grid with node 0.
            NodeNo = CInt(IIf(drpDataNode.SelectedValue = "", 0, drpDataNode.SelectedValue))
            'get data and computes hidden fields- no of data rows and columns etc
            SharedValues.SharedDgDe = oDgDe.SelMMData(Table_No, ColumnList, txtTimePeriod.Text, NodeNo, IncludeCompleted, "")
            ' Every column except the last three of the result is a data column. The loops in
            ' getTableXml, Addrow and SaveData stop at Columns.Count - 4 for the same reason.
            hdnColumnCount.Value = SharedValues.SharedDgDe.Columns.Count - 3

            RowCount = SharedValues.SharedDgDe.Rows.Count

            ' With no rows, ColDetail stays empty, so the payload's first field is empty and
            ' TableActiveType is not called.
            If SharedValues.SharedDgDe.Rows.Count > 0 Then
                'Get XML String
                ColDetail = getTableXml(SharedValues.SharedDgDe, EditType, OwnedBY, intNodeno, Table_No)
                'Check table Active or Not

                TableActiveType(Table_No)
            End If

            'create option string for combo box.
            MakeOptionString()

            'Get Columns Names 
            hdnXmlString.Value = ColDetail & "[##]" & strColList & "[##]" & ColumnWidthList & "[##]" & ColAlignList & "[##]" & strEditTypeList & "[##]" _
             & strFieldTypeList & "[##]" & strMandatoryList & "[##]" & strEditMsg & "[##]" & RowCount & "[##]" & TPColDefined
        End If
    End Sub

    Private Sub ListDocumentNode()
        ' Binds the node dropdown from an XML string, with Name as the shown text and ID as the
        ' value. Caching is off, so every bind reads the string just produced. Any exception is
        ' swallowed and leaves the list empty, and LoadGrid then uses node 0.
        DOCXMLDataSource = New XmlDataSource()
        Try
            DOCXMLDataSource.ID = "XMLDocumentProp"
            DOCXMLDataSource.EnableCaching = False
            DOCXMLDataSource.CacheDuration = 0
            ' UserID must already be set. Page_Load sets it before calling this method.
            DOCXMLDataSource.Data = XMLDoc.XMLComboDataString(UserID, False, False)
            drpDataNode.DataSource = DOCXMLDataSource
            drpDataNode.DataTextField = "Name"
            drpDataNode.DataValueField = "ID"
            drpDataNode.DataBind()
            DOCXMLDataSource = Nothing
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the option strings for combo and lookup columns. Each entry in hdnComboOption and
    ''' hdnComboValue has the form 'gridcolumn##options', and entries are joined by '[##]'. Entries
    ''' are appended to whatever the hidden fields already hold, so the method runs once per first
    ''' load, after GetColumnList.
    ''' </summary>
    Sub MakeOptionString()
        Dim strTextCValue, StrTextVal As String
        Dim strResultTextV, strResultTextC As String
        Dim tblCode As DataTable
        Dim ColArray, FieldTypeArray, DVArray, DVArray1, VTableNoArray, VDisplayArray As System.Array
        Dim j, p, q, m As Integer
        Dim strArAllo As System.Array
        Dim strValue, strTP As String

        ColArray = strEditTypeList.Split(",")
        FieldTypeArray = strFieldTypeList.Split(",")
        DVArray = ColumnList.Split(",")
        DVArray1 = strValidColumn.Split(",")
        VDisplayArray = strVDisplay.Split("#")
        VTableNoArray = strVTableNo.Split(",")
        strResultTextC = ""
        strResultTextV = ""
        StrTextVal = ""
        strTextCValue = ""

        ' j counts from 1, so ColArray(j - 1) is the grid column, which is also the position
        ' written into the entry. j - 2 is the data column in the lists without a leading slot.
        For j = 1 To ColArray.Length
            If ColArray(j - 1) = "coro" Then
                '*** added for combo
                If FieldTypeArray(j - 1) = "lookup1" Then
                    ' Valid-column and display names of this column are combined and mapped to
                    ' stored column names of the lookup table with COL_MMDATA. LOOKUP_LIST then
                    ' returns rows whose first value is the code and whose remaining values are
                    ' the shown text.
                    strValue = DVArray1(j - 2) & "," & VDisplayArray(j - 2)
                    strArAllo = strValue.Split(",")
                    strTP = oDgDe.TP_MMTABLEDEF(VTableNoArray(j - 2))
                    For p = 0 To strArAllo.Length - 1
                        If StrTextVal = "" Then
                            StrTextVal = oDgDe.COL_MMDATA(VTableNoArray(j - 2), strArAllo(p))
                        Else
                            StrTextVal = StrTextVal & "," & oDgDe.COL_MMDATA(VTableNoArray(j - 2), strArAllo(p))
                        End If
                    Next

                    tblCode = oDgDe.LOOKUP_LIST("Q1-2005", strTimePeriod, strTP, VTableNoArray(j - 2), StrTextVal)

                    ' Rows are separated by ';' and a row's text parts by '|'. Rows (A1, Alpha, X)
                    ' and (B2, Beta, Y) give 'A1;B2' for hdnComboValue and 'Alpha|X;Beta|Y' for
                    ' hdnComboOption.
                    For q = 0 To tblCode.Rows.Count - 1
                        If q = 0 Then
                            strResultTextC = tblCode.Rows(q)(0)
                            strTextCValue = ""
                            '**** Reason value should not be displayed in Value but only in Text.
                            For m = 1 To tblCode.Columns.Count - 1
                                If m = 1 Then
                                    strTextCValue = tblCode.Rows(q)(m)
                                Else
                                    strTextCValue = strTextCValue & "|" & tblCode.Rows(q)(m)
                                End If
                            Next

                        Else
                            strResultTextC = strResultTextC & ";" & tblCode.Rows(q)(0)

                            For m = 1 To tblCode.Columns.Count - 1
                                If m = 1 Then
                                    strTextCValue = strTextCValue & ";" & tblCode.Rows(q)(m)
                                Else
                                    strTextCValue = strTextCValue & "|" & tblCode.Rows(q)(m)
                                End If
                            Next

                        End If
                    Next

                    If hdnComboValue.Value = "" Then
                        hdnComboValue.Value = (j - 1) & "##" & strResultTextC
                    Else
                        hdnComboValue.Value = hdnComboValue.Value & "[##]" & j - 1 & "##" & strResultTextC
                    End If

                    '***************************************
                    If hdnComboOption.Value = "" Then
                        hdnComboOption.Value = (j - 1) & "##" & strTextCValue
                    Else
                        hdnComboOption.Value = hdnComboOption.Value & "[##]" & j - 1 & "##" & strTextCValue
                    End If
                Else
                    ' A fixed validation list goes into both fields unchanged, so the option shown
                    ' and the value stored are the same text.
                    strResultTextV = oDgDe.VALIDATIONLIST_MMCOLUMNDEF(TableNo, DVArray(j - 2))
                    If hdnComboOption.Value = "" Then
                        hdnComboOption.Value = (j - 1) & "##" & strResultTextV
                    Else
                        hdnComboOption.Value = hdnComboOption.Value & "[##]" & j - 1 & "##" & strResultTextV
                    End If
                    If hdnComboValue.Value = "" Then
                        hdnComboValue.Value = (j - 1) & "##" & strResultTextV
                    Else
                        hdnComboValue.Value = hdnComboValue.Value & "[##]" & j - 1 & "##" & strResultTextV
                    End If

                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Renders the rows as grid XML: one row element per data row with a 1-based id, an empty first
    ''' cell for the leading grid column, then one cell per data column shaped by its field type and
    ''' format. For every cell it also appends the CheckEditable message to strEditMsg.
    ''' CheckEditable indexes SharedValues.SharedDgDe, so DataTab must be that table, and every
    ''' caller passes it.
    ''' </summary>
    Public Function getTableXml(ByVal DataTab As DataTable, ByVal intEditType As Integer, ByVal intOwnedBY As Integer, ByVal Nodeno As Integer, ByVal TableNo As Integer) As String
        Dim sbr As New StringBuilder()
        Dim strResultTextV, strResultTextC As String
        Dim i, j As Integer
        Dim ColArray, AColArray, DColArray, FieldTypeArray, FormatArray As System.Array
        Dim EditableMsg As Object
        Dim StrStr As String
        Dim intCount As Integer
        Dim MyArray() As String
        Dim InputChars As System.Array
        Dim strXMLString As String
        Dim strFormat As String
        Dim intInputLength As Integer
        Dim sChar As String
        Dim intCounter As Integer

        ' FieldTypeArray and FormatArray are read at j + 1 because both have the leading slot.
        ' ColumnList and the other no-slot lists would be read at j.
        ColArray = strEditTypeList.Split(",")
        AColArray = strColList.Split(",")
        DColArray = ColumnList.Split(",")
        FieldTypeArray = strFieldTypeList.Split(",")
        FormatArray = strFormatList.Split("^")
        ' Seeding with '#' makes strEditMsg start with an empty entry, and then each cell's
        ' message follows row by row with a '#' after it. Two cells, one with no message and one
        ' with EXT, give '##EXT#'.
        strResultTextV = "#"
        strResultTextC = ""
        strEditMsg = ""

        sbr.Append("<rows>")
        StrStr = ""
        For i = 0 To DataTab.Rows.Count - 1
            sbr.Append("<row id=""" & CStr(i + 1) & """>")
            'cell zero is blank as dhtmlxgrid does not use cell 0 in datarows.(cell numbering starts at 1).
            sbr.Append("<cell></cell>")
            For j = 0 To DataTab.Columns.Count - 4
                If Not IsDBNull(DataTab.Rows(i)(j)) Then
                    ' Flags stored as Y or N are shown as Yes and No, and SaveData turns Yes and
                    ' No back into Y and N. Any other flag value is shown as stored.
                    If FieldTypeArray(j + 1) = "F" Then
                        If DataTab.Rows(i)(j).ToString.Trim = "Y" Then
                            strResultTextC = "Yes"
                        ElseIf DataTab.Rows(i)(j).ToString.Trim = "N" Then
                            strResultTextC = "No"
                        Else
                            strResultTextC = DataTab.Rows(i)(j)
                        End If
                    ElseIf FieldTypeArray(j + 1) = "D" Or FieldTypeArray(j + 1) = "T" Then
                        strResultTextC = DataTab.Rows(i)(j)

                        ' A date or time with a stored format is written in that pattern using VB
                        ' Format. Without a format, dates are shown as dd/MM/yyyy and times as
                        ' stored.
                        If FormatArray(j + 1) <> "" Then

                            If FormatArray(j + 1).ToString.ToUpper = "DD/MM/YY" Then
                            ElseIf FormatArray(j + 1).ToString.ToUpper = "DD/MM/YYYY" Then
                                strResultTextC = Format(DataTab.Rows(i)(j), "dd/MM/yyyy")
                            ElseIf FormatArray(j + 1).ToString.ToUpper = "MM/DD/YY" Then
                                strResultTextC = Format(DataTab.Rows(i)(j), "MM/dd/yy")
                            ElseIf FormatArray(j + 1).ToString.ToUpper = "MM/DD/YYYY" Then
                                strResultTextC = Format(DataTab.Rows(i)(j), "MM/dd/yyyy")
                            ElseIf FormatArray(j + 1).ToString.ToUpper = "DD MMM YY" Then
                                strResultTextC = Format(DataTab.Rows(i)(j), "dd MMM yy")
                            ElseIf FormatArray(j + 1).ToString.ToUpper = "DD MMM YYYY" Then
                                strResultTextC = Format(DataTab.Rows(i)(j), "dd MMM yyyy")
                            ElseIf FormatArray(j + 1).ToString.ToUpper = "MM DD YY" Then
                                strResultTextC = Format(DataTab.Rows(i)(j), "MM dd yy")
                            ElseIf FormatArray(j + 1).ToString.ToUpper = "MM DD YYYY" Then
                                strResultTextC = Format(DataTab.Rows(i)(j), "MM dd yyyy")
                            ElseIf FormatArray(j + 1).ToString.ToUpper = "HH:MM:SS" Then
                                strResultTextC = Format(DataTab.Rows(i)(j), "hh:mm:ss")
                            ElseIf FormatArray(j + 1).ToString.ToUpper = "HH:MM" Then
                                strResultTextC = Format(DataTab.Rows(i)(j), "hh:mm")
                            End If
                        ElseIf FieldTypeArray(j + 1) = "D" Then
                            strResultTextC = Format(DataTab.Rows(i)(j), "dd/MM/yyyy")
                        End If
                    ElseIf FieldTypeArray(j + 1) = "FT" And FormatArray(j + 1) <> "" Then
                        strResultTextC = DataTab.Rows(i)(j)
                        '***** Mask only Datafield not lookup for formating entery.
                        ReDim MyArray(FormatArray(j + 1).Length)
                        InputChars = strResultTextC.ToCharArray
                        intInputLength = InputChars.Length
                        strFormat = FormatArray(j + 1)
                        strXMLString = ""
                        If strFormat.Chars(0).ToString = "#" Then
                            strResultTextC = strResultTextC.Replace(",", "")
                            strResultTextC = Val(strResultTextC).ToString(strFormat)
                        Else
                            'Looping Mask From Right Side
                            For intCounter = strFormat.Length To 1 Step -1
                                If intInputLength > 0 Then
                                    MyArray(intCounter - 1) = InputChars(intInputLength - 1)
                                    intInputLength = intInputLength - 1
                                Else
                                    Exit For
                                End If
                            Next

                            'Series of Special Characters Remain in Array
                            For intCounter = strFormat.Length To 1 Step -1
                                sChar = strFormat.Chars(intCounter - 1)
                                If sChar = """" Then
                                    intCounter = intCounter - 1
                                    Do While intCounter > 0
                                        sChar = strFormat.Chars(intCounter - 1)
                                        If sChar = """" Then Exit Do
                                        MyArray(intCounter) = ""
                                        intCounter = intCounter - 1
                                    Loop
                                End If
                            Next

                            'Avoid characters to format array
                            For intCounter = strFormat.Length To 1 Step -1
                                sChar = strFormat.Chars(intCounter - 1)
                                If sChar = "A" Then
                                ElseIf sChar = "N" Then
                                ElseIf sChar = "#" Then
                                    If MyArray(intCounter - 1) = "" Then
                                        MyArray(intCounter - 1) = 0
                                    End If
                                ElseIf sChar = """" Then
                                    intCounter = intCounter - 1
                                    Do While intCounter > 0
                                        sChar = strFormat.Chars(intCounter - 1)
                                        If sChar = """" Then Exit Do
                                        MyArray(intCounter - 1) = sChar
                                        intCounter = intCounter - 1
                                    Loop
                                End If
                            Next

                            strFormat = ""
                            For intCount = 0 To MyArray.Length - 1
                                If IsNothing(MyArray(intCount)) = False Then
                                    strFormat = strFormat + MyArray(intCount)
                                End If
                            Next
                            strResultTextC = strFormat
                        End If
                    Else
                        ' Values in this branch have &, < and > escaped so the text stays well
                        ' formed inside the cell element.
                        strResultTextC = DataTab.Rows(i)(j)
                        strResultTextC = strResultTextC.Replace("&", "&amp;")
                        strResultTextC = strResultTextC.Replace("<", "&lt;")
                        strResultTextC = strResultTextC.Replace(">", "&gt;")
                    End If
                    sbr.Append("<cell>" & strResultTextC & "</cell>")
                Else
                    'add cell content
                    sbr.Append("<cell></cell>")
                End If

                'Check the Table Edit Type
                'Pass the strings in CheckEditable Function
                'Return string to browser of error else return blank string
                EditableMsg = CheckEditable(TableNo, UserID, i, j, intEditType, intOwnedBY, Nodeno)
                If strResultTextV = "" Then
                    If EditableMsg = "" Then
                        strResultTextV = "#"
                    Else
                        strResultTextV = EditableMsg & "#"
                    End If
                Else
                    strResultTextV = strResultTextV & EditableMsg & "#"
                End If

            Next
            sbr.Append("</row>")
        Next

        sbr.Append("</rows>")
        strEditMsg = strResultTextV
        getTableXml = sbr.ToString()
    End Function

    Sub GetTimePeriod(ByVal Table_No As Integer)
        strTimePeriod = oPseudoTable.GetTimePeriod(Table_No)
        hdnTimePeriod.Value = strTimePeriod
        Dim WeekNo As Integer
        WeekNo = Math.Truncate(DateTime.Now.DayOfYear / 7)
        If strTimePeriod = "I" Then
            lblTimePeriod.Visible = False
            txtTimePeriod.Style.Item("display") = "None"
            btnless.Visible = False
            btngreater.Visible = False
        ElseIf strTimePeriod = "Y" Then
            txtTimePeriod.Text = DateTime.Now.Year
        ElseIf strTimePeriod = "M" Then
            If System.DateTime.Now.Month < 10 Then
                txtTimePeriod.Text = "0" & System.DateTime.Now.Month & "-" & System.DateTime.Now.Year
            Else
                txtTimePeriod.Text = System.DateTime.Now.Month & "-" & System.DateTime.Now.Year
            End If
        ElseIf strTimePeriod = "Q" Then
            Dim intMonth As Integer
            intMonth = System.DateTime.Now.Month
            If intMonth > 0 And intMonth <= 3 Then
                txtTimePeriod.Text = "Q1" & "-" & DateTime.Now.Year
            ElseIf intMonth > 3 And intMonth <= 6 Then
                txtTimePeriod.Text = "Q2" & "-" & DateTime.Now.Year
            ElseIf intMonth > 6 And intMonth <= 9 Then
                txtTimePeriod.Text = "Q3" & "-" & DateTime.Now.Year
            ElseIf intMonth > 9 And intMonth <= 12 Then
                txtTimePeriod.Text = "Q4" & "-" & DateTime.Now.Year
            End If
        ElseIf strTimePeriod = "W" Then
            Dim WholeWeeks As Integer
            WholeWeeks = Math.Truncate(DateTime.Now.DayOfYear / 7)
            ' The week rounds day-of-year / 7 up: day 1 gives week 1, day 14 gives week 2 and day
            ' 15 gives week 3. Weeks below 10 are zero-padded like months.
            WeekNo = IIf(DateTime.Now.DayOfYear / 7 > WholeWeeks, WholeWeeks + 1, WholeWeeks)
            If WeekNo < 10 Then
                txtTimePeriod.Text = "0" & WeekNo & "-" & DateTime.Now.Year
            Else
                txtTimePeriod.Text = WeekNo & "-" & DateTime.Now.Year
            End If

        End If
    End Sub

    ''' <summary>
    ''' Only names longer than five characters are checked. LINE_NO and names starting with VALUE
    ''' align right, names starting with FLAGS are centred, and the rest align left. Names of five
    ''' or fewer characters, including VALUE and FLAGS themselves, align left.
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

    ''' <summary>
    ''' Returns the message the client shows for one cell, with rowId and cellInd as 0-based indexes
    ''' into SharedValues.SharedDgDe. Edit type 0 forbids every change. Type 1 allows only the table
    ''' owner. Type 2 allows a row of the table's own node to anyone and other rows only to the
    ''' owner. Type 3 and any other code add no rule.
    ''' </summary>
    Function CheckEditable(ByVal Table_No As Integer, ByVal uid As Integer, ByVal rowId As Integer, ByVal cellInd As Integer, ByVal intEditType As Integer, ByVal intOwnedBY As Integer, ByVal Nodeno As Integer) As String
        Dim Result As String
        Result = ""
        ' A fresh helper is created on each call, so the method does not depend on oDgDe having
        ' been set earlier.
        oDgDe = New Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        '0 - Edit Column
        If intEditType = 0 Then
            Result = "ERROR: Table data column cannot be changed"

            '1- Owned Type(Row)
        ElseIf intEditType = 1 Then
            If intOwnedBY <> uid Then
                Result = "ERROR: This does not belong to you."
            Else
                Result = ""
            End If

            '2-Node Type
        ElseIf intEditType = 2 Then
            If Convert.ToString(SharedValues.SharedDgDe.Rows(rowId)("NODE_NO")) <> Nodeno.ToString Then
                If intOwnedBY <> uid Then
                    Result = "ERROR: This row does not belong to you."
                Else
                    Result = ""
                End If
            Else
                Result = ""
            End If

            'Not known
        ElseIf intEditType = 3 Then
            Result = ""
        End If

        ' The column checks run only while no message is set, so an ownership error is never
        ' replaced. A COLUMN_CALC value of 0 gives the 'not editable' text, and otherwise a
        ' LINK_COLUMN value of 0 gives EXT.
        If Result = "" Then
            If oDgDe.COLUMN_CALC_MMCOLUMNDEF(Table_No, SharedValues.SharedDgDe.Columns(cellInd).ColumnName) = 0 Then
                Result = "This cell value is not editable."
            Else
                Result = ""
            End If
        End If
        If Result = "" Then
            If oDgDe.LINK_COLUMN_MMCOLUMNDEF(Table_No, SharedValues.SharedDgDe.Columns(cellInd).ColumnName) = 0 Then
                Result = "EXT"
            Else
                Result = ""
            End If
        End If
        If Result = "" Then
            If oDgDe.EXIST_METANAME_MMCOLUMNDEF(Table_No, SharedValues.SharedDgDe.Columns(cellInd).ColumnName) > 0 Then
                If oDgDe.TOPNODE_MMNODESTRUCTURE(Table_No) > 0 Then
                    Result = "EXIST"
                Else
                    Result = ""
                End If
                Result = "EXT"
            Else
                Result = ""
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Called while a row is being edited. The row's typed values become one row of the session
    ''' TempTable, and every calculated column of the table is evaluated against it. Results come
    ''' back as column#value pairs joined by '##', such as 'VALUE3#12.35##VALUE4#7'. The session is
    ''' opened ReadWrite because the table is read and replaced there.
    ''' </summary>
    <AjaxPro.AjaxMethod(AjaxPro.HttpSessionStateRequirement.ReadWrite)> _
    Function MakeEditPage(ByVal tableno As Integer, ByVal Id As String, ByVal Tp As String, ByVal NodeNo As String, _
                                            ByVal UserId As String, ByVal ColName As String, ByVal ColValue As String, ByVal ColumnData As String, ByVal ColumnNames As String) As String

        Dim TempTable, dtCalc As DataTable
        Dim NewColString, Str As String
        Dim ColVal As Double
        Dim Count As Integer
        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        oTable = New PseudoTables(Provider, connection)
        ' A missing period becomes a random number and a missing id a timestamp of the form
        ' day-month-year-hour:minute:second:millisecond, so the query still gets two keys.
        If Tp = "" Then
            Dim rng As Object
            Dim lng As Integer
            rng = New Random
            lng = rng.next()
            Tp = lng
        End If
        If Id = "" Then
            Id = Now.Day & "-" & Now.Month & "-" & Now.Year & "-" & Now.Hour & ":" & Now.Minute & ":" & Now.Second & ":" & Now.Millisecond
        End If
        TempTable = oTable.SEL_DATA_FROM_MMDATA(tableno, Tp, Id)

        'Rem the First Row
        If TempTable.Rows.Count > 0 Then
            ' The first row of the result is removed. The row built below is appended after any
            ' rows left, and ExpressionCalculation reads row 0, which is the new row when the
            ' query returned at most one row.
            TempTable.Rows.RemoveAt(0)
            TempTable.AcceptChanges()
        End If
        TempTable.TableName = "TempTable"

        'Assign the tempTable
        Dim MyTempTable As New DataTable
        MyTempTable = Session("TempTable")

        'Check the Tablename equal to TempTable
        If MyTempTable.TableName = "TempTable" Then
            Dim NewRow As DataRow
            NewRow = TempTable.NewRow
            Dim ArrayColName() As String
            Dim i As Int16
            Dim ArrayColumData() As String
            Dim msg As String
            'Split the | (Pippe) Character 
            ArrayColumData = ColumnData.Split("|")
            '' Split the , Comma Character 
            ArrayColName = ColumnNames.Split(",")
            ' Both lists are read from index 1, skipping entry 0, which is the leading grid
            ' column. Any exception from an unknown column name or an index past the end of a list
            ' is caught and ignored, so the other columns are still set.
            For i = 1 To ArrayColName.Length
                Try
                    If ArrayColumData(i).Length > 0 Then
                        NewRow(ArrayColName(i)) = ArrayColumData(i)
                    Else
                        NewRow(ArrayColName(i)) = ""
                    End If
                Catch ex As Exception
                    msg = ex.Message
                End Try
            Next
            TempTable.Rows.Add(NewRow)
            Session("TempTable") = TempTable
        End If

        MyTempTable = Session("TempTable")
        MyTempTable.AcceptChanges()
        Dim RowCalc As New RowCalculation(Provider, connection)
        Dim checkval As Integer
        dtCalc = RowCalc.GetColumnCalc(tableno)
        Dim ColumnCalc As String
        Dim ColNames As String
        Dim ColFormat As String
        Dim intPoints As Integer
        ColumnCalc = ""
        ColNames = ""
        NewColString = ""
        ColFormat = ""
        intPoints = 0
        Count = 0
        ' Each dtCalc row gives a column name, its formula and its format. A row with an empty
        ' formula keeps the values taken from the previous row.
        For checkval = 0 To dtCalc.Rows.Count - 1
            If dtCalc.Rows(checkval)("Column_Calc") <> "" Then
                ColumnCalc = dtCalc.Rows(checkval)("Column_Calc").ToString
                ColNames = dtCalc.Rows(checkval)("Column_Name").ToString
                ColFormat = dtCalc.Rows(checkval)("valid_format").ToString
            End If

            'Remove the = character in the front of the ColumnCal
            If Left(ColumnCalc, 1) = "=" Then
                ColumnCalc = Mid(ColumnCalc, 2, 9999)
            End If
            ArAllOperands = GetOperands()
            Str = ExpressionCalculation(tableno, Id, Tp, ColumnCalc, ArAllOperands, MyTempTable)
            ' $####  |  ####.00
            intPoints = 0
            ' The number of decimals is the trailing run of N or 0 in the format: '####.00' gives
            ' 2 and '$####' gives 0. Setting Count to 1 ends the loop at the first other
            ' character.
            For Count = Len(ColFormat) To 1 Step -1
                If Mid(ColFormat, Count, 1) = "N" Or Mid(ColFormat, Count, 1) = "0" Then
                    intPoints = intPoints + 1
                Else
                    Count = 1
                End If
            Next
            ' A non-empty result is rounded and formatted only when the format starts or ends with
            ' #, N or 0. For example, '12.346' with '####.00' becomes '12.35', and FormatNumber
            ' adds the culture's digit grouping.
            If Str <> "" And (Left(ColFormat, 1) = "#" Or Left(ColFormat, 1) = "N" Or Left(ColFormat, 1) = "0" Or Right(ColFormat, 1) = "#" Or Right(ColFormat, 1) = "N" Or Right(ColFormat, 1) = "0") Then
                Str = Str
                ColVal = Str
                Str = Math.Round(ColVal, intPoints)
                Str = FormatNumber(Str, intPoints)
            End If
            '***** Applied changes for not to show day and code information
            If (Str = "0") = False And (ColNames.Contains("DATE") = True) = False Then
                ' Results equal to '0', and columns whose name contains DATE, are neither stored
                ' nor returned. An empty result is stored as DBNull.
                MyTempTable.Rows(0)(ColNames) = IIf(Str = "", DBNull.Value, Str)
                MyTempTable.AcceptChanges()

                If NewColString = "" Then
                    NewColString = ColNames & "#" & Str
                Else
                    NewColString = NewColString & "##" & ColNames & "#" & Str
                End If
            End If

        Next

        'Save the Value to TempTable
        Session("TempTable") = MyTempTable

        MakeEditPage = NewColString
    End Function

    ''' <summary>
    ''' Deletes stored rows given as comma-separated 1-based grid row numbers. Each number minus one
    ''' indexes SharedValues.SharedDgDe, whose TAB_ID and TAB_TIMEPERIOD identify the stored row.
    ''' The cached rows are not removed, so all numbers in one call index the same rows.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Function Ajax_OnDelete(ByVal strDeleteRow As String, ByVal intTabNo As Integer) As String
        Dim strArr As System.Array
        Dim i As Integer
        Dim RowNo As Integer = Nothing
        Dim TabNo As Integer
        strArr = strDeleteRow.Split(",")
        oDgDe = New Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        For i = 0 To strArr.Length - 1
            ' Each entry is converted to a number implicitly, so it must be a whole row number
            ' between 1 and the number of cached rows.
            RowNo = strArr(i) - 1
            Dim TabId As String
            Dim Tp As String
            TabNo = intTabNo
            TabId = CStr(SharedValues.SharedDgDe.Rows(RowNo)("TAB_ID"))
            Tp = CStr(SharedValues.SharedDgDe.Rows(RowNo)("TAB_TIMEPERIOD"))
            oDgDe.DeleteMMData(TabNo, TabId, Tp)
        Next
        Dim MetaCount As Integer
        ' The recalculation flag is set once, after all deletions, and only when META_INTABLE
        ' returns a count above 0 for the table.
        MetaCount = oDgDe.META_INTABLE(TabNo)
        If MetaCount > 0 Then
            oDgDe.SET_RECALC_MMTABLEDEF(TabNo)
        End If
        'For update purpose this value was passed to show section notification
        Return "0"
    End Function

    ''' <summary>
    ''' Builds the option lists for one lookup cell. The valid and display column names are mapped
    ''' to stored column names of the lookup table, and LOOKUP_LIST is queried with the row's own
    ''' period. The result is 'texts[##]codes', the opposite order to MakeOptionString's two fields:
    ''' rows (A1, Alpha) and (B2, Beta) give 'Alpha;Beta[##]A1;B2'.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Function dataLookup(ByVal strValidColumn As String, ByVal strVDisplay As String, ByVal strVTableNo As Integer, ByVal RowId As Integer) As String
        Dim StrColList, strDisplay, strTp, StrTextCode, StrTextVal As String
        Dim strArAllo As System.Array
        Dim LookupTP As String

        Dim dt As DataTable
        Dim j, l, m As Integer

        StrTextCode = ""
        StrTextVal = ""
        strDisplay = ""
        strTp = ""

        StrColList = strValidColumn & "," & strVDisplay
        strArAllo = StrColList.Split(",")
        oDgDe = New Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        LookupTP = oDgDe.TP_MMTABLEDEF(strVTableNo)
        For j = 0 To strArAllo.Length - 1
            If strDisplay = "" Then
                strDisplay = oDgDe.COL_MMDATA(strVTableNo, strArAllo(j))
            Else
                strDisplay = strDisplay & "," & oDgDe.COL_MMDATA(strVTableNo, strArAllo(j))

            End If


        Next
        Dim Dg_TP As String
        ' RowId is 0-based here, while ajax_TPNID takes a 1-based row number and subtracts one.
        Dg_TP = SharedValues.SharedDgDe.Rows(RowId)("TAB_TIMEPERIOD")
        dt = oDgDe.LOOKUP_LIST(Dg_TP, strTimePeriod, LookupTP, strVTableNo, strDisplay)

        For l = 0 To dt.Rows.Count - 1
            If l = 0 Then
                StrTextCode = dt.Rows(l)(0)
                StrTextVal = ""
                For m = 1 To dt.Columns.Count - 1
                    If m = 1 Then
                        StrTextVal = dt.Rows(l)(m)
                    Else
                        StrTextVal = StrTextVal & "|" & dt.Rows(l)(m)
                    End If
                Next

            Else
                StrTextCode = StrTextCode & ";" & dt.Rows(l)(0)
                For m = 1 To dt.Columns.Count - 1
                    If m = 1 Then
                        StrTextVal = StrTextVal & ";" & dt.Rows(l)(m)
                    Else
                        StrTextVal = StrTextVal & "|" & dt.Rows(l)(m)
                    End If
                Next
            End If
        Next
        Return StrTextVal & "[##]" & StrTextCode

    End Function

    ''' <summary>
    ''' Gathers what the client needs for one cell and returns nine '#'-joined fields: table,
    ''' period, id, row, cell, valid column, display, valid table and original value. RowID is the
    ''' 1-based grid row. CellID is reduced by one to turn the grid column into a data column index.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Function ajax_TPNID(ByVal Table_No As Integer, ByVal RowID As Integer, ByVal CellID As Integer, ByVal ValidColumn As String, ByVal VDisplay As String, ByVal VTableNo As Integer, ByVal OriginalVal As String) As String
        ' define variables
        Dim TimePeriod As String
        Dim ID As String
        Dim Result As String
        Result = ""
        ID = ""
        TimePeriod = ""
        CellID = CellID - 1
        ' A row without TAB_TIMEPERIOD, such as one added by Addrow, gets the table's current
        ' period from TP_TableNo and a new timestamp id. TP_TableNo uses oDgDe, which is why the
        ' helper is created first.
        If IsDBNull(SharedValues.SharedDgDe.Rows(RowID - 1)("TAB_TIMEPERIOD")) Then
            oDgDe = New Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
            TimePeriod = TP_TableNo(Table_No)
            ID = Now.Day & "-" & Now.Month & "-" & Now.Year & "-" & Now.Hour & ":" & Now.Minute & ":" & Now.Second & ":" & Now.Millisecond

        Else
            TimePeriod = SharedValues.SharedDgDe.Rows(RowID - 1)("TAB_TIMEPERIOD")
            ID = SharedValues.SharedDgDe.Rows(RowID - 1)("TAB_ID")
        End If
        If SharedValues.SharedDgDe.Rows.Count > 0 Then
            Result = Table_No & "#" & TimePeriod & "#" & ID & "#" & RowID & "#" & CellID & "#" & ValidColumn & "#" & VDisplay & "#" & VTableNo & "#" & OriginalVal
        End If
        Return Result

    End Function

    ''' <summary>
    ''' Client reload after the period or node changes. It rebuilds the column lists, reloads
    ''' SharedValues.SharedDgDe for the given period and node, and returns the ten-field payload.
    ''' The XML field is empty when there are no rows, and the whole result is an empty string when
    ''' the table has no columns. It does not rebuild the combo option fields.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Function Grid_Reload(ByVal TimePeriod As String, ByVal NodeNo As Integer, ByVal Table_No As Integer, ByVal IncludeComplete As Integer, ByVal intEditType As Integer, ByVal intOwnedBY As Integer) As String
        Dim ColDetail As String
        strXml = ""
        strColList = ""

        'Pseduotable Object
        oDgDe = New Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        'get column list from lanmetec
        strColList = GetColumnList(Table_No)

        ' ColumnList is empty only when the table has no column definitions. In that case the
        ' cache is left unchanged.
        If ColumnList <> "" Then
            'get data and computes hidden fields- no of data rows and columns etc
            SharedValues.SharedDgDe = oDgDe.SelMMData(Table_No, ColumnList, TimePeriod, NodeNo, IncludeComplete, "")
            RowCount = SharedValues.SharedDgDe.Rows.Count

            If SharedValues.SharedDgDe.Rows.Count > 0 Then
                'Get XML String
                strXml = getTableXml(SharedValues.SharedDgDe, intEditType, intOwnedBY, NodeNo, Table_No)
                'Get Columns Names 
                ColDetail = strXml & "[##]" & strColList & "[##]" & ColumnWidthList & "[##]" & ColAlignList & "[##]" & strEditTypeList & "[##]" _
                 & strFieldTypeList & "[##]" & strMandatoryList & "[##]" & strEditMsg & "[##]" & RowCount & "[##]" & TPColDefined
            Else
                'Get Columns Names 
                ColDetail = strXml & "[##]" & strColList & "[##]" & ColumnWidthList & "[##]" & ColAlignList & "[##]" & strEditTypeList & "[##]" _
                 & strFieldTypeList & "[##]" & strMandatoryList & "[##]" & strEditMsg & "[##]" & RowCount & "[##]" & TPColDefined
            End If
            Return ColDetail
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Appends an empty row to SharedValues.SharedDgDe and returns the rebuilt ten-field payload.
    ''' The RowCount field sent back is the caller's value, not the new count. hndAllGridRecords is
    ''' every grid cell joined by '|', row by row. When the cache already holds more rows than
    ''' RowCount, the last row is one added earlier, and its typed values are first copied in from
    ''' the end of that list.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Function Addrow(ByVal Table_No As Integer, ByVal intEditType As Integer, ByVal intOwnedBY As Integer, ByVal Nodeno As Integer, ByVal RowCount As Integer, Optional ByVal hndAllGridRecords As String = "") As String
        Dim ColDetail As String
        Dim dr As DataRow
        Dim i As Integer
        Dim ColArray() As String
        Dim Count As Integer
        Dim j As Integer
        Dim varArray As ArrayList
        Dim ColCount As Integer
        Dim CountEnter As Integer
        Dim ColItemCount As Integer
        Dim Colno As Integer

        If Not IsNothing(hndAllGridRecords) Then
            Dim strRows() As String
            strRows = hndAllGridRecords.Split("|")
            varArray = New ArrayList
            ' ColCount is where the last row's cells start. With 3 data columns and 2 rows the
            ' list has 6 entries, so the last row is entries 3 to 5, and ColItemCount, the cells
            ' per row, is 6 / 2 = 3.
            ColCount = strRows.Length - (SharedValues.SharedDgDe.Columns.Count - 3)
            Count = 0
            CountEnter = 0
            ColItemCount = strRows.Length / SharedValues.SharedDgDe.Rows.Count
            'Check arraylist Key

            If SharedValues.SharedDgDe.Rows.Count > RowCount Then
                For i = ColCount To strRows.Length - 1

                    If strRows(i).ToString = "" Then
                        CountEnter = CountEnter + 1
                    End If


                Next
                ' When every cell of the pending row is blank (3 blanks out of 3), the grid is
                ' returned as it is without another row. Repeated clicks therefore leave at most
                ' one blank new row.
                If CountEnter = ColItemCount Then

                    'Get XML String
                    strXml = ""
                    'Pseduotable Object
                    oDgDe = New Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
                    'get column list from lanmetec
                    strColList = ""
                    strColList = GetColumnList(Table_No)
                    strXml = getTableXml(SharedValues.SharedDgDe, intEditType, intOwnedBY, Nodeno, Table_No)
                    'Get Columns Names 
                    ColDetail = strXml & "[##]" & strColList & "[##]" & ColumnWidthList & "[##]" & ColAlignList & "[##]" & strEditTypeList & "[##]" _
                     & strFieldTypeList & "[##]" & strMandatoryList & "[##]" & strEditMsg & "[##]" & RowCount & "[##]" & TPColDefined
                    Return ColDetail
                End If
                For j = ColCount To strRows.Length - 1
                    varArray.Insert(Count, strRows(j).ToString)
                    Count = Count + 1
                Next
            End If

            'Get XML String
            strXml = ""
            'Pseduotable Object
            oDgDe = New Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
            'get column list from lanmetec
            strColList = ""
            strColList = GetColumnList(Table_No)
            ColArray = strColList.Split(",")
            If strColList <> "" Then
                ' The pending last row takes the non-blank typed values. A date column is parsed
                ' with TypedDate in its own format, using format list index Colno + 1 for the
                ' leading slot, and a text that does not fit throws. Blank cells keep their cached
                ' value.
                If SharedValues.SharedDgDe.Rows.Count > RowCount Then

                    For Colno = 0 To SharedValues.SharedDgDe.Columns.Count - 4

                        If varArray(Colno).ToString <> "" And strFieldTypeList.Split(",")(Colno + 1) = "D" Then
                            SharedValues.SharedDgDe.Rows(SharedValues.SharedDgDe.Rows.Count - 1)(Colno) = TypedDate(varArray(Colno), strFormatList.Split("^")(Colno + 1))
                        ElseIf varArray(Colno).ToString <> "" Then
                            SharedValues.SharedDgDe.Rows(SharedValues.SharedDgDe.Rows.Count - 1)(Colno) = varArray(Colno).ToString
                        End If
                    Next
                    SharedValues.SharedDgDe.AcceptChanges()
                End If
                dr = SharedValues.SharedDgDe.NewRow
                SharedValues.SharedDgDe.Rows.Add(dr)
                strXml = getTableXml(SharedValues.SharedDgDe, intEditType, intOwnedBY, Nodeno, Table_No)

                'Get Columns Names 
                ColDetail = strXml & "[##]" & strColList & "[##]" & ColumnWidthList & "[##]" & ColAlignList & "[##]" & strEditTypeList & "[##]" _
                 & strFieldTypeList & "[##]" & strMandatoryList & "[##]" & strEditMsg & "[##]" & RowCount & "[##]" & TPColDefined
                Return ColDetail
            Else
                ' Returned when the table has no column definitions, in place of a payload.
                Return "c0"
            End If

        Else
            ' Without grid values, a new empty row is simply appended and the grid rebuilt.
            strXml = ""
            'Pseduotable Object
            oDgDe = New Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
            'get column list from lanmetec
            strColList = ""
            strColList = GetColumnList(Table_No)
            ColArray = strColList.Split(",")
            If strColList <> "" Then
                dr = SharedValues.SharedDgDe.NewRow
                SharedValues.SharedDgDe.Rows.Add(dr)
                strXml = getTableXml(SharedValues.SharedDgDe, intEditType, intOwnedBY, Nodeno, Table_No)

                'Get Columns Names 
                ColDetail = strXml & "[##]" & strColList & "[##]" & ColumnWidthList & "[##]" & ColAlignList & "[##]" & strEditTypeList & "[##]" _
                 & strFieldTypeList & "[##]" & strMandatoryList & "[##]" & strEditMsg & "[##]" & RowCount & "[##]" & TPColDefined
                Return ColDetail
            Else
                Return "c0"
            End If
        End If
    End Function

    ''' <summary>
    ''' Checks every grid cell and, only if all rows pass, copies the grid into
    ''' SharedValues.SharedDgDe and stores each row. A row with TAB_ID and TAB_TIMEPERIOD is
    ''' updated; any other row is inserted. strCellVal is the data cells row by row, joined by '|'.
    ''' TypeList, FormatList and FieldList have the leading slot and MandList does not, as
    ''' GetColumnList builds them. The result is the validation messages joined by '&lt;br&gt;', or
    ''' empty when saved.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Function SaveData(ByVal strCellVal As String, ByVal Table_No As Integer, ByVal Node_No As Integer, ByVal FormatList As String, ByVal TypeList As String, ByVal MandList As String, ByVal FieldList As String, ByVal Tperiod As String) As String
        Dim StrArray, FormatArray, TypeArray, MandaArray, FieldArray As System.Array
        Dim HasRowValue As Boolean
        Dim CellVal As Object
        Dim strColVal As String
        Dim strColNames, strValue, strID As String
        Dim DefaultReview, j As Integer
        Dim NOCol As Integer = 0
        Dim IntC As Integer = 0
        Dim ArrayDeleteRow As ArrayList
        Dim blnNodeNo, blnTimePeriod, blnID, blnVisitFreq As Boolean
        Dim blnAssignedUserId As Boolean = False
        Dim blnNextVisitDate As Boolean = False
        Dim strErrorMessage, strValidMessage As String
        strErrorMessage = ""
        strValidMessage = ""
        HasRowValue = True
        ArrayDeleteRow = New ArrayList
        Dim StrCheck As String = ""
        Dim Sdate As DateTime = Nothing
        Dim Tp As String = ""
        Dim WholeWeeks As Integer
        Dim WeekNo As Integer

        'Udated for ajax not to send cell value after split.
        StrArray = strCellVal.Split("|")
        FormatArray = FormatList.Split("^")
        TypeArray = TypeList.Split(",")
        MandaArray = MandList.Split(",")
        FieldArray = FieldList.Split(",")
        'Checking validation for mandatory list
        For j = 0 To StrArray.Length - 1
            CellVal = StrArray(j)
            ' TypeArray.Length - 1 is the number of data columns. With 3 columns, j = 6 is cell 7,
            ' which lies in row 3, and NOCol cycles 0, 1, 2 and wraps.
            Dim RowNo As Integer = CalRowNo(j + 1, TypeArray.Length - 1)
            If CellVal = "" Then
                If MandaArray(NOCol) = "Y" Then
                    If strErrorMessage = "" Then
                        strErrorMessage = "* Error::Cell(" & RowNo & "," & NOCol + 1 & ") should not be blank as it is a mandatory field."
                    Else
                        strErrorMessage = strErrorMessage & "<br>" & "* Error::Cell(" & RowNo & "," & NOCol + 1 & ") should not be blank as it is a mandatory field."
                    End If

                End If

            Else
                ' HasRowValue turns False once the row has a non-blank cell. It is reset to True
                ' at each row end.
                HasRowValue = False
                If TypeArray(NOCol + 1) <> "coro" Then
                    If FormatArray(NOCol + 1) <> "" Then
                        StrCheck = ""
                        ' ValidEntry returns the reformatted value for a good entry, so only a
                        ' result containing 'Entry' counts as an error. Combo and lookup columns
                        ' and columns without a format are not checked.
                        StrCheck = ValidEntry(CellVal, FormatArray(NOCol + 1), FieldArray(NOCol + 1))
                        If StrCheck <> "" Then
                            If StrCheck.Contains("Entry") = True Then
                                If strErrorMessage = "" Then
                                    strErrorMessage = "* Error::Cell(" & RowNo & "," & NOCol + 1 & "):" & StrCheck
                                Else
                                    strErrorMessage = strErrorMessage & "<br>" & "* Error::Cell(" & RowNo & "," & NOCol + 1 & "):" & StrCheck
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' At each row end, a row with values keeps its errors. A fully blank row is recorded
            ' in ArrayDeleteRow and its mandatory errors are dropped, so blank rows never block a
            ' save.
            If HasRowValue = False And (j + 1) Mod (TypeArray.Length - 1) = 0 And strErrorMessage <> "" Then
                If strValidMessage = "" Then
                    strValidMessage = strErrorMessage
                Else
                    strValidMessage = strValidMessage & "<br>" & strErrorMessage
                End If
                HasRowValue = True
                strErrorMessage = ""
            ElseIf HasRowValue = True And (j + 1) Mod (TypeArray.Length - 1) = 0 Then
                ArrayDeleteRow.Add(RowNo)
                HasRowValue = True
                strErrorMessage = ""
            ElseIf HasRowValue = False And (j + 1) Mod (TypeArray.Length - 1) = 0 Then
                HasRowValue = True
                strErrorMessage = ""
            End If

            If NOCol = TypeArray.Length - 2 Then
                NOCol = 0
            Else
                NOCol = NOCol + 1
            End If

        Next

        'A blank row (ArrayDeleteRow) is not stored: the rows stay in step with the cells and the store passes it by
        If strValidMessage = "" Then
            ' With no cells sent nothing is written, but the cache is still emptied below because
            ' validation passed.
            If strCellVal.Length > 0 Then

                'Creating validation for entry if value blank then it raise no record in 
                Dim PseduoDt As DataTable
                oDgDe = New Data_Grid_Data_Entry(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
                oPseudoTable = New PseudoTables(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
                PseduoDt = oPseudoTable.Select_Column_MMTableDef(Table_No)
                If Not IsNothing(PseduoDt) Then
                    If PseduoDt.Rows.Count > 0 Then
                        ' DEFAULT_REVIEW, 0 when null or when there is no definition row, supplies
                        ' VISIT_FREQ_DAYS and the NEXT_VISIT_DATE offset for inserted rows.
                        DefaultReview = CType(IIf(IsDBNull(PseduoDt.Rows(0)("DEFAULT_REVIEW")), 0, PseduoDt.Rows(0)("DEFAULT_REVIEW")), Integer)
                    Else
                        DefaultReview = 0
                    End If
                End If
                Dim i As Integer
                ' IntC walks strCellVal in the same row-by-row order as the check loop. The cache
                ' must therefore hold exactly the grid's rows and data columns, including rows
                ' added by Addrow.
                For i = 0 To SharedValues.SharedDgDe.Rows.Count - 1
                    For j = 0 To SharedValues.SharedDgDe.Columns.Count - 4
                        ' A blank cell clears the cached value, except that a date keeps its value
                        ' and a time becomes 00:00:00.
                        If StrArray(IntC) = "" Then
                            If FieldArray(j + 1) = "D" Then

                            ElseIf FieldArray(j + 1) = "T" Then
                                CellVal = "00:00:00"
                                SharedValues.SharedDgDe.Rows(i)(j) = CellVal
                            Else
                                SharedValues.SharedDgDe.Rows(i)(j) = System.DBNull.Value
                            End If
                        Else
                            '*****To show date properly
                            CellVal = StrArray(IntC).ToString()
                            If CellVal <> "" Then
                                If FieldArray(j + 1) = "D" Or FieldArray(j + 1) = "T" Then
                                    ' Dates and times are parsed in the column's format and kept
                                    ' as 'dd MMM yyyy HH:mm:ss' text. The UPDATE below writes only
                                    ' the date part of date columns.
                                    CellVal = TypedDate(CellVal, FormatArray(j + 1)).ToString("dd MMM yyyy HH:mm:ss")
                                ElseIf FieldArray(j + 1) = "F" And (CellVal = "Yes" Or CellVal = "No") Then
                                    'a flag shown as Yes/No is stored as Y/N
                                    CellVal = Left(CellVal, 1)
                                ElseIf FieldArray(j + 1) = "FT" Then
                                    'Avoid Data that have format with alphabates
                                    If FormatArray(j + 1) <> "" Then
                                        Dim VarChar As String
                                        VarChar = ""
                                        Dim intCounter As Integer
                                        Dim strFormat As String
                                        Dim sChar As Char
                                        strFormat = FormatArray(j + 1).ToString
                                        ' For a '#'-first format a '.00' fraction is dropped, so
                                        ' '12.00' becomes '12'. For a mask, the characters of all
                                        ' quoted literals are collected into one string and
                                        ' removed: format NNN"-"NNNN with value 555-1234 gives
                                        ' 5551234.
                                        If strFormat.IndexOf("#") = 0 Then
                                            If CellVal.Contains(".") = True Then
                                                Dim arrayVal As System.Array = CellVal.ToString().Split(".")
                                                If arrayVal(1).ToString() = "00" Then
                                                    CellVal = arrayVal(0).ToString()
                                                End If
                                            End If
                                        Else
                                            'Looping Mask From Right Side
                                            For intCounter = strFormat.Length To 1 Step -1
                                                sChar = strFormat.Chars(intCounter - 1)
                                                If sChar = """" Then
                                                    intCounter = intCounter - 1

                                                    Do While intCounter > 0
                                                        sChar = strFormat.Chars(intCounter - 1)
                                                        If sChar = """" Then Exit Do
                                                        VarChar = sChar.ToString & VarChar
                                                        intCounter = intCounter - 1

                                                    Loop
                                                End If
                                            Next
                                            If VarChar <> "" Then
                                                CellVal = CellVal.ToString().Replace(VarChar, "")
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            ' A value that still contains a point is read as Decimal and rounded
                            ' to two places, so 3.14159 becomes 3.14.
                            If CellVal.ToString().IndexOf(".") <> -1 Then
                                If CellVal = "" Then
                                    CellVal = 0
                                End If
                                CellVal = Math.Round(CDec(CellVal), 2)
                            End If

                            If CellVal.ToString() <> "" Then
                                SharedValues.SharedDgDe.Rows(i)(j) = CellVal
                            End If


                        End If

                        IntC = IntC + 1
                    Next

                Next

                For i = 0 To SharedValues.SharedDgDe.Rows.Count - 1
                    ' Rows found fully blank during checking are not stored. ArrayDeleteRow holds
                    ' 1-based row numbers, hence i + 1.
                    If ArrayDeleteRow.Contains(i + 1) Then Continue For
                    'If ID= MMDATA ID  and TMPERIOD = MMDATA Timeperiod
                    'Updated for executing Update Query
                    If Not IsDBNull(SharedValues.SharedDgDe.Rows(i)("TAB_ID")) And Not IsDBNull(SharedValues.SharedDgDe.Rows(i)("TAB_TIMEPERIOD")) Then
                        strColVal = ""
                        For j = 0 To SharedValues.SharedDgDe.Columns.Count - 4
                            If strColVal = "" Then
                                If SharedValues.SharedDgDe.Rows(i)(j).ToString <> "" Then
                                    If FieldArray(j + 1) = "D" Then
                                        strColVal = SharedValues.SharedDgDe.Columns(j).ColumnName & "=" & "'" & CDate(SharedValues.SharedDgDe.Rows(i)(j)).ToString("dd MMM yyyy") & "'"
                                    Else
                                        strColVal = SharedValues.SharedDgDe.Columns(j).ColumnName & "=" & "'" & SqlText(SharedValues.SharedDgDe.Rows(i)(j)) & "'"
                                    End If

                                ElseIf SharedValues.SharedDgDe.Columns(j).DataType.ToString = "System.Decimal" Or SharedValues.SharedDgDe.Columns(j).DataType.ToString = "System.Int32" Then
                                    strColVal = SharedValues.SharedDgDe.Columns(j).ColumnName & "=" & "NULL"
                                Else
                                    strColVal = SharedValues.SharedDgDe.Columns(j).ColumnName & "=" & "''"
                                End If
                            ElseIf SharedValues.SharedDgDe.Rows(i)(j).ToString <> "" Then
                                If FieldArray(j + 1) = "D" Then
                                    strColVal = strColVal & "," & SharedValues.SharedDgDe.Columns(j).ColumnName & "=" & "'" & CDate(SharedValues.SharedDgDe.Rows(i)(j)).ToString("dd MMM yyyy") & "'"
                                Else
                                    strColVal = strColVal & "," & SharedValues.SharedDgDe.Columns(j).ColumnName & "=" & "'" & SqlText(SharedValues.SharedDgDe.Rows(i)(j)) & "'"
                                End If
                            ElseIf SharedValues.SharedDgDe.Columns(j).DataType.ToString = "System.Decimal" Or SharedValues.SharedDgDe.Columns(j).DataType.ToString = "System.Int32" Then
                                strColVal = strColVal & "," & SharedValues.SharedDgDe.Columns(j).ColumnName & "=" & "NULL"
                            Else
                                strColVal = strColVal & "," & SharedValues.SharedDgDe.Columns(j).ColumnName & "=" & "''"
                            End If
                        Next
                        ' SqlText doubles every single quote in the values and keys placed in the
                        ' statement, so it's becomes it''s.
                        strColVal = "UPDATE MMDATA set " & strColVal & " WHERE ID='" & SqlText(SharedValues.SharedDgDe.Rows(i)("TAB_ID")) & "' AND "
                        strColVal = strColVal & "TIMEPERIOD='" & SqlText(SharedValues.SharedDgDe.Rows(i)("TAB_TIMEPERIOD")) & "' AND TABLENO=" & Table_No
                    Else
                        'Updated for executing insert Query
                        strColVal = ""
                        ' An insert lists TABLENO and every data column. It then adds NODE_NO,
                        ' VISIT_FREQ_DAYS, ASSIGNED_USER_ID, NEXT_VISIT_DATE, TIMEPERIOD and ID,
                        ' each only if the grid does not already include that column.
                        strColNames = "TABLENO"
                        strValue = Table_No
                        blnNodeNo = False
                        blnTimePeriod = False
                        blnID = False
                        blnVisitFreq = False
                        For j = 0 To SharedValues.SharedDgDe.Columns.Count - 4
                            strColNames = strColNames & "," & SharedValues.SharedDgDe.Columns(j).ColumnName
                            If SharedValues.SharedDgDe.Columns(j).ColumnName = "NODE_NO" Then
                                blnNodeNo = True
                            ElseIf SharedValues.SharedDgDe.Columns(j).ColumnName = "TIMEPERIOD" Then
                                blnTimePeriod = True
                            ElseIf SharedValues.SharedDgDe.Columns(j).ColumnName = "ID" Then
                                blnID = True
                            ElseIf SharedValues.SharedDgDe.Columns(j).ColumnName = "VISIT_FREQ_DAYS" Then
                                blnVisitFreq = True
                            ElseIf SharedValues.SharedDgDe.Columns(j).ColumnName = "ASSIGNED_USER_ID" Then
                                blnAssignedUserId = True
                            ElseIf SharedValues.SharedDgDe.Columns(j).ColumnName = "NEXT_VISIT_DATE" Then
                                blnNextVisitDate = True
                            End If
                        Next

                        For j = 0 To SharedValues.SharedDgDe.Columns.Count - 4
                            If SharedValues.SharedDgDe.Rows(i)(SharedValues.SharedDgDe.Columns(j).ColumnName).ToString <> "" Then
                                strValue = strValue & "," & "'" & SqlText(SharedValues.SharedDgDe.Rows(i)(SharedValues.SharedDgDe.Columns(j).ColumnName)) & "'"
                            ElseIf SharedValues.SharedDgDe.Columns(j).DataType.ToString = "System.Decimal" Or SharedValues.SharedDgDe.Columns(j).DataType.ToString = "System.Int32" Then
                                If SharedValues.SharedDgDe.Columns(j).ColumnName = "VISIT_FREQ_DAYS" Then
                                    ' An empty visit-frequency column gets DEFAULT_REVIEW instead
                                    ' of NULL, the same value used when the column is absent.
                                    strValue = strValue & ", " & CStr(DefaultReview)
                                Else
                                    strValue = strValue & "," & "NULL"
                                End If
                            Else
                                strValue = strValue & "," & "''"
                            End If

                        Next

                        ' Relate Node value impliments in table
                        If blnNodeNo = False Then
                            strColNames = strColNames & "," & "NODE_NO"
                            strValue = strValue & "," & CStr(Node_No)

                        End If
                        If blnVisitFreq = False Then
                            strColNames = strColNames & "," & "VISIT_FREQ_DAYS"
                            strValue = strValue & "," & CStr(DefaultReview)
                        End If
                        If blnAssignedUserId = False Then
                            strColNames = strColNames & "," & "ASSIGNED_USER_ID"
                            ' The assigned user is the login name, with quotes doubled the same
                            ' way SqlText does.
                            strValue = strValue & "," & "'" & Me.Page.User.Identity.Name.Replace("'", "''") & "'"
                        End If
                        If blnNextVisitDate = False Then
                            ' The next visit is today plus DEFAULT_REVIEW days, so a review of 30
                            ' gives the day 30 days ahead, written as dd MMM yyyy.
                            Sdate = Now.Date.AddDays(DefaultReview)
                            strColNames = strColNames & "," & "NEXT_VISIT_DATE"
                            strValue = strValue & "," & "'" & Sdate.ToString("dd MMM yyyy") & "'"
                        End If
                        If blnTimePeriod = False Then
                            strColNames = strColNames & "," & "TIMEPERIOD"
                            ' The period text follows the rules of GetTimePeriod and TP_TableNo
                            ' but uses the Tperiod code the client sends: I, MM-year, WW-year,
                            ' Qn-year or the year.
                            Select Case Tperiod
                                Case "I"
                                    Tp = "I"
                                Case "M"
                                    If Now.Month < 10 Then
                                        Tp = "0" & Now.Month & "-" & Now.Year
                                    Else
                                        Tp = Now.Month & "-" & Now.Year
                                    End If
                                Case "W"
                                    Tp = Now.DayOfWeek & "-" & Now.Year
                                    WholeWeeks = Math.Truncate(DateTime.Now.DayOfYear / 7)
                                    WeekNo = IIf(DateTime.Now.DayOfYear / 7 > WholeWeeks, WholeWeeks + 1, WholeWeeks)
                                    If WeekNo < 10 Then
                                        Tp = "0" & WeekNo & "-" & DateTime.Now.Year
                                    Else
                                        Tp = WeekNo & "-" & DateTime.Now.Year
                                    End If
                                Case "Q"
                                    If Now.Month > 0 And Now.Month <= 3 Then
                                        Tp = "Q1"
                                    ElseIf Now.Month > 3 And Now.Month <= 6 Then
                                        Tp = "Q2"
                                    ElseIf Now.Month > 6 And Now.Month <= 9 Then
                                        Tp = "Q3"
                                    ElseIf Now.Month > 9 And Now.Month <= 12 Then
                                        Tp = "Q4"
                                    End If
                                    Tp = Tp & "-" & Now.Year
                                Case "Y"
                                    Tp = Now.Year
                            End Select

                            strValue = strValue & "," & "'" & Tp & "'"
                        End If
                        If blnID = False Then
                            strColNames = strColNames & "," & "ID"
                            ' The pause keeps the millisecond stamps of the rows of one Save apart.
                            System.Threading.Thread.Sleep(1)
                            ' Uses the same timestamp format as MakeEditPage and ajax_TPNID for
                            ' new ids.
                            strID = Now.Day & "-" & Now.Month & "-" & Now.Year & "-" & Now.Hour & ":" & Now.Minute & ":" & Now.Second & ":" & Now.Millisecond
                            strValue = strValue & "," & "'" & strID & "'"
                        End If
                        'Insert Query
                        strColVal = "INSERT INTO MMDATA(" & strColNames & ")VALUES(" & strValue & ")"

                    End If
                    oDgDe.UPDATE_MMDATA(strColVal)

                Next

                ' Runs once per save, after every row statement.
                oDgDe.UPDATE_RECALC(Table_No)

            End If

            'Empty the global data table
            SharedValues.SharedDgDe = New DataTable

        End If

        ' Empty on success. When validation fails, the cache is left as it was, so the user can
        ' correct the grid and save again.
        SaveData = strValidMessage

    End Function

    ''' <summary>
    ''' Current period text for a table's period code, in the same forms GetTimePeriod shows. oDgDe
    ''' must exist before the call, and an unknown code returns Nothing.
    ''' </summary>
    Function TP_TableNo(ByVal TabNo As Integer) As String
        Dim Tp As String
        Dim strTimeP As String
        strTimeP = oDgDe.TP_MMTABLEDEF(TabNo)
        Dim WholeWeeks As Integer
        Dim WeekNo As Integer
        Select Case strTimeP
            Case "I"
                Tp = "I"
            Case "M"
                If Now.Month < 10 Then
                    Tp = "0" & Now.Month & "-" & Now.Year
                Else
                    Tp = Now.Month & "-" & Now.Year
                End If
            Case "W"
                Tp = Now.DayOfWeek & "-" & Now.Year
                WholeWeeks = Math.Truncate(DateTime.Now.DayOfYear / 7)
                WeekNo = IIf(DateTime.Now.DayOfYear / 7 > WholeWeeks, WholeWeeks + 1, WholeWeeks)
                If WeekNo < 10 Then
                    Tp = "0" & WeekNo & "-" & DateTime.Now.Year
                Else
                    Tp = WeekNo & "-" & DateTime.Now.Year
                End If
            Case "Q"
                If Now.Month > 0 And Now.Month <= 3 Then
                    Tp = "Q1"
                ElseIf Now.Month > 3 And Now.Month <= 6 Then
                    Tp = "Q2"
                ElseIf Now.Month > 6 And Now.Month <= 9 Then
                    Tp = "Q3"
                ElseIf Now.Month > 9 And Now.Month <= 12 Then
                    Tp = "Q4"
                End If
                Tp = Tp & "-" & Now.Year
            Case "Y"
                Tp = Now.Year
        End Select
        Return Tp
    End Function

    ''' <summary>
    ''' Maps an upper-case three-letter English month to 1 to 12. Any other text, lower case
    ''' included, returns 0, the default of an Integer function that reaches its end.
    ''' </summary>
    Function MonthNo(ByVal Month As String) As Integer
        If Month = "JAN" Then
            Return 1
        ElseIf Month = "FEB" Then
            Return 2
        ElseIf Month = "MAR" Then
            Return 3
        ElseIf Month = "APR" Then
            Return 4
        ElseIf Month = "MAY" Then
            Return 5
        ElseIf Month = "JUN" Then
            Return 6
        ElseIf Month = "JUL" Then
            Return 7
        ElseIf Month = "AUG" Then
            Return 8
        ElseIf Month = "SEP" Then
            Return 9
        ElseIf Month = "OCT" Then
            Return 10
        ElseIf Month = "NOV" Then
            Return 11
        ElseIf Month = "DEC" Then
            Return 12
        End If
    End Function

    ''' <summary>
    ''' The reverse of MonthNo. Numbers outside 1 to 12 give an empty string.
    ''' </summary>
    Function MonthName(ByVal Month As Integer) As String
        Dim MName As String = ""
        If Month = 1 Then
            MName = "JAN"
        ElseIf Month = 2 Then
            MName = "FEB"
        ElseIf Month = 3 Then
            MName = "MAR"
        ElseIf Month = 4 Then
            MName = "APR"
        ElseIf Month = 5 Then
            MName = "MAY"
        ElseIf Month = 6 Then
            MName = "JUN"
        ElseIf Month = 7 Then
            MName = "JUL"
        ElseIf Month = 8 Then
            MName = "AUG"
        ElseIf Month = 9 Then
            MName = "SEP"
        ElseIf Month = 10 Then
            MName = "OCT"
        ElseIf Month = 11 Then
            MName = "NOV"
        ElseIf Month = 12 Then
            MName = "DEC"
        End If
        Return MName
    End Function

    ''' <summary>
    ''' Row (1-based) of the cCount-th cell (1-based) when each row has colCount cells. Cell 7 with
    ''' 3 columns gives (7 - 1) / 3 + 1 = 3, and cell 6 gives 6 / 3 = 2. colCount must be positive,
    ''' since Mod by 0 throws.
    ''' </summary>
    Function CalRowNo(ByVal cCount As Integer, ByVal colCount As Integer) As Integer
        Dim RowNo, iQ As Integer
        iQ = cCount Mod colCount
        If iQ > 0 Then
            RowNo = (cCount - iQ) / colCount + 1
        Else
            RowNo = cCount / colCount
        End If
        Return RowNo
    End Function

    ''' <summary>
    ''' Converts to text and doubles every single quote for use inside a quoted SQL literal. CStr
    ''' throws on DBNull, and each caller passes only values already checked as not empty or null.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return CStr(value).Replace("'", "''")
    End Function

#Region "Valid Entry"
    ''' <summary>
    ''' Lets the client check one cell while it is typed. It returns the same as ValidEntry: empty
    ''' or the reformatted value when valid, otherwise the 'Entry does not match format' message.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Function ajax_ValidEntry(ByVal txt As String, ByVal format As String, ByVal type As String) As String
        Return ValidEntry(txt, format, type)
    End Function


    ''' <summary>
    ''' Removes display decoration before a value is masked again. For a '#'-first format a '.00'
    ''' fraction is dropped ('12.00' gives '12', '12.50' stays). Otherwise each quoted literal is
    ''' removed separately: format "("NNN")"NNN with value (555)123 gives 555123.
    ''' </summary>
    Function NewColValue(ByVal Colvalue As String, ByVal ColFormat As String) As String
        Dim VarChar As String = ""
        Dim intCount As Integer = ColFormat.Length
        Dim intCounter As Integer
        Dim sChar As Char
        If ColFormat.IndexOf("#") = 0 Then
            If Colvalue.Contains(".") = True Then
                Dim array As System.Array = Colvalue.Split(".")
                If array(1).ToString = "00" Then
                    Colvalue = array(0).ToString
                End If
            End If
        Else
            '''Looping Mask From Right Side
            For intCounter = intCount To 1 Step -1
                '' Taking Value of Each Position
                sChar = ColFormat.Chars(intCounter - 1)
                If sChar = """" Then
                    intCounter = intCounter - 1
                    '''Count Goes till the end of String
                    Do While intCounter > 0
                        sChar = ColFormat.Chars(intCounter - 1)
                        If sChar = """" Then Exit Do
                        ''Adding Special character into String VarChar
                        '' the value of Counter will be (intCounter=5 ,for First Character is (",))
                        VarChar = sChar.ToString & VarChar
                        intCounter = intCounter - 1
                        '''Repeat the Loop
                    Loop
                    If VarChar <> "" Then
                        Colvalue = Colvalue.Replace(VarChar, "")
                    End If
                    VarChar = ""
                End If
            Next
        End If
        Return Colvalue
    End Function

    ''' <summary>
    ''' Checks one typed value against its column format. A failed check returns the 'Entry does not
    ''' match format' message. A good text value (FT) is returned redisplayed in its format, and
    ''' good dates, times and other types return an empty string.
    ''' </summary>
    Function ValidEntry(ByVal txt As String, ByVal format As String, ByVal type As String) As String
        Dim check As Boolean = True
        Dim patt As String
        Dim idxHash1, idxHash2, i As Integer
        Dim ch As Char
        Dim regexp As System.Text.RegularExpressions.Regex
        Dim addPatt As String
        Dim j As Integer
        Dim sChar As Char
        '' Array to store charaters in Char format
        Dim MyArray() As String
        '' Library for Improve efficiency of ArrayIndex
        Dim InputChars As System.Array
        'Length Actual Mask & UserInput Mask
        Dim intMaskLength As Integer
        Dim intInputLength As Integer
        '''pCounters Needed for Looping Out everything
        Dim intCounter As Integer
        Dim itemVal1 As String
        Dim countmyarray As Integer
        '''''''''''''''''''''''''''''
        If type = "FT" Then
            idxHash1 = format.IndexOf("#")
            idxHash2 = format.LastIndexOf("#")
            ' The pattern is built one format character at a time: A is one letter, N one digit, -
            ' an optional hyphen and a quoted literal an optional group. Other characters such as
            ' / or . add nothing. AANNN gives ^[A-Z][A-Z][0-9][0-9][0-9]$, which ab123 matches
            ' because case is ignored.
            patt = "^"
            If format.Length > 0 Then
                For i = 0 To format.Length - 1
                    ch = format.Chars(i)
                    Select Case ch.ToString
                        Case "A"
                            patt = patt & "[A-Z]"
                        Case "N"
                            patt = patt & "[0-9]"
                        Case "#"
                            ' A '#' in first place makes the whole value a decimal number and ends
                            ' the pattern. A run of '#' elsewhere allows up to as many digits as
                            ' the run spans, and i skips the rest of the run: NN### gives
                            ' [0-9][0-9][0-9]{0,3}.
                            If idxHash1 = 0 Then
                                patt = patt & "([0-9]*[.]?[0-9]+)"
                                Exit For
                            Else
                                patt = patt & "[0-9]{0," & idxHash2 - idxHash1 + 1 & "}"
                            End If
                            i = i + idxHash2 - idxHash1
                        Case "-"
                            patt = patt & "[-]{0,1}"
                        Case """"
                            addPatt = "("
                            For j = i + 1 To format.Length - 1
                                ch = format.Chars(j)
                                If ch.ToString = """" Then
                                    Exit For
                                Else
                                    addPatt = addPatt & ch.ToString
                                End If
                            Next
                            addPatt = addPatt & ")?"
                            patt = patt & addPatt
                            i = i + j
                    End Select
                Next
                patt = patt & "$"
            End If
            regexp = New Regex(patt, RegexOptions.IgnoreCase)

            ' When the format has both '#' and ',', commas are removed before matching, so
            ' '1,234.50' passes '#,##0.00' as 1234.50.
            If format.IndexOf("#") > -1 And format.IndexOf(",") > -1 Then
                check = regexp.IsMatch(txt.Replace(",", ""))
            Else
                check = regexp.IsMatch(txt)
            End If

        ElseIf type = "D" Or type = "T" Then
            'Use Regular Expression To Check Time
            Dim UFormat As String = format.ToUpper
            ' Only the HH:MM and HH:MM:SS formats are checked, on a 24-hour clock with an optional
            ' leading zero: 9:05 and 23:59 pass, 24:00 fails. Other date formats stay valid here.
            If UFormat = "HH:MM" Then
                regexp = New Regex("^((?:0?[0-9]|1[0-9]|2[0-3]):[0-5][0-9])$")
                check = regexp.IsMatch(txt)
            ElseIf UFormat = "HH:MM:SS" Then
                regexp = New Regex("^((?:0?[0-9]|1[0-9]|2[0-3]):[0-5][0-9]:[0-5][0-9])$")
                check = regexp.IsMatch(txt)
            End If
        End If
        ValidEntry = ""
        If check = False Then
            ValidEntry = "Entry does not match format " & format.ToUpper
        Else
            If type = "FT" Then
                ReDim MyArray(format.Length)
                '''NewColValue Function for Value Formating
                txt = NewColValue(txt, format)
                '''Storing into Character into ArrayFormat
                InputChars = txt.ToCharArray
                ''Storing MyUserValue into IntegerVariable
                intInputLength = InputChars.Length
                '''Storing ActualMask
                intMaskLength = format.Length
                'Storing Values Into the String
                itemVal1 = ""
                ''Making Value According to Format
                If format.Length > 0 Then
                    ''For Numeric Values
                    If (format.IndexOf("#") = 0) Then
                        ' A '#'-first format reformats the number with the current culture, so
                        ' 1234.5 with #,##0.00 gives 1,234.50.
                        ValidEntry = txt.Replace(",", "")
                        ValidEntry = Val(ValidEntry).ToString(format)
                    Else
                        ' A mask format is rebuilt with the same three passes as in getTableXml,
                        ' after NewColValue has removed any literal characters the user typed.
                        For intMaskLength = format.Length To 1 Step -1
                            If intInputLength > 0 Then
                                MyArray(intMaskLength - 1) = InputChars(intInputLength - 1)
                                intInputLength = intInputLength - 1
                            Else
                                Exit For
                            End If
                        Next
                        ''''Got the member of myuserinput01 value
                        'Series of Special Characters Remain in Array
                        intMaskLength = format.Length
                        For intCounter = intMaskLength To 1 Step -1
                            sChar = format.Chars(intCounter - 1)
                            If sChar = """" Then

                                intCounter = intCounter - 1
                                Do While intCounter > 0
                                    sChar = format.Chars(intCounter - 1)
                                    If sChar = """" Then Exit Do
                                    MyArray(intCounter) = ""
                                    intCounter = intCounter - 1

                                Loop
                            End If
                        Next

                        'Avoid characters to format array
                        For intCounter = format.Length To 1 Step -1
                            sChar = format.Chars(intCounter - 1)

                            If sChar = "A" Then
                            ElseIf sChar = "N" Then
                            ElseIf sChar = "#" Then
                                If MyArray(intCounter - 1) = "" Then
                                    MyArray(intCounter - 1) = 0
                                End If
                            ElseIf sChar = """" Then
                                intCounter = intCounter - 1

                                Do While intCounter > 0
                                    sChar = format.Chars(intCounter - 1)
                                    If sChar = """" Then Exit Do
                                    MyArray(intCounter - 1) = format.Chars(intCounter - 1)
                                    intCounter = intCounter - 1

                                Loop
                            End If
                        Next
                        For countmyarray = 0 To MyArray.Length - 1
                            If IsNothing(MyArray(countmyarray)) = False Then
                                itemVal1 = itemVal1 + MyArray(countmyarray)
                            End If

                        Next
                        ValidEntry = itemVal1

                    End If
                End If

            End If

        End If

    End Function

    ' A1   This function is genaric all project can use it like a method  like a fucntion just pass the string it returns True or False
    'Value: String value question ie: Does HasOperand("abcdVALUE8----) contain an operand such as VALUE8 . It returns True or False
    'Role: Checks if string still contains an operand from GetOperands()
    Function HasOperand(ByVal Expression As String) As Boolean
        ' Each call builds a new operand list. Contains is a substring test, so VALUE1 is also
        ' found inside VALUE12.
        Dim arAllOpe As ArrayList
        Dim i As Integer = 0
        arAllOpe = GetOperands()
        For i = 0 To arAllOpe.Count - 1
            If Expression.Contains(arAllOpe(i)) Then
                HasOperand = True
                Exit Function
            End If

        Next
        HasOperand = False

    End Function

    ' A2  OutPut ArrayList
    'value: ArrayList. Gets List of string values to be used in Regular expression
    'Role: This function is  client level function right now
    Private Function GetOperands() As ArrayList
        ' 31 names in a fixed order: VALUE1 to VALUE10, DATE1 to DATE10, VALUE11 to VALUE20, then
        ' TIMEPERIOD. ExpressionCalculation walks the list from the end and depends on this order.
        ' A name used in a formula must be a column of the working row table, or the calculation
        ' returns an empty result.
        Dim ArAllOperands As New ArrayList
        ArAllOperands.Add("VALUE1")
        ArAllOperands.Add("VALUE2")
        ArAllOperands.Add("VALUE3")
        ArAllOperands.Add("VALUE4")
        ArAllOperands.Add("VALUE5")
        ArAllOperands.Add("VALUE6")
        ArAllOperands.Add("VALUE7")
        ArAllOperands.Add("VALUE8")
        ArAllOperands.Add("VALUE9")
        ArAllOperands.Add("VALUE10")
        ArAllOperands.Add("DATE1")
        ArAllOperands.Add("DATE2")
        ArAllOperands.Add("DATE3")
        ArAllOperands.Add("DATE4")
        ArAllOperands.Add("DATE5")
        ArAllOperands.Add("DATE6")
        ArAllOperands.Add("DATE7")
        ArAllOperands.Add("DATE8")
        ArAllOperands.Add("DATE9")
        ArAllOperands.Add("DATE10")
        ArAllOperands.Add("VALUE11")
        ArAllOperands.Add("VALUE12")
        ArAllOperands.Add("VALUE13")
        ArAllOperands.Add("VALUE14")
        ArAllOperands.Add("VALUE15")
        ArAllOperands.Add("VALUE16")
        ArAllOperands.Add("VALUE17")
        ArAllOperands.Add("VALUE18")
        ArAllOperands.Add("VALUE19")
        ArAllOperands.Add("VALUE20")
        ArAllOperands.Add("TIMEPERIOD")

        Return ArAllOperands
    End Function

    ' A3 This is client level function - based method not funciton 
    '' Variable ArAllOperands is Array List coming from previous function GetOperands()
    'Role: This fucntion is role is to get the value from the first row of TempTable for each operand (VALUE and DATE) And set those values to the Expression So if Expression is (VALUE6 * 3) , The ExpressionCalculation 
    'function is taking Expression and replacing VALUE6 with actual value stored in the row. Secondly, This function calls function CnvrtTOVbScript to convert text functions, is DateDiff(),Month(),Day() 
    'to valid VB script code that can be executed using the MSScriptControl.ScriptControlClass. Thirdly,This function calls function EvaluateColCalc(CovrtedExpression) which evaluates the expression and 
    'returns the result.
    Function ExpressionCalculation(ByVal TableNo As Integer, ByVal Id As String, ByVal TimePeriod As String, ByVal Expression As String, ByVal ArAllOperands As ArrayList, ByVal TempTable As DataTable) As String
        Dim strValue As String = ""
        Dim strFoundVariable As String = ""
        Dim eResult As String = ""
        Dim xExpression As String = ""
        Try
            Dim result As String = ""
            result = Expression
            For j As Integer = ArAllOperands.Count - 1 To 0 Step -1 ' VALUE10 and up before VALUE1, DATE10 before DATE1
                ' Check if operand exists in the Expression
                If Expression.Contains(ArAllOperands(j)) Then
                    strValue = ArAllOperands(j)
                    ' A DBNull operand is substituted as 0.
                    strFoundVariable = IIf(IsDBNull(TempTable.Rows(0).Item(strValue)), 0, TempTable.Rows(0).Item(strValue))
                    'a value that is no number or date goes in as a quoted text, not as script
                    If result.IndexOf("VALUE") <> -1 And strFoundVariable <> "" And Not IsNumeric(strFoundVariable) And Not IsDate(strFoundVariable) Then strFoundVariable = """" & strFoundVariable.Replace("""", """""") & """"
                    ' Every occurrence is replaced. Longer names go first, so in VALUE12 + VALUE1
                    ' the name VALUE12 is replaced before VALUE1 could match inside it.
                    Expression = Expression.Replace(strValue, strFoundVariable)
                End If

                ' Evaluation happens as soon as no operand name remains, so an expression without
                ' operands is evaluated on the first pass. An expression that contained VALUE is
                ' run by the script engine, and any other result is converted to Date. VALUE6 * 3
                ' with VALUE6 = 4 becomes 4 * 3 and returns 12.
                If Not HasOperand(Expression) Then
                    Expression = CnvrtTOVbScript(Expression)
                    If result.IndexOf("VALUE") <> -1 Then
                        eResult = EvaluateColCalc(Expression)
                    Else
                        eResult = CType(Expression, Date)
                    End If

                    Return (eResult)
                End If

            Next
        Catch ex As Exception
            ' Any failure, such as a missing column, a script error or text that is not a date,
            ' gives an empty result, which MakeEditPage stores as DBNull.
            Return ("")
        End Try

    End Function

    ' A4
    'Value: String Format - example 10 + 5
    'Role:  Evaluates the converted expression with the VBScript engine and returns the result
    Private Function EvaluateColCalc(ByVal strToEval As String) As String
        ' Sets the safe subset and VBScript before each Eval. The returned value is converted to
        ' text, so 4 * 3 gives 12.
        With _ScriptControl
            If Not .UseSafeSubset Then .UseSafeSubset = True
            .Language = "VBScript"
            EvaluateColCalc = .Eval(strToEval)
        End With
    End Function

    ' A5
    'Value: String format - ex: DATEDIFF(DAY, NOW(),VALUE2 + 10)
    'Role:  his function converts SQL Server text functions, is DateDiff(),Month(),Day() to valid VB script function. This function is being called by 
    '       function ExpressionCalculation
    Private Function CnvrtTOVbScript(ByVal Expression As String) As String
        Dim str As String = ""
        Dim fnText As String = ""
        Dim fnRest As String = ""
        Dim fnPValue As String = ""
        Dim arV1 As String = ""
        Dim arV2 As String = ""
        Dim fnVal As String = ""
        Dim ArPVal As String = ""
        Try
            ''This Function is used to convert All Excell Functions, and
            '' GetArray function used to get the Perameter of a funciton

            ''''''''''''''''''''''''''''''''''''' SECTION TO DEVELOP DATE DIFF ( Removes Dependency from Service Level Function ) '''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'expression: datediff(year,now(),date(dd/mm/yyyy) + 10)-10
            'fnText   = datediff(year
            'fnRest   = ,now(),date(dd/mm/yyyy) + 10)-10
            'Part1val = now,date(dd/mm/yyyy)
            'part2val = +10)-10
            'part3val = year
            'Expression   = expression3

            If Expression.Contains("DATEDIFF") Then
                ' Only the first DATEDIFF is rewritten. Its three comma-separated arguments are
                ' reordered so the third comes first, and the first two are quoted unless they are
                ' NOW or TODAY: DATEDIFF(a,b,c)+1 becomes DATEDIFF(c,"a","b")+1. Text before the
                ' call and after its first closing parenthesis is kept.
                str = Expression.Substring(0, Expression.IndexOf("DATEDIFF"))
                fnText = Expression.Substring(Expression.IndexOf("DATEDIFF"))
                fnRest = fnText.Substring(fnText.IndexOf(")") + 1)
                arV1 = fnText.Substring(fnText.IndexOf("(") + 1, fnText.IndexOf(",", 0) - fnText.IndexOf("(", 0) - 1)
                If arV1 <> "NOW" And arV1 <> "TODAY" Then arV1 = """" & arV1 & """"
                arV2 = fnText.Substring(fnText.IndexOf(",") + 1, fnText.IndexOf(",", fnText.IndexOf(",") + 1) - fnText.IndexOf(",", 0) - 1)
                If arV2 <> "NOW" And arV2 <> "TODAY" Then arV2 = """" & arV2 & """"
                fnPValue = Split(fnText, ",")(2)
                fnPValue = fnPValue.Substring(0, fnPValue.IndexOf(")"))
                fnText = "DATEDIFF(" & fnPValue & "," & arV1 & "," & arV2 & ")"
                Expression = str & fnText & fnRest
            End If

            'Replace NOW for TODAY
            If Expression.Contains("TODAY") Then Expression = Expression.Replace("TODAY", "NOW")

            ''''''''''''''''''''''''''''''''''''' SECTION TO DEVELOP DATE DIFF FUNCTION ''''''''''''''''''''''''''''''''''''''''''''''''''''''

            ''''''''''''''''''''''''''''''''''''' SECTION TO DEVELOP DAY FUNCTION '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Only for NOW() Function or Date Column (Caution: Takes Only One Perameter)
            If Expression.Contains("DAY") Then
                ' Only the first DAY(...) is rewritten. Its argument, which ends at the first
                ' closing parenthesis, is quoted unless it is NOW, and a + or - offset moves
                ' outside the call: DAY(NOW+10) becomes DAY(NOW)+10, and DAY(x) becomes DAY("x").
                str = Expression.Substring(0, Expression.IndexOf("DAY"))
                fnText = Expression.Substring(Expression.IndexOf("DAY"))
                fnRest = fnText.Substring(fnText.IndexOf("(") + 1)
                ArPVal = fnRest.Substring(0, fnRest.IndexOf(")"))

                'Formulas To Calculate
                'MONTH(DATE1+VALUE1-VALUE2) 
                'MONTH(Date1) 
                'MONTH(TODAY()+10)
                'Day of the month (from 1 to 31).

                If ArPVal.Contains("+") Then
                    fnVal = ArPVal.Substring(0, ArPVal.IndexOf("+"))
                    fnPValue = ArPVal.Substring(ArPVal.IndexOf("+"))
                    If fnVal <> "NOW" And fnVal <> "TODAY" Then fnVal = """" & fnVal & """"
                    ArPVal = "DAY(" & fnVal & ")" & fnPValue
                ElseIf ArPVal.Contains("-") Then
                    fnVal = ArPVal.Substring(0, ArPVal.IndexOf("-"))
                    fnPValue = ArPVal.Substring(ArPVal.IndexOf("-"))
                    If fnVal <> "NOW" And fnVal <> "TODAY" Then fnVal = """" & fnVal & """"
                    ArPVal = "DAY(" & fnVal & ")" & fnPValue
                Else
                    If ArPVal <> "NOW" And ArPVal <> "TODAY" Then ArPVal = """" & ArPVal & """"
                    ArPVal = "DAY(" & ArPVal & ")"
                End If

                fnRest = fnText.Substring(fnText.IndexOf(")") + 1)
                Expression = str & ArPVal & fnRest
            End If
            ''''''''''''''''''''''''''''''''''''' SECTION TO DEVELOP DAY FUNCTION ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            ''''''''''''''''''''''''''''''''''''' SECTION TO DEVELOP MONTH FUNCTION '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Only for NOW() Function or Date Column (Caution: Takes Only One Perameter)
            If Expression.Contains("MONTH") Then
                ' MONTH is rewritten in the same way as DAY, so MONTH(NOW-1) becomes MONTH(NOW)-1
                ' and MONTH(x) becomes MONTH("x").
                str = Expression.Substring(0, Expression.IndexOf("MONTH"))
                fnText = Expression.Substring(Expression.IndexOf("MONTH"))
                fnRest = fnText.Substring(fnText.IndexOf("(") + 1)
                ArPVal = fnRest.Substring(0, fnRest.IndexOf(")"))

                If ArPVal.Contains("+") Then
                    fnVal = ArPVal.Substring(0, ArPVal.IndexOf("+"))
                    fnPValue = ArPVal.Substring(ArPVal.IndexOf("+"))
                    If fnVal <> "NOW" And fnVal <> "TODAY" Then fnVal = """" & fnVal & """"
                    ArPVal = "MONTH(" & fnVal & ")" & fnPValue
                ElseIf ArPVal.Contains("-") Then
                    fnVal = ArPVal.Substring(0, ArPVal.IndexOf("-"))
                    fnPValue = ArPVal.Substring(ArPVal.IndexOf("-"))
                    If fnVal <> "NOW" And fnVal <> "TODAY" Then fnVal = """" & fnVal & """"
                    ArPVal = "MONTH(" & fnVal & ")" & fnPValue
                Else
                    If ArPVal <> "NOW" And ArPVal <> "TODAY" Then ArPVal = """" & ArPVal & """"
                    ArPVal = "MONTH(" & ArPVal & ")"
                End If

                fnRest = fnText.Substring(fnText.IndexOf(")") + 1)
                Expression = str & ArPVal & fnRest
            End If

            Return Expression

        Catch ex As Exception
            ' A call with a missing comma or parenthesis makes Substring throw, and the whole
            ' conversion then returns an empty string.
            Return ("")
        End Try
    End Function
    ''''''''''''''''''''''''''''''''''''' SECTION TO DEVELOP MONTH FUNCTION '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
#End Region

End Class
