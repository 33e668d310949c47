Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports MM_Oracle_DBConnection
Imports System.Data


''' <summary>
''' Writes a filter form as HTML for one table. Render reads the table's time period, then its
''' filterable column definitions, and places each labelled column in an absolutely positioned
''' two-column grid. For each column it picks a control kind from the lookup settings or the column
''' name and calls a Ctrl* function, which writes the element onto the same writer and returns it.
''' Those functions share the Tabindex counter and the LDiv_Height/RDiv_Height offsets, so call
''' order sets tab order and vertical layout. Earlier values come back from the SummaryFilter
''' hashtable, keyed by column name, which is also each element's id and name.
''' </summary>
Public Class SummaryFilter
    Inherits System.Web.UI.WebControls.CompositeControl

#Region "Property & Declaration"
    ''' <summary>
    ''' Built from Provider and ConnectionString. Render creates it twice, and the second instance
    ''' is also used for the lookup-table queries inside the column loop.
    ''' </summary>
    Dim oTable As BrateZo.PseudoTables
    ''' <summary>
    ''' Filter column definitions, one row per candidate field, rendered in row order.
    ''' </summary>
    Dim Dtable As DataTable
    Dim validationList As String = ""
    ''' <summary>
    ''' Table number held as text. Render sets it to "0" when blank so that the numeric "&gt; 0"
    ''' test selects the lookup branch only for a real table number.
    ''' </summary>
    Dim validTable As String
    ''' <summary>
    ''' Every Ctrl* function returns the writer it was given, so this is the same writer as Render's
    ''' and the attributes added through it apply to the next tag in the same output.
    ''' </summary>
    Dim CtrlType As HtmlTextWriter
    ''' <summary>
    ''' Each Ctrl* call adds one before writing TABINDEX, so the first control gets 2 and later
    ''' controls follow the order Render calls them in.
    ''' </summary>
    Dim Tabindex As Integer = 1
    Dim Col_Mandatory As String
    Dim Valid_Format As String
    Dim Valid_Column As String
    Dim Valid_Display As String
    Dim vTimePeriod As String
    Dim ColString As String
    Dim dtLookup As DataTable
    ''' <summary>
    ''' Also read directly by CtrlTextArea for its maxlength attribute, in addition to being passed
    ''' to CtrlTextBox.
    ''' </summary>
    Dim Col_Maxlen As Integer
    ''' <summary>
    ''' Also read directly by CtrlTextBox for its SummaryFilter lookup. Render sets it to the same
    ''' value it passes as the column-name argument.
    ''' </summary>
    Dim Col_Name As String
    Dim Col_Calc As String
    ''' <summary>
    ''' Running pixel heights of the left and right grid columns. Each Ctrl* call adds its control's
    ''' height to the side that matches the parity of its Num. Render places the next block on that
    ''' side at this height plus 3.
    ''' </summary>
    Dim LDiv_Height As Integer = 0
    Dim RDiv_Height As Integer = 0
    Dim DInfo As DataTable
    Dim TPeriod As String
    ''' <summary>
    ''' Left as Nothing when DEFAULT_REVIEW is null.
    ''' </summary>
    Dim DEF_REVIEW As String
    Dim TblTpriod As DataTable

    <System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Description("This gives TableNo for we making whole control"), _
     System.ComponentModel.Browsable(True)> _
    Public Property TableNo() As Integer
        Get
            ' ViewState returns Nothing when this was never set, and that converts to 0 for the
            ' Integer result.
            Return ViewState("tblno")
        End Get

        Set(ByVal Value As Integer)
            ViewState("tblno") = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue(""), _
    System.ComponentModel.Category("Behaviour"), _
    System.ComponentModel.Description("Provide here the Provider Name (Oracle OR Sql Server)")> _
    Public Property Provider() As String

        Get
            Return ViewState("Provider")
        End Get
        Set(ByVal Value As String)
            ViewState("Provider") = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Category("Behaviour"), _
    System.ComponentModel.Description("Provide here connection string to connect from database")> _
     Public Property ConnectionString() As String
        Get
            Return ViewState("ConnectionString")
        End Get

        Set(ByVal Value As String)
            ViewState("ConnectionString") = Value
        End Set

    End Property
    <System.ComponentModel.Browsable(True), _
     System.ComponentModel.Category("Behaviour"), _
    System.ComponentModel.DefaultValue(""), _
     System.ComponentModel.Description("For Making data persist after filter")> Public Property SummaryFilter() As System.Collections.Hashtable
        Get
            ' Maps a column name to its earlier value. The Ctrl* functions call Contains on it, so
            ' it must be assigned before Render; otherwise those calls throw a
            ' NullReferenceException.
            Return ViewState("SummaryFilter")
        End Get
        Set(ByVal Value As Hashtable)
            ViewState("SummaryFilter") = Value
        End Set
    End Property

    ''' <summary>
    ''' A field that is not cleared between rows. A lookup column with an empty Valid_Display
    ''' therefore passes whatever an earlier lookup column set, or Nothing if none did.
    ''' </summary>
    Dim orderby As String
