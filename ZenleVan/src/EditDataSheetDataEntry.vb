' Renders one stored record as an editable HTML data-entry sheet of absolutely positioned divs.
' Render loads the record into a name-to-value table. It then writes a label and an input for each
' layout group, and finally for defined columns that are outside the layout, choosing the input by
' lookup table, validation list or column name. Each Ctrl function writes into the writer it is
' given and adds its control's height to the left or right running height, which sets the top of
' the next field on that side. Value columns with a down-link also get a sub-grid, whose text
' MMDATASUBGRID and getTableString build and CtrlSubGrid parses back.
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext
Imports System.Text
Imports System.Data
Imports BrateZo

''' <summary>
''' Render, the Ctrl functions and the sub-grid helpers pass state through instance fields rather
''' than return values: each Ctrl function returns the same writer it received, so CtrlType is
''' always just the page writer.
''' </summary>
Public Class EditDataSheetDataEntry
    Inherits CompositeControl

    ' Global Variable Declaration.

    Dim oTable As PseudoTables
    ''' <summary>
    ''' Created in Render next to oTable; MMDATASUBGRID reads through it, so the sub-grid helpers
    ''' depend on Render having built it first.
    ''' </summary>
    Dim oDgDe As Data_Grid_Data_Entry
    Dim Dtable As DataTable
    Dim oNodes As MM_Nodes.Nodes
    Dim dt As DataTable
    ''' <summary>
    ''' Fields without the 1 suffix describe the current field of a layout group; their 1-suffixed
    ''' twins describe the current field of the trailing block of unlaid-out columns. Both sets are
    ''' overwritten row by row.
    ''' </summary>
    Dim Col_Calc As String = "", Col_Calc1 As String = ""
    Dim Col_Maxlen, Col_Maxlen1 As Integer
    Dim Col_Name, Col_Name1 As String
    Dim DTforCol As DataTable
    Dim validationList As String = "", validationList1 As String = ""
    Dim CtrlType As HtmlTextWriter
    Dim dr, dr1 As IDataReader
    ''' <summary>
    ''' LDiv_Height and RDiv_Height are the running pixel heights of the left and right field
    ''' columns inside the current panel, grown by every Ctrl function. PnlDiv_Height is the top of
    ''' the next group panel and only grows during a render.
    ''' </summary>
    Dim LDiv_Height As Integer = 0, RDiv_Height As Integer = 0, PnlDiv_Height As Integer = 0
    ''' <summary>
    ''' Every Ctrl function increments before use, so the first control rendered gets tab index 2
    ''' and later ones follow render order; CtrlSubGrid and CtrlDateTextBox consume a number too.
    ''' </summary>
    Dim Tabindex As Integer = 1
    Dim Col_Mandatory, Col_Mandatory1 As String
    Dim Valid_Format, Valid_Format1 As String
    Dim DInfo As DataTable
    Dim TPeriod As String
    Dim DEF_REVIEW As Integer
    Dim Col_Name_Value, Col_Name_Value1 As Object
    Dim MM_DT As DataTable
    Dim Link_Col As String = "", link_Col1 As String = ""
    ''' <summary>
    ''' True when the current field has a calculation, a link column or a disabling node check; the
    ''' Ctrl functions then emit a disabled attribute.
    ''' </summary>
    Dim ProtectedPrompts As Boolean = False, ProtectedPrompts1 As Boolean = False
    Dim DataSubTab As DataTable
    Dim DisPrompt As String = "", DisPrompt1 As String = ""
    Dim Valid_Column, Valid_Display As String
    Dim Valid_Column1, Valid_Display1 As String
    Dim vTimePeriod, vTimePeriod1 As String
    Dim TblTpriod, TblTpriod1 As DataTable
    Dim ColString, ColString1 As String
    Dim dtLookup, dtLookup1 As DataTable
    Dim validTable, validTable1 As String
    Dim Down_link, Down_link1 As String
    Dim DTSubgrid As DataTable
    Dim strSubGrid As String
    ''' <summary>
    ''' Set by MMDATASUBGRID to the child table number of the latest sub-grid; CtrlSubGrid writes it
    ''' as the first part of each editable cell's ID.
    ''' </summary>
    Public SubTableNo As String
    Public TblCount As Integer = 0


    ' Control Properties Declaration.

    <System.ComponentModel.Description("This gives TableNo for we making whole control"), System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(0)> _
Public Property TableNo() As Integer
        Get
            ' Kept in ViewState so the value assigned by the page survives postbacks; every
            ' PseudoTables query in Render is keyed by it.
            Return ViewState("tblno")
        End Get
        Set(ByVal Value As Integer)
            ViewState("tblno") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(""), System.ComponentModel.Description("This gives TIMEPERIOD for we making whole control")> _
    Public Property TIMEPERIOD() As String
        Get
            Return ViewState("tperiod")
        End Get
        Set(ByVal Value As String)
            ViewState("tperiod") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(""), System.ComponentModel.Description("This gives ID for we making whole control")> _
 Public Property MMDATA_ID() As String
        Get
            Return ViewState("id1")
        End Get
        Set(ByVal Value As String)
            ViewState("id1") = Value
        End Set
    End Property

    <System.ComponentModel.Description("This gives NODE_NO for we making whole control"), System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue("")> _
Public Property NODE_NO() As Integer
        Get
            ' The stored Integer is read back through a String and converted to Integer again on
            ' return.
            Dim s As String = ViewState("N_NO")
            Return s
        End Get
        Set(ByVal Value As Integer)
            ViewState("N_NO") = Value
        End Set
    End Property

    ' Connection Properties Declaration.
    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(""), System.ComponentModel.Description("Provide here the Provider Name (Oracle OR Sql Server)"), System.ComponentModel.Category("Behaviour")> _
   Public Property Provider() As String
        Get
            ' Provider and ConnectionString are handed to both data-access objects at the very
            ' start of Render, so they must be set before the control renders.
            Return ViewState("Provider")
        End Get
        Set(ByVal Value As String)
            ViewState("Provider") = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(""), System.ComponentModel.Description("Provide here connection string to connect from database"), System.ComponentModel.Category("Behaviour")> _
  Public Property ConnectionString() As String
        Get
            Return ViewState("ConnectionString")
        End Get
        Set(ByVal Value As String)
            ViewState("ConnectionString") = Value
        End Set
    End Property

    ' Other Properties Declaration.

    <System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(""), System.ComponentModel.Description("This is javascript function that is called in textbox"), System.ComponentModel.Category("Behaviour")> _
  Public Property txtValid() As String
        Get
            Return ViewState("txtValid")
        End Get
        Set(ByVal Value As String)
            ViewState("txtValid") = Value
        End Set
    End Property

    ''' <summary>
    ''' strnodeno, strid and strTperiod are filled by getTableString and appended to the
    ''' MMDATASUBGRID result; orderby and orderby1 hold the sort column for lookup drop-downs in the
    ''' grouped and the ungrouped block.
    ''' </summary>
    Dim strnodeno, strid, strTperiod, orderby, orderby1 As String

    'Control Rendering And Other Events Declaration.

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)

        ' Declared as Object, so Next is late-bound; each call yields a fresh number that is used
        ' only to make element IDs distinct within the page.
        Dim rGen As Object = New Random
        Dim res As Integer
        ' Maps column name to the record's non-empty value. Every control reads its initial value
        ' here; a missing key means the column was empty or null, and the field then starts blank,
        ' or at 0 for value and visit-day fields.
        Dim storeVals As New Hashtable

        'Creating objects of PseudoTables and Data_Grid_Data_Entry class
        oTable = New PseudoTables(Provider, ConnectionString)
        ' Both data objects are rebuilt on every render from the current Provider and
        ' ConnectionString.
        oDgDe = New Data_Grid_Data_Entry(Provider, ConnectionString)

        ' Only the first row of the result is ever read; it is the record being edited.
        MM_DT = oTable.SEL_DATA_FROM_MMDATA(TableNo, TIMEPERIOD, MMDATA_ID)

        ' With no record row, none of the layout is drawn and the red message at the end is
        ' written instead.
        If MM_DT.Rows.Count > 0 Then

            Dim ColIdx As Integer = 0
            ' Visits columns 0 through 110, 111 in all, so the record query must return at least
            ' that many columns or the indexer throws.
            Do Until ColIdx > 110
                If MM_DT.Rows(0)(ColIdx).ToString <> "" Then

                    ' The key is just the column name; DBNull and empty strings both give "" from
                    ' ToString and are left out.
                    storeVals.Add("" & "" & MM_DT.Columns(ColIdx).ColumnName & "", MM_DT.Rows(0)(ColIdx))
                End If
                ColIdx += 1
            Loop

            ' DInfo is read at row 0 without a count check. TIME_PERIOD becomes TPeriod, the
            ' sheet's period type that LOOKUP_LIST receives and CtrlVisitDays compares with "I".
            DInfo = oTable.Select_Column_MMTableDef(TableNo)
            If Not IsDBNull(DInfo.Rows(0)("TIME_PERIOD")) Then
                TPeriod = DInfo.Rows(0)("TIME_PERIOD")
            Else
                TPeriod = ""
            End If
            ' When DEFAULT_REVIEW is null, DEF_REVIEW keeps whatever value it already had.
            If Not IsDBNull(DInfo.Rows(0)("DEFAULT_REVIEW")) Then
                DEF_REVIEW = DInfo.Rows(0)("DEFAULT_REVIEW")
            End If

            ' One row per layout group; each row becomes a panel with a shaded header and its
            ' fields below.
            Dtable = oTable.Select_GroupName_DataEntry(TableNo)
            ' icount numbers the rows of the current group and restarts at 1 for each group;
            ' rcount numbers the labelled fields of the trailing block and never restarts.
            Dim icount As Integer = 1
            Dim rcount As Integer = 1
            Dim i As Integer

            ' These arrays pick the control by exact column name, and no name appears in two
            ' arrays, so at most one of the loops below draws a control. A labelled column in none
            ' of them, other than VISIT_FREQ_DAYS, gets a label and an empty value div.
            Dim TextArray() As String = {"NAME", "ADDRESS1", "ADDRESS2", "ADDRESS3", "ADDRESS4", "ADDRESS5", "COUNTRY1", "COUNTRY2", "COUNTRY3", "URL1", "URL2", "URL3", "URL4", "EMAIL1", "EMAIL2", "EMAIL3", "EMAIL4", "FAX1", "FAX2", "PHONE1", "PHONE2", "PHONE3", "PHONE4", "MOBILE1", "MOBILE2", "VERSION1", "VERSION2", "VERSION3", "VERSION4", "VERSION5", "STATUS1", "STATUS2", "STATUS3", "STATUS4", "STATUS5", "NOTES1", "NOTES2", "NOTES3", "NOTES4", "NOTES5", "USER_ID1", "USER_ID2", "USER_ID3", "USER_ID4", "USER_ID5", "USER_ID6", "USER_ID7", "USER_ID8", "USER_ID9", "USER_ID10", "REF1", "REF2", "REF3", "REF4", "REF5", "TIMEPERIOD", "ID"}

            Dim ValueArray() As String = {"VALUE1", "VALUE2", "VALUE3", "VALUE4", "VALUE5", "VALUE6", "VALUE7", "VALUE8", "VALUE9", "VALUE10", "VALUE11", "VALUE12", "VALUE13", "VALUE14", "VALUE15", "VALUE16", "VALUE17", "VALUE18", "VALUE19", "VALUE20", "LINE_NO"}

            Dim dateArray() As String = {"DATE1", "DATE2", "DATE3", "DATE4", "DATE5", "DATE6", "DATE7", "DATE8", "DATE9", "DATE10", "SCHEDULED_START", "SCHEDULED_FINISH", "NEXT_VISIT_DATE"}

            Dim timeArray() As String = {"TIME1", "TIME2", "TIME3", "TIME4", "TIME5"}

            Dim CheckArray() As String = {"FLAGS1", "FLAGS2", "FLAGS3", "FLAGS4", "FLAGS5", "FLAGS6", "FLAGS7", "FLAGS8", "FLAGS9", "FLAG10", "DONE_MARKER"}

            ' Rendering For Grouping Table From MMCOLUMNDEF

            writer.AddAttribute("ID", "MainDiv")
            ' MainDiv wraps every panel; group panels are placed inside it by PnlDiv_Height.
            writer.AddAttribute("style", "width:760px;position:absolute;top:0px;")
            writer.AddAttribute("cellpadding", "0")
            writer.AddAttribute("cellspacing", "0")
            writer.RenderBeginTag(HtmlTextWriterTag.Div)
            If Dtable.Rows.Count > 0 Then
                For i = 0 To Dtable.Rows.Count - 1
                    Dim GrpName As String = Dtable.Rows(i)("Group_Name").ToString
                    ' Each group writes a panel div, then a header div; the fields are written
                    ' while the header is still open, so their top offsets are relative to the
                    ' header, which sits at PnlDiv_Height.
                    writer.AddAttribute("ID", "GroupPanelDiv" & rGen.Next)
                    writer.AddAttribute("style", "width:780px;position:absolute;")
                    writer.AddAttribute("cellpadding", "0")
                    writer.AddAttribute("cellspacing", "0")
                    writer.RenderBeginTag(HtmlTextWriterTag.Div)
                    writer.AddAttribute("style", "top:" & PnlDiv_Height & "px;height:25px;width:780px;background-color:#d1e6cc;border:1px solid black;position:absolute;left:0px;")
                    writer.AddAttribute("Class", "gBoldBlackText")
                    writer.AddAttribute("ID", "GroupDiv" & rGen.Next)
                    writer.RenderBeginTag(HtmlTextWriterTag.Div)
                    writer.Write("&nbsp;" & GrpName & "")
                    ' The 25px header height is reserved in both columns, so the first field on
                    ' either side lands at 25 + 3 = 28px.
                    LDiv_Height += 25
                    RDiv_Height += 25
                    If Not GrpName Is Nothing Then


                        ' The group's column definitions in query order; every row with a
                        ' non-blank label becomes one field.
                        dt = oTable.Select_AllInfo_DataEntry(TableNo, GrpName)

                        dt.TableName = "bk"

                        Dim grpD As String = ""



                        ' Holds the group's VALUE and DATE columns that carry a calculation; the
                        ' date, time and value controls scan it to decide whether to attach
                        ' RowCalculation. With no rows it stays without a table, but then the
                        ' field loop does not run and ToTable is never called.
                        Dim dvMethod As New DataView
                        If dt.Rows.Count > 0 Then
                            dvMethod.Table = dt.Copy
                            ' LIKE with % on both sides matches the text anywhere in the name, so
                            ' VALUE12 and NEXT_VISIT_DATE both qualify when COLUMN_CALC is set.
                            dvMethod.RowFilter = "(COLUMN_NAME like '%VALUE%' OR COLUMN_NAME Like '%DATE%') AND NOT COLUMN_CALC IS NULL"
                        End If

                        ' icount is incremented even for rows with a blank label, so skipped rows
                        ' still flip the left/right alternation: with row 1 blank, rows 0 and 2
                        ' (icount 1 and 3) both go on the left.
                        For j As Integer = 0 To dt.Rows.Count - 1
                            res = rGen.Next
                            If dt.Rows(j)("column_label").ToString.Trim <> "" Then
                                ' Column_MaxLen, Column_name and Column_Mandatory keep the
                                ' previous row's value when null, while Valid_Format is reset to
                                ' "".
                                If dt.Rows(j)("Column_MaxLen") IsNot DBNull.Value Then
                                    Col_Maxlen = dt.Rows(j)("Column_MaxLen").ToString
                                End If
                                If dt.Rows(j)("Column_name") IsNot DBNull.Value Then
                                    Col_Name = dt.Rows(j)("Column_name").ToString.Trim
                                End If
                                If dt.Rows(j)("Valid_Format") IsNot DBNull.Value Then
                                    Valid_Format = dt.Rows(j)("Valid_Format").ToString
                                Else
                                    Valid_Format = ""
                                End If
                                If dt.Rows(j)("Column_Mandatory") IsNot DBNull.Value Then
                                    Col_Mandatory = dt.Rows(j)("Column_Mandatory").ToString
                                End If

                                ' Reset per row so a calculation, link or disabled flag from an
                                ' earlier field does not carry into this one.
                                Col_Calc = ""
                                Link_Col = ""
                                DisPrompt = ""

                                If dt.Rows(j)("Column_Calc") IsNot DBNull.Value Then
                                    If dt.Rows(j)("Column_Calc").ToString.Length > 0 Then
                                        Col_Calc = dt.Rows(j)("Column_Calc").ToString
                                    End If
                                End If
                                If dt.Rows(j)("Link_Column") IsNot DBNull.Value Then
                                    If dt.Rows(j)("Link_Column").ToString.Length > 0 Then
                                        Link_Col = dt.Rows(j)("Link_Column").ToString
                                    End If
                                End If
                                ' Two database calls per field: the prompt is disabled when the
                                ' column's meta name exists for this table and the node check for
                                ' NODE_NO returns a positive count.
                                If oTable.EXIST_METANAME_MMCOLUMNDEF(TableNo, Col_Name) > 0 Then
                                    If oTable.TOPNODE_MMNODESTRUCTURE(Me.NODE_NO) > 0 Then
                                        DisPrompt = "disable"
                                    Else
                                        DisPrompt = ""
                                    End If
                                End If
                                ' Any one of the three reasons is enough; for example a field with
                                ' only a Link_Column value renders disabled.
                                If Col_Calc <> "" Or Link_Col <> "" Or DisPrompt <> "" Then
                                    ProtectedPrompts = True
                                Else
                                    ProtectedPrompts = False
                                End If

                                ' ToString turns DBNull into "", so these four strings are never
                                ' null.
                                Valid_Column = dt.Rows(j)("Valid_Column").ToString
                                Valid_Display = dt.Rows(j)("valid_Display").ToString
                                validationList = dt.Rows(j)("Validation_List").ToString
                                validTable = dt.Rows(j)("VALID_TABLE").ToString
                                Down_link = dt.Rows(j)("META_LINK_DOWN").ToString

                                ' An empty VALID_TABLE becomes "0" so the numeric test validTable
                                ' > 0 below compares against a number.
                                If validTable = "" Then
                                    validTable = 0
                                End If

                                ' Odd icount places the field in the left column at its running
                                ' height plus 3, even icount in the right column at left 390px;
                                ' each Ctrl function uses the same parity to grow the matching
                                ' height.
                                If icount Mod 2 <> 0 Then
                                    writer.AddAttribute("style", "position:absolute;left:0px;top:" & LDiv_Height + 3 & "px;width:390px;")
                                Else
                                    writer.AddAttribute("style", "position:absolute;left:390px;top:" & RDiv_Height + 3 & "px;width:390px;")
                                End If
                                writer.AddAttribute("Class", "gBoldBlackText")
                                writer.AddAttribute("Id", "Div" & rGen.Next)
                                writer.RenderBeginTag(HtmlTextWriterTag.Div)
                                '**** Label
                                writer.AddAttribute("style", "vertical-align:top;width:130px;float:left;text-align:right;")
                                writer.AddAttribute("Id", "Div" & rGen.Next)
                                writer.AddAttribute("onmouseover", "javascript:Closeit();")
                                writer.RenderBeginTag(HtmlTextWriterTag.Div)
                                writer.Write("" & dt.Rows(j)("column_label").ToString & "&nbsp;")
                                writer.RenderEndTag()

                                '**** LookUp Control
                                writer.AddAttribute("style", "width:256px;float:right;")
                                writer.AddAttribute("Id", "Div" & rGen.Next)
                                writer.RenderBeginTag(HtmlTextWriterTag.Div)

                                ' Selection order: a lookup table wins over a validation list,
                                ' which wins over the name-based controls in the Else branch.
                                If validTable > 0 Then

                                    ' Reads the lookup table's own period type from its table
                                    ' definition, at row 0.
                                    TblTpriod = oTable.Select_Column_MMTableDef(validTable)
                                    vTimePeriod = TblTpriod.Rows(0)("TIME_PERIOD").ToString
                                    ColString = Valid_Column
                                    ' Valid_Display is a comma list whose first entry becomes the
                                    ' sort column, and the column string is value column plus
                                    ' display columns: CODE with NAME,CITY gives CODE,NAME,CITY
                                    ' sorted by NAME. Without Valid_Display, orderby keeps the
                                    ' value from the previous lookup field.
                                    If Valid_Display <> "" Then
                                        Dim spChar As Array = Valid_Display.Split(",")
                                        Me.orderby = spChar(0)
                                        ColString = ColString & "," & Valid_Display
                                    End If

                                    If storeVals.Contains("" & "" & Col_Name & "") Then
                                        Col_Name_Value = storeVals("" & "" & Col_Name & "")
                                    Else
                                        Col_Name_Value = ""
                                    End If
                                    ' LOOKUP_LIST receives the sheet's period value, the sheet's
                                    ' period type and the lookup table's period type, besides the
                                    ' columns and sort.
                                    dtLookup = oTable.LOOKUP_LIST(TIMEPERIOD, TPeriod, vTimePeriod, validTable, ColString, orderby)

                                    ' Every input except checkboxes is followed by a div with id
                                    ' ErrImgDiv plus the column name, kept hidden by display:none.
                                    CtrlType = CtrlDropDownLookUp(writer, ProtectedPrompts, dtLookup, icount, Col_Name, Col_Name_Value)
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()


                                ElseIf validationList <> "" Then
                                    If storeVals.Contains("" & "" & Col_Name & "") Then
                                        Col_Name_Value = storeVals("" & "" & Col_Name & "")
                                    Else
                                        Col_Name_Value = ""
                                    End If
                                    CtrlType = CtrlDropDown(writer, ProtectedPrompts, validationList, icount, Col_Name, Col_Name_Value)
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()

                                Else
                                    '*****ChEckBox
                                    For k As Integer = 0 To CheckArray.Length - 1
                                        If Col_Name = CheckArray(k) Then
                                            If storeVals.Contains("" & "" & Col_Name & "") Then
                                                Col_Name_Value = storeVals("" & "" & Col_Name & "")
                                            Else
                                                Col_Name_Value = ""
                                            End If
                                            ' The literal 5 is passed in the max-length slot;
                                            ' CtrlCheckBox turns it into a 20px width.
                                            CtrlType = CtrlCheckBox(writer, ProtectedPrompts, 5, icount, Col_Name, Col_Name_Value)
                                        End If
                                    Next

                                    '*****  DateTextBox.***
                                    For k As Integer = 0 To dateArray.Length - 1
                                        If Col_Name = dateArray(k) Then
                                            If Valid_Format = "" Then
                                                ' Dates without a format fall back to DD/MM/YYYY, so
                                                ' the text box and the calendar popup use the pattern
                                                ' the sheet reads a typed date in.
                                                Valid_Format = "DD/MM/YYYY"
                                            End If
                                            If storeVals.Contains("" & "" & Col_Name & "") Then
                                                ' Date and time values are passed as strings so the
                                                ' formatting code can test them against "".
                                                Col_Name_Value = storeVals("" & "" & Col_Name & "").ToString
                                            Else
                                                Col_Name_Value = ""
                                            End If

                                            ' A fresh number keeps the calendar icon's id and name
                                            ' unique per date field.
                                            res = rGen.Next

                                            ' The text box comes first, then the calendar icon;
                                            ' its onclick calls displayCalendar with the form
                                            ' field named after the column and the same format
                                            ' string, so both use one pattern.
                                            CtrlType = CtrlDateTextBox(writer, ProtectedPrompts, 30, icount, Col_Name, Col_Name_Value, Valid_Format, dvMethod.ToTable)
                                            CtrlType.AddAttribute("onclick", "javascript:displayCalendar(document.aspnetForm." & Col_Name & ",'" & Valid_Format & "',this)")
                                            CtrlType.AddAttribute("id", ("daysOfMonthPos" & res))
                                            CtrlType.AddAttribute("border", "0")
                                            CtrlType.AddAttribute("align", "absmiddle")
                                            CtrlType.AddAttribute("value", "Cal")
                                            CtrlType.AddAttribute("alt", "click to select a date")
                                            CtrlType.AddAttribute("src", "../images/calendar_icon.gif")
                                            ' The icon is disabled together with the text box when
                                            ' the field is protected.
                                            If ProtectedPrompts = True Then
                                                CtrlType.AddAttribute("disabled", "true")
                                            End If
                                            CtrlType.AddAttribute("width", "16")
                                            CtrlType.AddAttribute("height", "16")
                                            CtrlType.AddAttribute("Style", "cursor: hand")
                                            CtrlType.AddAttribute("name", "daysOfMonth" & res)
                                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Img)
                                            CtrlType.RenderEndTag()

                                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                            CtrlType.RenderEndTag()
                                        End If
                                    Next

                                    '*****TimeTextBox.

                                    For k As Integer = 0 To timeArray.Length - 1
                                        If Col_Name = timeArray(k) Then
                                            If storeVals.Contains("" & "" & Col_Name & "") Then
                                                Col_Name_Value = storeVals("" & "" & Col_Name & "").ToString
                                            Else
                                                Col_Name_Value = ""
                                            End If

                                            ' Times get no default format; with an empty
                                            ' Valid_Format CtrlForTime shows the stored text
                                            ' unchanged.
                                            CtrlType = CtrlForTime(writer, ProtectedPrompts, Col_Name, 20, icount, Valid_Format, Col_Name_Value, dvMethod.ToTable)
                                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                            CtrlType.RenderEndTag()
                                        End If
                                    Next

                                    '**** TextBox for FormatValue and CurrencyFormat And Without Validation
                                    For k As Integer = 0 To ValueArray.Length - 1
                                        If Col_Name = ValueArray(k) Then
                                            If storeVals.Contains("" & "" & Col_Name & "") Then
                                                Col_Name_Value = storeVals("" & "" & Col_Name & "")
                                            Else
                                                ' A missing value becomes numeric 0, so
                                                ' CtrlTextBoxForValue shows "0" and skips
                                                ' formatting, which only runs for values above 0.
                                                Col_Name_Value = 0
                                            End If
                                            CtrlType = CtrlTextBoxForValue(writer, ProtectedPrompts, Col_Name, Col_Maxlen, 20, icount, Col_Name_Value, Valid_Format, dvMethod.ToTable)
                                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                            CtrlType.RenderEndTag()

                                            ' A non-empty down-link adds a sub-grid inside the
                                            ' same value div, after the hidden error div.
                                            If Down_link <> "" Then
                                                CtrlType = CtrlSubGrid(writer, Col_Name, TableNo, icount)
                                            End If
                                        End If
                                    Next

                                    ' **** Txt VISIT_FREQ_DAYS 
                                    If Col_Name.ToString = "VISIT_FREQ_DAYS" Then
                                        If storeVals.Contains("" & "" & Col_Name & "") Then
                                            Col_Name_Value = storeVals("" & "" & Col_Name & "")
                                        Else
                                            Col_Name_Value = 0
                                        End If
                                        ' TPeriod and DEF_REVIEW come from the table definition
                                        ' read at the top of Render.
                                        CtrlType = CtrlVisitDays(writer, ProtectedPrompts, Col_Name, icount, TPeriod, DEF_REVIEW, Col_Name_Value)
                                        CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                        CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                        CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                        CtrlType.RenderEndTag()
                                    End If

                                    '**** Txt Area ,TextBox and Value


                                    For k As Integer = 0 To TextArray.Length - 1
                                        If Col_Name = TextArray(k) Then
                                            If storeVals.Contains("" & "" & Col_Name & "") Then
                                                Col_Name_Value = storeVals("" & "" & Col_Name & "")
                                            Else
                                                Col_Name_Value = ""
                                            End If
                                            If Col_Maxlen > 40 Then
                                                CtrlType = CtrlTextArea(writer, ProtectedPrompts, Col_Name, Col_Maxlen, icount, rGen.Next, Col_Name_Value)
                                                CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                                CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                                CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                                CtrlType.RenderEndTag()
                                            Else
                                                CtrlType = CtrlTextBox(writer, ProtectedPrompts, Col_Name, Col_Maxlen, icount, Col_Name_Value)
                                                CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                                CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                                CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                                CtrlType.RenderEndTag()
                                            End If
                                        End If
                                    Next

                                End If 'Ifcondition for Look Up Controls
                                writer.RenderEndTag()  ' End Tag of sliding Div

                                writer.RenderEndTag()  ' End Tag of label and Controls Div
                            End If
                            icount += 1
                        Next
                    End If

                    ' Closes the group header, whose fields were nested inside it, and then the
                    ' group panel.
                    writer.RenderEndTag()
                    writer.RenderEndTag()

                    ' The next panel starts below the taller column plus 3. Example: a text box
                    ' (left, 28px, left becomes 55), a drop-down (right, 28px, right becomes 60)
                    ' and a text area (left, 58px, left becomes 125) advance PnlDiv_Height by 128.
                    If LDiv_Height > RDiv_Height Then
                        PnlDiv_Height = PnlDiv_Height + LDiv_Height + 3
                    Else
                        PnlDiv_Height = PnlDiv_Height + RDiv_Height + 3
                    End If

                    ' Counters restart so the next group's fields start at the top of its own
                    ' header again.
                    icount = 1
                    LDiv_Height = 0
                    RDiv_Height = 0

                Next
            End If

            ' Columns defined for the table but absent from the layout; they are drawn in one
            ' extra panel with a blank header, only when there are any.
            DTforCol = oTable.Select_ColInfo_Not_In_MmtableLayout(TableNo)
            If DTforCol.Rows.Count > 0 Then

                DTforCol.TableName = "bk"
                Dim dvMethod As New DataView
                dvMethod.Table = DTforCol.Copy
                dvMethod.RowFilter = "(COLUMN_NAME like '%VALUE%' OR COLUMN_NAME Like '%DATE%') AND NOT COLUMN_CALC IS NULL"

                res = rGen.Next

                ' *** Rendering  For the Controls which are not exist into MMTABLELAYOUT But Exist into MMCOLUMNDEF Tables

                writer.AddAttribute("ID", "GroupPnlDiv" & rGen.Next)
                ' This panel sits at the accumulated PnlDiv_Height, and its header at top 0 inside
                ' it. The two running heights were reset after the last group, so fields again
                ' start at 28px.
                writer.AddAttribute("style", "top:" & PnlDiv_Height & "px;width:780px;position:absolute")
                writer.AddAttribute("cellpadding", "0")
                writer.AddAttribute("cellspacing", "0")
                writer.RenderBeginTag(HtmlTextWriterTag.Div)

                writer.AddAttribute("style", "top:0px;height:25px;width:780px;background-color:#d1e6cc;position:absolute;border:solid 1px black;")
                writer.AddAttribute("Class", "gBoldBlackText")
                writer.RenderBeginTag(HtmlTextWriterTag.Div)
                writer.Write("")

                LDiv_Height += 25
                RDiv_Height += 25
                ' The same per-field steps as the group loop, using the 1-suffixed fields, rcount
                ' for the side and the ungrouped calculation view.
                For Cindex As Integer = 0 To DTforCol.Rows.Count - 1
                    res = rGen.Next
                    ' Unlike icount, rcount is incremented only inside this check, so unlabelled
                    ' rows do not change the left/right alternation here.
                    If DTforCol.Rows(Cindex)("column_label").ToString.Trim <> "" Then

                        ' Reset per row, as in the group loop, before the row's own calculation
                        ' and link are read.
                        Col_Calc1 = ""
                        link_Col1 = ""
                        DisPrompt1 = ""
                        If DTforCol.Rows(Cindex)("Column_Calc") IsNot DBNull.Value Then
                            If DTforCol.Rows(Cindex)("Column_Calc").ToString.Length > 0 Then
                                Col_Calc1 = DTforCol.Rows(Cindex)("Column_Calc").ToString
                            End If
                        End If
                        If DTforCol.Rows(Cindex)("Link_Column") IsNot DBNull.Value Then
                            If DTforCol.Rows(Cindex)("Link_Column").ToString.Length > 0 Then
                                link_Col1 = DTforCol.Rows(Cindex)("Link_Column").ToString
                            End If
                        End If

                        ' Null column attributes keep the previous row's values, except
                        ' Valid_Format1, which falls back to "".
                        If DTforCol.Rows(Cindex)("Column_MaxLen") IsNot DBNull.Value Then
                            Col_Maxlen1 = DTforCol.Rows(Cindex)("Column_MaxLen").ToString
                        End If
                        If DTforCol.Rows(Cindex)("Column_name") IsNot DBNull.Value Then
                            Col_Name1 = DTforCol.Rows(Cindex)("Column_name").ToString.Trim
                        End If
                        If DTforCol.Rows(Cindex)("Column_Mandatory") IsNot DBNull.Value Then
                            Col_Mandatory1 = DTforCol.Rows(Cindex)("Column_Mandatory").ToString
                        End If
                        If DTforCol.Rows(Cindex)("Valid_Format") IsNot DBNull.Value Then
                            Valid_Format1 = DTforCol.Rows(Cindex)("Valid_Format").ToString
                        Else
                            Valid_Format1 = ""
                        End If
                        validationList1 = DTforCol.Rows(Cindex)("Validation_List").ToString
                        Valid_Column1 = DTforCol.Rows(Cindex)("Valid_Column").ToString
                        Valid_Display1 = DTforCol.Rows(Cindex)("valid_Display").ToString
                        validTable1 = DTforCol.Rows(Cindex)("VALID_TABLE").ToString
                        Down_link1 = DTforCol.Rows(Cindex)("META_LINK_DOWN").ToString
                        ' As above, an empty VALID_TABLE becomes "0" for the numeric test.
                        If validTable1 = "" Then
                            validTable1 = 0
                        End If

                        ' The same meta-name and node check as for grouped fields, again two
                        ' queries per field.
                        If oTable.EXIST_METANAME_MMCOLUMNDEF(TableNo, Col_Name1) > 0 Then

                            If oTable.TOPNODE_MMNODESTRUCTURE(Me.NODE_NO) > 0 Then
                                DisPrompt1 = "disable"
                            Else
                                DisPrompt1 = ""
                            End If

                        End If
                        If Col_Calc1 <> "" Or link_Col1 <> "" Or DisPrompt1 <> "" Then
                            ProtectedPrompts1 = True
                        Else
                            ProtectedPrompts1 = False
                        End If

                        ' Same odd/even placement as above, driven by rcount.
                        If rcount Mod 2 <> 0 Then
                            writer.AddAttribute("style", "position:absolute;left:0px;top:" & LDiv_Height + 3 & "px;width:390px;")
                        Else
                            writer.AddAttribute("style", "position:absolute;left:390px;top:" & RDiv_Height + 3 & "px;width:390px;")
                        End If
                        writer.AddAttribute("Id", "Div" & rGen.Next)
                        writer.AddAttribute("Class", "gBoldBlackText")

                        writer.RenderBeginTag(HtmlTextWriterTag.Div)
                        writer.AddAttribute("style", "vertical-align:top;width:130px;float:left; text-align:right;")
                        writer.AddAttribute("onmouseover", "javascript:Closeit();")
                        writer.RenderBeginTag(HtmlTextWriterTag.Div)
                        writer.Write("" & DTforCol.Rows(Cindex)("column_label").ToString & "&nbsp;")

                        writer.RenderEndTag()

                        ' ******** EndLebel Control

                        writer.AddAttribute("Id", "Div" & rGen.Next)
                        writer.AddAttribute("style", "width:256px;float:right;vertical-align :middle;")
                        writer.RenderBeginTag(HtmlTextWriterTag.Div)


                        ' Same precedence as the grouped block: lookup table, then validation
                        ' list, then column name.
                        If validTable1 > 0 Then
                            TblTpriod1 = oTable.Select_Column_MMTableDef(validTable1)
                            vTimePeriod1 = TblTpriod1.Rows(0)("TIME_PERIOD").ToString
                            ColString1 = Valid_Column1
                            If Valid_Display1 <> "" Then
                                Dim spChar As Array = Valid_Display1.Split(",")
                                ' orderby1 keeps its earlier value when this field has no display
                                ' list.
                                Me.orderby1 = spChar(0)
                                ColString1 = ColString1 & "," & Valid_Display1
                            End If

                            If storeVals.Contains("" & "" & Col_Name1 & "") Then
                                Col_Name_Value1 = storeVals("" & "" & Col_Name1 & "")
                            Else
                                Col_Name_Value1 = ""
                            End If
                            ' Uses the sheet's TPeriod, read once from the table definition.
                            dtLookup1 = oTable.LOOKUP_LIST(TIMEPERIOD, TPeriod, vTimePeriod1, validTable1, ColString1, orderby1)
                            CtrlType = CtrlDropDownLookUp(writer, ProtectedPrompts1, dtLookup1, rcount, Col_Name1, Col_Name_Value1)
                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                            CtrlType.RenderEndTag()

                        ElseIf validationList1 <> "" Then
                            If storeVals.Contains("" & "" & Col_Name1 & "") Then
                                Col_Name_Value1 = storeVals("" & "" & Col_Name1 & "")
                            Else
                                Col_Name_Value1 = ""
                            End If
                            CtrlType = CtrlDropDown(writer, ProtectedPrompts1, validationList1, rcount, Col_Name1, Col_Name_Value1)
                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                            CtrlType.RenderEndTag()

                        Else

                            '*****ChEckBox
                            For k As Integer = 0 To CheckArray.Length - 1
                                If Col_Name1 = CheckArray(k) Then
                                    If storeVals.Contains("" & "" & Col_Name1 & "") Then
                                        Col_Name_Value1 = storeVals("" & "" & Col_Name1 & "")
                                    Else
                                        Col_Name_Value1 = ""
                                    End If
                                    CtrlType = CtrlCheckBox(writer, ProtectedPrompts1, 5, rcount, Col_Name1, Col_Name_Value1)
                                End If
                            Next

                            '*****DateTextBox.
                            For k As Integer = 0 To dateArray.Length - 1
                                If Col_Name1 = dateArray(k) Then
                                    If Valid_Format1 = "" Then
                                        Valid_Format1 = "DD/MM/YYYY"
                                    End If
                                    res = rGen.Next
                                    If storeVals.Contains("" & "" & Col_Name1 & "") Then
                                        Col_Name_Value1 = storeVals("" & "" & Col_Name1 & "").ToString
                                    Else
                                        Col_Name_Value1 = ""
                                    End If
                                    ' Uses the ungrouped block's calculation view, so
                                    ' RowCalculation is attached only for calculations among the
                                    ' unlaid-out columns.
                                    CtrlType = CtrlDateTextBox(writer, ProtectedPrompts1, 30, rcount, Col_Name1, Col_Name_Value1, Valid_Format1, dvMethod.ToTable)
                                    CtrlType.AddAttribute("onclick", "javascript:displayCalendar(document.aspnetForm." & Col_Name1 & ",'" & Valid_Format1 & "',this)")
                                    CtrlType.AddAttribute("id", ("daysOfMonthPos" & res))
                                    CtrlType.AddAttribute("border", "0")
                                    CtrlType.AddAttribute("align", "absmiddle")
                                    CtrlType.AddAttribute("value", "Cal")
                                    CtrlType.AddAttribute("alt", "click to select a date")
                                    CtrlType.AddAttribute("src", "../images/calendar_icon.gif")
                                    If ProtectedPrompts1 = True Then
                                        CtrlType.AddAttribute("disabled", "true")
                                    End If
                                    CtrlType.AddAttribute("width", "16")
                                    CtrlType.AddAttribute("height", "16")
                                    CtrlType.AddAttribute("Style", "cursor: hand")
                                    CtrlType.AddAttribute("name", "daysOfMonth" & res)
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Img)
                                    CtrlType.RenderEndTag()

                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()
                                End If
                            Next

                            '*****TimeTextBox.
                            For k As Integer = 0 To timeArray.Length - 1
                                If Col_Name1 = timeArray(k) Then
                                    If storeVals.Contains("" & "" & Col_Name1 & "") Then
                                        Col_Name_Value1 = storeVals("" & "" & Col_Name1 & "").ToString
                                    Else
                                        Col_Name_Value1 = ""
                                    End If
                                    ' The time field gets the raw Valid_Format1, with no default
                                    ' format.
                                    CtrlType = CtrlForTime(writer, ProtectedPrompts1, Col_Name1, 20, rcount, Valid_Format1, Col_Name_Value1, dvMethod.ToTable)
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()
                                End If
                            Next


                            ' ***** Txt VISIT_FREQ_DAYS
                            If Col_Name1.ToString = "VISIT_FREQ_DAYS" Then
                                If storeVals.Contains("" & "" & Col_Name1 & "") Then
                                    Col_Name_Value1 = storeVals("" & "" & Col_Name1 & "")
                                Else
                                    Col_Name_Value1 = 0
                                End If
                                CtrlType = CtrlVisitDays(writer, ProtectedPrompts1, Col_Name1, rcount, TPeriod, DEF_REVIEW, Col_Name_Value1)
                                CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                CtrlType.RenderEndTag()
                            End If

                            ' **** TextBox For FormatValue and CurrencyFormat And Without Validation
                            For k As Integer = 0 To ValueArray.Length - 1
                                If Col_Name1 = ValueArray(k) Then


                                    If storeVals.Contains("" & "" & Col_Name1 & "") Then
                                        Col_Name_Value1 = storeVals("" & "" & Col_Name1 & "")
                                    Else
                                        Col_Name_Value1 = 0
                                    End If

                                    ' Col_Maxlen1 only sets maxlength here; the width comes from
                                    ' the fixed 20.
                                    CtrlType = CtrlTextBoxForValue(writer, ProtectedPrompts1, Col_Name1, Col_Maxlen1, 20, rcount, Col_Name_Value1, Valid_Format1, dvMethod.ToTable)
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()

                                    ' A non-empty META_LINK_DOWN adds the sub-grid for this value
                                    ' field.
                                    If Down_link1 <> "" Then
                                        CtrlType = CtrlSubGrid(writer, Col_Name1, TableNo, rcount)
                                    End If
                                End If
                            Next


                            '**** Txt Area ,TextBox and Value

                            For k As Integer = 0 To TextArray.Length - 1
                                If Col_Name1 = TextArray(k) Then
                                    If storeVals.Contains("" & "" & Col_Name1 & "") Then
                                        Col_Name_Value1 = storeVals("" & "" & Col_Name1 & "")
                                    Else
                                        Col_Name_Value1 = ""
                                    End If

                                    ' The same 40-character split between text area and text box
                                    ' as in the group loop.
                                    If Col_Maxlen1 > 40 Then
                                        CtrlType = CtrlTextArea(writer, ProtectedPrompts1, Col_Name1, Col_Maxlen1, rcount, rGen.next, Col_Name_Value1)
                                        CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                        CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                        CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                        CtrlType.RenderEndTag()
                                    Else
                                        CtrlType = CtrlTextBox(writer, ProtectedPrompts1, Col_Name1, Col_Maxlen1, rcount, Col_Name_Value1)
                                        CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                        CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                        CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                        CtrlType.RenderEndTag()
                                    End If

                                End If
                            Next

                        End If

                        ' Counted after the controls are written, so the Ctrl calls above used
                        ' this field's own rcount for parity.
                        rcount += 1
                        writer.RenderEndTag()
                        writer.RenderEndTag()

                    End If

                Next


                ' Closes the blank header, which contains the fields, and then the ungrouped
                ' panel.
                writer.RenderEndTag()
                writer.RenderEndTag()

            End If

        Else
            ' Shown when the record query returned no row.
            writer.AddAttribute("style", "color:#ff0000;font-family: verdana;font-size: 10px")
            writer.RenderBeginTag(HtmlTextWriterTag.Span)
            writer.Write("No Columns defninitions available for the table. !!!")
            writer.RenderEndTag()
        End If

        ' Base rendering runs after the hand-written markup, so anything it writes comes after the
        ' sheet.
        MyBase.Render(writer)
    End Sub

    ' Following Function Rendering the DropDown Control.

    Function CtrlDropDown(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal validationlist As String, ByVal Num As Integer, ByVal ColName As String, ByVal ColValue As Object) As HtmlTextWriter

        ' Builds a select from a semicolon-separated validation list, prefixed with a "-Select-"
        ' option whose posted value is empty.
        Tabindex = Tabindex + 1
        If PPrompts = True Then
            writer.AddAttribute("Disabled", "True")
        End If
        ' Even Num means the right column, matching the caller's placement; a drop-down reserves
        ' 35px.
        If Num Mod 2 = 0 Then
            Me.RDiv_Height = Me.RDiv_Height + 35
        Else
            Me.LDiv_Height = Me.LDiv_Height + 35
        End If
        ' The select carries only an id equal to the column name.
        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("style", "height:25px;")
        writer.AddAttribute("Class", "gDropDownList")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.RenderBeginTag(HtmlTextWriterTag.Select)
        ' "Open;Closed" with stored value "Closed" yields options "-Select-" (value ""), "Open"
        ' and "Closed", with the last marked selected.
        validationlist = "-Select-;" & validationlist
        Dim spChar() As String = validationlist.Split(";")
        For j As Integer = 0 To spChar.Length - 1
            If j = 0 Then
                writer.AddAttribute("value", "")
            Else
                writer.AddAttribute("value", "" & spChar(j) & "")
            End If
            ' Both sides are trimmed before the comparison, so stored " Closed " still selects
            ' "Closed". An empty list item would be selected when the stored value is "".
            If spChar(j).Trim = ColValue.ToString.Trim Then
                writer.AddAttribute("selected", "true")
            End If
            writer.RenderBeginTag(HtmlTextWriterTag.Option)
            writer.WriteEncodedText("" & spChar(j) & "")
            writer.RenderEndTag()
        Next

        writer.RenderEndTag()
        Return writer

    End Function

    Function CtrlDropDownLookUp(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal LookUpDT As DataTable, ByVal Num As Integer, ByVal ColName As String, ByVal ColValue As Object) As HtmlTextWriter

        Dim ColString As String = ""
        Dim ColCount As Integer
        Dim width As Integer
        ' Builds a select from a lookup table: option values come from its first column and option
        ' text from the remaining columns.
        Tabindex = Tabindex + 1
        If PPrompts = True Then
            writer.AddAttribute("Disabled", "True")
        End If

        ' Same 35px reservation and parity rule as CtrlDropDown.
        If Num Mod 2 = 0 Then
            Me.RDiv_Height = Me.RDiv_Height + 35
        Else
            Me.LDiv_Height = Me.LDiv_Height + 35
        End If

        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")

        ' Width follows the lookup's column count: 1 gives 100px, 2 gives 200px, 3 gives 270px,
        ' and 4 or more give 300px. CODE,NAME,CITY therefore gets 270px.
        ColCount = LookUpDT.Columns.Count
        Select Case ColCount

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
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.RenderBeginTag(HtmlTextWriterTag.Select)
        ' The leading placeholder option posts an empty value.
        writer.AddAttribute("value", "")
        writer.RenderBeginTag(HtmlTextWriterTag.Option)
        writer.Write("---Select---")
        writer.RenderEndTag()
        For Ind As Integer = 0 To LookUpDT.Rows.Count - 1
            writer.AddAttribute("value", "" & LookUpDT.Rows(Ind)(0).ToString & "")
            ' The option whose first-column text equals the stored value is marked selected.
            If LookUpDT.Rows(Ind)(0).ToString = ColValue Then
                writer.AddAttribute("Selected", "true")
            End If
            writer.RenderBeginTag(HtmlTextWriterTag.Option)
            ' With one column the text is the value itself, and with two it is column 1 alone;
            ' from three columns on, the columns are joined with spaced bars, so a row A1, North,
            ' East reads "North     |     East".
            ColString = LookUpDT.Rows(Ind)(0).ToString
            For ColIndex As Integer = 1 To LookUpDT.Columns.Count - 1
                If ColIndex = 1 Then
                    ColString = LookUpDT.Rows(Ind)(ColIndex).ToString
                Else
                    ColString = ColString & "     |     " & LookUpDT.Rows(Ind)(ColIndex).ToString
                End If
            Next
            writer.WriteEncodedText("" & ColString & "")
            writer.RenderEndTag()
        Next

        writer.RenderEndTag()
        Return writer

    End Function

    ' Following Function Rendering the TextArea Control.

    Function CtrlTextArea(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal ColName As String, ByVal Col_Maxlen As String, ByVal Num As Integer, ByVal random As Integer, ByVal ColValue As Object) As HtmlTextWriter

        ' Renders a text area for long text; it reserves 70px of column height.
        Tabindex = Tabindex + 1
        If PPrompts = True Then
            writer.AddAttribute("Disabled", "True")
        End If
        If Num Mod 2 = 0 Then
            Me.RDiv_Height = Me.RDiv_Height + 70
        Else
            Me.LDiv_Height = Me.LDiv_Height + 70
        End If

        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("name", "" & ColName & "")
        writer.AddAttribute("onfocus", "this.style.background='#E0FFFF';")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("style", "height:60px;")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        ' maxlength carries the column's defined length; the stored value is written encoded as
        ' the element's content.
        writer.AddAttribute("maxlength", "" & Col_Maxlen & "")
        writer.AddAttribute("rows", "5")
        ' On blur the background is reset and the client function txtValid is called with the
        ' column name and the element.
        writer.AddAttribute("onblur", "this.style.background='#ffffff';javascript:txtValid('" & ColName & "',this);")
        writer.RenderBeginTag(HtmlTextWriterTag.Textarea)
        writer.WriteEncodedText("" & ColValue & "")
        writer.RenderEndTag()

        Return writer
    End Function

    ' Following Function Rendering the TextBox Control.

    Function CtrlTextBox(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal ColName As String, ByVal Col_Maxlen As Integer, ByVal Num As Integer, ByVal ColValue As Object) As HtmlTextWriter

        Tabindex = Tabindex + 1
        If PPrompts = True Then
            writer.AddAttribute("Disabled", "True")
        End If

        ' A text box reserves 30px of column height.
        If Num Mod 2 = 0 Then
            Me.RDiv_Height = Me.RDiv_Height + 30
        Else
            Me.LDiv_Height = Me.LDiv_Height + 30
        End If
        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("name", "" & ColName & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("onfocus", "this.style.background='#E0FFFF';")
        writer.AddAttribute("maxlength", "" & Col_Maxlen & "")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        ' Width is seven pixels per allowed character, so a max length of 30 gives 210px.
        writer.AddAttribute("style", "width:" & Col_Maxlen * 7 & "px;height:15px;")
        writer.AddAttribute("Class", "gTextField")
        writer.AddAttribute("onblur", "OnMouseOutStyle(this);" & "javascript:txtValid('" & ColName & "',this);")
        ' The key-down handler only reacts to Enter, code 13, read from keyCode or which depending
        ' on the browser.
        writer.AddAttribute("onkeydown", "if(event.keyCode == 13 || event.which == 13){return event.keyCode = '\''.charCodeAt();}")
        ' Concatenation with "" writes Nothing as an empty value.
        writer.AddAttribute("value", "" & ColValue & "")
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()

        Return writer
    End Function

    ' Following Function Rendering the Time TExtBox Control.

    Function CtrlForTime(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal ColName As String, ByVal Col_Maxlen As Integer, ByVal Num As Integer, ByVal valid_format As String, ByVal ColValue As Object, ByVal Col_Calculation As DataTable) As HtmlTextWriter

        Tabindex = Tabindex + 1

        ' Renders a time text box. A non-empty value is parsed with CDate and reformatted only for
        ' HH:MM:SS or HH:MM, so "14:05:09" with HH:MM shows "14:05"; unparseable text makes CDate
        ' throw.
        If PPrompts = True Then
            writer.AddAttribute("Disabled", "True")
        End If

        If ColValue <> "" Then
            If valid_format.ToUpper = "HH:MM:SS" Then
                ColValue = Format(CDate(ColValue), "HH:mm:ss")

            ElseIf valid_format.ToUpper = "HH:MM" Then
                ColValue = Format(CDate(ColValue), "HH:mm")

            End If
        End If

        ' Same 30px reservation as a text box; the caller's length of 20 gives a 140px field.
        If Num Mod 2 = 0 Then
            Me.RDiv_Height = Me.RDiv_Height + 30
        Else
            Me.LDiv_Height = Me.LDiv_Height + 30
        End If

        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("name", "" & ColName & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("onfocus", "this.style.background='#E0FFFF';")
        writer.AddAttribute("maxlength", "" & Col_Maxlen & "")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.AddAttribute("style", "width:" & Col_Maxlen * 7 & "px;height:15px;")
        writer.AddAttribute("Class", "gTextField")

        writer.AddAttribute("onblur", "OnMouseOutStyle(this);" & "javascript:txtValid('" & ColName & "',this);")

        ' Any calculation whose text contains this column name attaches RowCalculation on change.
        ' IndexOf is a plain substring test, so VALUE1 is also found inside a calculation that
        ' names VALUE12.
        For Col As Integer = 0 To Col_Calculation.Rows.Count - 1

            If Col_Calculation.Rows(Col)("COLUMN_CALC").ToString <> "" Then

                Dim Left_calc As String = Col_Calculation.Rows(Col)("COLUMN_CALC").ToString


                Dim leftcalcindex As Integer = Left_calc.IndexOf(ColName)
                If leftcalcindex <> -1 Then
                    writer.AddAttribute("onChange", "javascript:RowCalculation('" & ColName & "',this.value);")
                End If
            End If
        Next


        writer.AddAttribute("value", "" & ColValue & "")
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()

        Return writer

    End Function

    Function CtrlTextBoxForValue(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal ColName As String, ByVal Col_Maxlen As Integer, ByVal txtboxwidth As String, ByVal Num As Integer, ByVal ColValue As Object, ByVal Colformat As String, ByVal Col_Calculation As DataTable) As HtmlTextWriter

        ' Renders a right-aligned numeric text box, optionally formatted through FormatedColValue,
        ' and hooks it to RowCalculation when a calculation mentions it.
        Tabindex = Tabindex + 1
        If PPrompts = True Then
            writer.AddAttribute("Disabled", "True")
        End If
        ' Same 30px reservation and parity rule as the other text boxes.
        If Num Mod 2 = 0 Then
            Me.RDiv_Height = Me.RDiv_Height + 30
        Else
            Me.LDiv_Height = Me.LDiv_Height + 30
        End If
        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("name", "" & ColName & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("onfocus", "this.style.background='#E0FFFF';")

        ' LINE_NO never gets the calculation hook, even when a calculation mentions it.
        If ColName <> "LINE_NO" Then

            For Col As Integer = 0 To Col_Calculation.Rows.Count - 1
                If Col_Calculation.Rows(Col)("COLUMN_CALC").ToString <> "" Then
                    Dim Left_calc As String = Col_Calculation.Rows(Col)("COLUMN_CALC").ToString
                    Dim leftcalcindex As Integer = Left_calc.IndexOf(ColName)
                    If leftcalcindex <> -1 Then
                        writer.AddAttribute("onChange", "javascript:RowCalculation('" & ColName & "',this.value);")
                    End If
                End If
            Next
        End If


        writer.AddAttribute("maxlength", "" & Col_Maxlen & "")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        ' Width is five pixels per unit of txtboxwidth; the caller's 20 gives 100px, regardless of
        ' Col_Maxlen.
        writer.AddAttribute("style", "width:" & txtboxwidth * 5 & "px;height:15px;text-align:right;")
        writer.AddAttribute("Class", "gTextField")

        ' Formatting runs only for a non-empty format and a value above 0, so zero and negative
        ' values are shown as stored.
        If Colformat <> "" And ColValue > 0 Then
            ColValue = FormatedColValue(ColValue, Colformat)
        End If
        writer.AddAttribute("onkeydown", "if(event.keyCode == 13 || event.which == 13){return event.keyCode = '\''.charCodeAt();}")
        writer.AddAttribute("onblur", "OnMouseOutStyle(this);" & "javascript:txtValid('" & ColName & "',this);")
        writer.AddAttribute("value", CStr(ColValue))
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()

        Return writer

    End Function

    ' Following Function Rendering the DateTime TextBox Control

    Function CtrlDateTextBox(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal Col_Maxlen As Integer, ByVal Num As Integer, ByVal ColName As String, ByVal ColValue As Object, ByVal dateformat As Object, ByVal Col_Calculation As DataTable) As HtmlTextWriter

        ' Renders a date text box; a non-empty value is rewritten through FormatedColValue in the
        ' given format, which the callers always supply.
        Tabindex = Tabindex + 1
        If dateformat <> "" And ColValue <> "" Then
            ColValue = FormatedColValue(ColValue, dateformat)
        End If
        If Num Mod 2 = 0 Then
            Me.RDiv_Height = Me.RDiv_Height + 30
        Else
            Me.LDiv_Height = Me.LDiv_Height + 30
        End If
        ' showDates is always attached; a matching calculation below writes a second onChange
        ' attribute with RowCalculation.
        writer.AddAttribute("onChange", "javascript:showDates(this);")
        writer.AddAttribute("onblur", "OnMouseOutStyle(this);" & "javascript:txtValid('" & ColName & "',this);")
        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("name", "" & ColName & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("onfocus", "this.style.background='#E0FFFF';")

        ' The same substring test against the calculation view as for times and values.
        For Col As Integer = 0 To Col_Calculation.Rows.Count - 1

            If Col_Calculation.Rows(Col)("COLUMN_CALC").ToString <> "" Then

                Dim Left_calc As String = Col_Calculation.Rows(Col)("COLUMN_CALC").ToString
                Dim leftcalcindex As Integer = Left_calc.IndexOf(ColName)
                If leftcalcindex <> -1 Then
                    writer.AddAttribute("onChange", "javascript:RowCalculation('" & ColName & "',this.value);")

                End If
            End If
        Next

        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.AddAttribute("maxlength", "" & Col_Maxlen & "")
        writer.AddAttribute("style", "width:" & Col_Maxlen * 7 & "px;height:15px;")
        writer.AddAttribute("Class", "gTextField")
        writer.AddAttribute("value", "" & ColValue.ToString.Trim & "")
        ' The disabled flag is added last here, but it still lands on the same input tag.
        If PPrompts = True Then
            writer.AddAttribute("Disabled", "True")
        End If
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()
        Return writer
    End Function

    ' Following Function Rendering the CheckBox Control.

    Function CtrlCheckBox(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal Col_Maxlen As String, ByVal Num As Integer, ByVal Col_Name As String, ByVal ColValue As Object) As HtmlTextWriter

        ' Renders a checkbox that is checked only when the stored value is exactly "Y"; it
        ' reserves 30px.
        Tabindex = Tabindex + 1
        If PPrompts = True Then
            writer.AddAttribute("Disabled", "True")
        End If
        If Num Mod 2 = 0 Then
            Me.RDiv_Height = Me.RDiv_Height + 30
        Else
            Me.LDiv_Height = Me.LDiv_Height + 30
        End If
        writer.AddAttribute("id", "" & Col_Name & "")
        writer.AddAttribute("name", "" & Col_Name & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("onfocus", "this.style.background='#E0FFFF';")
        writer.AddAttribute("onblur", "OnMouseOutStyle(this);")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        ' Width is four pixels per unit of the size argument; the caller's 5 gives 20px.
        writer.AddAttribute("style", "width:" & Col_Maxlen * 4 & "px;height:20px;")
        writer.AddAttribute("Class", "gTextField")
        If ColValue.ToString = "Y" Then
            writer.AddAttribute("checked", "true")
        End If
        ' The input has no value attribute, so a checked box posts the browser's default value.
        writer.AddAttribute("Type", "checkbox")
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()
        Return writer
    End Function

    ' Following Function Rendering the Buttons for Increase Or Decrease of VISIT_FREQ_DAYS Control.

    Function CtrlVisitDays(ByVal writer As HtmlTextWriter, ByVal PPrompts As Boolean, ByVal Col_Name As String, ByVal Num As Integer, ByVal timeperiod As String, ByVal DefReview As Integer, ByVal ColValue As Object) As HtmlTextWriter

        ' Renders a three-character input between a "<" and a ">" button calling SubstractValue
        ' and AddValue; the group reserves only 20px.
        Tabindex = Tabindex + 1
        If Num Mod 2 = 0 Then
            Me.RDiv_Height = Me.RDiv_Height + 20
        Else
            Me.LDiv_Height = Me.LDiv_Height + 20
        End If


        ' The button ids are fixed strings, so they are the same for every visit-days field on the
        ' page.
        writer.AddAttribute("id", "btnless")
        writer.AddAttribute("name", "btnless")
        writer.AddAttribute("Type", "button")

        ' All three elements are disabled unless the trimmed period type is exactly "I" and the
        ' field is unprotected; an empty TPeriod therefore disables them.
        If timeperiod.Trim <> "I" Or True = PPrompts Then
            writer.AddAttribute("disabled", "true")
        End If

        writer.AddAttribute("style", "width:20px;height:18px;vertical-align:top;")
        writer.AddAttribute("Class", "gButton")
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

        If timeperiod.Trim <> "I" Or True = PPrompts Then
            writer.AddAttribute("disabled", "true")
        End If
        writer.AddAttribute("style", "width:20px;height:15px;")
        writer.AddAttribute("Class", "gTextField")
        ' Changes to the typed value are passed to ValidateVisitdays.
        writer.AddAttribute("onChange", "Javascript:ValidateVisitdays(this);")
        writer.AddAttribute("value", "" & ColValue & "")
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()

        writer.AddAttribute("id", "btngreater")
        writer.AddAttribute("name", "btngreater")
        writer.AddAttribute("Type", "button")
        If timeperiod.Trim <> "I" Or True = PPrompts Then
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

    Function CtrlSubGrid(ByVal writer As HtmlTextWriter, ByVal Col_Name As String, ByVal TableNo As Integer, ByVal num As Integer) As HtmlTextWriter
        Dim ColNamePara As Object
        Dim ColName As String
        Dim NamePara, Row, RowIdPara As Object
        Dim RowId As String
        Dim NodePara As Object
        Dim nodeNo, ColLabel, link As String
        Dim checkPara, TimePara As Object
        Dim TimePer As String
        Dim SpColNew As Object
        Tabindex = Tabindex + 1
        ' The sub-grid text has six ";"-separated parts: column names, labels, table body, node
        ' numbers, row ids and periods, each of the later ones "#"-joined per row. A ";" inside
        ' any cell or label would shift the parts.
        strSubGrid = MMDATASUBGRID(TableNo, Col_Name, TIMEPERIOD)

        SpColNew = strSubGrid.Split(";")
        ColName = SpColNew(0)
        ColLabel = SpColNew(1)
        link = SpColNew(2)
        nodeNo = SpColNew(3)
        RowId = SpColNew(4)
        TimePer = SpColNew(5)


        ColNamePara = ColName.Split("#")
        NamePara = ColLabel.Split("#")
        ' The body splits into rows on "|" and each row into cells on "#"; the last row is always
        ' TOTALS.
        checkPara = link.Split("|")
        RowIdPara = RowId.Split("#")
        TimePara = TimePer.Split("#")
        NodePara = nodeNo.Split("#")

        ' An empty body splits into a single element, so nothing is drawn and no height is
        ' reserved; a body with any data row has at least two parts, that row plus TOTALS.
        If checkPara.Length > 1 Then
            If num Mod 2 = 0 Then

                ' A sub-grid reserves 90px on the field's side, on top of the 30px of its value
                ' box.
                RDiv_Height = RDiv_Height + 90
            Else
                LDiv_Height = LDiv_Height + 90
            End If
            writer.AddAttribute("ID", "GDiv" & Col_Name & "")
            If num Mod 2 <> 0 Then
                ' The box is 80px high and scrolls; left and right fields get slightly different
                ' offsets and widths.
                writer.AddAttribute("style", "top:" & PnlDiv_Height - 25 & "px;width:240px;left:135px;position:absolute;height:80px;overflow:auto;border:solid 1px black;background-color:#FFFFF0;")
            Else
                writer.AddAttribute("style", "top:" & PnlDiv_Height - 25 & "px;width:235px;left:140px;position:absolute;height:80px;overflow:auto;border:solid 1px black;background-color:#FFFFF0;")
            End If
            writer.AddAttribute("cellpadding", "0")
            writer.AddAttribute("cellspacing", "0")
            writer.RenderBeginTag(HtmlTextWriterTag.Div)

            writer.RenderBeginTag(HtmlTextWriterTag.Table)

            ' The header row shows "Child Node" followed by each sub-grid column label.
            If NamePara.Length > 0 Then
                writer.RenderBeginTag(HtmlTextWriterTag.Tr)
                For k As Integer = 0 To NamePara.Length - 1
                    writer.AddAttribute("style", "background-color:Yellow;border:1px solid black;")
                    writer.RenderBeginTag(HtmlTextWriterTag.Td)
                    writer.Write("" & NamePara(k).ToString & "")
                    writer.RenderEndTag()
                Next
                writer.RenderEndTag()
                If checkPara.Length > 0 Then
                    For j As Integer = 0 To checkPara.Length - 1
                        writer.RenderBeginTag(HtmlTextWriterTag.Tr)
                        ' Row j lines up with entry j of the node, id and period lists because
                        ' getTableString appends to them in the same order it writes rows.
                        Row = checkPara(j).Split("#")
                        For i As Integer = 0 To Row.Length - 1
                            writer.AddAttribute("style", "background-color:#C0C0C0;")
                            writer.RenderBeginTag(HtmlTextWriterTag.Td)
                            ' Only cell 1, the first data column, is editable, and never in the
                            ' TOTALS row; the other cells are written as encoded text.
                            If i = 1 And j <> checkPara.Length - 1 Then
                                ' The ID packs table, row id, period, first column name and node
                                ' with "|"; for example 42, 7, I, VALUE1 and 3 give
                                ' "42|7|I|VALUE1|3". Nodes without data contribute empty id and
                                ' period parts.
                                writer.AddAttribute("ID", "" & SubTableNo & "|" & RowIdPara(j).ToString & "|" & TimePara(j).ToString & "|" & ColNamePara(0).ToString & "|" & NodePara(j).ToString & "")
                                writer.AddAttribute("onChange", "javascript:SaveGridData(this);")
                                writer.AddAttribute("style", "width:50px;height:14px;")
                                writer.AddAttribute("Class", "gTextField")
                                writer.AddAttribute("value", "" & Row(i).ToString & "")
                                writer.RenderBeginTag(HtmlTextWriterTag.Input)
                                writer.RenderEndTag()
                            Else
                                writer.WriteEncodedText("" & Row(i).ToString & "")
                            End If
                            writer.RenderEndTag()
                        Next
                        writer.RenderEndTag()
                    Next
                End If
            End If

            writer.RenderEndTag()

            writer.RenderEndTag()

        End If
        Return writer
    End Function

    ''' <summary>
    ''' Builds the text CtrlSubGrid parses: child node numbers, sub-grid columns and labels, the
    ''' child table's data for the mapped period, and the per-row key lists.
    ''' </summary>
    Function MMDATASUBGRID(ByVal Table_No As Integer, ByVal Col_Name As String, ByVal TimePeriod As String) As String

        Dim ColString As String = ""
        Dim dt, dt1, dtData As DataTable
        Dim strLink As String = ""
        Dim strNamePara As String = ""
        Dim index As Integer
        Dim strCheckDisplay As String = ""
        Dim SpDataTable1 As String
        SpDataTable1 = ""
        ' A local table, separate from the field dt; its NODE_NUM values become a comma list such
        ' as "3,5,8" for the data query.
        dt = oDgDe.SelectChildNode(Table_No)

        For i As Integer = 0 To dt.Rows.Count - 1
            If ColString = "" Then
                ColString = dt.Rows(i)("NODE_NUM")
            Else
                ColString += "," & dt.Rows(i)("NODE_NUM")
            End If
        Next i

        ' One row per sub-grid column; TABLENO on the first row identifies the child table.
        dt1 = oDgDe.SubGridColumn(Table_No, Col_Name)
        If dt1.Rows.Count > 0 Then
            index = IIf(dt1.Rows.Count > 0, dt1.Rows(0)("TABLENO"), 0)
            ' Published for CtrlSubGrid, which puts it into every editable cell's ID.
            SubTableNo = index
            strNamePara = "Child Node"

            ' Labels Qty and Cost on columns VALUE1 and VALUE2 give strLink "VALUE1,VALUE2",
            ' strCheckDisplay "VALUE1#VALUE2" and strNamePara "Child Node#Qty#Cost".
            For j As Integer = 0 To dt1.Rows.Count - 1

                If j = 0 Then

                    strLink = dt1.Rows(j)("COLUMN_NAME")
                    strCheckDisplay = dt1.Rows(j)("COLUMN_NAME")
                    strNamePara = strNamePara & "#" & dt1.Rows(j)("COLUMN_LABEL")

                Else
                    strLink = strLink & "," & dt1.Rows(j)("COLUMN_NAME")
                    strCheckDisplay = strCheckDisplay & "#" & dt1.Rows(j)("COLUMN_NAME")
                    strNamePara = strNamePara & "#" & dt1.Rows(j)("COLUMN_LABEL")

                End If

            Next j


            Dim Tp_Maintab, TpType_MainTab, Tptype_DownTab, TPeriod As String
            Tp_Maintab = TimePeriod
            TpType_MainTab = oDgDe.TIMEPERIOD_MMTABLEDEF(Table_No)
            Tptype_DownTab = oDgDe.TIMEPERIOD_MMTABLEDEF(index)
            ' The sheet's period value is translated to the child table's period type before the
            ' data query.
            TPeriod = TP_MMSUBGRID(Tp_Maintab, TpType_MainTab, Tptype_DownTab)
            dtData = oDgDe.MMDATASUBGRID(index, ColString, strLink, TPeriod)

            ' getTableString runs only when data rows exist; it also rebuilds strnodeno, strid and
            ' strTperiod.
            If dtData.Rows.Count > 0 Then
                SpDataTable1 = getTableString(dtData, dt)
            Else
                SpDataTable1 = ""
            End If

        End If
        ' When no body was built, the last three parts still hold whatever an earlier sub-grid
        ' left, but CtrlSubGrid draws nothing for an empty body.
        Return strCheckDisplay & ";" & strNamePara & ";" & SpDataTable1 & ";" & Me.strnodeno & ";" & Me.strid & ";" & Me.strTperiod
    End Function

    ''' <summary>
    ''' Maps a period value of the main table's type to the matching value for the child table's
    ''' type, by letter pair. Equal types pass the value through, any type to "I" gives "I", and
    ''' pairs not listed return "".
    ''' </summary>
    Function TP_MMSUBGRID(ByVal TP_MainTab As String, ByVal TPType_MainTab As String, ByVal TPType_DownTab As String) As String

        Dim SpTP_MainTab As Array
        Dim StrTPeriod As String
        StrTPeriod = ""
        If TPType_MainTab = "Y" And TPType_DownTab = "Y" Then
            StrTPeriod = TP_MainTab
        ElseIf TPType_MainTab = "Y" And TPType_DownTab = "I" Then
            StrTPeriod = "I"
        ElseIf TPType_MainTab = "Q" And TPType_DownTab = "Y" Then
            ' Takes the four characters after a three-character prefix, so "Q2-" followed by four
            ' digits yields those digits; a shorter value makes Substring throw.
            StrTPeriod = TP_MainTab.Substring(3, 4)
        ElseIf TPType_MainTab = "Q" And TPType_DownTab = "Q" Then
            StrTPeriod = TP_MainTab
        ElseIf TPType_MainTab = "Q" And TPType_DownTab = "I" Then
            StrTPeriod = "I"
        ElseIf TPType_MainTab = "M" And TPType_DownTab = "Y" Then
            StrTPeriod = TP_MainTab.Substring(3, 4)
        ElseIf TPType_MainTab = "M" And TPType_DownTab = "Q" Then
            ' The part before the first dash must be a two-digit "01" to "12"; "07" with text
            ' "yyyy" after the dash gives "Q3-yyyy", and any other prefix leaves the result empty.
            SpTP_MainTab = TP_MainTab.Split("-")
            If SpTP_MainTab(0) = "01" Or SpTP_MainTab(0) = "02" Or SpTP_MainTab(0) = "03" Then
                StrTPeriod = "Q1-" & SpTP_MainTab(1)
            ElseIf SpTP_MainTab(0) = "04" Or SpTP_MainTab(0) = "05" Or SpTP_MainTab(0) = "06" Then
                StrTPeriod = "Q2-" & SpTP_MainTab(1)
            ElseIf SpTP_MainTab(0) = "07" Or SpTP_MainTab(0) = "08" Or SpTP_MainTab(0) = "09" Then
                StrTPeriod = "Q3-" & SpTP_MainTab(1)
            ElseIf SpTP_MainTab(0) = "10" Or SpTP_MainTab(0) = "11" Or SpTP_MainTab(0) = "12" Then
                StrTPeriod = "Q4-" & SpTP_MainTab(1)
            End If
        ElseIf TPType_MainTab = "M" And TPType_DownTab = "M" Then
            StrTPeriod = TP_MainTab
        ElseIf TPType_MainTab = "M" And TPType_DownTab = "I" Then
            StrTPeriod = "I"
        ElseIf TPType_MainTab = "W" And TPType_DownTab = "Y" Then
            StrTPeriod = TP_MainTab.Substring(3, 4)
        ElseIf TPType_MainTab = "W" And TPType_DownTab = "Q" Then
            SpTP_MainTab = TP_MainTab.Split("-")
            ' Weeks are grouped thirteen to a quarter, so week 20 falls in 14–26 and gives "Q2-"
            ' plus the year; week 53 (days 365 and 366) falls in Q4. A week number outside 1–53
            ' matches no range and leaves the result empty. A non-numeric prefix makes CInt throw.
            If CInt(SpTP_MainTab(0)) >= 1 And CInt(SpTP_MainTab(0)) <= 13 Then
                StrTPeriod = "Q1-" & SpTP_MainTab(1)
            ElseIf CInt(SpTP_MainTab(0)) >= 14 And CInt(SpTP_MainTab(0)) <= 26 Then
                StrTPeriod = "Q2-" & SpTP_MainTab(1)
            ElseIf CInt(SpTP_MainTab(0)) >= 27 And CInt(SpTP_MainTab(0)) <= 39 Then
                StrTPeriod = "Q3-" & SpTP_MainTab(1)
            ElseIf CInt(SpTP_MainTab(0)) >= 40 And CInt(SpTP_MainTab(0)) <= 53 Then
                StrTPeriod = "Q4-" & SpTP_MainTab(1)
            End If
        ElseIf TPType_MainTab = "W" And TPType_DownTab = "M" Then

        ElseIf TPType_MainTab = "W" And TPType_DownTab = "W" Then
            StrTPeriod = TP_MainTab
        ElseIf TPType_MainTab = "W" And TPType_DownTab = "I" Then
            StrTPeriod = "I"
        ElseIf TPType_MainTab = "I" And TPType_DownTab = "I" Then
            StrTPeriod = TP_MainTab
        End If
        ' Pairs not listed, such as Y to Q, or W to M whose branch is empty, return "".
        Return StrTPeriod

    End Function

    ''' <summary>
    ''' Formats stored text by a column format: formats starting with "#" are numeric .NET patterns,
    ''' a fixed set of date and time codes map to .NET date patterns, and anything else is treated
    ''' as a character mask.
    ''' </summary>
    Function FormatedColValue(ByVal CtrlText As String, ByVal Valid_Format As String) As String

        Dim TxtColDate As String = ""
        Dim Ctrltext1 As String
        Dim spText1 As Array
        ' Sized one slot beyond the format length; only the mask branch fills it, and unfilled
        ' slots stay Nothing and are skipped when joining.
        Dim strValue(Valid_Format.Length) As String

        ' Stripping first removes a ".00" tail or the quoted literals, so they are not counted
        ' twice.
        CtrlText = NewColValue(CtrlText, Valid_Format)
        spText1 = CtrlText.ToCharArray
        Dim fCtrl As Integer = spText1.Length
        Dim fValid As Integer = Valid_Format.Length

        If Valid_Format.Length > 0 Then
            If Valid_Format.IndexOf("#") = 0 Then
                ' Val reads digits up to the first character it cannot use, so "1234.00" becomes
                ' 1234 and "#,##0.00" shows "1,234.00" in the current culture, while "1,234.50"
                ' would read only 1.
                TxtColDate = Val(CtrlText).ToString(Valid_Format)
            Else
                ' The date codes are compared upper-cased and parsed with CDate, so text CDate
                ' cannot read throws; "DD MMM YYYY" becomes "dd MMM yyyy", showing the month's
                ' abbreviated name.
                If Valid_Format.ToUpper() = "DD/MM/YY" Then
                    TxtColDate = Format(CDate(CtrlText), "dd/MM/yy")
                ElseIf Valid_Format.ToUpper() = "DD/MM/YYYY" Then
                    TxtColDate = Format(CDate(CtrlText), "dd/MM/yyyy")
                ElseIf Valid_Format.ToUpper() = "MM/DD/YY" Then
                    TxtColDate = Format(CDate(CtrlText), "MM/dd/yy")
                ElseIf Valid_Format.ToUpper() = "MM/DD/YYYY" Then
                    TxtColDate = Format(CDate(CtrlText), "MM/dd/yyyy")
                ElseIf Valid_Format.ToUpper() = "DD MMM YY" Then
                    TxtColDate = Format(CDate(CtrlText), "dd MMM yy")
                ElseIf Valid_Format.ToUpper() = "DD MMM YYYY" Then
                    TxtColDate = Format(CDate(CtrlText), "dd MMM yyyy")
                ElseIf Valid_Format.ToUpper() = "MM DD YY" Then
                    TxtColDate = Format(CDate(CtrlText), "MM dd yy")
                ElseIf Valid_Format.ToUpper() = "MM DD YYYY" Then
                    TxtColDate = Format(CDate(CtrlText), "MM dd yyyy")
                ElseIf Valid_Format.ToUpper() = "HH:MM:SS" Then
                    TxtColDate = Format(CDate(CtrlText), "HH:mm:ss")
                ElseIf Valid_Format.ToUpper() = "HH:MM" Then
                    TxtColDate = Format(CDate(CtrlText), "HH:mm")
                Else
                    ' Copies the value right-aligned under the mask, walking both from the end;
                    ' characters beyond the mask length are dropped, so "12345" under "NNN" keeps
                    ' "345".
                    While fValid > 0
                        If fCtrl > 0 Then
                            strValue(fValid - 1) = spText1(fCtrl - 1)
                            fCtrl = fCtrl - 1
                        End If
                        fValid = fValid - 1
                    End While
                    fValid = Valid_Format.Length
                    While fValid > 0
                        Dim str As Char = Valid_Format.Chars(fValid - 1)
                        Dim s1 As String = str.ToString
                        Select Case s1
                            Case """"   ' Primary Expression as finding normal string in Valid_Format 
                                fValid = fValid - 1
                                While fValid > 0
                                    Ctrltext1 = Valid_Format.Chars(fValid - 1).ToString
                                    If Ctrltext1 = """" Then
                                        Exit While
                                    Else
                                        strValue(fValid) = ""
                                    End If
                                    fValid = fValid - 1
                                End While
                        End Select
                        fValid = fValid - 1

                    End While
                    ' Final pass: A and N keep the copied character, empty "#" slots become "0",
                    ' and quoted literals are written into their own positions. "7" under a quoted
                    ' X followed by ### gives "X007".
                    fValid = Valid_Format.Length
                    While fValid > 0
                        Dim str As Char = Valid_Format.Chars(fValid - 1)
                        Dim s1 As String = str.ToString
                        Select Case s1
                            Case "A"  ' string  
                                fValid = fValid
                            Case "N"  ' string  
                                fValid = fValid
                            Case "#"
                                If strValue(fValid - 1) = "" Then
                                    strValue(fValid - 1) = 0
                                End If
                            Case """"
                                fValid = fValid - 1
                                While fValid > 0
                                    str = Valid_Format.Chars(fValid - 1)
                                    If str.ToString = """" Then
                                        Exit While
                                    Else
                                        str = Valid_Format.Chars(fValid - 1)
                                        strValue(fValid - 1) = str.ToString
                                    End If
                                    fValid = fValid - 1
                                End While
                                Exit Select
                        End Select
                        fValid = fValid - 1
                    End While
                End If
            End If
        End If
        ' For the numeric and date branches the slots are all Nothing, so the result is just the
        ' formatted text.
        For j As Integer = 0 To strValue.Length - 1
            If Not IsNothing(strValue(j)) Then
                TxtColDate = TxtColDate & strValue(j)
            End If
        Next
        Return TxtColDate

    End Function

    ''' <summary>
    ''' Prepares a value for FormatedColValue by removing what the format adds itself.
    ''' </summary>
    Function NewColValue(ByVal Colvalue As String, ByVal ColFormat As String) As String
        Dim result As String = ""
        Dim Cformat As Integer = ColFormat.Length
        ' For numeric formats only an exact ".00" fraction is dropped: "12.00" becomes "12", while
        ' "12.50" and "12.0" stay as they are.
        If ColFormat.IndexOf("#") = 0 Then

            If Colvalue.Contains(".") Then

                Dim st1 As Array = Colvalue.Split(".")

                If st1(1).ToString = "00" Then
                    Colvalue = st1(0).ToString

                End If

            End If
        Else

            ' For masks, the characters inside quotes are read right to left but prepended, so
            ' they keep their order. Each quoted run is removed from the value on its own: every
            ' occurrence of it goes. For example, "X123" with mask "X" in quotes followed by NNN
            ' becomes "123".
            While Cformat > 0

                Dim str As Char = ColFormat.Chars(Cformat - 1)
                Dim s1 As String = str.ToString
                Select Case s1
                    Case """"
                        Cformat = Cformat - 1
                        While Cformat > 0
                            str = ColFormat.Chars(Cformat - 1)
                            If str.ToString = """" Then
                                Exit While
                            Else
                                str = ColFormat.Chars(Cformat - 1)
                                result = str.ToString & result
                            End If
                            Cformat = Cformat - 1
                        End While
                        If result <> "" Then
                            Colvalue = Colvalue.Replace(result, "")
                        End If
                        result = ""
                End Select

                Cformat = Cformat - 1

            End While
        End If

        Return Colvalue

    End Function

    ''' <summary>
    ''' Builds the sub-grid body as text. Rows are separated by "|" and cells by "#", the first cell
    ''' is the node description, and the last row is "TOTALS" with per-column sums. Each row's
    ''' NODE_NO, TAB_ID and TAB_TPERIOD are also listed in strnodeno, strid and strTperiod in row
    ''' order, afresh for each grid. CtrlSubGrid indexes those lists by row position.
    ''' </summary>
    Function getTableString(ByVal DataTab As DataTable, ByVal NodeTab As DataTable) As String

        Dim strTable As StringBuilder = New StringBuilder
        Dim NodeFound As Boolean = False
        Dim cellvalue As String = ""
        ' The last three columns of the data are excluded from the displayed cells and from the
        ' totals, so the query must place its three key columns last; five columns give two data
        ' cells and two totals.
        Dim TotalArray(DataTab.Columns.Count - 4) As Double
        strnodeno = ""
        strid = ""
        strTperiod = ""
        For i As Integer = 0 To DataTab.Rows.Count - 1

            ' strnodeno starts empty, so the first row starts the list without a leading "#".
            If strnodeno = "" Then
                strnodeno = DataTab.Rows(i)("NODE_NO")
            Else
                strnodeno = strnodeno & "#" & DataTab.Rows(i)("NODE_NO")
            End If
            If strid = "" Then
                strid = DataTab.Rows(i)("TAB_ID")
            Else
                strid = strid & "#" & DataTab.Rows(i)("TAB_ID")
            End If
            If strTperiod = "" Then
                strTperiod = DataTab.Rows(i)("TAB_TPERIOD")
            Else
                strTperiod = strTperiod & "#" & DataTab.Rows(i)("TAB_TPERIOD")
            End If

            ' A node that appears on several rows has its TAB_ID appended, so two rows for node 3
            ' with ids 10 and 11 show "desc(10)" and "desc(11)".
            If NodeCount(DataTab, DataTab.Rows(i)("NODE_NO")) > 1 Then
                strTable.Append(NodeDesc(NodeTab, DataTab.Rows(i)("NODE_NO")) & "(" & DataTab.Rows(i)("TAB_ID") & ")")
            Else
                strTable.Append(NodeDesc(NodeTab, DataTab.Rows(i)("NODE_NO")))
            End If


            ' Null cells write an empty "#" slot and add nothing to the total.
            For j As Integer = 0 To DataTab.Columns.Count - 4

                If Not IsDBNull(DataTab.Rows(i)(j)) Then

                    cellvalue = DataTab.Rows(i)(j)
                    strTable.Append("#" & cellvalue)
                    ' The cell string is converted to Double for the addition, so a running total
                    ' of 2 plus "3.5" is 5.5. A non-numeric cell throws here.
                    TotalArray(j) += cellvalue

                Else

                    strTable.Append("#")

                End If

            Next

            strTable.Append("|")

        Next

        ' Nodes with no data rows are added afterwards as empty rows, keeping the node list
        ' complete.
        NodeFound = False
        For NodeCount As Integer = 0 To NodeTab.Rows.Count - 1

            For ChildCount As Integer = 0 To DataTab.Rows.Count - 1

                If DataTab.Rows(ChildCount)("NODE_NO") = NodeTab.Rows(NodeCount)("NODE_NUM") Then

                    NodeFound = True

                End If

            Next

            If NodeFound = False Then

                ' Each empty row adds its node number and an empty id and period entry, so the
                ' three lists stay aligned with the rows CtrlSubGrid reads by position.
                If strnodeno = "" Then
                    strnodeno = NodeTab.Rows(NodeCount)("NODE_NUM")
                Else
                    strnodeno = strnodeno & "#" & NodeTab.Rows(NodeCount)("NODE_NUM")
                End If
                If strid = "" Then
                    strid = ""
                Else
                    strid = strid & "#"
                End If
                If strTperiod = "" Then
                    strTperiod = ""
                Else
                    strTperiod = strTperiod & "#"
                End If

                strTable.Append(NodeDesc(NodeTab, NodeTab.Rows(NodeCount)("NODE_NUM")))

                For j As Integer = 0 To DataTab.Columns.Count - 4

                    strTable.Append("#")

                Next

                strTable.Append("|")

            End If
            ' Reset for each node; it records whether any data row used that node.
            NodeFound = False
        Next

        ' TOTALS is written last and without a trailing "|", so it is always the final row after
        ' splitting.
        strTable.Append("TOTALS")
        For i As Integer = 0 To TotalArray.Length - 1

            strTable.Append("#" & TotalArray(i))

        Next

        Return strTable.ToString

    End Function

    ''' <summary>
    ''' Returns the NODE_DESC of the first node row whose NODE_NUM matches, or "" when none does.
    ''' </summary>
    Function NodeDesc(ByVal NodeTab As DataTable, ByVal NodeNo As Integer) As String

        Dim Desc As String = ""

        For i As Integer = 0 To NodeTab.Rows.Count - 1

            If NodeTab.Rows(i)("NODE_NUM") = NodeNo Then

                Desc = NodeTab.Rows(i)("NODE_DESC").ToString
                Exit For

            End If

        Next

        Return Desc

    End Function

    ''' <summary>
    ''' Counts data rows for one node; getTableString uses a count above 1 to tell repeated nodes
    ''' apart by TAB_ID.
    ''' </summary>
    Function NodeCount(ByVal DataTab As DataTable, ByVal NodeNo As Integer) As Integer

        Dim NodeTotal As Integer

        For i As Integer = 0 To DataTab.Rows.Count - 1

            If DataTab.Rows(i)("NODE_NO") = NodeNo Then

                NodeTotal += 1

            End If

        Next


        Return NodeTotal

    End Function

    ''' <summary>
    ''' Builds child controls before the base data binding; the sheet itself is produced entirely in
    ''' Render.
    ''' </summary>
    Overrides Sub DataBind()
        CreateChildControls()
        MyBase.DataBind()
    End Sub

    ''' <summary>
    ''' Defers to the base; no child controls are created here.
    ''' </summary>
    Protected Overrides Sub CreateChildControls()
        MyBase.CreateChildControls()
    End Sub


End Class
