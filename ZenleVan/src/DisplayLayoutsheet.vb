' Renders an HTML data-entry form for one table number as raw markup. The form is laid out in two
' columns of labelled inputs under group header bars, built from definition rows fetched through
' PseudoTables. Render reads the table definition, fetches the column rows of each group and picks
' a control for each row by its validation table, its validation list or its column name. It then
' calls one of the Ctrl helpers, which writes to the same writer and returns it. The helpers share
' Tabindex, LDiv_Height and RDiv_Height with Render: each one raises the tab index and adds its
' own height to the left or right counter, chosen by whether the position it receives is odd or
' even. Render reads those counters to place the next field and the next group, and rows from
' Select_ColInfo_Not_In_MmtableLayout follow in a final panel with an empty header.
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports BrateZo
Imports System.Data.OleDb
Imports System.Data
Imports System.Data.SqlClient


''' <summary>
''' Composite control that writes all its form markup in Render instead of building child controls,
''' so each input exists only as HTML whose id and name are the column name.
''' </summary>
Public Class DisplayLayoutsheet : Inherits CompositeControl
    ''' <summary>
    ''' Data access object created at the start of each Render from Provider and ConnectionString;
    ''' every lookup in Render goes through it.
    ''' </summary>
    Dim oTable As PseudoTables
    ''' <summary>
    ''' Group rows for the table; each row's Group_Name produces one panel with its own header bar.
    ''' </summary>
    Dim Dtable As DataTable
    ''' <summary>
    ''' Column definition rows of the group currently being rendered, refilled for each group.
    ''' </summary>
    Dim dt As DataTable
    ''' <summary>
    ''' Fields without the trailing 1 hold the settings of the grouped column being rendered; the
    ''' same names ending in 1 hold the settings of a column in the final panel, so the two loops
    ''' never overwrite each other's values.
    ''' </summary>
    Dim Col_Calc As String
    Dim Col_Calc1 As String
    Dim Col_Maxlen As Integer
    Dim Col_Maxlen1 As Integer
    Dim Col_Name As String
    Dim Col_Name1 As String
    ''' <summary>
    ''' Column rows shown in the final panel after all groups.
    ''' </summary>
    Dim DTforCol As DataTable
    Dim validationList As String = ""
    Dim validationList1 As String = ""
    ''' <summary>
    ''' Kept as text; an empty VALID_TABLE is replaced with 0 so the later comparison with 0 has a
    ''' number to convert.
    ''' </summary>
    Dim validTable As String
    Dim validTable1 As String
    ''' <summary>
    ''' Receives whatever writer a Ctrl helper returns; each helper returns the writer it was given,
    ''' so this is the page writer under another name and markup written through it lands in the
    ''' current control container.
    ''' </summary>
    Dim CtrlType As HtmlTextWriter
    Dim dr As IDataReader
    ''' <summary>
    ''' Running heights in pixels of the left and right columns inside the current panel; the Ctrl
    ''' helpers add to them and Render reads them to set the top of the next field on that side.
    ''' </summary>
    Dim LDiv_Height As Integer = 0
    Dim RDiv_Height As Integer = 0
    ''' <summary>
    ''' Top in pixels of the next group's header bar and of the final panel, advanced by the taller
    ''' column plus 3 after each group.
    ''' </summary>
    Dim PnlDiv_Height As Integer = 0
    ''' <summary>
    ''' Starts at 1, and each helper raises it before writing, so the first control gets tab index 2
    ''' and indices rise in render order across every panel.
    ''' </summary>
    Dim Tabindex As Integer = 1
    Dim Col_Mandatory As String
    Dim Col_Mandatory1 As String
    Dim Valid_Format As String
    Dim Valid_Format1 As String
    ''' <summary>
    ''' Table definition rows; only the first row's TIME_PERIOD and DEFAULT_REVIEW are read.
    ''' </summary>
    Dim DInfo As DataTable
    Dim TPeriod As String
    ''' <summary>
    ''' Stays 0 when DEFAULT_REVIEW is null and is then used as the starting value of the visit-days
    ''' box.
    ''' </summary>
    Dim DEF_REVIEW As Integer
    Dim Valid_Column As String
    Dim Valid_Display As String
    Dim Valid_Column1 As String
    Dim Valid_Display1 As String
    Dim vTimePeriod As String
    Dim vTimePeriod1 As String
    Dim TblTpriod As DataTable
    Dim TblTpriod1 As DataTable
    Dim ColString As String
    Dim ColString1 As String
    Dim dtLookup As DataTable
    Dim dtLookup1 As DataTable
    Dim Link_Col As String
    Dim Link_Col1 As String
    ''' <summary>
    ''' True when the column has a calculation or a link column; it is passed to every helper, but
    ''' only CtrlVisitDays acts on it, by disabling its box and buttons.
    ''' </summary>
    Dim ProtectedPrompts As Boolean = False
    Dim ProtectedPrompts1 As Boolean = False
    ''' <summary>
    ''' First name in Valid_Display, used as the lookup's sort column; it is not cleared between
    ''' rows, so a row with an empty Valid_Display reuses the last value set, or Nothing if none was
    ''' set.
    ''' </summary>
    Dim orderby As String
    Dim orderby1 As String


    ''' <summary>
    ''' Kept in ViewState under "tblno"; converting a missing entry gives 0, so an unset table
    ''' number reads as 0.
    ''' </summary>
    <DefaultValue(0), Description("This gives TableNo for we making whole control"), Browsable(True)> _
Public Property TableNo() As Integer
        Get
            Return CType(ViewState("tblno"), Integer)
        End Get
        Set(ByVal Value As Integer)
            ViewState("tblno") = Value
        End Set
    End Property

    ''' <summary>
    ''' Read once per render to build PseudoTables; Nothing when it was never set.
    ''' </summary>
    <Category("Behaviour"), DefaultValue(""), Description("Provide here the Provider Name (Oracle OR Sql Server)"), Browsable(True)> _
    Public Property Provider() As String
        Get
            Return CType(ViewState("Provider"), String)
        End Get
        Set(ByVal Value As String)

            ViewState("Provider") = Value
        End Set
    End Property

    <Category("Behaviour"), DefaultValue(""), Description("Provide here connection string to connect from database"), Browsable(True)> _
    Public Property ConnectionString() As String
        Get
            Return CType(ViewState("ConnectionString"), String)
        End Get
        Set(ByVal Value As String)

            ViewState("ConnectionString") = Value
        End Set
    End Property

    <Category("Behaviour"), DefaultValue(""), Description("This is javascript function that is called in textbox"), Bindable(True)> _
    Public Property txtValid() As String
        Get
            Return CType(ViewState("txtValid"), String)
        End Get
        Set(ByVal Value As String)

            ViewState("txtValid") = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the whole form. If the table has no definition rows, only a red error span is
    ''' written. Otherwise a main div holds one panel per group, followed by the final panel when it
    ''' has rows. Within a panel a running counter (j in groups, k in the final panel) picks the
    ''' side: odd goes left at 0px and even goes right at 390px. Each field's top is its side's
    ''' current height plus 3.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)

        Dim Group_Name As String
        ' One Random per render supplies the numeric suffixes of the generated element ids.
        Dim r As New Random
        Dim i As Integer
        ' j and k number the field rows in the grouped panels and the final panel; their parity
        ' picks the column side.
        Dim j As Integer = 1
        Dim l As Integer
        Dim k As Integer = 1
        Dim m As Integer
        Dim p As Integer
        Dim q As Integer
        ' Name lists used to match a column name exactly to a control type when neither a
        ' validation table nor a validation list is set; a name in none of them, other than
        ' VISIT_FREQ_DAYS, gets only its label and an empty container.
        Dim Text_Area() As String = New String(56) {"NAME", "ADDRESS1", "ADDRESS2", "ADDRESS3", "ADDRESS4", "ADDRESS5", "COUNTRY1", "COUNTRY2", "COUNTRY3", "URL1", "URL2", "URL3", "URL4", "EMAIL1", "EMAIL2", "EMAIL3", "EMAIL4", "FAX1", "FAX2", "PHONE1", "PHONE2", "PHONE3", "PHONE4", "MOBILE1", "MOBILE2", "VERSION1", "VERSION2", "VERSION3", "VERSION4", "VERSION5", "STATUS1", "STATUS2", "STATUS3", "STATUS4", "STATUS5", "NOTES1", "NOTES2", "NOTES3", "NOTES4", "NOTES5", "USER_ID1", "USER_ID2", "USER_ID3", "USER_ID4", "USER_ID5", "USER_ID6", "USER_ID7", "USER_ID8", "USER_ID9", "USER_ID10", "REF1", "REF2", "REF3", "REF4", "REF5", "TIMEPERIOD", "ID"}
        Dim Value_Col() As String = New String(20) {"VALUE1", "VALUE2", "VALUE3", "VALUE4", "VALUE5", "VALUE6", "VALUE7", "VALUE8", "VALUE9", "VALUE10", "VALUE11", "VALUE12", "VALUE13", "VALUE14", "VALUE15", "VALUE16", "VALUE17", "VALUE18", "VALUE19", "VALUE20", "LINE_NO"}
        Dim Date_Col() As String = New String(12) {"DATE1", "DATE2", "DATE3", "DATE4", "DATE5", "DATE6", "DATE7", "DATE8", "DATE9", "DATE10", "SCHEDULED_START", "SCHEDULED_FINISH", "NEXT_VISIT_DATE"}
        Dim Time_Col() As String = New String(4) {"TIME1", "TIME2", "TIME3", "TIME4", "TIME5"}
        Dim Flags_Col() As String = New String(10) {"FLAGS1", "FLAGS2", "FLAGS3", "FLAGS4", "FLAGS5", "FLAGS6", "FLAGS7", "FLAGS8", "FLAGS9", "FLAG10", "DONE_MARKER"}
        ' Built per render from the ViewState settings, so Provider and ConnectionString must be
        ' set before the page renders.
        oTable = New PseudoTables(Provider, ConnectionString)

        ' An empty result means there is no definition for TableNo and leads to the error message
        ' in the Else branch.
        DInfo = oTable.Select_Column_MMTableDef(TableNo)
        If DInfo.Rows.Count > 0 Then
            TPeriod = DInfo.Rows(0)("TIME_PERIOD").ToString()
            ' The guard keeps a DBNull from being assigned to the Integer field, which would
            ' throw.
            If Not IsDBNull(DInfo.Rows(0)("DEFAULT_REVIEW")) Then
                DEF_REVIEW = DInfo.Rows(0)("DEFAULT_REVIEW")
            End If
            Dtable = oTable.Select_GroupName_DataEntry(TableNo)


            writer.AddAttribute("ID", "MainDiv")
            writer.AddAttribute("style", "width:760px;position:absolute;top:0px;")
            writer.AddAttribute("cellpadding", "0")
            writer.AddAttribute("cellspacing", "0")
            writer.RenderBeginTag(HtmlTextWriterTag.Div)

            If Dtable.Rows.Count > 0 Then
                For l = 0 To Dtable.Rows.Count - 1
                    Group_Name = Dtable.Rows(l)("Group_Name").ToString()
                    ' The group panel gets no top of its own; its header bar is placed by
                    ' PnlDiv_Height instead.
                    writer.AddAttribute("ID", "GroupPanelDiv" & r.Next)
                    writer.AddAttribute("style", "width:780px;position:absolute;")
                    writer.AddAttribute("cellpadding", "0")
                    writer.AddAttribute("cellspacing", "0")
                    writer.RenderBeginTag(HtmlTextWriterTag.Div)

                    ' Header bar 25px high at the panel's running top; the first group starts at
                    ' 0px.
                    writer.AddAttribute("style", "top:" & PnlDiv_Height & "px;height:25px;width:780px;background-color:#d1e6cc;border:1px solid black;position:absolute;left:0px;")
                    writer.AddAttribute("Class", "gBoldBlackText")
                    writer.AddAttribute("ID", "GroupDiv" & r.Next)
                    writer.RenderBeginTag(HtmlTextWriterTag.Div)
                    writer.Write("&nbsp;" & System.Web.HttpUtility.HtmlEncode(Group_Name) & "")
                    ' The header height is counted on both sides, so the first left and first
                    ' right fields line up 3px below it, at 28px.
                    LDiv_Height += 25
                    RDiv_Height += 25

                    ' A String is never the same object as TextWriter.Null, so this test passes
                    ' for every group.
                    If Not Group_Name Is TextWriter.Null Then
                        dt = oTable.Select_AllInfo_DataEntry(TableNo, Group_Name)
                        ' j advances at the end of every row, including rows skipped for a blank
                        ' label, so a skipped row leaves its side unused and the next field goes
                        ' to the other side.
                        For m = 0 To dt.Rows.Count - 1
                            i = r.Next
                            If Not dt.Rows(m)("column_label").ToString().Trim() = "" Then
                                ' Column_MaxLen must hold a number: its text is converted
                                ' implicitly to Integer, and an empty or non-numeric value raises
                                ' an exception.
                                Col_Maxlen = dt.Rows(m)("Column_MaxLen").ToString()
                                Col_Name = dt.Rows(m)("Column_name").ToString().Trim()
                                Valid_Format = dt.Rows(m)("Valid_Format").ToString()
                                Col_Mandatory = dt.Rows(m)("Column_Mandatory").ToString()
                                Col_Calc = dt.Rows(m)("Column_Calc").ToString()
                                Link_Col = dt.Rows(m)("Link_Column").ToString()
                                Valid_Column = dt.Rows(m)("Valid_Column").ToString()
                                Valid_Display = dt.Rows(m)("valid_Display").ToString()
                                validationList = dt.Rows(m)("Validation_List").ToString()
                                ' Example: Column_Calc empty with Link_Column set still marks the
                                ' prompt as protected; both must be empty for False.
                                If Not Col_Calc = "" Or Not Link_Col = "" Then
                                    ProtectedPrompts = True
                                Else
                                    ProtectedPrompts = False
                                End If
                                validTable = dt.Rows(m)("VALID_TABLE").ToString()

                                If validTable = "" Then
                                    validTable = 0
                                End If

                                ' Example for a group whose first three fields are text boxes:
                                ' field 1 goes left at top 28 and the left height becomes 55,
                                ' field 2 goes right at top 28, and field 3 goes left at top 58.
                                If j Mod 2 <> 0 Then

                                    writer.AddAttribute("style", "position:absolute;left:0px;top:" & (LDiv_Height + 3) & "px;width:390px;")

                                Else
                                    writer.AddAttribute("style", "position:absolute;left:390px;top:" & (RDiv_Height + 3) & "px;width:390px;")

                                End If


                                ' Outer field block, holding a 130px right-aligned label div and a
                                ' 256px container for the control and its hidden error div.
                                writer.AddAttribute("Class", "gBoldBlackText")
                                writer.AddAttribute("Id", "Div" & r.Next)
                                writer.RenderBeginTag(HtmlTextWriterTag.Div)

                                writer.AddAttribute("style", "vertical-align:top;width:130px;float:left;text-align:right;")
                                writer.AddAttribute("Id", "Div" & r.Next)
                                writer.RenderBeginTag(HtmlTextWriterTag.Div)
                                writer.Write("" & System.Web.HttpUtility.HtmlEncode(dt.Rows(m)("column_label").ToString()) & "&nbsp;")
                                writer.RenderEndTag()

                                writer.AddAttribute("style", "width:256px;float:right;")
                                writer.AddAttribute("Id", "Div" & r.Next)
                                ' This container stays open while the control branches write into
                                ' it and is closed together with the field block after them.
                                writer.RenderBeginTag(HtmlTextWriterTag.Div)


                                ' The branch order sets priority: a validation table wins over a
                                ' validation list, and only when neither is set is the column name
                                ' matched against the lists. The text is compared with 0 as a
                                ' number, so VALID_TABLE must be numeric.
                                If validTable > 0 Then

                                    ' Only the first definition row of the referenced table is
                                    ' read, so that table must have a definition row or the index
                                    ' raises an exception.
                                    TblTpriod = oTable.Select_Column_MMTableDef(validTable)
                                    vTimePeriod = TblTpriod.Rows(0)("TIME_PERIOD").ToString()

                                    ' Example: Valid_Column "CODE" and Valid_Display "NAME,REGION"
                                    ' give the column list "CODE,NAME,REGION", sorted by "NAME".
                                    ColString = Valid_Column

                                    If Not Valid_Display = "" Then
                                        Dim DisplayColumns() As String = Valid_Display.Split(",")
                                        orderby = DisplayColumns(0)

                                        ColString = ColString & "," & Valid_Display

                                        
                                    End If

                                    ' Passes a fixed first argument, the main and lookup time
                                    ' periods, the lookup table number, the column list and the
                                    ' sort column; the first returned column becomes each option's
                                    ' value and the rest form its text.
                                    dtLookup = oTable.LOOKUP_LIST("Q1-2005", TPeriod, vTimePeriod, validTable, ColString, orderby)

                                    ' The helper closes its select element before returning, so
                                    ' the error div written next is a sibling inside the same
                                    ' control container.
                                    CtrlType = CtrlDropDownLookUp(writer, ProtectedPrompts, dtLookup, j, Col_Name)

                                    ' Hidden placeholder whose id is ErrImgDiv plus the column
                                    ' name, so it can be located from the column name; one is
                                    ' written after every kind of control except checkboxes.
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()

                                ElseIf Not validationList = "" Then

                                    CtrlType = CtrlDropDown(writer, ProtectedPrompts, validationList, j, Col_Name)
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()
                                Else
                                    ' Each list is searched in full rather than stopping at a
                                    ' match; no name appears in more than one list or equals
                                    ' VISIT_FREQ_DAYS, so at most one control is written.
                                    For p = 0 To Flags_Col.Length - 1

                                        If Col_Name = Flags_Col(p) Then

                                            ' Checkboxes get a fixed size argument of 5, which
                                            ' makes them 20px wide, and no error div follows them.
                                            CtrlType = CtrlCheckBox(writer, ProtectedPrompts, 5, j, Col_Name)

                                        End If

                                    Next
                                    For p = 0 To Date_Col.Length - 1

                                        If Col_Name = Date_Col(p) Then

                                            ' Default date format passed to the calendar script
                                            ' when the column defines none.
                                            If Valid_Format = "" Then
                                                Valid_Format = "MM/DD/YYYY"
                                            End If

                                            ' New random number shared by the calendar image's id
                                            ' and name suffixes.
                                            i = r.Next

                                            CtrlType = CtrlDateTextBox(writer, ProtectedPrompts, 30, j, Col_Name)
                                            ' The click handler reaches the input through
                                            ' document.aspnetForm by name, so it depends on
                                            ' CtrlDateTextBox naming the input exactly Col_Name.
                                            CtrlType.AddAttribute("onclick", "javascript:displayCalendar(document.aspnetForm." & Col_Name & ",'" & Valid_Format & "',this)")
                                            CtrlType.AddAttribute("id", "daysOfMonthPos" & i & "")
                                            CtrlType.AddAttribute("border", "0")
                                            CtrlType.AddAttribute("align", "absmiddle")
                                            CtrlType.AddAttribute("value", "Cal")
                                            CtrlType.AddAttribute("alt", "click to select a date")
                                            CtrlType.AddAttribute("src", "../images/calendar_icon.gif")
                                            CtrlType.AddAttribute("width", "16")
                                            CtrlType.AddAttribute("height", "16")
                                            CtrlType.AddAttribute("Style", "cursor: hand")
                                            CtrlType.AddAttribute("name", "daysOfMonth" & i & "")
                                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Img)
                                            CtrlType.RenderEndTag()

                                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                            CtrlType.RenderEndTag()

                                        End If
                                    Next

                                    For p = 0 To Time_Col.Length - 1

                                        If Col_Name = Time_Col(p) Then

                                            ' Time boxes use a fixed length of 30, giving a
                                            ' maxlength of 30 and a width of 210px.
                                            CtrlType = CtrlTextBox(writer, ProtectedPrompts, Col_Name, 30, j, r.next)

                                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                            CtrlType.RenderEndTag()

                                        End If
                                    Next

                                    ' Matched by name: renders the visit-days spinner, seeded with
                                    ' DEF_REVIEW and enabled or disabled by TPeriod.
                                    If Col_Name = "VISIT_FREQ_DAYS" Then

                                        CtrlType = CtrlVisitDays(writer, ProtectedPrompts, Col_Name, j, TPeriod, DEF_REVIEW)
                                        CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                        CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                        CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                        CtrlType.RenderEndTag()

                                    End If
                                    For q = 0 To Value_Col.Length - 1

                                        If Col_Name = Value_Col(q) Then

                                            ' Value boxes take their maxlength from the column
                                            ' definition but have a fixed width of 50px (10 × 5).
                                            CtrlType = CtrlTextBoxForValue(writer, ProtectedPrompts, Col_Name, Col_Maxlen, 10, j)
                                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                            CtrlType.RenderEndTag()

                                        End If
                                    Next

                                    For q = 0 To Text_Area.Length - 1

                                        If Col_Name = Text_Area(q) Then

                                            ' Example: a maximum length of 100 gives a 60px-high
                                            ' textarea that takes 70px of column height; a maximum
                                            ' length of 40 gives a 280px text box that takes 30px.
                                            If Col_Maxlen > 40 Then

                                                CtrlType = CtrlTextArea(writer, ProtectedPrompts, Col_Name, Col_Maxlen, j, r.Next)
                                                CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                                CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                                CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                                CtrlType.RenderEndTag()

                                            Else

                                                CtrlType = CtrlTextBox(writer, ProtectedPrompts, Col_Name, Col_Maxlen, j, r.Next)
                                                CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                                CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                                CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                                CtrlType.RenderEndTag()

                                            End If

                                        End If
                                    Next

                                End If
                                ' Closes the control container and then the field block, in
                                ' reverse order of opening.
                                writer.RenderEndTag()
                                writer.RenderEndTag()
                            End If
                            j += 1

                        Next
                    End If
                    ' The group header div opened above is still open, so the field blocks sit
                    ' inside it; these two calls close it and then the group panel.
                    writer.RenderEndTag()
                    writer.RenderEndTag()

                    ' The next group starts below the taller column plus 3px. Example: with left
                    ' 115, right 85 and a running top of 0, the next header goes at 118.
                    If LDiv_Height > RDiv_Height Then
                        PnlDiv_Height = PnlDiv_Height + LDiv_Height + 3
                    Else
                        PnlDiv_Height = PnlDiv_Height + RDiv_Height + 3
                    End If
                    ' Reset so each group starts on the left with both columns empty.
                    j = 1
                    LDiv_Height = 0
                    RDiv_Height = 0
                Next l
            End If
            ' The final panel takes PnlDiv_Height as its top; column heights restart from the
            ' values reset after the last group, then gain 25 for its empty header.
            DTforCol = oTable.Select_ColInfo_Not_In_MmtableLayout(TableNo)
            If DTforCol.Rows.Count > 0 Then
                i = r.Next
                writer.AddAttribute("ID", "GroupPnlDiv" & r.Next)
                writer.AddAttribute("style", "top:" & PnlDiv_Height & "px;width:780px;position:absolute;")
                writer.AddAttribute("cellpadding", "0")
                writer.AddAttribute("cellspacing", "0")
                writer.RenderBeginTag(HtmlTextWriterTag.Div)

                writer.AddAttribute("style", "top:0px;height:25px;width:780px;background-color:#d1e6cc;position:absolute;border:solid 1px black;")
                writer.AddAttribute("Class", "gBoldBlackText")
                writer.RenderBeginTag(HtmlTextWriterTag.Div)
                writer.Write("")
                LDiv_Height += 25
                RDiv_Height += 25

              
                ' Same layout as the grouped loop, except that k advances only for labelled rows,
                ' so rows with a blank label leave no gap.
                For m = 0 To DTforCol.Rows.Count - 1
                    i = r.Next
                    If Not DTforCol.Rows(m)("column_label").ToString().Trim() = "" Then

                        Col_Calc1 = DTforCol.Rows(m)("Column_Calc").ToString()
                        Link_Col1 = DTforCol.Rows(m)("Link_Column").ToString()
                        If Not Col_Calc1 = "" Or Not Link_Col1 = "" Then
                            ProtectedPrompts1 = True
                        Else
                            ProtectedPrompts1 = False
                        End If

                        ' As in the groups, Column_MaxLen must convert to Integer or an exception
                        ' is raised.
                        Col_Maxlen1 = DTforCol.Rows(m)("Column_MaxLen").ToString()
                        Col_Name1 = DTforCol.Rows(m)("Column_name").ToString().Trim()
                        Valid_Format1 = DTforCol.Rows(m)("Valid_Format").ToString()
                        validationList1 = DTforCol.Rows(m)("Validation_List").ToString()
                        Valid_Column1 = DTforCol.Rows(m)("Valid_Column").ToString()
                        Valid_Display1 = DTforCol.Rows(m)("valid_Display").ToString()
                        validTable1 = DTforCol.Rows(m)("VALID_TABLE").ToString()
                        If validTable1 = "" Then
                            validTable1 = 0
                        End If
                        If k Mod 2 <> 0 Then

                            writer.AddAttribute("style", "position:absolute;left:0px;top:" & (LDiv_Height + 3) & "px;width:390px;")

                        Else

                            writer.AddAttribute("style", "position:absolute;left:390px;top:" & (RDiv_Height + 3) & "px;width:390px;")

                        End If

                        writer.AddAttribute("Id", "Div" & r.Next)
                        writer.AddAttribute("Class", "gBoldBlackText")
                        writer.RenderBeginTag(HtmlTextWriterTag.Div)

                        writer.AddAttribute("style", "vertical-align:top;width:130px;float:left; text-align:right;")
                        writer.RenderBeginTag(HtmlTextWriterTag.Div)
                        writer.Write("" & System.Web.HttpUtility.HtmlEncode(DTforCol.Rows(m)("column_label").ToString()) & "&nbsp;")
                        writer.RenderEndTag()

                        writer.AddAttribute("Id", "Div" & r.Next)
                        writer.AddAttribute("style", "width:256px;float:right;vertical-align :middle;")
                        writer.RenderBeginTag(HtmlTextWriterTag.Div)
                        ' Same priority as in the groups: validation table, then validation list,
                        ' then the name lists.
                        If validTable1 > 0 Then

                            TblTpriod1 = oTable.Select_Column_MMTableDef(validTable1)
                            vTimePeriod1 = TblTpriod1.Rows(0)("TIME_PERIOD").ToString()

                            ColString1 = Valid_Column1

                            If Not Valid_Display1 = "" Then
                                Dim DisplayColumns() As String = Valid_Display1.Split(",")
                                orderby1 = DisplayColumns(0)
                                ColString1 = ColString1 & "," & Valid_Display1

                             
                            End If

                            ' Uses the main table's TPeriod, so lookups in the final panel are
                            ' filtered the same way as lookups in the groups.
                            dtLookup1 = oTable.LOOKUP_LIST("Q1-2005", TPeriod, vTimePeriod1, validTable1, ColString1, orderby1)

                            ' k's parity decides which column height this dropdown adds its 35px
                            ' to.
                            CtrlType = CtrlDropDownLookUp(writer, ProtectedPrompts1, dtLookup1, k, Col_Name1)


                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                            CtrlType.RenderEndTag()

                        ElseIf Not validationList1 = "" Then

                            CtrlType = CtrlDropDown(writer, ProtectedPrompts1, validationList1, k, Col_Name1)

                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                            CtrlType.RenderEndTag()

                        Else
                            For q = 0 To Flags_Col.Length - 1

                                If Col_Name1 = Flags_Col(q) Then


                                    ' As in the groups, the checkbox has no error div after it.
                                    CtrlType = CtrlCheckBox(writer, ProtectedPrompts1, 5, k, Col_Name1)

                                End If

                            Next

                            For q = 0 To Date_Col.Length - 1

                                If Col_Name1 = Date_Col(q) Then

                                    If Valid_Format1 = "" Then
                                        Valid_Format1 = "MM/DD/YYYY"
                                    End If
                                    i = r.Next
                                    CtrlType = CtrlDateTextBox(writer, ProtectedPrompts1, 30, k, Col_Name1)

                                    ' The input named Col_Name1 is the one CtrlDateTextBox just
                                    ' wrote into this container.
                                    CtrlType.AddAttribute("onclick", "javascript:displayCalendar(document.aspnetForm." & Col_Name1 & ",'" & Valid_Format1 & "',this)")
                                    CtrlType.AddAttribute("id", "daysOfMonthPos" & i & "")
                                    CtrlType.AddAttribute("border", "0")
                                    CtrlType.AddAttribute("align", "absmiddle")
                                    CtrlType.AddAttribute("value", "Cal")
                                    CtrlType.AddAttribute("alt", "click to select a date")
                                    CtrlType.AddAttribute("src", "../images/calendar_icon.gif")
                                    CtrlType.AddAttribute("width", "16")
                                    CtrlType.AddAttribute("height", "16")
                                    CtrlType.AddAttribute("Style", "cursor: hand")
                                    CtrlType.AddAttribute("name", "daysOfMonth" & i & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Img)
                                    CtrlType.RenderEndTag()

                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()

                                End If
                            Next

                            For q = 0 To Time_Col.Length - 1

                                If Col_Name1 = Time_Col(q) Then

                                    CtrlType = CtrlTextBox(writer, ProtectedPrompts1, Col_Name1, 30, k, r.next)
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()


                                End If
                            Next

                            If Col_Name1 = "VISIT_FREQ_DAYS" Then

                                ' The main table's time period and default review also apply to a
                                ' visit-days column in this panel.
                                CtrlType = CtrlVisitDays(writer, ProtectedPrompts1, Col_Name1, k, TPeriod, DEF_REVIEW)
                                CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                CtrlType.RenderEndTag()

                            End If


                            For q = 0 To Value_Col.Length - 1

                                If Col_Name1 = Value_Col(q) Then

                                    CtrlType = CtrlTextBoxForValue(writer, ProtectedPrompts1, Col_Name1, Col_Maxlen1, 10, k)
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()

                                End If

                            Next

                            For q = 0 To Text_Area.Length - 1

                                If Col_Name1 = Text_Area(q) Then

                                    If Col_Maxlen1 > 40 Then


                                        CtrlType = CtrlTextArea(writer, ProtectedPrompts1, Col_Name1, Col_Maxlen1, k, r.next)

                                        CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                        CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                        CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                        CtrlType.RenderEndTag()

                                    Else

                                        CtrlType = CtrlTextBox(writer, ProtectedPrompts1, Col_Name1, Col_Maxlen1, k, r.next)
                                        CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                        CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name1 & "")
                                        CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                        CtrlType.RenderEndTag()

                                    End If

                                End If

                            Next


                        End If
                        k += 1
                        writer.RenderEndTag()
                        writer.RenderEndTag()
                    End If
                Next

                ' Closes the still-open header div and the final panel.
                writer.RenderEndTag()
                writer.RenderEndTag()
            End If

        Else
            ' Written only when the table has no definition rows; nothing else of the form is
            ' rendered.
            writer.AddAttribute("style", "color:#ff0000;font-family: verdana;font-size: 10px")
            writer.RenderBeginTag(HtmlTextWriterTag.Span)
            writer.Write("No Columns defninitions available for the table. !!!")
            writer.RenderEndTag()
        End If

        ' Runs after all hand-written markup, so whatever the base class renders follows the form.
        MyBase.Render(writer)
    End Sub
    ''' <summary>
    ''' Writes a select from a semicolon-separated list, with an empty-valued -Select- option first.
    ''' Example: "Open;Closed" gives the options ""/-Select-, Open/Open and Closed/Closed. It adds
    ''' 35px to the right column when Num is even and to the left when odd, matching Render's
    ''' placement, and returns the same writer.
    ''' </summary>
    Function CtrlDropDown(ByVal writer As System.Web.UI.HtmlTextWriter, ByVal PPrompts As Boolean, ByVal validationlist As String, ByVal Num As Integer, ByVal ColName As String) As HtmlTextWriter

        Dim TokenIndex As Integer

        Tabindex += 1


        If Num Mod 2 = 0 Then
            RDiv_Height += 35

        Else

            LDiv_Height += 35
        End If

        writer.AddAttribute("id", "" + ColName + "")
        writer.AddAttribute("name", "" + ColName + "")
        writer.AddAttribute("style", "height:25px;")
        writer.AddAttribute("Class", "gDropDownList")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.RenderBeginTag(HtmlTextWriterTag.Select)
        ' Prepending puts the prompt at index 0, which is the only token given an empty value, so
        ' a form with nothing chosen sends an empty string.
        validationlist = "-Select-" & ";" & validationlist


        ' Splitting keeps empty tokens, so a trailing or doubled semicolon produces an extra blank
        ' option.
        Dim arrTokens() As String = validationlist.Split(";")
        For TokenIndex = 0 To arrTokens.Length - 1

            If TokenIndex = 0 Then

                writer.AddAttribute("value", "")
            Else


                writer.AddAttribute("value", "" & arrTokens(TokenIndex) + "")
            End If


            writer.RenderBeginTag(HtmlTextWriterTag.Option)

            writer.Write("" & arrTokens(TokenIndex) + "")

            writer.RenderEndTag()

        Next

        writer.RenderEndTag()

        CtrlDropDown = writer

    End Function
    ''' <summary>
    ''' Writes a select filled from a lookup table: each option's value is column 0 and its text is
    ''' built from the other columns. The select's width depends on how many columns the lookup
    ''' returned. It adds 35px to the side picked by Num's parity and returns the same writer.
    ''' </summary>
    Function CtrlDropDownLookUp(ByVal writer As System.Web.UI.HtmlTextWriter, ByVal PPrompts As Boolean, ByVal LookUpDT As DataTable, ByVal Num As Integer, ByVal ColName As String) As HtmlTextWriter

        Dim i As Integer
        Dim j As Integer
        Dim valuelist As String = ""
        Dim listwidth As Integer

        Tabindex += 1

        If Num Mod 2 = 0 Then
            RDiv_Height += 35

        Else

            LDiv_Height += 35
        End If


        writer.AddAttribute("id", "" + ColName + "")
        writer.AddAttribute("name", "" + ColName + "")

        i = LookUpDT.Columns.Count


        ' Width grows with the number of lookup columns and stops at 300px. Example: 3 columns
        ' give 270px, and 6 columns give 300px.
        Select Case i

            Case 1
                listwidth = 100
            Case 2
                listwidth = 200
            Case 3
                listwidth = 270
            Case 4
                listwidth = 300
            Case Else
                listwidth = 300
        End Select

        writer.AddAttribute("style", "height:25px;width:" & listwidth & "px;")

        writer.AddAttribute("Class", "gDropDownList")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")


        writer.RenderBeginTag(HtmlTextWriterTag.Select)


        ' Empty-valued prompt option so that no lookup row is chosen by default.
        writer.AddAttribute("value", "")

        writer.RenderBeginTag(HtmlTextWriterTag.Option)

        writer.Write("---Select---")

        writer.RenderEndTag()


        For i = 0 To LookUpDT.Rows.Count - 1

            ' The value is always column 0, whatever columns follow it.
            writer.AddAttribute("value", "" + LookUpDT.Rows(i)(0).ToString() + "")

            writer.RenderBeginTag(HtmlTextWriterTag.Option)

            ' With a single column this loop does not run and the option shows its value.
            valuelist = LookUpDT.Rows(i)(0).ToString()
            ' Example: a row (7, "North", "N") gives value 7 and text "North|N"; a two-column row
            ' (7, "North") gives text "North".
            For j = 1 To LookUpDT.Columns.Count - 1

                If j = 1 Then
                    valuelist = LookUpDT.Rows(i)(j).ToString()
                Else
                    valuelist = valuelist & "|" & LookUpDT.Rows(i)(j).ToString()
                End If

            Next
            ' The option text is HTML-encoded, so lookup data cannot inject markup into the list.
            writer.Write("" & System.Web.HttpUtility.HtmlEncode(valuelist) & "")

            writer.RenderEndTag()

        Next

        writer.RenderEndTag()
        CtrlDropDownLookUp = writer
    End Function
    ''' <summary>
    ''' Writes a 5-row, 60px-high textarea named after the column, with its maxlength taken from the
    ''' column length. It adds 70px to the side picked by Num's parity, which leaves 10px below the
    ''' box, and returns the same writer.
    ''' </summary>
    Function CtrlTextArea(ByVal writer As System.Web.UI.HtmlTextWriter, ByVal PPrompts As Boolean, ByVal ColName As String, ByVal Col_Maxlen As String, ByVal Num As Integer, ByVal random As Integer) As HtmlTextWriter
        Tabindex += 1


        If Num Mod 2 = 0 Then
            RDiv_Height += 70

        Else

            LDiv_Height += 70
        End If
        writer.AddAttribute("id", "" + ColName + "")
        writer.AddAttribute("name", "" + ColName + "")
        writer.AddAttribute("onmousemove", "this.style.background='#E0FFFF';")
        writer.AddAttribute("onmouseout", "this.style.background='#ffffff';")

        writer.AddAttribute("style", "height:60px;")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        ' Col_Maxlen arrives as text, so it is joined into the attribute unchanged.
        writer.AddAttribute("maxlength", "" + Col_Maxlen + "")
        writer.AddAttribute("rows", "5")
        writer.RenderBeginTag(HtmlTextWriterTag.Textarea)
        writer.RenderEndTag()

        CtrlTextArea = writer

    End Function
    ''' <summary>
    ''' Writes a text input whose width is 7px per allowed character, e.g. 20 gives 140px.
    ''' Col_Maxlen is text and is converted implicitly for the multiplication, so it must be
    ''' numeric. The input adds 30px to the side picked by Num's parity, and the same writer is
    ''' returned.
    ''' </summary>
    Function CtrlTextBox(ByVal writer As System.Web.UI.HtmlTextWriter, ByVal PPrompts As Boolean, ByVal ColName As String, ByVal Col_Maxlen As String, ByVal Num As Integer, ByVal random As Integer) As HtmlTextWriter

        Tabindex += 1

        If Num Mod 2 = 0 Then
            RDiv_Height += 30

        Else

            LDiv_Height += 30
        End If


        writer.AddAttribute("id", "" + ColName + "")
        writer.AddAttribute("name", "" + ColName + "")
        writer.AddAttribute("onmousemove", "this.style.background='#E0FFFF';")
        ' The mouse-out handler is the page script OnMouseOutStyle, while mouse-move sets the
        ' highlight colour inline.
        writer.AddAttribute("onmouseout", "OnMouseOutStyle(this);")
        writer.AddAttribute("maxlength", "" + Col_Maxlen + "")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.AddAttribute("style", "width:" & (Col_Maxlen * 7) & "px;height:15px;")
        writer.AddAttribute("Class", "gTextField")
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()

        CtrlTextBox = writer
    End Function
    ''' <summary>
    ''' Writes the date input with the same sizing rule as CtrlTextBox, e.g. 30 gives 210px, plus an
    ''' onChange call to showDates. Render adds the calendar image and error div into the same
    ''' container after it returns. The input adds 30px to the side picked by Num's parity.
    ''' </summary>
    Function CtrlDateTextBox(ByVal writer As System.Web.UI.HtmlTextWriter, ByVal PPrompts As Boolean, ByVal Col_Maxlen As String, ByVal Num As Integer, ByVal Col_Name As String) As HtmlTextWriter

        Tabindex += 1

        If Num Mod 2 = 0 Then
            RDiv_Height += 30

        Else

            LDiv_Height += 30
        End If

        writer.AddAttribute("onChange", "javascript:showDates(this);")
        writer.AddAttribute("id", "" + Col_Name + "")
        writer.AddAttribute("name", "" + Col_Name + "")
        writer.AddAttribute("onmousemove", "this.style.background='#E0FFFF';")
        writer.AddAttribute("onmouseout", "OnMouseOutStyle(this);")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.AddAttribute("maxlength", "" + Col_Maxlen + "")
        writer.AddAttribute("style", "width:" & (Col_Maxlen * 7) & "px;height:15px;")
        writer.AddAttribute("Class", "gTextField")
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()

        CtrlDateTextBox = writer
    End Function
    ''' <summary>
    ''' Writes a checkbox input 4px wide per unit of Col_Maxlen, so the value 5 passed by Render
    ''' gives 20px. It adds 30px to the side picked by Num's parity.
    ''' </summary>
    Function CtrlCheckBox(ByVal writer As System.Web.UI.HtmlTextWriter, ByVal PPrompts As Boolean, ByVal Col_Maxlen As String, ByVal Num As Integer, ByVal Col_Name As String) As HtmlTextWriter

        Tabindex += 1


        If Num Mod 2 = 0 Then
            RDiv_Height += 30

        Else

            LDiv_Height += 30
        End If
        writer.AddAttribute("id", "" + Col_Name + "")
        writer.AddAttribute("name", "" + Col_Name + "")
        writer.AddAttribute("onmousemove", "this.style.background='#E0FFFF';")
        writer.AddAttribute("onmouseout", "OnMouseOutStyle(this);")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.AddAttribute("style", "width:" & (Col_Maxlen * 4) & "px;height:20px;")
        writer.AddAttribute("Class", "gTextField")
        writer.AddAttribute("Type", "checkbox")
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()

        CtrlCheckBox = writer
    End Function
    ''' <summary>
    ''' Writes a right-aligned input for numeric value columns, 5px wide per unit of txtboxwidth (10
    ''' gives 50px), with its maxlength taken from the column length. It adds 30px to the side
    ''' picked by Num's parity.
    ''' </summary>
    Function CtrlTextBoxForValue(ByVal writer As System.Web.UI.HtmlTextWriter, ByVal PPrompts As Boolean, ByVal ColName As String, ByVal Col_Maxlen As String, ByVal txtboxwidth As String, ByVal Num As Integer) As HtmlTextWriter

        Tabindex += 1


        If Num Mod 2 = 0 Then
            RDiv_Height += 30

        Else

            LDiv_Height += 30
        End If

        writer.AddAttribute("id", "" + ColName + "")
        writer.AddAttribute("name", "" + ColName + "")
        writer.AddAttribute("onmousemove", "this.style.background='#E0FFFF';")
        writer.AddAttribute("onmouseout", "OnMouseOutStyle(this);")
        writer.AddAttribute("maxlength", "" + Col_Maxlen + "")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.AddAttribute("style", "width:" & (txtboxwidth * 5) & "px;height:15px;text-align:right;")
        writer.AddAttribute("Class", "gTextField")
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()

        CtrlTextBoxForValue = writer


    End Function
    ''' <summary>
    ''' Writes a "&lt;" button, a 3-character input named after the column and a "&gt;" button,
    ''' calling the page scripts SubstractValue, ValidateVisitdays and AddValue. Only the input gets
    ''' a tab index. The group adds 20px to the side picked by Num's parity.
    ''' </summary>
    Function CtrlVisitDays(ByVal writer As System.Web.UI.HtmlTextWriter, ByVal PPrompts As Boolean, ByVal Col_Name As String, ByVal Num As Integer, ByVal timeperiod As String, ByVal DefReview As Integer) As HtmlTextWriter

        Tabindex += 1

        If Num Mod 2 = 0 Then
            RDiv_Height += 20

        Else

            LDiv_Height += 20
        End If

        writer.AddAttribute("id", "btnless")
        writer.AddAttribute("name", "btnless")
        writer.AddAttribute("Type", "button")

        ' All three elements are disabled unless the time period trims to "I" and the prompt is
        ' not protected. Example: "I " with PPrompts False stays enabled, while "M", or "I" with
        ' PPrompts True, is disabled.
        If Not timeperiod.Trim() = "I" Or PPrompts = True Then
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
        writer.AddAttribute("onmousemove", "this.style.background='#E0FFFF';")
        writer.AddAttribute("onmouseout", "OnMouseOutStyle(this);")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.AddAttribute("maxlength", "3")
        ' Same condition as for the buttons, so the box and both buttons are always enabled or
        ' disabled together.
        If Not timeperiod.Trim() = "I" Or PPrompts = True Then
            writer.AddAttribute("disabled", "true")
        End If
        writer.AddAttribute("style", "width:20px;height:15px;")
        writer.AddAttribute("Class", "gTextField")
        writer.AddAttribute("onChange", "Javascript:ValidateVisitdays(this);")

        ' Starts at DefReview, which is 0 when the table definition has no default.
        writer.AddAttribute("value", "" & DefReview & "")
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()

        writer.AddAttribute("id", "btngreater")
        writer.AddAttribute("name", "btngreater")
        writer.AddAttribute("Type", "button")
        If Not timeperiod.Trim() = "I" Or PPrompts = True Then
            writer.AddAttribute("disabled", "true")
        End If
        writer.AddAttribute("style", "width:20px;height:18px;vertical-align :top;")
        writer.AddAttribute("Class", "gButton")
        writer.AddAttribute("onclick", "javascript:AddValue();")
        writer.RenderBeginTag(HtmlTextWriterTag.Button)
        writer.Write(">")
        writer.RenderEndTag()

       
        CtrlVisitDays = writer
    End Function
    ''' <summary>
    ''' Calls CreateChildControls directly before the base binding; that override only defers to the
    ''' base class, so this control adds no child controls of its own to bind.
    ''' </summary>
    Public Overrides Sub DataBind()

        CreateChildControls()
        MyBase.DataBind()
    End Sub
    Protected Overrides Sub CreateChildControls()
        'Ensures base class method in the pipeline is called
        MyBase.CreateChildControls()

    End Sub

End Class