#End Region
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)

        ' Used only to build element ids, so those ids change on every render and cannot be relied
        ' on across requests.
        Dim n As New Random
        oTable = New BrateZo.PseudoTables(Provider, ConnectionString)
        ' Only row 0 is read, so the table definition must return at least one row or the next
        ' line throws.
        DInfo = oTable.Select_Column_MMTableDef(TableNo)
        TPeriod = DInfo.Rows(0).Item("TIME_PERIOD").ToString
        If Not IsDBNull(DInfo.Rows(0).Item("DEFAULT_REVIEW")) Then
            DEF_REVIEW = DInfo.Rows(0).Item("DEFAULT_REVIEW")
        End If
        oTable = New BrateZo.PseudoTables(Provider, ConnectionString)
        ' When this returns no rows, nothing is written at all, not even MainDiv.
        Dtable = oTable.SELECT_FILTERCOL_MMCOLUMNDEF(TableNo)
        If Dtable.Rows.Count > 0 Then
            Dim Col_Num As Integer = 1
            Dim i As Integer
            Dim RandNo As Integer
            'string array for textarea column
            Dim TxtArea_ColArr() As String = {"NAME", "ADDRESS1", "ADDRESS2", "ADDRESS3", "ADDRESS4", "ADDRESS5", "COUNTRY1", "COUNTRY2", "COUNTRY3", "URL1", "URL2", "URL3", "URL4", "EMAIL1", "EMAIL2", "EMAIL3", "EMAIL4", "FAX1", "FAX2", "PHONE1", "PHONE2", "PHONE3", "PHONE4", "MOBILE1", "MOBILE2", "VERSION1", "VERSION2", "VERSION3", "VERSION4", "VERSION5", "STATUS1", "STATUS2", "STATUS3", "STATUS4", "STATUS5", "NOTES1", "NOTES2", "NOTES3", "NOTES4", "NOTES5", "USER_ID1", "USER_ID2", "USER_ID3", "USER_ID4", "USER_ID5", "USER_ID6", "USER_ID7", "USER_ID8", "USER_ID9", "USER_ID10", "REF1", "REF2", "REF3", "REF4", "REF5", "TIMEPERIOD", "ID"}
            'string array for ValueBox column
            Dim ValBox_ColArr() As String = {"VALUE1", "VALUE2", "VALUE3", "VALUE4", "VALUE5", "VALUE6", "VALUE7", "VALUE8", "VALUE9", "VALUE10", "VALUE11", "VALUE12", "VALUE13", "VALUE14", "VALUE15", "VALUE16", "VALUE17", "VALUE18", "VALUE19", "VALUE20", "LINE_NO"}
            'String array for DateTextBox
            Dim DateBox_ColArr() As String = {"DATE1", "DATE2", "DATE3", "DATE4", "DATE5", "DATE6", "DATE7", "DATE8", "DATE9", "DATE10", "SCHEDULED_START", "SCHEDULED_FINISH", "NEXT_VISIT_DATE"}
            'string array for TextBox
            Dim TxtBox_ColArr() As String = {"TIME1", "TIME2", "TIME3", "TIME4", "TIME5"}
            ' Exact, case-sensitive matches of the trimmed Column_name against these lists decide
            ' the control in the final Else branch. No name appears in two lists, so at most one
            ' control is written there. A name found in no list, and not VISIT_FREQ_DAYS, gets a
            ' label but no input and adds no height.
            Dim Ckbox_ColArr() As String = {"FLAGS1", "FLAGS2", "FLAGS3", "FLAGS4", "FLAGS5", "FLAGS6", "FLAGS7", "FLAGS8", "FLAGS9", "FLAG10", "DONE_MARKER"}
            ' Container 780px wide. Every field block inside it is absolutely positioned at left 0
            ' or 390px, so its height comes from nothing but the top offsets.
            writer.AddAttribute("style", "width:780px;background-color:#d1e6cc;position:absolute;left:0px;")
            writer.AddAttribute("ID", "MainDiv")
            writer.RenderBeginTag(HtmlTextWriterTag.Div)
            If Dtable.Rows.Count > 0 Then

                For i = 0 To Dtable.Rows.Count - 1
                    ' A row with a blank label writes nothing, but Col_Num still increments at the
                    ' end of the loop, so a skipped row still flips the side used by the next row.
                    If Not Dtable.Rows(i).Item("column_label").ToString.Trim = "" Then

                        Col_Maxlen = Dtable.Rows(i).Item("Column_MaxLen").ToString
                        Col_Name = Dtable.Rows(i).Item("Column_name").ToString.Trim
                        Valid_Format = Dtable.Rows(i).Item("Valid_Format").ToString
                        Col_Mandatory = Dtable.Rows(i).Item("Column_Mandatory").ToString
                        ' Holds the text "True" when Column_Calc has any value and "False" when it
                        ' is null.
                        Col_Calc = IIf(Dtable.Rows(i).Item("Column_Calc") Is DBNull.Value, "False", "True")
                        Valid_Column = Dtable.Rows(i).Item("Valid_Column").ToString
                        Valid_Display = Dtable.Rows(i).Item("valid_Display").ToString
                        validationList = Dtable.Rows(i).Item("Validation_List").ToString
                        validTable = Dtable.Rows(i).Item("VALID_TABLE").ToString
                        If validTable = "" Then
                            validTable = 0

                        End If
                        ' Odd Col_Num goes left and even goes right. For example, column 1 is
                        ' placed at top 3px; if it becomes a 30px text box, LDiv_Height is 30 and
                        ' column 3 is placed at top 33px.
                        If Col_Num Mod 2 <> 0 Then
                            writer.AddAttribute("style", "position:absolute;left:0px;top:" & LDiv_Height + 3 & "px;width:390px;")
                        Else
                            writer.AddAttribute("style", "position:absolute;left:390px;top:" & RDiv_Height + 3 & "px;width:390px;")

                        End If
                        writer.AddAttribute("Class", "gBoldBlackText")
                        writer.AddAttribute("Id", "Div" & n.Next)
                        writer.RenderBeginTag(HtmlTextWriterTag.Div)
                        writer.AddAttribute("style", "vertical-align:top;width:130px;float:left;text-align:right;")
                        writer.AddAttribute("Id", "Div" & n.Next)
                        writer.AddAttribute("onmouseover", "javascript:Closeit();")
                        writer.RenderBeginTag(HtmlTextWriterTag.Div)
                        ' The label is HTML-encoded and followed by a non-breaking space before
                        ' the control div.
                        writer.Write("" & HttpUtility.HtmlEncode(Dtable.Rows(i).Item("column_label").ToString) & "&nbsp;")

                        writer.RenderEndTag()
                        writer.AddAttribute("style", "width:256px;float:right;")
                        writer.AddAttribute("Id", "Div" & n.Next)
                        writer.RenderBeginTag(HtmlTextWriterTag.Div)

                        ' The text "0" compares as not greater than 0, so a lookup table takes
                        ' priority over Validation_List, and Validation_List takes priority over
                        ' the name-based controls.
                        If validTable > 0 Then

                            TblTpriod = oTable.Select_Column_MMTableDef(validTable)
                            ' The lookup table's own time period, passed to LOOKUP_LIST next to
                            ' this table's TPeriod.
                            vTimePeriod = TblTpriod.Rows(0).Item("TIME_PERIOD").ToString
                            ColString = Valid_Column
                            If Not Valid_Display = "" Then
                                ' With Valid_Column "CODE" and Valid_Display "NAME,CITY", orderby
                                ' becomes "NAME" and ColString becomes "CODE,NAME,CITY".
                                Dim vValidatn As Array = Valid_Display.Split(",")
                                orderby = vValidatn(0)
                                ColString &= "," & Valid_Display

                            End If
                            ' Arguments in order: a fixed first argument, this table's time
                            ' period, the lookup table's time period, the lookup table number, the
                            ' column list and the order-by column.
                            dtLookup = oTable.LOOKUP_LIST("Q1-2005", TPeriod, vTimePeriod, validTable, ColString, orderby)
                            CtrlType = CtrlDropDownLookUp(writer, Col_Calc, dtLookup, Col_Num, Col_Name)
                            ' Each branch writes the same hidden div straight after its control.
                            ' Its id is "ErrImgDiv" plus the column name, so each field gets its
                            ' own.
                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                            CtrlType.RenderEndTag()

                        ElseIf Not validationList = "" Then
                            CtrlType = CtrlDropDown(writer, Col_Calc, validationList, Col_Num, Col_Name)
                            CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                            CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                            CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                            CtrlType.RenderEndTag()
                        Else
                            Dim j As Integer
                            Dim k As Integer
                            Dim l As Integer
                            Dim m As Integer
                            Dim n1 As Integer
                            For j = 0 To Ckbox_ColArr.Length - 1
                                If Col_Name = Ckbox_ColArr(j) Then
                                    ' Fixed length 5 gives a checkbox width of 5*4 = 20px.
                                    CtrlType = CtrlCheckBox(writer, Col_Calc, 5, Col_Num, Col_Name)
                                End If
                            Next
                            For k = 0 To DateBox_ColArr.Length - 1
                                If Col_Name = DateBox_ColArr(k) Then

                                    If Valid_Format = "" Then
                                        ' Used only for the calendar call below, not for the input
                                        ' itself.
                                        Valid_Format = "DD/MM/YYYY"
                                    End If
                                    ' One random number is shared by the calendar icon's id and
                                    ' name so that the two match.
                                    RandNo = n.Next
                                    ' Max length 30 gives maxlength 30 and a width of 30*7 =
                                    ' 210px.
                                    CtrlType = CtrlDateTextBox(writer, Col_Calc, 30, Col_Num, Col_Name)

                                    ' The script finds the input as document.aspnetForm plus the
                                    ' column name, so it depends on the name attribute that
                                    ' CtrlDateTextBox writes and on a form named aspnetForm.
                                    CtrlType.AddAttribute("onclick", "javascript:displayCalendar(document.aspnetForm." & Col_Name & ",'" & Valid_Format & "',this)")
                                    CtrlType.AddAttribute("id", "daysOfMonthPos" & RandNo)
                                    CtrlType.AddAttribute("border", "0")
                                    CtrlType.AddAttribute("align", "absmiddle")
                                    CtrlType.AddAttribute("value", "Cal")
                                    CtrlType.AddAttribute("alt", "click to select a date")
                                    CtrlType.AddAttribute("src", "../images/calendar_icon.gif")
                                    CtrlType.AddAttribute("width", "16")
                                    CtrlType.AddAttribute("height", "16")
                                    CtrlType.AddAttribute("Style", "cursor: hand")
                                    CtrlType.AddAttribute("name", "daysOfMonth" & RandNo)
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Img)
                                    CtrlType.RenderEndTag()
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()
                                End If
                            Next
                            For l = 0 To TxtBox_ColArr.Length - 1
                                If Col_Name = TxtBox_ColArr(l) Then
                                    ' TIME columns always get maxlength 30 and a width of 210px,
                                    ' whatever Column_MaxLen says.
                                    CtrlType = CtrlTextBox(writer, Col_Calc, Col_Name, 30, Col_Num, n.Next)
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()
                                End If
                            Next
                            If Col_Name = "VISIT_FREQ_DAYS" Then

                                ' DEF_REVIEW is a String passed to an Integer parameter, so it is
                                ' converted implicitly; Nothing becomes 0.
                                CtrlType = CtrlVisitDays(writer, Col_Name, Col_Num, TPeriod, DEF_REVIEW)
                                CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                CtrlType.RenderEndTag()

                            End If
                            For m = 0 To ValBox_ColArr.Length - 1
                                If Col_Name = ValBox_ColArr(m) Then

                                    ' Max length 10 gives a right-aligned box 10*9 = 90px wide.
                                    CtrlType = CtrlTextBoxForValue(writer, Col_Name, 10, Col_Num)
                                    CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                    CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                    CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                    CtrlType.RenderEndTag()
                                End If
                            Next
                            For n1 = 0 To TxtArea_ColArr.Length - 1
                                If Col_Name = TxtArea_ColArr(n1) Then
                                    ' Long text columns get a 60px text area. Shorter ones get a
                                    ' text box sized to their length, for example max length 20
                                    ' gives a width of 140px.
                                    If Col_Maxlen > 40 Then
                                        CtrlType = CtrlTextArea(writer, Col_Calc, Col_Name, Col_Num, n.Next)
                                        CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                        CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                        CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                        CtrlType.RenderEndTag()
                                    Else

                                        CtrlType = CtrlTextBox(writer, Col_Calc, Col_Name, Col_Maxlen, Col_Num, n.Next)

                                        CtrlType.AddAttribute("style", "display:none;position:absolute;float:right;vertical-align:middle;")
                                        CtrlType.AddAttribute("Id", "ErrImgDiv" & Col_Name & "")
                                        CtrlType.RenderBeginTag(HtmlTextWriterTag.Div)
                                        CtrlType.RenderEndTag()
                                    End If
                                End If
                            Next
                        End If
                        ' Closes the 256px control div, then the next call closes the field block
                        ' opened for this column.
                        writer.RenderEndTag()

                        writer.RenderEndTag()

                    End If
                    Col_Num = Col_Num + 1

                Next

            End If

            ' Closes MainDiv.
            writer.RenderEndTag()


        End If
    End Sub
