' Renders a data-entry form for one table as absolutely positioned HTML, built entirely from
' column definitions fetched through BrateZo.PseudoTables with the Provider, ConnectionString and
' TableNo kept in ViewState. Render reads the table's definition row, then draws one panel per
' group name, followed by a final panel for columns that belong to no group, and lays fields out
' in two 390-pixel columns. For each labelled column it picks one control: a lookup dropdown, a
' fixed-list dropdown, or an input chosen by column name. Each Ctrl function writes its control
' into the writer it is given and returns that same writer. Those functions share running state
' with Render through class fields: they raise the left or right column height and the tab index,
' which Render then reads to place the next field and to stack the next panel.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports MM_CommonFunctions
Imports System.Data.SqlClient
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web.UI.Design
Imports BrateZo
''' <summary>
''' Output comes from Render writing markup straight to the writer rather than from child controls,
''' and MyBase.Render runs only after that markup.
''' </summary>
Public Class DataSheetDataEntry
    Inherits System.Web.UI.WebControls.CompositeControl

    ''' <summary>
    ''' Created again on every Render from Provider and ConnectionString; every definition row and
    ''' lookup list below is read through it.
    ''' </summary>
    Dim oTable As BrateZo.PseudoTables
    ''' <summary>
    ''' Dtable holds the group names of the table, and dt holds the column definition rows of the
    ''' group currently being drawn.
    ''' </summary>
    Dim Dtable, dt As DataTable
    ''' <summary>
    ''' Per-column values copied from the current definition row. Fields without the 1 suffix serve
    ''' the grouped panels, and those ending in 1 serve the final ungrouped panel, so the two loops
    ''' never overwrite each other's values.
    ''' </summary>
    Dim Col_Calc, Col_Calc1 As String
    Dim Col_Maxlen, Col_Maxlen1 As Integer
    Dim Col_Name, Col_Name1 As String
    Dim DTforCol As DataTable
    Dim validationList As String = ""
    Dim validationList1 As String = ""
    Dim validTable, validTable1 As String
    ''' <summary>
    ''' Always the very writer passed into Render, because every Ctrl function returns its writer
    ''' argument. Attributes added through it therefore go onto the next tag that is opened on the
    ''' page.
    ''' </summary>
    Dim CtrlType As HtmlTextWriter
    Dim dr As IDataReader
    ''' <summary>
    ''' Running heights, in pixels, of the left and right layout columns inside the current panel.
    ''' Each starts at 25 for the header bar. The Ctrl functions add a control's height to whichever
    ''' side the row parity selects, and Render reads the result to place the next field on that
    ''' side.
    ''' </summary>
    Dim LDiv_Height As Integer = 0
    Dim RDiv_Height As Integer = 0
    ''' <summary>
    ''' Top offset, in pixels, of the next panel. After each group it grows by the taller of the two
    ''' columns plus 3.
    ''' </summary>
    Dim PnlDiv_Height As Integer = 0
    ''' <summary>
    ''' Raised before each control is written, so the first control gets tab index 2 and later
    ''' controls count upward in document order. The visit-days buttons take no tab index.
    ''' </summary>
    Dim Tabindex As Integer = 1
    Private Col_Mandatory, Col_Mandatory1 As String
    Private Valid_Format, Valid_Format1 As String
    ''' <summary>
    ''' Definition row of TableNo. Its TIME_PERIOD feeds every lookup list and the visit-days
    ''' control, and its DEFAULT_REVIEW becomes the initial visit-days value.
    ''' </summary>
    Dim DInfo As DataTable
    Dim TPeriod As String
    Dim DEF_REVIEW As Integer
    Dim Valid_Column, Valid_Display, Valid_Column1, Valid_Display1, vTimePeriod, vTimePeriod1 As String
    ''' <summary>
    ''' Definition of a lookup column's validation table; only its TIME_PERIOD is read.
    ''' </summary>
    Dim TblTpriod, TblTpriod1 As DataTable
    Dim ColString, ColString1 As String
    Dim dtLookup, dtLookup1 As DataTable
    Dim Link_Col, Link_Col1 As String
    ''' <summary>
    ''' True when the current column has a calculation or a link column. Every control written for
    ''' that column then carries a disabled attribute, and a date column's calendar icon does too.
    ''' </summary>
    Dim ProtectedPrompts As Boolean = False
    Dim ProtectedPrompts1 As Boolean = False
    ''' <summary>
    ''' Sort column of a lookup, taken as the first display column. Because it is a field, it keeps
    ''' its last value when a later lookup column has no display list.
    ''' </summary>
    Dim orderby, orderby1 As String

    ''' <summary>
    ''' Stored in ViewState so the value survives postbacks. An unset entry is Nothing, which is
    ''' returned as 0.
    ''' </summary>
    <Browsable(True), DefaultValue(0), Description("This gives TableNo for we making whole control")> _
    Public Property TableNo() As Integer
        Get
            Return ViewState("tblno")
        End Get
        Set(ByVal Value As Integer)
            ViewState("tblno") = Value
        End Set
    End Property
    ''' <summary>
    ''' Passed with ConnectionString to the PseudoTables constructor at the start of each Render,
    ''' and kept in ViewState across postbacks.
    ''' </summary>
    <Browsable(True), DefaultValue(""), Category("Behaviour"), Description("Provide here the Provider Name (Oracle OR Sql Server)")> _
    Public Property Provider As String
        Get
            Return ViewState("Provider")
        End Get
        Set(value As String)
            ViewState("Provider") = value
        End Set
    End Property
    ''' <summary>
    ''' Read only when Render creates its PseudoTables object, so a change takes effect on the next
    ''' render.
    ''' </summary>
    <Browsable(True), DefaultValue(""), Category("Behaviour"), Description("Provide here connection string to connect from database")> _
    Public Property ConnectionString As String
        Get
            Return ViewState("ConnectionString")
        End Get
        Set(value As String)
            ViewState("ConnectionString") = value
        End Set
    End Property
    ''' <summary>
    ''' Kept in ViewState like the other settings; the markup below calls the client function
    ''' txtValid by that literal name in its blur handlers.
    ''' </summary>
    <Browsable(True), DefaultValue(""), Category("Behaviour"), Description("This is javascript function that is called in textbox")> _
    Public Property txtValid As String
        Get
            Return ViewState("txtValid")
        End Get
        Set(value As String)
            ViewState("txtValid") = value
        End Set
    End Property
    ''' <summary>
    ''' Writes the form in one pass: the definition lookup, then the grouped panels, then the
    ''' ungrouped panel, then the base rendering. When the table has no definition row, a red
    ''' message replaces all of this control's own markup.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)

        ' DataView Object Declaration
        Dim dv As DataView
        ' Declared as Object, so each Next call is late bound. The numbers it returns only serve
        ' as suffixes for element ids.
        Dim ra As Object = New System.Random
        ' A fresh data object per render, so new Provider or ConnectionString values apply
        ' immediately.
        oTable = New PseudoTables(Provider, ConnectionString)

        ' All later work depends on this row: with no row, Render writes only the error span
        ' before the base rendering.
        DInfo = oTable.Select_Column_MMTableDef(TableNo)
        If DInfo.Rows.Count > 0 Then
            TPeriod = DInfo.Rows(0)("TIME_PERIOD").ToString()
            ' When DEFAULT_REVIEW is null, the field keeps its previous value, which is 0 on a new
            ' instance; the visit-days input then shows that value.
            If Not IsDBNull(DInfo.Rows(0)("DEFAULT_REVIEW")) Then
                DEF_REVIEW = DInfo.Rows(0)("DEFAULT_REVIEW")
            End If

            ' One row per group name. Each becomes a panel holding a header bar with its fields
            ' below it.
            Dtable = oTable.Select_GroupName_DataEntry(TableNo)
            Dim strGrp As String
            Dim i As Integer
            ' row numbers the fields within a group and col those within the ungrouped panel. Odd
            ' numbers go to the left column and even numbers to the right.
            Dim row As Integer = 1, col As Integer = 1
            Dim dvDY As DataView
            Dim ColArray(), DATE_ColumnsArry(), TextBox_ColumnsArry(), Text_ColumnsArry(), txtBoxValueArry(), _
                FLAGS_ColumnsArry() As String

            ' Column names that get a text box, or a text area when their maximum length exceeds
            ' 40. Matching is an exact, case-sensitive comparison against the trimmed Column_name,
            ' so a name in none of the lists below gets a label but no input.
            ColArray = {"NAME", "ADDRESS1", _
            "ADDRESS2", "ADDRESS3", "ADDRESS4", _
            "ADDRESS5", "COUNTRY1", "COUNTRY2", _
            "COUNTRY3", "URL1", "URL2", "URL3", _
            "URL4", "EMAIL1", "EMAIL2", "EMAIL3", _
            "EMAIL4", "FAX1", "FAX2", "PHONE1", "PHONE2", _
            "PHONE3", "PHONE4", "MOBILE1", "MOBILE2", _
            "VERSION1", "VERSION2", "VERSION3", _
            "VERSION4", "VERSION5", "STATUS1", "STATUS2", _
            "STATUS3", "STATUS4", "STATUS5", "NOTES1", _
            "NOTES2", "NOTES3", "NOTES4", "NOTES5", _
            "USER_ID1", "USER_ID2", "USER_ID3", "USER_ID4", _
            "USER_ID5", "USER_ID6", "USER_ID7", "USER_ID8", _
            "USER_ID9", "USER_ID10", "REF1", "REF2", _
            "REF3", "REF4", "REF5", "TIMEPERIOD", "ID"}
            ' Numeric value columns. They get a right-aligned 90-pixel input, which can trigger
            ' row calculation when a formula mentions them.
            txtBoxValueArry = {"VALUE1", "VALUE2", "VALUE3", "VALUE4", "VALUE5", _
                            "VALUE6", "VALUE7", "VALUE8", "VALUE9", "VALUE10", _
                            "VALUE11", "VALUE12", "VALUE13", "VALUE14", "VALUE15", _
                            "VALUE16", "VALUE17", "VALUE18", "VALUE19", "VALUE20", "LINE_NO"}
            ' Columns that get a date input followed by a calendar icon.
            DATE_ColumnsArry = {"DATE1", "DATE2", "DATE3", "DATE4", _
                                "DATE5", "DATE6", "DATE7", "DATE8", _
                                "DATE9", "DATE10", "SCHEDULED_START", _
                                "SCHEDULED_FINISH", "NEXT_VISIT_DATE"}
            ' Columns that get a plain text input fixed at 30 characters, whatever their stored
            ' maximum length.
            Text_ColumnsArry = {"TIME1", "TIME2", "TIME3", "TIME4", "TIME5"}
            ' Columns that get a check box. Unlike the other control kinds, no hidden error
            ' placeholder follows it.
            FLAGS_ColumnsArry = {"FLAGS1", "FLAGS2", "FLAGS3", "FLAGS4", "FLAGS5", "FLAGS6", "FLAGS7", "FLAGS8", "FLAGS9", "FLAG10", "DONE_MARKER"}

            ' Container for every panel. The panels inside it are absolutely positioned, so their
            ' top offsets alone decide the vertical order.
            writer.AddAttribute("ID", "MainDiv")
            writer.AddAttribute("style", "width:760px;position:absolute;top:0px;")
            writer.AddAttribute("cellpadding", "0")
            writer.AddAttribute("cellspacing", "0")
            writer.RenderBeginTag(HtmlTextWriterTag.Div)

            If Dtable.Rows.Count > 0 Then
                For j As Integer = 0 To Dtable.Rows.Count - 1

                    strGrp = Dtable.Rows(j)("Group_Name").ToString()
                    ' Group panel. The header bar inside it receives the running top offset, and
                    ' both tags stay open until after the group's fields.
                    writer.AddAttribute("ID", "GroupPanelDiv" & ra.Next)
                    writer.AddAttribute("style", "width:780px;position:absolute;")
                    writer.AddAttribute("cellpadding", "0")
                    writer.AddAttribute("cellspacing", "0")
                    writer.RenderBeginTag(HtmlTextWriterTag.Div)

                    ' The header bar is not closed before the fields are written, so each field
                    ' div is nested in it and positioned against the bar's top-left corner. The
                    ' two RenderEndTag calls after the field loop close the bar and then the
                    ' panel.
                    writer.AddAttribute("style", "top:" & PnlDiv_Height & "px;height:25px;width:780px;background-color:#d1e6cc;border:1px solid black;position:absolute;left:0px;")
                    writer.AddAttribute("Class", "gBoldBlackText")
                    writer.AddAttribute("ID", "GroupDiv" & ra.Next)
                    writer.RenderBeginTag(HtmlTextWriterTag.Div)
                    writer.Write("&nbsp;" & HttpUtility.HtmlEncode(strGrp) & "")

                    ' Both columns begin below the 25-pixel header bar.
                    LDiv_Height = LDiv_Height + 25
                    RDiv_Height = RDiv_Height + 25

                    If strGrp IsNot Nothing Then

                        ' All column definitions for this group. The same table is copied and
                        ' filtered once per field below.
                        dt = oTable.Select_AllInfo_DataEntry(TableNo, strGrp)
                        For row1 As Integer = 0 To dt.Rows.Count - 1
                            dt.TableName = "bk"
                            dv = New DataView

                            ' Keeps only VALUE or DATE columns that carry a calculation. The date
                            ' and value controls search this subset to decide whether a change
                            ' should call RowCalculation.
                            dv.Table = dt.Copy
                            dv.RowFilter = "(COLUMN_NAME like '%VALUE%' OR COLUMN_NAME Like '%DATE%') AND NOT COLUMN_CALC IS NULL"
                            i = ra.Next()
                            ' Columns with a blank label are skipped, but row is still incremented
                            ' below, so a skipped row still flips the left/right alternation.
                            ' Example: if row 2 is blank, row 3 still goes left and nothing
                            ' appears on the right for row 2.
                            If Not dt.Rows(row1)("column_label").ToString().Trim() = "" Then
                                ' Column_MaxLen must hold a number: a null value becomes an empty
                                ' string, which does not convert to Integer.
                                Col_Maxlen = dt.Rows(row1)("Column_MaxLen").ToString()
                                Col_Name = dt.Rows(row1)("Column_name").ToString().Trim
                                Valid_Format = dt.Rows(row1)("Valid_Format").ToString
                                Col_Mandatory = dt.Rows(row1)("Column_Mandatory").ToString()
                                Col_Calc = dt.Rows(row1)("Column_Calc").ToString()
                                Link_Col = dt.Rows(row1)("Link_Column").ToString()
                                Valid_Column = dt.Rows(row1)("Valid_Column").ToString()
                                Valid_Display = dt.Rows(row1)("valid_Display").ToString()
                                validationList = dt.Rows(row1)("Validation_List").ToString()
                                If Col_Calc <> "" Or Link_Col <> "" Then
                                    ProtectedPrompts = True
                                Else
                                    ProtectedPrompts = False
                                End If
                                validTable = dt.Rows(row1)("VALID_TABLE").ToString()
                                ' A missing validation table becomes 0, and the later
                                ' greater-than-zero test then sends the column to the other
                                ' control kinds.
                                If validTable = "" Then
                                    validTable = 0
                                End If
                                ' Odd rows sit at left 0 and even rows at left 390, each 3 pixels
                                ' below its column's current height. Example: the first field of a
                                ' group is row 1, so it goes left at top 25 + 3 = 28; a text box
                                ' there raises the left height to 55.
                                If row Mod 2 <> 0 Then
                                    writer.AddAttribute("style", "position:absolute;left:0px;top:" & LDiv_Height + 3 & "px;width:390px;")
                                Else
                                    writer.AddAttribute("style", "position:absolute;left:390px;top:" & RDiv_Height + 3 & "px;width:390px;")
                                End If
                                writer.AddAttribute("Class", "gBoldBlackText")
                                writer.AddAttribute("Id", "Div" & ra.Next)
                                writer.RenderBeginTag(HtmlTextWriterTag.Div)
                                ' Label cell, 130 pixels wide and right aligned. The label is
                                ' HTML-encoded, and hovering it calls the client Closeit function.
                                writer.AddAttribute("style", "vertical-align:top;width:130px;float:left;text-align:right;")
                                writer.AddAttribute("Id", "Div" & ra.Next)
                                writer.AddAttribute("onmouseover", "javascript:Closeit();")
                                writer.RenderBeginTag(HtmlTextWriterTag.Div)
                                writer.Write("" & HttpUtility.HtmlEncode(dt.Rows(row1)("column_label").ToString()) & "&nbsp;")
                                writer.RenderEndTag()
                                ' Control cell. The chosen Ctrl function writes into it, and the
                                ' two RenderEndTag calls after the branch close it and then the
                                ' field div.
                                writer.AddAttribute("style", "width:256px;float:right;")
                                writer.AddAttribute("Id", "Div" & ra.Next)
                                ' The control is chosen in priority order: a validation table
                                ' gives a lookup dropdown; otherwise a validation list gives a
                                ' fixed dropdown; otherwise the column name picks a control from
                                ' the arrays above.
                                writer.RenderBeginTag(HtmlTextWriterTag.Div)

                                '' Check if the dropdown list contains the
                                '' validation table!!

                                If validTable > 0 Then
                                    ' Rows(0) is read directly, so this expects the validation
                                    ' table number to have its own definition row. The string
                                    ' validTable converts to a number for the test above.
                                    TblTpriod = oTable.Select_Column_MMTableDef(CInt(validTable))
                                    vTimePeriod = TblTpriod.Rows(0)("TIME_PERIOD").ToString()
                                    ' The lookup query takes the value column first and then the
                                    ' display columns. Example: Valid_Column CODE with
                                    ' Valid_Display NAME,REGION gives CODE,NAME,REGION, sorted by
                                    ' NAME.
                                    ColString = Valid_Column

                                    If (Valid_Display <> "") Then
                                        Dim cols() As String = Valid_Display.Split(",")
                                        orderby = cols(0)
                                        ColString = ColString & "," & Valid_Display
                                    End If
                                    ' The lookup is selected with both this table's time period
                                    ' and the lookup table's own time period. The first result
                                    ' column becomes each option's value.
                                    dtLookup = oTable.LOOKUP_LIST("Q1-2005", TPeriod, vTimePeriod, CInt(validTable), ColString, orderby)

                                    ' Returns the same writer, so the hidden error placeholder
                                    ' below is written directly after the select.
                                    CtrlType = CtrlDropDownLookUp(writer, ProtectedPrompts, dtLookup, row, Col_Name)

                                    ' Hidden placeholder whose id is ErrImgDiv followed by the
                                    ' column name, for example ErrImgDivVALUE1. The same pattern
                                    ' follows every control kind except the check box.
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()
                                ElseIf validationList <> "" Then
                                    CtrlType = CtrlDropDown(writer, ProtectedPrompts, validationList, row, Col_Name)
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()
                                Else
                                    ' Check boxes are sized with a fixed 5 and raise the column
                                    ' height by 30.
                                    For index As Integer = 0 To FLAGS_ColumnsArry.Length - 1
                                        If Col_Name = FLAGS_ColumnsArry(index) Then
                                            CtrlType = CtrlCheckBox(writer, ProtectedPrompts, 5, row, Col_Name)
                                        End If
                                    Next

                                    For index As Integer = 0 To DATE_ColumnsArry.Length - 1
                                        If Col_Name = DATE_ColumnsArry(index) Then
                                            ' Without a stored format, the calendar uses
                                            ' DD/MM/YYYY. The format is placed verbatim into the
                                            ' displayCalendar call.
                                            If Valid_Format = "" Then
                                                Valid_Format = "DD/MM/YYYY"
                                            End If
                                            i = ra.Next()
                                            ' Writes the date input. The icon below reuses the
                                            ' random number i, so its id is daysOfMonthPos
                                            ' followed by i and its name is daysOfMonth followed
                                            ' by i.
                                            CtrlType = CtrlDateTextBox(writer, ProtectedPrompts, 30, row, Col_Name, dv.ToTable)
                                            ' On click, the icon passes the input to
                                            ' displayCalendar, looked up by name on the form named
                                            ' aspnetForm, along with the format and the icon
                                            ' itself.
                                            CtrlType.AddAttribute("onclick", "javascript:displayCalendar(document.aspnetForm." & Col_Name & ",'" & Valid_Format & "',this)")
                                            CtrlType.AddAttribute("id", "daysOfMonthPos" & i)
                                            CtrlType.AddAttribute("border", "0")
                                            CtrlType.AddAttribute("align", "absmiddle")
                                            CtrlType.AddAttribute("value", "Cal")
                                            CtrlType.AddAttribute("alt", "click to select a date")
                                            CtrlType.AddAttribute("src", "../images/calendar_icon.gif")
                                            ' A protected date column gets both its input and its
                                            ' calendar icon disabled.
                                            If ProtectedPrompts Then
                                                CtrlType.AddAttribute("disabled", "true")
                                            End If
                                            CtrlType.AddAttribute("width", "16")
                                            CtrlType.AddAttribute("height", "16")
                                            CtrlType.AddAttribute("Style", "cursor: hand")
                                            CtrlType.AddAttribute("name", "daysOfMonth" & i)
                                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Img)
                                            CtrlType.RenderEndTag()
                                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                            CtrlType.RenderEndTag()
                                        End If
                                    Next

                                    'text box case 

                                    For index As Integer = 0 To Text_ColumnsArry.Length - 1
                                        If Col_Name = Text_ColumnsArry(index) Then
                                            CtrlType = CtrlTextBox(writer, ProtectedPrompts, Col_Name, 30, row, ra.next)
                                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                            CtrlType.RenderEndTag()
                                        End If
                                    Next
                                    ' The visit-days control takes this table's time period and
                                    ' default review value from the definition row, rather than
                                    ' from the column row.
                                    If Col_Name = "VISIT_FREQ_DAYS" Then
                                        CtrlType = CtrlVisitDays(writer, ProtectedPrompts, Col_Name, row, TPeriod, DEF_REVIEW)
                                        CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                        CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                        CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                        CtrlType.RenderEndTag()
                                    End If
                                    For index As Integer = 0 To txtBoxValueArry.Length - 1
                                        If Col_Name = txtBoxValueArry(index) Then

                                            ' Value inputs are sized from the fixed 10 rather than
                                            ' Col_Maxlen, which gives 90 pixels, while their
                                            ' maxlength still follows Col_Maxlen.
                                            CtrlType = CtrlTextBoxForValue(writer, ProtectedPrompts, Col_Name, Col_Maxlen, 10, row, dv.ToTable())
                                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                            CtrlType.RenderEndTag()
                                        End If
                                    Next
                                    For index As Integer = 0 To ColArray.Length - 1
                                        If Col_Name = ColArray(index) Then
                                            ' More than 40 characters gives a 60-pixel-high text
                                            ' area that adds 70 to its column. Otherwise a text
                                            ' box is drawn at 7 pixels per character. Example:
                                            ' length 30 gives a 210-pixel box and adds 30.
                                            If Col_Maxlen > 40 Then
                                                CtrlType = CtrlTextArea(writer, ProtectedPrompts, Col_Name, Col_Maxlen, row, ra.Next)
                                                CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                                CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                                CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                                CtrlType.RenderEndTag()
                                            Else
                                                CtrlType = CtrlTextBox(writer, ProtectedPrompts, Col_Name, Col_Maxlen, row, ra.Next)
                                                CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                                CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                                CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                                CtrlType.RenderEndTag()
                                            End If

                                        End If
                                    Next
                                End If
                                writer.RenderEndTag()
                                writer.RenderEndTag()

                            End If
                            row = row + 1
                        Next
                    End If

                    ' Closes the header bar and then the group panel, in the reverse of the order
                    ' they were opened.
                    writer.RenderEndTag()
                    writer.RenderEndTag()
                    ' The next panel starts below the taller column. Example: starting at offset 0
                    ' with a left height of 115 and a right height of 85, the next offset becomes
                    ' 0 + 115 + 3 = 118.
                    If LDiv_Height > RDiv_Height Then
                        PnlDiv_Height = PnlDiv_Height + LDiv_Height + 3
                    Else
                        PnlDiv_Height = PnlDiv_Height + RDiv_Height + 3
                    End If
                    ' The counters restart for each group, so every group's first field is on the
                    ' left again, 28 pixels from the bar's top.
                    row = 1
                    LDiv_Height = 0
                    RDiv_Height = 0
                Next
            End If
            ' Columns of the table that belong to no layout group. They are drawn in one final
            ' panel whose header bar is empty.
            DTforCol = oTable.Select_ColInfo_Not_In_MmtableLayout(TableNo)
            If DTforCol.Rows.Count > 0 Then
                DTforCol.TableName = "bk"
                dvDY = New DataView
                dvDY.Table = DTforCol.Copy
                ' Same calculation filter as in the grouped panels, built once here for the whole
                ' ungrouped set.
                dvDY.RowFilter = "(COLUMN_NAME like '%VALUE%' OR COLUMN_NAME Like '%DATE%') AND NOT COLUMN_CALC IS NULL"
                i = ra.Next()
                writer.AddAttribute("ID", "GroupPnlDiv" & ra.Next)
                ' Unlike the grouped panels, the running offset is set on the panel itself, and
                ' its header bar sits at top 0 inside it.
                writer.AddAttribute("style", "top:" & PnlDiv_Height & "px;width:780px;position:absolute;")
                writer.AddAttribute("cellpadding", "0")
                writer.AddAttribute("cellspacing", "0")
                writer.RenderBeginTag(HtmlTextWriterTag.Div)
                '--------------------------------------------------------------------
                writer.AddAttribute("style", "top:0px;height:25px;width:780px;background-color:#d1e6cc;position:absolute;border:solid 1px black;")
                writer.AddAttribute("Class", "gBoldBlackText")
                writer.RenderBeginTag(HtmlTextWriterTag.Div)
                writer.Write("")
                ' Both heights were reset after the last group, so the columns start at 25 here as
                ' well.
                LDiv_Height = LDiv_Height + 25
                RDiv_Height = RDiv_Height + 25
                '-----------------------------------------------------------------------
                For i1 As Integer = 0 To DTforCol.Rows.Count - 1
                    i = ra.Next()
                    ' Blank labels are skipped. Unlike row in the grouped loop, col advances only
                    ' for drawn fields, so the alternation here counts visible fields only.
                    If Not DTforCol.Rows(i1)("column_label").ToString().Trim() = "" Then
                        Col_Calc1 = DTforCol.Rows(i1)("Column_Calc").ToString()
                        Link_Col1 = DTforCol.Rows(i1)("Link_Column").ToString()
                        If Col_Calc1 <> "" Or Link_Col1 <> "" Then
                            ProtectedPrompts1 = True
                        Else
                            ProtectedPrompts1 = False
                        End If
                        ' The same numeric requirement on Column_MaxLen applies here as in the
                        ' grouped loop.
                        Col_Maxlen1 = DTforCol.Rows(i1)("Column_MaxLen").ToString()
                        Col_Name1 = DTforCol.Rows(i1)("Column_name").ToString().Trim
                        Valid_Format1 = DTforCol.Rows(i1)("Valid_Format").ToString
                        validationList1 = DTforCol.Rows(i1)("Validation_List").ToString()
                        Valid_Column1 = DTforCol.Rows(i1)("Valid_Column").ToString()
                        Valid_Display1 = DTforCol.Rows(i1)("valid_Display").ToString()
                        validTable1 = DTforCol.Rows(i1)("VALID_TABLE").ToString()
                        If validTable1 = "" Then
                            validTable1 = 0
                        End If
                        ' Same two-column placement as in the grouped panels, driven by col.
                        If col Mod 2 <> 0 Then
                            writer.AddAttribute("style", "position:absolute;left:0px;top:" & LDiv_Height + 3 & "px;width:390px;")
                        Else
                            writer.AddAttribute("style", "position:absolute;left:390px;top:" & RDiv_Height + 3 & "px;width:390px;")
                        End If
                        writer.AddAttribute("Id", "Div" & ra.Next)
                        writer.AddAttribute("Class", "gBoldBlackText")
                        writer.RenderBeginTag(HtmlTextWriterTag.Div)
                        ' This label cell has no id, unlike the label cells of the grouped panels.
                        writer.AddAttribute("style", "vertical-align:top;width:130px;float:left; text-align:right;")
                        writer.AddAttribute("onmouseover", "javascript:Closeit();")
                        writer.RenderBeginTag(HtmlTextWriterTag.Div)
                        writer.Write("" & HttpUtility.HtmlEncode(DTforCol.Rows(i1)("column_label").ToString()) & "&nbsp;")
                        writer.RenderEndTag()
                        writer.AddAttribute("Id", "Div" & ra.Next)
                        writer.AddAttribute("style", "width:256px;float:right;vertical-align :middle;")
                        writer.RenderBeginTag(HtmlTextWriterTag.Div)
                        '' Check if the dropdown list contains the
                        '' validation table!!

                        If validTable1 > 0 Then
                            ' Same lookup path as in the grouped panels, using the fields ending
                            ' in 1.
                            TblTpriod1 = oTable.Select_Column_MMTableDef(CInt(validTable1))
                            vTimePeriod1 = TblTpriod1.Rows(0)("TIME_PERIOD").ToString()
                            ColString1 = Valid_Column1

                            If (Valid_Display1 <> "") Then
                                Dim cols1() As String = Valid_Display1.Split(",")
                                ' Like orderby, this field keeps its last value when a later
                                ' lookup column has no display list.
                                orderby1 = cols1(0)
                                ColString1 = ColString1 & "," & Valid_Display1
                            End If
                            ' Queried with this table's time period and the lookup table's time
                            ' period, exactly as in the grouped loop.
                            dtLookup1 = oTable.LOOKUP_LIST("Q1-2005", TPeriod, vTimePeriod1, CInt(validTable1), ColString1, orderby1)

                            CtrlType = CtrlDropDownLookUp(writer, ProtectedPrompts1, dtLookup1, col, Col_Name1)

                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                            CtrlType.RenderEndTag()
                        ElseIf validationList1 <> "" Then
                            CtrlType = CtrlDropDown(writer, ProtectedPrompts1, validationList1, col, Col_Name1)
                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                            CtrlType.RenderEndTag()
                        Else
                            For index As Integer = 0 To FLAGS_ColumnsArry.Length - 1
                                If Col_Name1 = FLAGS_ColumnsArry(index) Then
                                    ' Check boxes in this panel follow the same sizing and get no
                                    ' error placeholder.
                                    CtrlType = CtrlCheckBox(writer, ProtectedPrompts1, 5, col, Col_Name1)
                                End If
                            Next

                            For index As Integer = 0 To DATE_ColumnsArry.Length - 1
                                If Col_Name1 = DATE_ColumnsArry(index) Then
                                    ' Defaults to DD/MM/YYYY when the column stores no format, as
                                    ' in the grouped loop.
                                    If Valid_Format1 = "" Then
                                        Valid_Format1 = "DD/MM/YYYY"
                                    End If
                                    i = ra.Next()
                                    CtrlType = CtrlDateTextBox(writer, ProtectedPrompts1, 30, col, Col_Name1, dvDY.ToTable)
                                    ' The calendar icon is wired to the input by its column name
                                    ' on the aspnetForm form.
                                    CtrlType.AddAttribute("onclick", "javascript:displayCalendar(document.aspnetForm." & Col_Name1 & ",'" & Valid_Format1 & "',this)")
                                    CtrlType.AddAttribute("id", "daysOfMonthPos" & i)
                                    CtrlType.AddAttribute("border", "0")
                                    CtrlType.AddAttribute("align", "absmiddle")
                                    CtrlType.AddAttribute("value", "Cal")
                                    CtrlType.AddAttribute("alt", "click to select a date")
                                    CtrlType.AddAttribute("src", "../images/calendar_icon.gif")
                                    If ProtectedPrompts1 Then
                                        CtrlType.AddAttribute("disabled", "true")
                                    End If
                                    CtrlType.AddAttribute("width", "16")
                                    CtrlType.AddAttribute("height", "16")
                                    CtrlType.AddAttribute("Style", "cursor: hand")
                                    CtrlType.AddAttribute("name", "daysOfMonth" & i)
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Img)
                                    CtrlType.RenderEndTag()
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()
                                End If
                            Next

                            'text box case 

                            For index As Integer = 0 To Text_ColumnsArry.Length - 1
                                If Col_Name1 = Text_ColumnsArry(index) Then
                                    ' Time columns get a 30-character text box here too.
                                    CtrlType = CtrlTextBox(writer, ProtectedPrompts1, Col_Name1, 30, col, ra.next)
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()
                                End If
                            Next
                            If Col_Name1 = "VISIT_FREQ_DAYS" Then
                                ' Visit days again use the table-level time period and default
                                ' review value.
                                CtrlType = CtrlVisitDays(writer, ProtectedPrompts1, Col_Name1, col, TPeriod, DEF_REVIEW)
                                CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                CtrlType.RenderEndTag()
                            End If
                            For index As Integer = 0 To txtBoxValueArry.Length - 1
                                If Col_Name1 = txtBoxValueArry(index) Then

                                    ' Value inputs search the ungrouped calculation subset for
                                    ' formulas that mention them.
                                    CtrlType = CtrlTextBoxForValue(writer, ProtectedPrompts1, Col_Name1, Col_Maxlen1, 10, col, dvDY.ToTable())
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()
                                End If
                            Next
                            For index As Integer = 0 To ColArray.Length - 1
                                If Col_Name1 = ColArray(index) Then
                                    ' The same 40-character threshold chooses between a text area
                                    ' and a text box.
                                    If Col_Maxlen1 > 40 Then
                                        CtrlType = CtrlTextArea(writer, ProtectedPrompts1, Col_Name1, Col_Maxlen1, col, ra.next)
                                        CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                        CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                        CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                        CtrlType.RenderEndTag()
                                    Else
                                        CtrlType = CtrlTextBox(writer, ProtectedPrompts1, Col_Name1, Col_Maxlen1, col, ra.next)
                                        CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                        CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                        CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                        CtrlType.RenderEndTag()
                                    End If
                                End If
                            Next
                        End If
                        ' col advances only inside the labelled branch.
                        col = col + 1
                        writer.RenderEndTag()
                        writer.RenderEndTag()
                    End If
                Next

                ' Closes the empty header bar and then the ungrouped panel.
                writer.RenderEndTag()
                writer.RenderEndTag()
            End If
        Else
            ' Shown only when TableNo has no definition row.
            writer.AddAttribute("style", "color:#ff0000;font-family: verdana;font-size: 10px")
            writer.RenderBeginTag(HtmlTextWriterTag.Span)
            writer.Write("No Columns defninitions available for the table. !!!")
            writer.RenderEndTag()
        End If

        ' The base rendering runs after the custom markup in every case, including the error case.
        MyBase.Render(writer)
    End Sub

#Region "Controls Creation for data entring in datasheet "
    'Drop Down Box
    Public Function CtrlDropDown(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal validationlist As String, ByVal Num As Integer, ByVal ColName As String) As HtmlTextWriter
        ' Writes a select whose options come from a semicolon-separated list, and returns the
        ' writer it was given so the caller can keep writing directly after the select.
        Tabindex += 1
        ' PPrompts is compared with the string True, which converts to Boolean, so this holds
        ' exactly when PPrompts is True. The attribute is queued before the select tag opens, so
        ' it lands on the select.
        If PPrompts = "True" Then
            writer.AddAttribute("Disabled", "True")
        End If

        ' An even Num means the right column; a dropdown adds 35 pixels to that column's height.
        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 35
        Else
            LDiv_Height = LDiv_Height + 35
        End If

        ' id and name are both the bare column name, which is also the suffix of the error
        ' placeholder that follows.
        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("name", "" & ColName & "")
        writer.AddAttribute("style", "height:25px;")
        writer.AddAttribute("Class", "gDropDownList")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.RenderBeginTag(HtmlTextWriterTag.Select)

        ' A placeholder entry is prepended, so index 0 becomes an option with an empty value.
        ' Example: High;Low gives options -Select- (empty value), High and Low. Doubled or
        ' trailing semicolons produce options with empty text.
        validationlist = "-Select-;" & validationlist
        Dim items() As String = validationlist.Split(";")
        For y As Integer = 0 To items.Length - 1
            If y = 0 Then
                writer.AddAttribute("value", "")
            Else
                writer.AddAttribute("value", "" & items(y) & "")
            End If

            writer.RenderBeginTag(HtmlTextWriterTag.Option)
            writer.Write("" & HttpUtility.HtmlEncode(items(y)) & "")
            writer.RenderEndTag()
        Next
        writer.RenderEndTag()
        Return writer
    End Function
    Public Function CtrlDropDownLookUp(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal LookUpDT As DataTable, ByVal Num As Integer, ByVal ColName As String) As HtmlTextWriter
        ' Writes a select filled from a lookup table, starting with an empty-valued ---Select---
        ' option. Like the other Ctrl functions, it returns the writer it received.
        Dim str As String = ""
        Tabindex += 1
        If PPrompts = "True" Then
            writer.AddAttribute("Disabled", "True")
        End If
        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 35
        Else
            LDiv_Height = LDiv_Height + 35
        End If
        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("name", "" & ColName & "")
        Dim width As Integer
        ' The width grows with the number of lookup columns: 1 gives 100, 2 gives 200, 3 gives
        ' 270, and 4 or more give 300 pixels.
        Select Case (LookUpDT.Columns.Count)
            Case 1
                width = 100
            Case 2
                width = 200
            Case 3
                width = 270
            Case 4
                width = 300
            Case Else
                width = 300
        End Select


        writer.AddAttribute("style", "height:25px;width:" & width & "px;")
        writer.AddAttribute("Class", "gDropDownList")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.RenderBeginTag(HtmlTextWriterTag.Select)
        ' An empty value on the first option lets the field be left unchosen.
        writer.AddAttribute("value", "")
        writer.RenderBeginTag(HtmlTextWriterTag.Option)
        writer.Write("---Select---")
        writer.RenderEndTag()
        ' Column 0 is the option value; columns 1 onward, joined by "     |     ", form the
        ' visible text. Example: ("7","North","East") gives value 7 and text "North     |
        ' East". With a single column the text is the value.
        For y As Integer = 0 To LookUpDT.Rows.Count - 1
            writer.AddAttribute("value", "" & LookUpDT.Rows(y)(0).ToString() & "")
            writer.RenderBeginTag(HtmlTextWriterTag.Option)
            str = LookUpDT.Rows(y)(0).ToString()
            For z As Integer = 1 To LookUpDT.Columns.Count - 1

                If z = 1 Then
                    str = LookUpDT.Rows(y)(z).ToString()
                Else
                    str = str & "     |     " & LookUpDT.Rows(y)(z).ToString()
                End If

            Next
            writer.Write("" & HttpUtility.HtmlEncode(str) & "")
            writer.RenderEndTag()

        Next
        writer.RenderEndTag()
        Return writer
    End Function
    'Text Area
    Public Function CtrlTextArea(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal ColName As String, ByVal Col_Maxlen As String, ByVal Num As Integer, ByVal random As Integer) As HtmlTextWriter
        ' Writes an empty five-row text area 60 pixels high, which adds 70 to its column so the
        ' next field clears it.
        Tabindex += 1
        If PPrompts = "True" Then
            writer.AddAttribute("Disabled", "True")
        End If

        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 70
        Else
            LDiv_Height = LDiv_Height + 70
        End If

        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("name", "" & ColName & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("onfocus", "this.style.background='#E0FFFF';")
        writer.AddAttribute("style", "height:60px;")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        ' The limit comes from the column definition.
        writer.AddAttribute("maxlength", "" & Col_Maxlen & "")
        writer.AddAttribute("rows", "5")
        ' On blur, the background resets to white and the client function txtValid receives the
        ' column name and the element.
        writer.AddAttribute("onblur", "this.style.background='#ffffff';javascript:txtValid('" & ColName & "',this);")
        writer.RenderBeginTag(HtmlTextWriterTag.Textarea)
        writer.RenderEndTag()
        Return writer
    End Function

    'Regular Text Box
    Public Function CtrlTextBox(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal ColName As String, ByVal Col_Maxlen As String, ByVal Num As Integer, ByVal random As Integer) As HtmlTextWriter
        ' Writes a single-line input at 7 pixels per allowed character, which adds 30 to its
        ' column's height.
        Tabindex += 1
        If PPrompts = "True" Then
            writer.AddAttribute("Disabled", "True")
        End If
        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 30
        Else
            LDiv_Height = LDiv_Height + 30
        End If

        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("name", "" & ColName & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("onfocus", "this.style.background='#E0FFFF';")
        writer.AddAttribute("maxlength", "" & Col_Maxlen & "")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        ' Col_Maxlen arrives as a String and converts for the multiplication. Example: 50 gives
        ' 350 pixels.
        writer.AddAttribute("style", "width:" & Col_Maxlen * 7 & "px;height:15px;")
        writer.AddAttribute("Class", "gTextField")
        ' When the key is Enter (code 13), the handler replaces the key code with the code of a
        ' single-quote character and returns it; other keys pass through unchanged.
        writer.AddAttribute("onkeydown", "if(event.keyCode == 13 || event.which == 13){return event.keyCode = '\''.charCodeAt();}")
        ' On blur, the client OnMouseOutStyle runs first, then txtValid with the column name.
        writer.AddAttribute("onblur", "OnMouseOutStyle(this);javascript:txtValid('" & ColName & "',this);")
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()
        Return writer
    End Function

    'Date Textbox
    Public Function CtrlDateTextBox(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal Col_Maxlen As String, _
                                    ByVal Num As Integer, ByVal Col_Name As String, _
                                    ByVal Col_Calculation As DataTable) As HtmlTextWriter
        ' Writes a date input that calls showDates on change and adds 30 to its column's height.
        Tabindex += 1

        If PPrompts = "True" Then
            writer.AddAttribute("Disabled", "True")
        End If
        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 30
        Else
            LDiv_Height = LDiv_Height + 30
        End If
        writer.AddAttribute("onChange", "javascript:showDates(this);")
        writer.AddAttribute("onblur", "OnMouseOutStyle(this);javascript:txtValid('" & Col_Name & "',this);")
        writer.AddAttribute("id", "" & Col_Name & "")
        writer.AddAttribute("name", "" & Col_Name & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("onfocus", "this.style.background='#E0FFFF';")
        Dim str As String
        Dim index As Integer
        ' Scans each calculation formula in the filtered subset for the column name. IndexOf is a
        ' plain substring test, so a formula naming DATE10 also matches DATE1. Each matching row
        ' adds a further onChange attribute, calling RowCalculation, after the showDates one.
        For y As Integer = 0 To Col_Calculation.Rows.Count - 1
            If Not Col_Calculation.Rows(y)("COLUMN_CALC").ToString() = "" Then
                str = Col_Calculation.Rows(y)("COLUMN_CALC").ToString()
                index = str.IndexOf(Col_Name)
                If index <> -1 Then
                    writer.AddAttribute("onChange", "javascript:RowCalculation('" & Col_Name & "',this.value);")
                End If
            End If

        Next

        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.AddAttribute("maxlength", "" & Col_Maxlen & "")
        ' The callers pass 30, which gives 210 pixels.
        writer.AddAttribute("style", "width:" & Col_Maxlen * 7 & "px;height:15px;")
        writer.AddAttribute("Class", "gTextField")
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()
        Return writer
    End Function

    'checkbox 
    Public Function CtrlCheckBox(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal Col_Maxlen As String, ByVal Num As Integer, ByVal Col_Name As String) As HtmlTextWriter
        ' Writes a check box input and adds 30 to its column's height. Col_Maxlen only sets the
        ' width, at 4 pixels per unit, so the caller's 5 gives 20 pixels.
        Tabindex += 1
        If PPrompts = "True" Then
            writer.AddAttribute("Disabled", "True")
        End If
        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 30
        Else
            LDiv_Height = LDiv_Height + 30
        End If

        writer.AddAttribute("id", "" & Col_Name & "")
        writer.AddAttribute("name", "" & Col_Name & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("onfocus", "this.style.background='#E0FFFF';")
        writer.AddAttribute("onblur", "OnMouseOutStyle(this);")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.AddAttribute("style", "width:" & Col_Maxlen * 4 & "px;height:20px;")
        writer.AddAttribute("Class", "gTextField")
        writer.AddAttribute("Type", "checkbox")
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()
        Return writer
    End Function

    ' text box Values
    Public Function CtrlTextBoxForValue(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, _
                                        ByVal ColName As String, ByVal Col_Maxlen As String, _
                                        ByVal txtboxwidth As String, ByVal Num As Integer, _
                                        ByVal Col_Calculation As DataTable) As HtmlTextWriter

        ' Writes a right-aligned numeric input whose width is txtboxwidth times 9 pixels and whose
        ' maxlength follows the column, and adds 30 to its column's height.
        Tabindex += 1
        If PPrompts = "True" Then
            writer.AddAttribute("Disabled", "True")
        End If
        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 30
        Else
            LDiv_Height = LDiv_Height + 30
        End If

        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("name", "" & ColName & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("onfocus", "this.style.background='#E0FFFF';")
        Dim str As String
        Dim index As Integer
        ' LINE_NO never gets a RowCalculation handler. Other value columns get one for each
        ' formula whose text contains the column name, using the same substring matching as the
        ' date input.
        If Not ColName = "LINE_NO" Then
            For y As Integer = 0 To Col_Calculation.Rows.Count - 1
                If Not Col_Calculation.Rows(y)("COLUMN_CALC").ToString() = "" Then
                    str = Col_Calculation.Rows(y)("COLUMN_CALC").ToString()
                    index = str.IndexOf(ColName)
                    If index <> -1 Then
                        writer.AddAttribute("onChange", "javascript:RowCalculation('" & ColName & "',this.value);")
                    End If
                End If

            Next
        End If
        writer.AddAttribute("maxlength", "" & Col_Maxlen & "")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        ' The callers pass 10, which gives 90 pixels.
        writer.AddAttribute("style", "width:" & txtboxwidth * 9 & "px;height:15px;text-align:right;")
        writer.AddAttribute("Class", "gTextField")
        ' Same Enter-key handling as the plain text box.
        writer.AddAttribute("onkeydown", "if(event.keyCode == 13 || event.which == 13){return event.keyCode = '\''.charCodeAt();}")
        writer.AddAttribute("onblur", "OnMouseOutStyle(this);javascript:txtValid('" & ColName & "',this);")
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()
        Return writer
    End Function
    'data entered textbox
    Public Function CtrlVisitDays(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal Col_Name As String, _
            ByVal Num As Integer, ByVal timeperiod As String, ByVal DefReview As Integer) As HtmlTextWriter
        ' Writes a decrement button, a three-character input and an increment button, and adds 20
        ' to its column's height. The buttons use the fixed ids btnless and btngreater, while the
        ' input uses the column name.
        Tabindex += 1
        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 20
        Else
            LDiv_Height = LDiv_Height + 20
        End If
        writer.AddAttribute("id", "btnless")
        writer.AddAttribute("name", "btnless")
        writer.AddAttribute("Type", "button")

        If timeperiod.Trim() <> "I" Or PPrompts = "True" Then
            writer.AddAttribute("disabled", "true")
        End If
        writer.AddAttribute("style", "width:20px;height:18px;vertical-align:top;")
        writer.AddAttribute("Class", "gButton")
        ' The buttons call the client functions SubstractValue and AddValue; only the input in the
        ' middle carries a tab index.
        writer.AddAttribute("onclick", "javascript:SubstractValue();")
        writer.RenderBeginTag(HtmlTextWriterTag.Button)
        writer.Write("<")
        writer.RenderEndTag()

        writer.AddAttribute("id", "" & Col_Name & "")
        writer.AddAttribute("name", "" & Col_Name & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("onfocus", "this.style.background='#E0FFFF';")
        writer.AddAttribute("onblur", "OnMouseOutStyle(this);")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.AddAttribute("maxlength", "3")
        If timeperiod.Trim() <> "I" Or PPrompts = "True" Then
            writer.AddAttribute("disabled", "true")
        End If
        writer.AddAttribute("style", "width:20px;height:15px;")
        writer.AddAttribute("Class", "gTextField")
        ' ValidateVisitdays runs on the client whenever the value changes. The starting value is
        ' the table's DEFAULT_REVIEW, or 0 when none was read.
        writer.AddAttribute("onChange", "Javascript:ValidateVisitdays(this);")
        writer.AddAttribute("value", "" & DefReview & "")
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()

        writer.AddAttribute("id", "btngreater")
        writer.AddAttribute("name", "btngreater")
        writer.AddAttribute("Type", "button")
        If timeperiod.Trim() <> "I" Or PPrompts = "True" Then
            writer.AddAttribute("disabled", "true")
        End If
        writer.AddAttribute("style", "width:20px;height:18px;vertical-align :top;")
        writer.AddAttribute("Class", "gButton")
        writer.AddAttribute("onclick", "javascript:AddValue();")
        writer.RenderBeginTag(HtmlTextWriterTag.Button)
        writer.Write(">")
        writer.RenderEndTag()
        Return writer
    End Function
#End Region

    ''' <summary>
    ''' Builds child controls before binding so the base binding sees them; here CreateChildControls
    ''' only defers to the base class.
    ''' </summary>
    Public Overrides Sub DataBind()
        CreateChildControls()
        MyBase.DataBind()
    End Sub

    ''' <summary>
    ''' No children of its own are added; all visible output comes from Render.
    ''' </summary>
    Protected Overrides Sub CreateChildControls()
        MyBase.CreateChildControls()
    End Sub

End Class