#Region "Control Function"
    ''' <summary>
    ''' Writes a select built from a semicolon-separated list and marks the option that equals the
    ''' stored filter value.
    ''' </summary>
    Function CtrlDropDown(ByVal writer As HtmlTextWriter, ByVal Col_Calc As String, ByVal validationlist As String, ByVal Num As Integer, ByVal ColName As String) As HtmlTextWriter
        Tabindex = Tabindex + 1
        ' Even Num adds to the right column, which matches Render's placement of even Col_Num on
        ' the right.
        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 35

        Else
            LDiv_Height = LDiv_Height + 35

        End If
        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("name", "" & ColName & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("style", "height:25px;")
        writer.AddAttribute("Class", "gDropDownList")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        ' For example, "A;B" becomes "-Select-;A;B" and gives three options. The first one posts
        ' an empty value.
        validationlist = ("-Select-;" & validationlist)
        writer.RenderBeginTag(HtmlTextWriterTag.Select)
        Dim list() As String = validationlist.Split(";")
        Dim i As Integer
        For i = 0 To list.Length - 1
            If i = 0 Then
                writer.AddAttribute("value", "")

            Else
                writer.AddAttribute("value", "" & list(i) & "")
            End If
            ' The trimmed item is compared with the stored value, but the value attribute written
            ' above keeps the item untrimmed.
            If SummaryFilter.Contains(ColName) Then
                If list(i).Trim = SummaryFilter(ColName) Then
                    writer.AddAttribute("selected", "true")
                End If
            End If

            writer.RenderBeginTag(HtmlTextWriterTag.Option)

            writer.Write("" & HttpUtility.HtmlEncode(list(i)) & "")

            writer.RenderEndTag()
        Next
        writer.RenderEndTag()
        Return writer
    End Function
    ''' <summary>
    ''' Writes a select from lookup rows. Column 0 is each option's value, and the remaining columns
    ''' form the visible text.
    ''' </summary>
    Function CtrlDropDownLookUp(ByVal writer As HtmlTextWriter, ByVal Col_Calc As String, ByVal LookUpDT As DataTable, ByVal Num As Integer, ByVal ColName As String) As HtmlTextWriter
        Dim str As String = ""
        Tabindex = Tabindex + 1
        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 35
        Else
            LDiv_Height = LDiv_Height + 35
        End If
        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("name", "" & ColName & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        Dim size As Integer
        ' Width grows with the number of lookup columns: 1 gives 100px, 2 gives 200px, 3 gives
        ' 270px, and 4 or more give 300px.
        Select Case (LookUpDT.Columns.Count)
            Case 1
                size = 100
            Case 2
                size = 200
            Case 3
                size = 270
            Case 4
                size = 300
            Case Else
                size = 300
        End Select
        writer.AddAttribute("style", "height:25px;width:" & size & "px;")
        writer.AddAttribute("Class", "gDropDownList")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.RenderBeginTag(HtmlTextWriterTag.Select)
        ' The placeholder posts an empty value, so an unselected lookup submits nothing for this
        ' column.
        writer.AddAttribute("value", "")
        writer.RenderBeginTag(HtmlTextWriterTag.Option)

        writer.Write("---Select---")

        writer.RenderEndTag()
        Dim i, j As Integer
        For i = 0 To LookUpDT.Rows.Count - 1
            writer.AddAttribute("value", "" & LookUpDT.Rows(i).Item(0).ToString & "")
            writer.RenderBeginTag(HtmlTextWriterTag.Option)
            str = LookUpDT.Rows(i).Item(0).ToString
            ' With one column the text is column 0. Otherwise column 0 is replaced by column 1 and
            ' the rest are appended, for example a row ("X1","Alpha","Paris") shows "Alpha     |
            ' Paris" with value "X1".
            For j = 1 To LookUpDT.Columns.Count - 1
                If j = 1 Then
                    str = (LookUpDT.Rows(i).Item(j).ToString)
                Else
                    str = str & "     |     " & LookUpDT.Rows(i).Item(j).ToString

                End If
            Next
            writer.Write("" & HttpUtility.HtmlEncode(str) & "")

            writer.RenderEndTag()
        Next
        writer.RenderEndTag()
        Return writer
    End Function
    ''' <summary>
    ''' A text area takes 70px of column height, more than the 30px used by single-line inputs.
    ''' </summary>
    Function CtrlTextArea(ByVal writer As HtmlTextWriter, ByVal Col_Calc As String, ByVal ColName As String, ByVal Num As Integer, ByVal random As Integer) As HtmlTextWriter

        Tabindex = Tabindex + 1
        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 70

        Else
            LDiv_Height = LDiv_Height + 70
        End If
        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("name", "" & ColName & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("style", "height:60px;")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        ' Takes the field Col_Maxlen set by Render for the current row, because this function has
        ' no length parameter.
        writer.AddAttribute("maxlength", "" & Col_Maxlen & "")
        writer.AddAttribute("rows", "5")
        writer.AddAttribute("onblur", "javascript:txtValid('" & ColName & "',this);")
        writer.RenderBeginTag(HtmlTextWriterTag.Textarea)
        If SummaryFilter.Contains(ColName) Then

            ' The earlier value is written HTML-encoded as the element's content, since a text
            ' area has no value attribute.
            writer.WriteEncodedText(Convert.ToString(SummaryFilter(ColName)))

        End If
        writer.RenderEndTag()
        Return writer
    End Function
    ''' <summary>
    ''' The length arrives as a String, and "* 7" converts it to a number, so it must hold digits.
    ''' </summary>
    Function CtrlTextBox(ByVal writer As HtmlTextWriter, ByVal Col_Calc As String, ByVal ColName As String, ByVal Col_Maxlen As String, ByVal Num As Integer, ByVal random As Integer) As HtmlTextWriter

        Tabindex = Tabindex + 1
        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 30

        Else
            LDiv_Height = LDiv_Height + 30
        End If

        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("name", "" & ColName & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("maxlength", "" & Col_Maxlen & "")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.AddAttribute("style", "width:" & (Col_Maxlen * 7) & "px;height:15px;")
        writer.AddAttribute("Class", "gTextField")
        writer.AddAttribute("onblur", "javascript:txtValid('" & ColName & "',this);")
        writer.AddAttribute("onkeydown", "if(event.keyCode == 13 || event.which == 13){return event.keyCode = '\''.charCodeAt();}")

        ' Uses the field Col_Name rather than the ColName parameter; Render gives both the same
        ' value.
        If SummaryFilter.Contains(Col_Name) Then
            writer.AddAttribute("value", "" & SummaryFilter(Col_Name) & "")
        End If
        writer.RenderBeginTag(HtmlTextWriterTag.Input)

        writer.RenderEndTag()
        Return writer
    End Function
    ''' <summary>
    ''' Same layout as CtrlTextBox, but adds an onChange call to showDates. Render writes the
    ''' calendar icon right after it.
    ''' </summary>
    Function CtrlDateTextBox(ByVal writer As HtmlTextWriter, ByVal Col_Calc As String, ByVal Col_Maxlen As String, ByVal Num As Integer, ByVal Col_Name As String) As HtmlTextWriter
        Tabindex = Tabindex + 1
        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 30

        Else
            LDiv_Height = LDiv_Height + 30

        End If
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("onChange", "javascript:showDates(this);")

        writer.AddAttribute("onblur", "javascript:txtValid('" & Col_Name & "',this);")
        writer.AddAttribute("id", "" & Col_Name & "")
        writer.AddAttribute("name", "" & Col_Name & "")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")

        writer.AddAttribute("maxlength", "" & Col_Maxlen & "")
        writer.AddAttribute("style", "width:" & (Col_Maxlen * 7) & "px;height:15px;")
        writer.AddAttribute("Class", "gTextField")
        If SummaryFilter.Contains(Col_Name) Then
            writer.AddAttribute("value", "" & SummaryFilter(Col_Name) & "")
        End If
        writer.RenderBeginTag(HtmlTextWriterTag.Input)

        writer.RenderEndTag()
        Return writer
    End Function
    ''' <summary>
    ''' Length 5 from Render gives a 20px-wide checkbox.
    ''' </summary>
    Function CtrlCheckBox(ByVal writer As HtmlTextWriter, ByVal Col_Calc As String, ByVal Col_Maxlen As String, ByVal Num As Integer, ByVal Col_Name As String) As HtmlTextWriter
        Tabindex = Tabindex + 1
        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 30

        Else
            LDiv_Height = LDiv_Height + 30
        End If

        writer.AddAttribute("id", "" & Col_Name & "")
        writer.AddAttribute("name", "" & Col_Name & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.AddAttribute("style", "width:" & (Col_Maxlen * 4) & "px;height:20px;")
        writer.AddAttribute("Class", "gTextField")
        writer.AddAttribute("Type", "checkbox")
        If SummaryFilter.Contains(Col_Name) Then

            ' Only a stored value of exactly "Y" checks the box; any other value leaves it
            ' unchecked.
            If Convert.ToString(SummaryFilter(Col_Name)) = "Y" Then writer.AddAttribute("checked", "true")
        End If

        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()
        Return writer
    End Function
    ''' <summary>
    ''' Numeric-style input whose width is the length times 9, right-aligned. Render always passes
    ''' 10.
    ''' </summary>
    Function CtrlTextBoxForValue(ByVal writer As HtmlTextWriter, ByVal ColName As String, ByVal Col_Maxlen As String, ByVal Num As Integer) As HtmlTextWriter

        Tabindex = Tabindex + 1
        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 30

        Else
            LDiv_Height = LDiv_Height + 30

        End If
        writer.AddAttribute("id", "" & ColName & "")
        writer.AddAttribute("name", "" & ColName & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("maxlength", "" & Col_Maxlen & "")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.AddAttribute("style", "width:" & (Col_Maxlen * 9) & "px;height:15px;text-align:right;")
        writer.AddAttribute("Class", "gTextField")
        writer.AddAttribute("onkeydown", "if(event.keyCode == 13 || event.which == 13){return event.keyCode = '\''.charCodeAt();}")
        writer.AddAttribute("onblur", "javascript:txtValid('" & ColName & "',this);")
        If SummaryFilter.Contains(ColName) Then
            writer.AddAttribute("value", "" & SummaryFilter(ColName) & "")
        End If
        writer.RenderBeginTag(HtmlTextWriterTag.Input)

        writer.RenderEndTag()
        Return writer
    End Function

    ''' <summary>
    ''' Writes three elements: a "&lt;" button, the input and a "&gt;" button. Only the input gets
    ''' the incremented tab index, and the pair adds just 20px of column height.
    ''' </summary>
    Function CtrlVisitDays(ByVal writer As HtmlTextWriter, ByVal Col_Name As String, ByVal Num As Integer, ByVal timeperiod As String, ByVal DefReview As Integer) As HtmlTextWriter

        Tabindex = Tabindex + 1
        If Num Mod 2 = 0 Then
            RDiv_Height = RDiv_Height + 20
        Else
            LDiv_Height = LDiv_Height + 20
        End If
        ' These button ids and names are fixed, unlike the other elements, which are keyed by
        ' column name.
        writer.AddAttribute("id", "btnless")
        writer.AddAttribute("name", "btnless")
        writer.AddAttribute("Type", "button")
        writer.AddAttribute("style", "width:20px;height:18px;vertical-align:top;")
        writer.AddAttribute("Class", "gButton")
        writer.AddAttribute("onclick", "javascript:SubstractValue1();")
        writer.RenderBeginTag(HtmlTextWriterTag.Button)
        writer.Write("<")
        writer.RenderEndTag()
        writer.AddAttribute("id", "" & Col_Name & "")
        writer.AddAttribute("name", "" & Col_Name & "")
        writer.AddAttribute("TABINDEX", "" & Tabindex & "")
        writer.AddAttribute("onmouseover", "javascript:Closeit();")
        writer.AddAttribute("maxlength", "3")

        ' All three elements except the "<" button are disabled unless the trimmed time period is
        ' "I".
        If timeperiod.Trim <> "I" Then
            writer.AddAttribute("disabled", "true")
        End If
        writer.AddAttribute("style", "width:20px;height:15px;")
        writer.AddAttribute("Class", "gTextField")
        writer.AddAttribute("onChange", "Javascript:ValidateVisitdays(this);")
        If SummaryFilter.Contains(Col_Name) Then
            writer.AddAttribute("value", "" & SummaryFilter(Col_Name) & "")
        Else
            ' With no stored value, the input starts at 0.
            writer.AddAttribute("value", "0")
        End If
        writer.RenderBeginTag(HtmlTextWriterTag.Input)

        writer.RenderEndTag()


        writer.AddAttribute("id", "btngreater")
        writer.AddAttribute("name", "btngreater")
        writer.AddAttribute("Type", "button")
        If timeperiod.Trim <> "I" Then
            writer.AddAttribute("disabled", "true")
        End If
        writer.AddAttribute("style", "width:20px;height:18px;vertical-align :top;")
        writer.AddAttribute("Class", "gButton")
        writer.AddAttribute("onclick", "javascript:AddValue1();")
        writer.RenderBeginTag(HtmlTextWriterTag.Button)
        writer.Write(">")
        writer.RenderEndTag()
        Return writer

    End Function

#End Region
    ''' <summary>
    ''' Calls CreateChildControls before the base binding. That method adds nothing beyond the base
    ''' class, because all markup comes from Render.
    ''' </summary>
    Public Overrides Sub DataBind()
        CreateChildControls()
        MyBase.DataBind()
    End Sub
    Protected Overrides Sub CreateChildControls()

        MyBase.CreateChildControls()

    End Sub

End Class
