' Renders the metrics of one table and meta group as a stacked bar, pie, column or line chart, or
' as a data grid, inside MainDiv, with drop-downs to switch the display type and the time period.
' The first load parses the ID query value, draws with the chart type stored in the column
' definitions, and fills both drop-downs. A display-type change redraws through DrawMetrics with
' an override code. A time-period change runs its own drawing path, which first sums each node's
' rows. The chart types write an XML file that an embedded .swf movie loads through its dataURL,
' and the period helpers set the shared CurTP field that the drawing code reads afterwards.
#Region "Imports"

Imports System
Imports System.Data
Imports System.Math
Imports System.Web.UI.WebControls
Imports MM_Matrix
Imports MM_Document
Imports MM_CommonFunctions
Imports System.Configuration
Imports System.Configuration.ConfigurationManager
Imports System.Text
Imports System.IO
Imports System.Collections
Imports System.Web.UI.HtmlControls
Imports System.Globalization

#End Region

Partial Public Class Graph_MMNodalGraph
    Inherits System.Web.UI.Page

#Region "Declaration"


    ''' <summary>
    ''' Parsed from the signed-in user's name with CInt, so that name must be numeric. It is also
    ''' part of every chart file name, which keeps one user's XML files apart from another's.
    ''' </summary>
    Private UserID As Integer
    ''' <summary>
    ''' Connection and Provider come from appSettings and are passed to all three helper objects
    ''' built in Page_Load.
    ''' </summary>
    Private Connection As String
    Private Provider As String
    Private oDocument As MM_Document.Document
    Private oCommonFunction As MM_CommonFunctions.CommonFunctions
    ''' <summary>
    ''' DrawMetrics and ddTimePeriod_SelectedIndexChanged each declare a local CounterRow that hides
    ''' this field, so their layout counting never reads or changes it.
    ''' </summary>
    Public CounterRow As Integer = 1
    Public TotalRow As Integer
    Public NodeNumber As String
    Protected UserType As String
    ''' <summary>
    ''' Built on every request, postbacks included, so each data fetch, period lookup and node
    ''' description below has an object to call. The change handlers rely on Page_Load having run
    ''' before them.
    ''' </summary>
    Private obj_Matrix As MM_Matrix.Matrix
    ''' <summary>
    ''' The current period in quoted form, such as 'Q2-YYYY', '04-YYYY' or 'I'. TimePeriodList,
    ''' TP_DataGrid and ChangeTPList set it as a side effect, and the drawing code later reads it as
    ''' a fetch argument and as a chart caption.
    ''' </summary>
    Private CurTP As String
    Private NodeID As String
    ''' <summary>
    ''' The table's period code from obj_Matrix.GetTimePeriod. The branches that consume it handle
    ''' I, Y, Q, M and W.
    ''' </summary>
    Private TPMMTableDef As String
    ''' <summary>
    ''' The ID query value split on underscores. Element 0 is a display name (Sta, Pie, Bar, Line or
    ''' Grid), element 1 the meta group and element 2 the table number. A page field does not
    ''' survive a postback, so each handler splits the query value again.
    ''' </summary>
    Private arrGraphId As Array

    Protected WithEvents lblTimePeriod As System.Web.UI.WebControls.Label
    Protected WithEvents ddTimePeriod As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblDisplayType As System.Web.UI.WebControls.Label
    Protected WithEvents ddDisplayType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents MainDiv As System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' Set to 1 at the start of every time-period change and read by that handler's grid branch.
    ''' </summary>
    Protected WithEvents hdnTPChanged As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Filled once from the Nodal_ID query value on the first load.
    ''' </summary>
    Protected WithEvents hdnNodeId As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Type code (1 to 5) of the display currently shown. When the user picks --Select--, the
    ''' change handlers fall back to this code.
    ''' </summary>
    Protected WithEvents hdnOriginalGraph As System.Web.UI.HtmlControls.HtmlInputHidden
#End Region

#Region "Page Load"

    ''' <summary>
    ''' Runs on every request so that the helper objects exist before any change handler fires. Only
    ''' the first request draws. For example, ID Pie_3_7 gives display name Pie, meta group 3 and
    ''' table 7. It then draws with an empty override, so the stored chart type is used, and fills
    ''' the display list without Pie and the period list for the table's period code.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A name that is not numeric makes CInt throw, and Page_Error then redirects to the
        ' exception page.
        UserID = CInt(Me.Page.User.Identity.Name)
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")

        oDocument = New MM_Document.Document(Provider, Connection)
        oCommonFunction = New MM_CommonFunctions.CommonFunctions(Provider, Connection)
        obj_Matrix = New MM_Matrix.Matrix(Provider, Connection)
        If (Not IsPostBack) Then
            ' If ID is absent, GraphId is Nothing and the Split below throws, which also ends in
            ' Page_Error.
            Dim GraphId As String = Request.QueryString("ID")
            hdnNodeId.Value = Request.QueryString("Nodal_ID")
            arrGraphId = GraphId.Split("_"c)
            ' Looked up by table number (element 2) and used only to build the period drop-down.
            TPMMTableDef = obj_Matrix.GetTimePeriod(arrGraphId(2))
            DrawMetrics(arrGraphId(2), arrGraphId(1), "")
            Fill_DDDisplayType(arrGraphId(0))
            Fill_DDTimePeriod(TPMMTableDef)
        End If
    End Sub
#End Region

#Region "Function"

    ''' <summary>
    ''' Builds all of MainDiv's HTML in strbhtml. It takes the first meta-group row that matches
    ''' tabNo and MetaGroup, joins that group's column names, fetches the values and emits one
    ''' layout of the chosen type. A non-empty typeoverride replaces the type stored with the first
    ''' column definition; an empty string keeps the stored type. The chart types write one XML file
    ''' per chart and embed a movie that points at it, while the grid type writes table markup
    ''' directly.
    ''' </summary>
    Private Sub DrawMetrics(ByVal tabNo As Integer, ByVal MetaGroup As Integer, ByVal typeoverride As String)
        Dim rowmm As DataRow()
        Dim tbclass As String
        Dim tbvalue As DataTable
        Dim destfile As String
        Dim tblid As String
        Dim colcount As Integer
        ' Starts at 0 and drives a two-per-row layout. At 0 a chart opens with <tr><td>, the
        ' counter becomes 1 and only </td> is closed. The next chart opens <td>, the counter
        ' becomes 2, </td></tr> is closed and the counter resets to 0. Charts one and two
        ' therefore share a row, and three and four share the next.
        Dim CounterRow As Integer
        Dim strCurTP As String
        Dim rowmm1 As DataRow()
        Dim tbdefmm As DataTable
        Dim strChartFileName As String
        Dim tblidcopy As String
        Dim type As Integer
        Dim colname As String
        Dim graphrowmm As DataRow()
        Dim colname1 As String
        Dim colresult As String
        Dim i As Integer

        Dim strbhtml As New StringBuilder        'Used to reduce URLs upon flash window
        Dim strbhtml_T As New StringBuilder        'Used to reduce URLs upon flash window
        Dim tbdefmm1 As New DataTable

        ' Application-wide column definitions. Each row gives tableno, meta_group, the column name
        ' in Item(1), its display name in Item(2), the chart type code in Item(4) and the x-axis
        ' field in SHOW_X.
        tbdefmm = SharedValues.ShMMColumnDefData
        ' One row per table and meta group, with the table number in Item(0) and the meta group in
        ' Item(1).
        tbdefmm1 = SharedValues.ShTblListGroupByMeta
        tblid = SharedValues.ShIDList
        colname = ""
        Dim TPList As String = ""
        strChartFileName = ""
        tbclass = ""
        destfile = ""
        colcount = 0
        strCurTP = ""
        ' The shared ID list passed unchanged to every FindMatricData call in this method.
        tblidcopy = tblid

        strbhtml.Append("<table>")
        For i = 0 To tbdefmm1.Rows.Count - 1
            ' Only a row that names both the requested table and the requested meta group is
            ' processed. The Exit For at the end of this block stops the scan at the first such
            ' row, so at most one group is drawn.
            If tabNo = tbdefmm1.Rows(i).Item(0) And MetaGroup = tbdefmm1.Rows(i).Item(1) Then

                ' All column definitions of this table and group, in the order Select returns
                ' them. That order sets the comma list sent to FindMatricData. The code below
                ' reads result column k+1 as the value of definition k.
                rowmm = tbdefmm.Select("tableno='" & tabNo & "' and meta_group='" & tbdefmm1.Rows(i).Item(1) & "'")
                For j As Integer = 0 To rowmm.Length - 1
                    ' The type is read from the first definition on every pass, so the whole group
                    ' shares one code: 1 stacked bar, 2 pie, 3 column, 4 line, 5 grid, matching
                    ' the display-type list.
                    type = rowmm(0).Item(4)
                    If strCurTP = "" Then
                        ' SHOW_X of the first definition becomes the x-axis field. NODE_NO gives
                        ' one category per node. A value that starts with DATE triggers the
                        ' granularity narrowing below. Any other value labels each category from
                        ' the key in the row ID.
                        strCurTP = rowmm(j).Item("SHOW_X")
                    End If

                    'get colname
                    If colname = "" Then
                        ' Builds a comma list such as VALUE1,VALUE2,VALUE3 from the column names.
                        colname = rowmm(j).Item(1).ToString
                    Else
                        colname += "," + rowmm(j).Item(1).ToString
                    End If

                Next

                If typeoverride <> "" Then
                    ' Val reads the leading number, so "3" gives 3. Text with no number gives 0,
                    ' which matches no branch, so only the Cancel button is drawn.
                    type = CInt(Val(typeoverride))
                End If

                If colname <> "" Then

                    ' TimePeriodList sets CurTP from the table's period code, and every fetch
                    ' below passes CurTP, so this call has to come before the branches.
                    TPList = obj_Matrix.GetTimePeriod(tabNo)
                    TPList = TimePeriodList(TPList)

                    If type = 1 Then
                        'horizontal
                        tbvalue = obj_Matrix.FindMatricData(colname, strCurTP, tblidcopy, tabNo, CurTP)

                        graphrowmm = tbvalue.Select()
                        ' When the x-axis field starts with DATE in any letter case, the rows
                        ' narrow to those whose ID contains the field name followed by W. Above 30
                        ' rows the code tries M, then Q, and takes the Y set whatever its size.
                        ' For example, 60 weekly and 14 monthly rows leave the 14 monthly ones. An
                        ' empty W set is kept, so nothing is drawn.
                        If UCase(Left(strCurTP, 4)) = "DATE" Then
                            'try to find in week
                            graphrowmm = tbvalue.Select("id like '%" & strCurTP & "W%'")
                            If graphrowmm.Length > 30 Then
                                graphrowmm = tbvalue.Select("id like '%" & strCurTP & "M%'")
                                If graphrowmm.Length > 30 Then
                                    graphrowmm = tbvalue.Select("id like '%" & strCurTP & "Q%'")
                                    If graphrowmm.Length > 30 Then
                                        graphrowmm = tbvalue.Select("id like '%" & strCurTP & "Y%'")
                                    End If
                                End If
                            End If

                        End If


                        ' With no rows, no cell or file is produced and the layout counter stays
                        ' where it was.
                        If graphrowmm.Length > 0 Then

                            If CounterRow = 1 Then
                                strbhtml.Append("<td align=""left"">")
                            ElseIf CounterRow = 0 Then
                                strbhtml.Append("<tr><td align=""left"">")
                            End If
                            strbhtml_T = New StringBuilder
                            'colname
                            colname1 = ""
                            ' The chart caption is blank for the 'I' period and otherwise shows
                            ' CurTP.
                            strbhtml_T.Append("<chart palette=""2"" caption=""" & IIf(CurTP = "'I'", "", CurTP) & """ shownames=""1"" showvalues=""0""  showSum=""1"" decimals=""0"" useRoundEdges=""1"">" & vbNewLine)
                            strbhtml_T.Append("<categories>" & vbNewLine)
                            For j As Integer = 0 To graphrowmm.Length - 1

                                ' A node description longer than 12 characters keeps its first 12
                                ' characters and gains "..", so NorthRegionSales becomes
                                ' NorthRegionS.. while the tooltip keeps the full description.
                                If strCurTP = "NODE_NO" Then
                                    colname1 = obj_Matrix.NodeDesc(graphrowmm(j).Item(0))
                                    If colname1.Length > 12 Then
                                        colname1 = obj_Matrix.NodeDesc(graphrowmm(j).Item(0)).Substring(0, 12) + ".."
                                    End If
                                Else
                                    ' The label is the key after the "=" of the ID that the service
                                    ' writes, *META*<node>*<SHOW_X><type>=<key>.
                                    colname1 = Mid(graphrowmm(j).Item("ID"), InStr(graphrowmm(j).Item("ID"), "=") + 1, 999)

                                    ' The same 12-character cut applies to the ID key: Mid takes
                                    ' 12 characters after the "=" and appends "..".
                                    If colname1.Length > 12 Then
                                        colname1 = Mid(graphrowmm(j).Item("ID"), InStr(graphrowmm(j).Item("ID"), "=") + 1, 12) + ".."
                                    End If
                                End If

                                strbhtml_T.Append("<category label=""" & colname1 & """ toolText=""" & obj_Matrix.NodeDesc(graphrowmm(j).Item(0)) & """ />" & vbNewLine)

                            Next

                            Dim numarray(99999) As Int16
                            Dim minoccur As Int16
                            Dim minvalue As String

                            ' Picks a base series. For each row, the inner loop tracks the column
                            ' that holds the running minimum and adds to that column's tally.
                            ' After all rows, the column with the largest tally becomes minoccur,
                            ' and a tie goes to the lower index because the comparison is strictly
                            ' greater. Values pass through Val, so non-numeric text reads as 0.
                            For j As Integer = 0 To graphrowmm.Length - 1
                                'loop through row , comparing less value
                                minoccur = 0
                                minvalue = 99999999999

                                For k As Integer = 0 To rowmm.Length - 1

                                    If Val(graphrowmm(j).Item(k + 1)) < minvalue Then
                                        minvalue = Val(graphrowmm(j).Item(k + 1))
                                        minoccur = k
                                    End If
                                    numarray(minoccur) += 1
                                Next

                            Next

                            minoccur = 0
                            minvalue = 0
                            For j As Integer = 0 To rowmm.Length - 1
                                If numarray(j) > minvalue Then
                                    minvalue = numarray(j)
                                    minoccur = j

                                End If
                            Next

                            strbhtml_T.Append("</categories>" & vbNewLine)

                            'extract out in columns wise
                            For j As Integer = 0 To rowmm.Length - 1
                                ' One dataset per column, named by its display name. The base
                                ' column is plotted as it is. Every other column is plotted as its
                                ' excess over the base in the same row, floored at 0, while the
                                ' tooltip shows the real value. A row of 10, 25, 40 with base
                                ' column 0 plots 10, 15 and 30, so the stack tops out at 40, the
                                ' largest value.
                                rowmm1 = tbdefmm.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & rowmm(j).Item(1) & "'")

                                strbhtml_T.Append("<dataset seriesName=""" & rowmm1(0).Item(2) & """ >" & vbNewLine)

                                For k As Integer = 0 To graphrowmm.Length - 1

                                    If j = minoccur Then
                                        ' The tooltip format "#,###,###" shows 12345 as 12,345,
                                        ' and a value of 0 formats as an empty string.
                                        strbhtml_T.Append("<set value=""" & graphrowmm(k).Item(j + 1) & """ tooltext='" & rowmm1(0).Item(2) & " - " & Val(graphrowmm(k).Item(j + 1)).ToString("#,###,###") & "'/>" & vbNewLine)
                                    Else
                                        colresult = Val(graphrowmm(k).Item(j + 1))
                                        colresult = colresult - graphrowmm(k).Item(minoccur + 1)
                                        If colresult < 0 Then
                                            colresult = 0
                                        End If
                                        strbhtml_T.Append("<set value=""" & colresult & """ tooltext='" & rowmm1(0).Item(2) & " - " & Val(graphrowmm(k).Item(j + 1)).ToString("#,###,###") & "'/>" & vbNewLine)
                                    End If
                                Next
                                strbhtml_T.Append("</dataset>" & vbNewLine)

                            Next
                            strbhtml_T.Append("</chart>")

                            ' The physical path and the URL in destfile must name the same file.
                            ' With colcount 0, UserID 42 and tabNo 7, the name is
                            ' StaChart0_42_7.xml. The page sits in Graph, so "../" reaches the
                            ' application root.
                            strChartFileName = System.AppDomain.CurrentDomain.BaseDirectory + "Controls\XMLReport\StaChart" & colcount.ToString & "_" & UserID & "_" & tabNo & ".xml"
                            destfile = "../Controls/XMLReport/StaChart" & colcount.ToString & "_" & UserID & "_" & tabNo & ".xml"
                            ' The div id combines a prefix, the meta group and the table, for
                            ' example Sta_3_7.
                            tbclass = "Sta_" & tbdefmm1.Rows(i).Item(1) & "_" & tabNo

                            ' An earlier file with the same name, from this user's previous view
                            ' of the table, is deleted before the new XML is written, so the movie
                            ' reads this request's data.
                            If File.Exists(strChartFileName) = True Then
                                File.Delete(strChartFileName)
                            End If

                            File.WriteAllText(strChartFileName, strbhtml_T.ToString)

                            ' The movie fetches its XML through dataURL relative to this page.
                            ' That is why destfile, not the disk path, goes into FlashVars.
                            strbhtml.Append("<div width=""450px"" height=""400px"" id=""" & tbclass & """ ><EMBED src=""../Controls/XMLReport/StackedBar2D.swf"" FlashVars=""&dataURL=" & destfile & """ quality=high bgcolor=#FFFFFF  menu=""false"" wmode=""transparent"" width=""670px"" height=""400px"" NAME=""FusionCharts"" ALIGN="""" TYPE=""application/x-shockwave-flash"" ></EMBED></div>")

                            CounterRow += 1
                            If CounterRow = 1 Then
                                strbhtml.Append("</td>")
                            ElseIf CounterRow = 2 Then
                                strbhtml.Append("</td></tr>")
                                CounterRow = 0
                            End If

                        End If
                    ElseIf type = 2 Then
                        'pie graph
                        tbvalue = obj_Matrix.FindMatricData(colname, strCurTP, tblidcopy, tabNo, CurTP)
                        strbhtml_T = New StringBuilder
                        graphrowmm = tbvalue.Select()
                        If UCase(Left(strCurTP, 4)) = "DATE" Then
                            'try to find in week
                            graphrowmm = tbvalue.Select("id like '%" & strCurTP & "W%'")
                            ' Pies narrow by the same week, month, quarter, year rule, but a step
                            ' is taken once more than 10 rows remain.
                            If graphrowmm.Length > 10 Then
                                'try to find in month
                                graphrowmm = tbvalue.Select("id like '%" & strCurTP & "M%'")
                                If graphrowmm.Length > 10 Then
                                    'try to find in quarter
                                    graphrowmm = tbvalue.Select("id like '%" & strCurTP & "Q%'")
                                    If graphrowmm.Length > 10 Then
                                        'try to find in year
                                        graphrowmm = tbvalue.Select("id like '%" & strCurTP & "Y%'")
                                    End If
                                End If
                            End If
                        End If
                        ' One pie per value column, each in its own layout cell, with one slice
                        ' per row. There is no empty-rows check here, so a pie file is written for
                        ' every column even when no rows matched.
                        For j As Integer = 0 To rowmm.Length - 1

                            If CounterRow = 1 Then
                                strbhtml.Append("<td align=""left"">")
                            ElseIf CounterRow = 0 Then
                                strbhtml.Append("<tr><td align=""left"">")
                            End If
                            strbhtml_T = New StringBuilder

                            ' The column's own definition supplies its display name in Item(2). If
                            ' no definition matches, rowmm1 is empty and rowmm1(0) throws.
                            rowmm1 = tbdefmm.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & rowmm(j).Item(1) & "'")

                            ' Each pie is captioned with the column's display name, a hyphen and
                            ' the period.
                            strbhtml_T.Append("<graph palette=""2"" caption=""" & rowmm1(0).Item(2) & "-" & IIf(CurTP = "'I'", "", CurTP) & """ enableSmartLabels=""0"" enableRotation=""0"" plotBorderColor=""FFFFFF"" plotBorderThickness=""1"" showValues=""1"" numberSuffix="""" shadowXShift=""10"" shadowYShift=""5"" shadowAlpha=""60"" pie3DRadius=""60"">")

                            For i1 As Integer = 0 To graphrowmm.Length - 1
                                If strCurTP = "NODE_NO" Then
                                    ' Slice colours come from FindColor by row position starting
                                    ' at 1, so the first row is #9370D8 and rows past the
                                    ' twentieth share the default #0000FF.
                                    strbhtml_T.Append("<set name=""" & obj_Matrix.NodeDesc(graphrowmm(i1).Item(0)) & "-" & IIf(CurTP = "'I'", "", CurTP) & """ value=""" & graphrowmm(i1).Item(j + 1) & """ color=""" & FindColor(i1 + 1) & """ />")
                                Else
                                    colname1 = Mid(graphrowmm(i1).Item("ID"), InStr(graphrowmm(i1).Item("ID"), "=") + 1, 999)
                                    strbhtml_T.Append("<set name=""" & colname1 & "-" & IIf(CurTP = "'I'", "", CurTP) & """ value=""" & graphrowmm(i1).Item(j + 1) & """ color=""" & FindColor(i1 + 1) & """ />")
                                End If

                            Next
                            strbhtml_T.Append("</graph>")


                            ' j is part of the name, so each column's pie gets its own file. For
                            ' example, colcount 0, j 2, UserID 42 and tabNo 7 give
                            ' PieChart0_2_42_7.xml.
                            strChartFileName = System.AppDomain.CurrentDomain.BaseDirectory + "Controls\XMLReport\PieChart" & colcount.ToString & "_" & j.ToString & "_" & UserID & "_" & tabNo & ".xml"
                            destfile = "../Controls/XMLReport/PieChart" & colcount.ToString & "_" & j.ToString & "_" & UserID & "_" & tabNo & ".xml"

                            ' The div id includes the column index and the fetched row count, for
                            ' example Pie_3_7_2_15, so each pie's div is distinct.
                            tbclass = "Pie_" & tbdefmm1.Rows(i).Item(1) & "_" & tabNo & "_" & j & "_" & tbvalue.Rows.Count

                            If File.Exists(strChartFileName) = True Then
                                File.Delete(strChartFileName)
                            End If

                            File.WriteAllText(strChartFileName, strbhtml_T.ToString)

                            strbhtml.Append("<div width=""400px"" height=""260px"" id=""" & tbclass & """ ><EMBED src=""../Controls/XMLReport/Max_charts/pie-chart.swf"" wmode=""transparent"" menu=""false"" FlashVars=""&dataURL=" & destfile & """ quality=high bgcolor=#FFFFFF  width=""400px"" height=""260px"" NAME=""FC_2_3_Pie3D"" ALIGN="""" TYPE=""application/x-shockwave-flash""></EMBED></div>")

                            CounterRow += 1
                            If CounterRow = 1 Then
                                strbhtml.Append("</td>")
                            ElseIf CounterRow = 2 Then
                                strbhtml.Append("</td></tr>")
                                CounterRow = 0
                            End If
                        Next

                    ElseIf type = 3 Then
                        'vertical
                        tbvalue = obj_Matrix.FindMatricData(colname, strCurTP, tblidcopy, tabNo, CurTP)

                        graphrowmm = tbvalue.Select()
                        If UCase(Left(strCurTP, 4)) = "DATE" Then
                            'try to find in week
                            graphrowmm = tbvalue.Select("id like '%" & strCurTP & "W%'")
                            ' Column charts step to a coarser period once more than 40 rows
                            ' remain.
                            If graphrowmm.Length > 40 Then
                                'try to find in month
                                graphrowmm = tbvalue.Select("id like '%" & strCurTP & "M%'")
                                If graphrowmm.Length > 40 Then
                                    'try to find in quarter
                                    graphrowmm = tbvalue.Select("id like '%" & strCurTP & "Q%'")
                                    If graphrowmm.Length > 40 Then
                                        'try to find in year
                                        graphrowmm = tbvalue.Select("id like '%" & strCurTP & "Y%'")
                                    End If
                                End If
                            End If

                        End If
                        If graphrowmm.Length > 0 Then
                            If CounterRow = 1 Then
                                strbhtml.Append("<td align=""left"">")
                            ElseIf CounterRow = 0 Then
                                strbhtml.Append("<tr><td align=""left"">")
                            End If
                            strbhtml_T = New StringBuilder
                            'colname
                            colname1 = ""
                            Dim showval As String = ""
                            ' Plotted value labels are turned off when rows times columns exceeds
                            ' 40. For example, 12 rows by 4 columns gives 48, so no values are
                            ' shown.
                            If graphrowmm.Length * rowmm.Length > 40 Then
                                showval = "showvalues=""0"""
                            End If
                            strbhtml_T.Append("<chart palette=""2"" bgcolor=""FFFFFF"" outCnvBaseFont=""Verdana"" outCnvbaseFontSize=""8"" caption=""" & IIf(CurTP = "'I'", "", CurTP) & """ labelDisplay=""Rotate"" " & showval & " slantLabels=""1"">" & vbNewLine)
                            strbhtml_T.Append("-<categories>" & vbNewLine)
                            For j As Integer = 0 To graphrowmm.Length - 1
                                If strCurTP = "NODE_NO" Then
                                    colname1 = obj_Matrix.NodeDesc(graphrowmm(j).Item(0))
                                    If colname1.Length > 12 Then
                                        colname1 = obj_Matrix.NodeDesc(graphrowmm(j).Item(0)).Substring(0, 12) + ".."
                                    End If
                                    strbhtml_T.Append("<category label=""" & colname1 & """ toolText=""" & obj_Matrix.NodeDesc(graphrowmm(j).Item(0)) & """ />" & vbNewLine)
                                Else
                                    colname1 = Mid(graphrowmm(j).Item("ID"), InStr(graphrowmm(j).Item("ID"), "=") + 1, 999)
                                    If colname1.Length > 12 Then
                                        colname1 = Mid(graphrowmm(j).Item("ID"), InStr(graphrowmm(j).Item("ID"), "=") + 1, 12) + ".."
                                    End If
                                    ' The category label may be cut to 12 characters, but the
                                    ' tooltip repeats the full key after "=".
                                    strbhtml_T.Append("<category label=""" & colname1 & """ toolText=""" & Mid(graphrowmm(j).Item("ID"), InStr(graphrowmm(j).Item("ID"), "=") + 1, 999) & """ />" & vbNewLine)
                                End If

                            Next
                            strbhtml_T.Append("</categories>" & vbNewLine)


                            'extract out in columns wise
                            For j As Integer = 0 To rowmm.Length - 1
                                ' IndexOf is case-sensitive, so only an upper-case ID anywhere in
                                ' the column name drops that column. The other columns keep their
                                ' j+1 positions in the result.
                                If rowmm(j).Item(1).ToString.IndexOf("ID") = "-1" Then
                                    rowmm1 = tbdefmm.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & rowmm(j).Item(1) & "'")
                                    strbhtml_T.Append("-<dataset seriesName=""" & rowmm1(0).Item(2) & """ >" & vbNewLine)
                                    For k As Integer = 0 To graphrowmm.Length - 1
                                        ' CInt rounds to the nearest whole number and sends halves
                                        ' to the even neighbour, so 2.5 plots as 2 and 3.5 as 4.
                                        strbhtml_T.Append("<set value=""" & CInt(graphrowmm(k).Item(j + 1)) & """/>" & vbNewLine)
                                    Next
                                    strbhtml_T.Append("</dataset>" & vbNewLine)
                                End If

                            Next
                            strbhtml_T.Append("</chart>")

                            ' Bar chart files follow the same naming pattern as the stacked chart,
                            ' with the BarChart prefix.
                            strChartFileName = System.AppDomain.CurrentDomain.BaseDirectory + "Controls\XMLReport\BarChart" & colcount.ToString & "_" & UserID & "_" & tabNo & ".xml"
                            destfile = "../Controls/XMLReport/BarChart" & colcount.ToString & "_" & UserID & "_" & tabNo & ".xml"

                            tbclass = "Bar_" & tbdefmm1.Rows(i).Item(1) & "_" & tabNo

                            If File.Exists(strChartFileName) = True Then
                                File.Delete(strChartFileName)
                            End If

                            File.WriteAllText(strChartFileName, strbhtml_T.ToString)


                            strbhtml.Append("<div width=""450px"" height=""400px"" id=""" & tbclass & """ ><EMBED src=""../Controls/XMLReport/MSColumn2D.swf"" FlashVars=""&dataURL=" & destfile & """ quality=high bgcolor=#FFFFFF  menu=""false"" wmode=""transparent"" width=""670px"" height=""400px"" NAME=""FusionCharts"" ALIGN="""" TYPE=""application/x-shockwave-flash"" ></EMBED></div>")
                            CounterRow += 1
                            If CounterRow = 1 Then
                                strbhtml.Append("</td>")
                            ElseIf CounterRow = 2 Then
                                strbhtml.Append("</td></tr>")
                                CounterRow = 0
                            End If
                        End If

                    ElseIf type = 5 Then

                        'normal grid
                        tbvalue = obj_Matrix.FindMatricData(colname, strCurTP, tblidcopy, tabNo, CurTP)
                        graphrowmm = tbvalue.Select()
                        If UCase(Left(strCurTP, 4)) = "DATE" Then
                            'try to find in week
                            graphrowmm = tbvalue.Select("id like '%" & strCurTP & "W%'")
                            ' The grid narrows by the same period rule, stepping once more than 33
                            ' rows remain.
                            If graphrowmm.Length > 33 Then
                                'try to find in month
                                graphrowmm = tbvalue.Select("id like '%" & strCurTP & "M%'")
                                If graphrowmm.Length > 33 Then
                                    'try to find in qtr
                                    graphrowmm = tbvalue.Select("id like '%" & strCurTP & "Q%'")
                                    If graphrowmm.Length > 33 Then
                                        'try to find in year
                                        graphrowmm = tbvalue.Select("id like '%" & strCurTP & "Y%'")
                                    End If
                                End If
                            End If

                        End If


                        tbclass = "Grid_" & tbdefmm1.Rows(i).Item(1) & "_" & tabNo
                        If graphrowmm.Length > 0 Then

                            ' If any cell has a fractional part, every cell and every total in the
                            ' grid shows two decimals; otherwise all show none. For example, 12.5
                            ' sets the flag because Int gives 12.
                            Dim havedec As Boolean = False
                            For k As Integer = 0 To rowmm.Length - 1
                                For j As Integer = 0 To graphrowmm.Length - 1
                                    If Int(graphrowmm(j).Item(k + 1)) <> graphrowmm(j).Item(k + 1) Then
                                        havedec = True
                                    End If
                                Next
                            Next

                            ' The table sits in a 250 by 20 pixel div with overflow:auto, so it
                            ' scrolls inside that box. The div calls the client function
                            ' handleclick on mouse down.
                            strbhtml.Append("<div id=""" & tbclass & """ onmousedown=""handleclick(this)"" style=""width:250px;height:20px;position:relative;overflow:auto""><table >")
                            If CurTP <> "I" Then
                                ' The heading spans one column per definition, and the single
                                ' quotes around CurTP are removed for display.
                                strbhtml.Append("<tr><td class='TDBorder'>&nbsp;</td><td class='TDColorHeading' align='center' colspan='" & CStr(rowmm.Length) & "'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif"">" & CurTP.Replace("'", "") & "</font></td></tr>")
                            End If
                            strbhtml.Append("<tr>")
                            strbhtml.Append("<td class='TDBorder'>&nbsp;</td>")
                            For j As Integer = 0 To rowmm.Length - 1
                                rowmm1 = tbdefmm.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & rowmm(j).Item(1) & "'")
                                strbhtml.Append("<td class='TDColorBorder'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif"">" & rowmm1(0).Item(2) & "</font></td>")
                            Next
                            strbhtml_T.Append("</tr>")
                            For j As Integer = 0 To graphrowmm.Length - 1
                                strbhtml.Append("<tr>")
                                If strCurTP = "NODE_NO" Then
                                    strbhtml.Append("<td class='TDColorBorder'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif"">" & obj_Matrix.NodeDesc(graphrowmm(j).Item(0)) & "</font></td>")
                                Else
                                    ' Without NODE_NO, each row is labelled with the full key
                                    ' after the "=" in its ID, with no 12-character cut.
                                    strbhtml.Append("<td class='TDColorBorder'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif"">" & Mid(graphrowmm(j).Item("ID"), InStr(graphrowmm(j).Item("ID"), "=") + 1, 999) & "</font></td>")
                                End If


                                For k As Integer = 0 To rowmm.Length - 1
                                    If havedec = True Then
                                        ' FormatNumber groups digits, so 1234.5 shows as 1,234.50
                                        ' with two decimals, or as 1,235 with none, under a
                                        ' culture that uses comma groups.
                                        strbhtml.Append("<td class='TDBorder'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif""><div align=""right"">" + FormatNumber(graphrowmm(j).Item(k + 1), 2, TriState.True) & "</font></td>")
                                    Else
                                        strbhtml.Append("<td class='TDBorder'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif""><div align=""right"">" + FormatNumber(graphrowmm(j).Item(k + 1), 0, TriState.True) & "</font></td>")
                                    End If
                                Next
                                strbhtml.Append("</tr>")
                            Next
                            strbhtml.Append("<tr>")
                            strbhtml.Append("<td class='TDNoBorder'></td>")
                            'do the final row calculation
                            Dim rowvalue As Double = 0

                            ' Column totals skip nulls, and rowvalue resets after each column. A
                            ' column holding 3, null and 4.5 totals 7.50.
                            For k As Integer = 0 To rowmm.Length - 1
                                For j As Integer = 0 To graphrowmm.Length - 1
                                    If Not IsDBNull(graphrowmm(j).Item(k + 1)) Then
                                        rowvalue = rowvalue + graphrowmm(j).Item(k + 1)
                                    End If
                                Next

                                If havedec = True Then
                                    strbhtml.Append("<td class='TDShadowBorder'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif""><div align=""right"">" + FormatNumber(rowvalue, 2, TriState.True) & "</font></td>")
                                Else
                                    strbhtml.Append("<td class='TDShadowBorder'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif""><div align=""right"">" + FormatNumber(rowvalue, 0, TriState.True) & "</font></td>")
                                End If
                                rowvalue = 0
                            Next
                            strbhtml.Append("</tr>")
                            strbhtml.Append("</table></div>")

                        End If


                    ElseIf type = 4 Then

                        'line chart

                        tbvalue = obj_Matrix.FindMatricData(colname, strCurTP, tblidcopy, tabNo, CurTP)
                        graphrowmm = tbvalue.Select()

                        If UCase(Left(strCurTP, 4)) = "DATE" Then
                            'try to find in week
                            graphrowmm = tbvalue.Select("id like '%" & strCurTP & "W%'")
                            ' Line charts step to a coarser period once more than 40 rows remain,
                            ' the same threshold as columns.
                            If graphrowmm.Length > 40 Then
                                'try to find in month
                                graphrowmm = tbvalue.Select("id like '%" & strCurTP & "M%'")
                                If graphrowmm.Length > 40 Then
                                    'try to find in quarter
                                    graphrowmm = tbvalue.Select("id like '%" & strCurTP & "Q%'")
                                    If graphrowmm.Length > 40 Then
                                        'try to find in year
                                        graphrowmm = tbvalue.Select("id like '%" & strCurTP & "Y%'")
                                    End If
                                End If
                            End If
                        End If


                        If graphrowmm.Length > 0 Then
                            If CounterRow = 1 Then
                                strbhtml.Append("<td align=""left"">")
                            ElseIf CounterRow = 0 Then
                                strbhtml.Append("<tr><td align=""left"">")
                            End If
                            strbhtml_T = New StringBuilder
                            'colname
                            colname1 = ""
                            Dim showval As String = ""
                            If graphrowmm.Length * rowmm.Length > 40 Then
                                showval = "showvalues=""0"""
                            End If
                            strbhtml_T.Append("<chart palette=""2"" bgcolor=""FFFFFF"" outCnvBaseFont=""Verdana"" outCnvbaseFontSize=""8"" caption=""" & IIf(CurTP = "'I'", "", CurTP) & """ labelDisplay=""Rotate"" " & showval & " slantLabels=""1"">" & vbNewLine)
                            strbhtml_T.Append("-<categories>" & vbNewLine)
                            For j As Integer = 0 To graphrowmm.Length - 1
                                If strCurTP = "NODE_NO" Then
                                    colname1 = obj_Matrix.NodeDesc(graphrowmm(j).Item(0))
                                    If colname1.Length > 12 Then
                                        colname1 = obj_Matrix.NodeDesc(graphrowmm(j).Item(0)).Substring(0, 12) + ".."
                                    End If
                                    strbhtml_T.Append("<category label=""" & colname1 & """ toolText=""" & obj_Matrix.NodeDesc(graphrowmm(j).Item(0)) & """ />" & vbNewLine)
                                Else
                                    colname1 = Mid(graphrowmm(j).Item("ID"), InStr(graphrowmm(j).Item("ID"), "=") + 1, 999)
                                    If colname1.Length > 12 Then
                                        colname1 = Mid(graphrowmm(j).Item("ID"), InStr(graphrowmm(j).Item("ID"), "=") + 1, 12) + ".."
                                    End If
                                    strbhtml_T.Append("<category label=""" & colname1 & """ toolText=""" & Mid(graphrowmm(j).Item("ID"), InStr(graphrowmm(j).Item("ID"), "=") + 1, 999) & """ />" & vbNewLine)
                                End If

                            Next
                            strbhtml_T.Append("</categories>" & vbNewLine)


                            'extract out in columns wise
                            For j As Integer = 0 To rowmm.Length - 1
                                If rowmm(j).Item(1).ToString.IndexOf("ID") = "-1" Then
                                    rowmm1 = tbdefmm.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & rowmm(j).Item(1) & "'")
                                    strbhtml_T.Append("-<dataset seriesName=""" & rowmm1(0).Item(2) & """ >" & vbNewLine)
                                    For k As Integer = 0 To graphrowmm.Length - 1
                                        strbhtml_T.Append("<set value=""" & CInt(graphrowmm(k).Item(j + 1)) & """/>" & vbNewLine)
                                    Next
                                    strbhtml_T.Append("</dataset>" & vbNewLine)
                                End If

                            Next
                            strbhtml_T.Append("</chart>")

                            ' Line chart files use the LineChart prefix with the same colcount,
                            ' user and table parts.
                            strChartFileName = System.AppDomain.CurrentDomain.BaseDirectory + "Controls\XMLReport\LineChart" & colcount.ToString & "_" & UserID & "_" & tabNo & ".xml"
                            destfile = "../Controls/XMLReport/LineChart" & colcount.ToString & "_" & UserID & "_" & tabNo & ".xml"

                            tbclass = "Line_" & tbdefmm1.Rows(i).Item(1) & "_" & tabNo

                            If File.Exists(strChartFileName) = True Then
                                File.Delete(strChartFileName)
                            End If

                            File.WriteAllText(strChartFileName, strbhtml_T.ToString)
                            If CounterRow = 1 Then
                                strbhtml.Append("<td align=""left"">")
                            ElseIf CounterRow = 0 Then
                                strbhtml.Append("<tr><td align=""left"">")
                            End If

                            ' The line chart embeds MSLine.swf at 670 by 450 pixels, taller than
                            ' the bar and stacked movies.
                            strbhtml.Append("<div width=""450px"" height=""450px"" id=""" & tbclass & """ ><EMBED src=""../Controls/XMLReport/MSLine.swf"" FlashVars=""&dataURL=" & destfile & """ quality=""high"" wmode=""transparent"" bgcolor=""#FFFFFF""  width=""670px"" height=""450px"" menu=""false"" NAME=""line-chart"" ALIGN="""" TYPE=""application/x-shockwave-flash"" ></EMBED></div>")

                        End If
                        ' colcount grows only in the line branch, and the Exit For below ends the
                        ' scan right after, so every file name written in this method carries 0.
                        colcount += 1
                    End If

                    'empty
                    colname = ""
                    ' Both names are cleared before leaving the loop, so the next call starts with
                    ' empty lists.
                    TPList = ""

                    ' Stops at the first matching meta-group row, so later rows for the same table
                    ' and group are never drawn.
                    Exit For


                End If
            End If
        Next
        strbhtml.Append("</table>")

        ' The Cancel button returns to the home page one level up.
        strbhtml.Append("<br><table><tr><td align='right'><input type='button' class='gButton' value='Cancel' onclick='javascript:location.href=""../home.aspx""' /></td></tr></table><br>")

        ' Replaces MainDiv's whole content, so each call shows only the layout it just built.
        MainDiv.InnerHtml = strbhtml.ToString

    End Sub

    ''' <summary>
    ''' Lists the four display types other than the named one, using the codes 1 Stack Bar, 2 Pie, 3
    ''' Bar, 4 Line and 5 Grid. It also records the named type's code in hdnOriginalGraph and puts a
    ''' --Select-- item with an empty value first. An unknown name leaves only --Select-- and does
    ''' not change hdnOriginalGraph.
    ''' </summary>
    Private Sub Fill_DDDisplayType(ByVal DisplayType As String)

        ddDisplayType.Items.Clear()
        Select Case DisplayType
            Case "Sta"
                ddDisplayType.Items.Insert(0, New ListItem("Pie Chart", "2"))
                ddDisplayType.Items.Insert(1, New ListItem("Line Chart", "4"))
                ddDisplayType.Items.Insert(2, New ListItem("Bar Chart", "3"))
                ddDisplayType.Items.Insert(3, New ListItem("Data Grid", "5"))
                hdnOriginalGraph.Value = 1
            Case "Pie"
                ddDisplayType.Items.Insert(0, New ListItem("Stack Bar", "1"))
                ddDisplayType.Items.Insert(1, New ListItem("Line Chart", "4"))
                ddDisplayType.Items.Insert(2, New ListItem("Bar Chart", "3"))
                ddDisplayType.Items.Insert(3, New ListItem("Data Grid", "5"))
                hdnOriginalGraph.Value = 2
            Case "Bar"
                ddDisplayType.Items.Insert(0, New ListItem("Stack Bar", "1"))
                ddDisplayType.Items.Insert(1, New ListItem("Line Chart", "4"))
                ddDisplayType.Items.Insert(2, New ListItem("Pie Chart", "2"))
                ddDisplayType.Items.Insert(3, New ListItem("Data Grid", "5"))
                hdnOriginalGraph.Value = 3
            Case "Line"
                ddDisplayType.Items.Insert(0, New ListItem("Stack Bar", "1"))
                ddDisplayType.Items.Insert(1, New ListItem("Bar Chart", "3"))
                ddDisplayType.Items.Insert(2, New ListItem("Pie Chart", "2"))
                ddDisplayType.Items.Insert(3, New ListItem("Data Grid", "5"))
                hdnOriginalGraph.Value = 4
            Case "Grid"
                ddDisplayType.Items.Insert(0, New ListItem("Stack Bar", "1"))
                ddDisplayType.Items.Insert(1, New ListItem("Bar Chart", "3"))
                ddDisplayType.Items.Insert(2, New ListItem("Pie Chart", "2"))
                ddDisplayType.Items.Insert(3, New ListItem("Line Chart", "4"))
                hdnOriginalGraph.Value = 5
        End Select
        ddDisplayType.Items.Insert(0, New ListItem("--Select--", ""))
    End Sub

    Private Function GetTimePeriod(ByVal strTimePeriod As String) As String
        Dim intWeekOfYear As Integer = CInt(Truncate(System.DateTime.Now.DayOfYear / 7))
        Dim intMonth As Integer
        Select Case strTimePeriod
            Case "I"
            Case "Y"
                strTimePeriod = CStr(System.DateTime.Now.Year)
            Case "M"

                If System.DateTime.Now.Month < 10 Then
                    strTimePeriod = "0" + CStr(System.DateTime.Now.Month) + "-" + CStr(System.DateTime.Now.Year)
                Else
                    strTimePeriod = CStr(System.DateTime.Now.Month) + "-" + CStr(System.DateTime.Now.Year)
                End If
            Case "Q"
                intMonth = System.DateTime.Now.Month
                If intMonth > 0 And intMonth <= 3 Then
                    strTimePeriod = "Q1-" + CStr(System.DateTime.Now.Year)
                ElseIf intMonth > 3 And intMonth <= 6 Then
                    strTimePeriod = "Q2-" + CStr(System.DateTime.Now.Year)
                ElseIf intMonth > 6 And intMonth <= 9 Then
                    strTimePeriod = "Q3-" + CStr(System.DateTime.Now.Year)
                ElseIf intMonth > 9 And intMonth <= 12 Then
                    strTimePeriod = "Q4-" + CStr(System.DateTime.Now.Year)
                End If


            Case "W"
                Dim WholeWeeks As Integer = CInt(Truncate(System.DateTime.Now.DayOfYear / 7))
                ' The week is the day of the year divided by 7, rounded up. Day 14 gives 2, day 15
                ' gives 3 and day 366 gives 53, so the result always falls within the 01 to 53
                ' range listed in the drop-down.
                intWeekOfYear = CInt(IIf(System.DateTime.Now.DayOfYear / 7 > WholeWeeks, WholeWeeks + 1, WholeWeeks))

                ' Week numbers below 10 get a leading zero, so week 3 becomes 03-YYYY and matches
                ' the drop-down text.
                If intWeekOfYear < 10 Then
                    strTimePeriod = "0" + CStr(intWeekOfYear) + "-" + CStr(System.DateTime.Now.Year)
                Else
                    strTimePeriod = CStr(intWeekOfYear) + "-" + CStr(System.DateTime.Now.Year)
                End If
        End Select
        GetTimePeriod = strTimePeriod
    End Function

    Private Sub Fill_DDTimePeriod(ByVal TPMMTableDef As String)
        Dim I, J, K, L As Integer

        If TPMMTableDef = "I" Then
            ddTimePeriod.Visible = False
            lblTimePeriod.Visible = False
        Else

            If TPMMTableDef = "Y" Then
                ddTimePeriod.Visible = True
                lblTimePeriod.Visible = True
                J = System.DateTime.Now.Year
                ddTimePeriod.SelectedItem.Text = CStr(J)
            ElseIf TPMMTableDef = "Q" Then
                ddTimePeriod.Visible = True
                lblTimePeriod.Visible = True
                J = System.DateTime.Now.Year

                For I = 1 To 4
                    ddTimePeriod.Items.Add("Q" + CStr(I) + "-" + CStr(J))
                Next
            ElseIf TPMMTableDef = "M" Then
                ddTimePeriod.Visible = True
                lblTimePeriod.Visible = True
                J = System.DateTime.Now.Year
                For K = 1 To 12
                    ' Months below 10 get a leading zero, so the list reads 01-YYYY to 12-YYYY in
                    ' the format GetTimePeriod produces.
                    If K < 10 Then
                        ddTimePeriod.Items.Add("0" + CStr(K) + "-" + CStr(J))
                    Else
                        ddTimePeriod.Items.Add(CStr(K) + "-" + CStr(J))
                    End If
                Next
            ElseIf TPMMTableDef = "W" Then
                ddTimePeriod.Visible = True
                lblTimePeriod.Visible = True
                J = System.DateTime.Now.Year
                ' Lists weeks 01 to 53, zero-padded the same way as GetTimePeriod.
                For L = 1 To 53
                    If L < 10 Then
                        ddTimePeriod.Items.Add("0" + CStr(L) + "-" + CStr(J))
                    Else
                        ddTimePeriod.Items.Add(CStr(L) + "-" + CStr(J))
                    End If

                Next
            End If
        End If

        If TPMMTableDef <> "I" Then
            ddTimePeriod.Items.FindByText(GetTimePeriod(TPMMTableDef)).Selected = True
        End If
    End Sub

    Private Function TP_DataGrid(ByVal TPList As String) As String
        Dim CurMonth As Integer
        Dim CurYear As Integer
        Dim TPListOutput As String = ""
        CurYear = System.DateTime.Now.Year
        Dim i As Integer
        Dim WKOfCurYR As Integer
        Dim cal As System.Globalization.Calendar
        Dim cinfo As CultureInfo
        Dim calWeekRule As CalendarWeekRule
        Dim firstDayofWeek As DayOfWeek

        If TPList = "Y" Then
            CurTP = "'" + CStr(CurYear) + "'"
            TPListOutput = "'" + CStr(CurYear - 2) + "','" + CStr(CurYear - 1) + "','" + CStr(CurYear) + "','" + CStr(CurYear + 1) + "','" + CStr(CurYear + 2) + "'"
        ElseIf TPList = "Q" Then
            CurMonth = System.DateTime.Now.Month
            If CurMonth >= 1 And CurMonth <= 3 Then
                CurTP = "'" + "Q1-" + CStr(CurYear) + "'"
                TPListOutput = "'" + "Q3-" + CStr(CurYear - 1) + "','" + "Q4-" + CStr(CurYear - 1) + "','" + "Q1-" + CStr(CurYear) + "','" + "Q2-" + CStr(CurYear) + "','" + "Q3-" + CStr(CurYear) + "'"
            ElseIf CurMonth >= 4 And CurMonth <= 6 Then
                CurTP = "'" + "Q2-" + CStr(CurYear) + "'"
                TPListOutput = "'" + "Q4-" + CStr(CurYear - 1) + "','" + "Q1-" + CStr(CurYear) + "','" + "Q2-" + CStr(CurYear) + "','" + "Q3-" + CStr(CurYear) + "','" + "Q4-" + CStr(CurYear) + "'"
            ElseIf CurMonth >= 7 And CurMonth <= 9 Then
                CurTP = "'" + "Q3-" + CStr(CurYear) + "'"
                TPListOutput = "'" + "Q1-" + CStr(CurYear) + "','" + "Q2-" + CStr(CurYear) + "','" + "Q3-" + CStr(CurYear) + "','" + "Q4-" + CStr(CurYear) + "','" + "Q1-" + CStr(CurYear + 1) + "'"
            ElseIf CurMonth >= 10 And CurMonth <= 12 Then
                CurTP = "'" + "Q4-" + CStr(CurYear) + "'"
                TPListOutput = "'" + "Q2-" + CStr(CurYear) + "','" + "Q3-" + CStr(CurYear) + "','" + "Q4-" + CStr(CurYear) + "','" + "Q1-" + CStr(CurYear + 1) + "','" + "Q2-" + CStr(CurYear + 1) + "'"

            End If

        ElseIf TPList = "M" Then
            CurMonth = System.DateTime.Now.Month
            If CurMonth < 10 Then
                CurTP = "'0" + CStr(CurMonth) + "-" + CStr(CurYear) + "'"
            Else
                CurTP = "'" + CStr(CurMonth) + "-" + CStr(CurYear) + "'"
            End If
            For i = -2 To 2
                If TPListOutput = "" Then
                    If CurMonth + i < 10 Then
                        TPListOutput = "'0" + CStr(CurMonth) + "-" + CStr(CurYear) + "'"
                    Else
                        TPListOutput = "'" + CStr(CurMonth) + "-" + CStr(CurYear) + "'"
                    End If
                Else
                    If CurMonth + i < 10 Then
                        TPListOutput = TPListOutput + ",'0" + CStr(CurMonth) + "-" + CStr(CurYear) + "'"
                    Else
                        TPListOutput = TPListOutput + "," + "'" + CStr(CurMonth) + "-" + CStr(CurYear) + "'"
                    End If
                End If

            Next
        ElseIf TPList = "W" Then
            ' Weeks here follow the en-US calendar rule, with week 1 containing January 1 and
            ' weeks starting on Sunday. This count can differ from GetTimePeriod's day-of-year
            ' division. When January 1 is a Saturday, January 2 is week 2 here but week 1 there.
            cinfo = New CultureInfo("en-US")
            cal = cinfo.Calendar
            calWeekRule = cinfo.DateTimeFormat.CalendarWeekRule
            firstDayofWeek = cinfo.DateTimeFormat.FirstDayOfWeek
            WKOfCurYR = cal.GetWeekOfYear(DateTime.Now, calWeekRule, firstDayofWeek)

            If WKOfCurYR < 10 Then
                CurTP = "'0" + CStr(WKOfCurYR) + "-" + CStr(CurYear) + "'"
            Else
                CurTP = "'" + CStr(WKOfCurYR) + "-" + CStr(CurYear) + "'"
            End If
            For i = -2 To 2    'add 5 weeks
                If TPListOutput = "" Then
                    If WKOfCurYR + i < 10 Then
                        TPListOutput = "'0" + CStr(WKOfCurYR) + "-" + CStr(CurYear) + "'"
                    Else
                        TPListOutput = "'" + CStr(WKOfCurYR) + "-" + CStr(CurYear) + "'"
                    End If
                Else
                    If WKOfCurYR + i < 10 Then
                        TPListOutput = TPListOutput + ",'0" + CStr(WKOfCurYR) + "-" + CStr(CurYear) + "'"
                    Else
                        TPListOutput = TPListOutput + ",'" + CStr(WKOfCurYR) + "-" + CStr(CurYear) + "'"
                    End If
                End If
            Next
        ElseIf TPList = "I" Then
            TPListOutput = "'I'"
            CurTP = "'I'"
        End If

        TP_DataGrid = TPListOutput
    End Function

    Private Function TimePeriodList(ByVal TPList As String) As String
        Dim CurMonth As Integer
        Dim CurYear As Integer
        Dim TPListOutput As String = ""
        CurYear = System.DateTime.Now.Year
        Dim I As Integer
        Dim WKOfCurYR As Integer
        Dim cal As System.Globalization.Calendar
        Dim cinfo As CultureInfo
        Dim calWeekRule As CalendarWeekRule
        Dim firstDayofWeek As DayOfWeek

        If TPList = "Y" Then
            ' For Y, CurTP is the quoted year, such as 'YYYY'.
            CurTP = "'" + CStr(CurYear) + "'"
            TPListOutput = "'" + CStr(CurYear - 3) + "','" + CStr(CurYear - 2) + "','" + CStr(CurYear - 1) + "','" + CStr(CurYear) + "','" + CStr(CurYear + 1) + "'"
        ElseIf TPList = "Q" Then
            CurMonth = System.DateTime.Now.Month

            ' The month picks the quarter: months 1 to 3 give Q1, 4 to 6 give Q2, 7 to 9 give Q3
            ' and 10 to 12 give Q4.
            If CurMonth >= 1 And CurMonth <= 3 Then
                CurTP = "'" + "Q1-" + CStr(CurYear) + "'"
            ElseIf CurMonth >= 4 And CurMonth <= 6 Then
                CurTP = "'" + "Q2-" + CStr(CurYear) + "'"
            ElseIf CurMonth >= 7 And CurMonth <= 9 Then
                CurTP = "'" + "Q3-" + CStr(CurYear) + "'"
            ElseIf CurMonth >= 10 And CurMonth <= 12 Then
                CurTP = "'" + "Q4-" + CStr(CurYear) + "'"
            End If

            TPListOutput = "'Q4-" + CStr(CurYear - 1) + "','" + "Q1-" + CStr(CurYear) + "','" + _
            "Q2-" + CStr(CurYear) + "','" + "Q3-" + CStr(CurYear) + "','" + _
            "Q4-" + CStr(CurYear) + "','" + "Q1-" + CStr(CurYear + 1) + "'"

        ElseIf TPList = "M" Then
            CurMonth = System.DateTime.Now.Month
            ' Months below 10 get a leading zero, so month 4 gives CurTP '04-YYYY'.
            If CurMonth < 10 Then
                CurTP = "'0" + CStr(CurMonth) + "-" + CStr(CurYear) + "'"
            Else
                CurTP = "'" + CStr(CurMonth) + "-" + CStr(CurYear) + "'"
            End If

            TPListOutput = "'12-" + CStr(CurYear - 1) + "','" + "01-" + CStr(CurYear) + "','" + "02-" + CStr(CurYear) + "','" + "03-" + CStr(CurYear) + "','" + _
            "04-" + CStr(CurYear) + "','" + "05-" + CStr(CurYear) + "','" + "06-" + CStr(CurYear) + "','" + _
            "07-" + CStr(CurYear) + "','" + "08-" + CStr(CurYear) + "','" + "09-" + CStr(CurYear) + "','" + _
            "10-" + CStr(CurYear) + "','" + "11-" + CStr(CurYear) + "','" + "12-" + CStr(CurYear) + "','" + "01-" + CStr(CurYear + 1) + "'"

        ElseIf TPList = "W" Then
            ' Weeks use the same en-US rule as TP_DataGrid, not the day-of-year division in
            ' GetTimePeriod.
            cinfo = New CultureInfo("en-US")
            cal = cinfo.Calendar
            calWeekRule = cinfo.DateTimeFormat.CalendarWeekRule
            firstDayofWeek = cinfo.DateTimeFormat.FirstDayOfWeek
            WKOfCurYR = cal.GetWeekOfYear(DateTime.Now, calWeekRule, firstDayofWeek)

            If WKOfCurYR < 10 Then
                CurTP = "'0" + CStr(WKOfCurYR) + "-" + CStr(CurYear) + "'"
            Else
                CurTP = "'" + CStr(WKOfCurYR) + "-" + CStr(CurYear) + "'"
            End If

            ' The week list begins with week 52 of the prior year, then adds the current year's
            ' weeks with leading zeros below 10, and ends with week 53 of the next year.
            For I = 0 To 53
                If I = 0 Then
                    TPListOutput = "'52-" + CStr(CurYear - 1) + "'"
                ElseIf I > 0 And I < 10 Then
                    TPListOutput = TPListOutput + ",'0" + CStr(I) + "-" + CStr(CurYear) + "'"
                ElseIf I >= 10 And I < 52 Then
                    TPListOutput = TPListOutput + ",'" + CStr(I) + "-" + CStr(CurYear) + "'"
                ElseIf I = 53 Then
                    TPListOutput = TPListOutput + ",'53-" + CStr(CurYear + 1) + "'"
                End If

            Next
        ElseIf TPList = "I" Then
            TPListOutput = "'I'"
            CurTP = "'I'"
        End If
        TimePeriodList = TPListOutput
    End Function

    Private Function ChangeTPList(ByVal TPList As String, ByVal ChangeTP As String) As String
        Dim CurYear As Integer
        Dim TPListOutput As String = ""
        CurYear = System.DateTime.Now.Year
        Dim i As Integer
        If TPList = "Y" Then
            CurTP = "'" & ChangeTP & "'"
            TPListOutput = "'" & ChangeTP & "'"
        ElseIf TPList = "Q" Then
            CurTP = "'" & ChangeTP & "'"
            If ChangeTP.Length = 4 Then
                TPListOutput = "'Q1-" + CurTP + "','" + "Q2-" + CurTP + "','" + "Q3-" + CurTP + "','" + "Q4-" + CurTP + "'"
            Else
                TPListOutput = "'" & ChangeTP & "'"
            End If

        ElseIf TPList = "M" Then

            CurTP = "'" & ChangeTP & "'"
            If ChangeTP.Length = 4 Then
                TPListOutput = "'01-" + CurTP + "','02-" + CurTP + "','03-" + CurTP + "','04-" + CurTP + "','05-" + CurTP + "','06-" + CurTP + "','07-" + CurTP + "','08-" + CurTP + "','09-" + CurTP + "','10-" + CurTP + "','11-" + CurTP + "','12-" + CurTP + "'"
            Else
                TPListOutput = "'" & ChangeTP & "'"
            End If

        ElseIf TPList = "W" Then
            ' In the W branch, CurTP keeps the picked text without quotes, and a text other than 4
            ' characters becomes the single quoted period.
            CurTP = ChangeTP
            If ChangeTP.Length = 4 Then
                For i = 0 To 51
                    If i = 0 Then
                        TPListOutput = "'01-" + CurTP + "'"
                    ElseIf i > 0 And i < 9 Then
                        TPListOutput = TPListOutput + ",'0" + CStr(i + 1) + "-" + CurTP + "'"
                    ElseIf i >= 10 And i < 52 Then
                        TPListOutput = TPListOutput + ",'" + CStr(i + 1) + "-" + CurTP + "'"
                    End If
                Next
            Else
                TPListOutput = "'" & ChangeTP & "'"
            End If
        ElseIf TPList = "I" Then
            TPListOutput = "'I'"
            CurTP = "'I'"
        End If
        ChangeTPList = TPListOutput
    End Function

    ''' <summary>
    ''' Maps positions 1 to 20 to a fixed palette. Any other value, including 0, negatives and 21
    ''' upward, gets #0000FF, so charts with more than twenty slices or series repeat that colour.
    ''' </summary>
    Private Function FindColor(ByVal intColor As Integer) As String
        Dim strColor As String = "#0000FF"
        Select Case intColor
            Case 1
                strColor = "#9370D8"
            Case 2
                strColor = "#D87093"
            Case 3
                strColor = "#7FFF00"
            Case 4
                strColor = "#A52A2A"
            Case 5
                strColor = "#00FFFF"
            Case 6
                strColor = "#00008B"
            Case 7
                strColor = "#B8860B"
            Case 8
                strColor = "#FF7F50"
            Case 9
                strColor = "#8A2BE2"
            Case 10
                strColor = "#006400"
            Case 11
                strColor = "#BDB76B"
            Case 12
                strColor = "#8B008B"
            Case 13
                strColor = "#FFB6C1"
            Case 14
                strColor = "#DEB887"
            Case 15
                strColor = "#FF1493"
            Case 16
                strColor = "#5F9EA0"
            Case 17
                strColor = "#6495ED"
            Case 18
                strColor = "#FFFF00"
            Case 19
                strColor = "#F5DEB3"
            Case 20
                strColor = "#708090"

        End Select

        FindColor = strColor
    End Function


#End Region

    ''' <summary>
    ''' Any unhandled exception on this page, such as a non-numeric user name or a missing query
    ''' value, sends the browser to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    ''' <summary>
    ''' Redraws the same table and meta group in the chosen display type, then rebuilds the display
    ''' list so that the type now shown is the one left out. The redraw goes through DrawMetrics,
    ''' which takes its period from TimePeriodList, that is, the current period, not the one picked
    ''' in ddTimePeriod.
    ''' </summary>
    Protected Sub ddDisplayType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddDisplayType.SelectedIndexChanged
        Dim type As Integer
        Dim strDisplayType As String
        Dim GraphId As String
        Dim tabNo As Integer
        Dim MetaGroup As Integer

        GraphId = Request.QueryString("ID")
        arrGraphId = GraphId.Split("_"c)
        tabNo = arrGraphId(2)
        MetaGroup = arrGraphId(1)
        strDisplayType = ""

        If ddDisplayType.SelectedValue <> "" Then
            ' A chosen value such as "2" converts to 2. The empty --Select-- value falls back to
            ' hdnOriginalGraph, so the type already shown is drawn again.
            type = ddDisplayType.SelectedValue
        Else
            type = hdnOriginalGraph.Value
        End If
        ' The Integer type converts to a string such as "2" for typeoverride, so it replaces the
        ' stored chart type.
        DrawMetrics(tabNo, MetaGroup, type)

        If type = 1 Then
            strDisplayType = "Sta"
        ElseIf type = 2 Then
            strDisplayType = "Pie"
        ElseIf type = 3 Then
            strDisplayType = "Bar"
        ElseIf type = 5 Then
            strDisplayType = "Grid"
        ElseIf type = 4 Then
            strDisplayType = "Line"
        End If

        ' The type code maps back to its display name, so the list is filled without that type and
        ' hdnOriginalGraph takes its code.
        Fill_DDDisplayType(strDisplayType)
    End Sub


    ''' <summary>
    ''' Redraws the table and meta group for the period picked in ddTimePeriod. It fetches with the
    ''' list from ChangeTPList, sums each node's rows into one row per node (except in the line
    ''' branch, which plots raw rows), and lays out the display type chosen in ddDisplayType, or
    ''' hdnOriginalGraph when --Select-- is chosen. The display list and hdnOriginalGraph are left
    ''' as they are.
    ''' </summary>
    Protected Sub ddTimePeriod_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddTimePeriod.SelectedIndexChanged
        Dim rowmm As DataRow()
        Dim tbclass As String
        Dim tbvalue As DataTable
        Dim destfile As String
        Dim GraphId As String
        Dim tblid As String
        Dim colcount As Integer
        Dim CounterRow As Integer
        Dim tabNo As Integer
        Dim MetaGroup As Integer
        Dim strCurTP As String
        Dim rowmm1 As DataRow()
        Dim tbdefmm As DataTable
        Dim strChartFileName As String
        Dim type As Integer
        Dim colname As String
        Dim colname1 As String
        Dim value As Double
        Dim startTP As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Dim strbhtml As New StringBuilder        'Used to reduce URLs upon flash window
        Dim strbhtml_T As New StringBuilder        'Used to reduce URLs upon flash window
        Dim tbdefmm1 As New DataTable

        ' Recorded before drawing so that the grid branch below sees that the period was changed.
        hdnTPChanged.Value = 1
        tbdefmm = SharedValues.ShMMColumnDefData
        tbdefmm1 = SharedValues.ShTblListGroupByMeta
        colname = ""
        Dim TPList As String = ""
        strChartFileName = ""
        tbclass = ""
        destfile = ""
        colcount = 0
        GraphId = Request.QueryString("ID")
        arrGraphId = GraphId.Split("_"c)
        tabNo = arrGraphId(2)
        MetaGroup = arrGraphId(1)
        strCurTP = ""
        ' strCurTP stays empty in this handler, so an empty x-axis field goes to every fetch.
        tblid = SharedValues.ShIDList

        strbhtml.Append("<table>")

        For i = 0 To tbdefmm1.Rows.Count - 1

            If tabNo = tbdefmm1.Rows(i).Item(0) And MetaGroup = tbdefmm1.Rows(i).Item(1) Then

                rowmm = tbdefmm.Select("tableno='" & tabNo & "' and meta_group='" & tbdefmm1.Rows(i).Item(1) & "'")

                For j = 0 To rowmm.Length - 1
                    ' The type is read from the drop-down on every pass, so it is the same for the
                    ' whole group.
                    If ddDisplayType.SelectedValue <> "" Then
                        type = ddDisplayType.SelectedValue
                    Else
                        type = hdnOriginalGraph.Value
                    End If

                    ' Only column names that begin with upper-case VALUE go into the fetch list,
                    ' so VALUE1 is kept and NOTE1 is dropped. The dataset loops below still walk
                    ' every definition in rowmm.
                    If rowmm(j).Item(1).ToString.Length >= 5 Then
                        If rowmm(j).Item(1).ToString.Substring(0, 5) = "VALUE" Then
                            'get colname
                            If colname = "" Then
                                colname = rowmm(j).Item(1).ToString
                            Else
                                colname += "," + rowmm(j).Item(1).ToString
                            End If
                        End If
                    End If


                Next

                If colname <> "" Then

                    TPList = obj_Matrix.GetTimePeriod(tabNo)
                    ' ChangeTPList sets CurTP from the picked text, and the fetches below pass the
                    ' returned list rather than CurTP.
                    TPList = ChangeTPList(TPList, ddTimePeriod.SelectedItem.Text)

                    If type = 1 Then
                        'horizontal
                        tbvalue = obj_Matrix.FindMatricData(colname, strCurTP, tblid, tabNo, TPList)

                        ' Clone copies the result's columns without its rows, giving an empty
                        ' table with the same layout to hold one summed row per node.
                        Dim dt_tpdef As DataTable = tbvalue.Clone


                        ' Collects each distinct node number in first-seen order.
                        ' ArrayList.Contains compares values, so repeated node numbers are added
                        ' once.
                        Dim ArrayNodeNo As New ArrayList

                        For num As Integer = 0 To tbvalue.Rows.Count - 1
                            If Not ArrayNodeNo.Contains(tbvalue.Rows(num).Item(0)) Then
                                ArrayNodeNo.Add(tbvalue.Rows(num).Item(0))
                            End If
                        Next

                        For num As Integer = 0 To ArrayNodeNo.Count - 1
                            Dim dr_newtpdef As DataRow = dt_tpdef.NewRow
                            dr_newtpdef(0) = ArrayNodeNo(num)
                            ' The filter compares NODE_NO without quotes, which suits a numeric
                            ' node number.
                            Dim tpdef_rows As DataRow() = tbvalue.Select("NODE_NO=" & ArrayNodeNo(num))
                            ' The value columns lie between NODE_NO and the last column, ID.
                            For num2 As Integer = 1 To tbvalue.Columns.Count - 2
                                For num3 As Integer = 0 To tpdef_rows.Length - 1
                                    ' startTP is an Integer, so the running sum is rounded to a
                                    ' whole number at each addition. Node 5 with rows (10, 2) and
                                    ' (30, 4) becomes one row (40, 6); a null value counts as 0.
                                    startTP += IIf(IsDBNull(tpdef_rows(num3).Item(num2)), 0, tpdef_rows(num3).Item(num2))
                                Next
                                dr_newtpdef(num2) = startTP
                                startTP = 0
                            Next
                            dt_tpdef.Rows.Add(dr_newtpdef)
                        Next


                        ' With no nodes, nothing is drawn for this group.
                        If dt_tpdef.Rows.Count > 0 Then
                            strbhtml_T = New StringBuilder
                            'colname
                            If CurTP = "'I'" Then
                                CurTP = ""
                            Else
                                CurTP = ddTimePeriod.SelectedItem.Text
                            End If
                            colname1 = ""
                            strbhtml_T.Append("<chart palette=""2"" caption=""" & IIf(CurTP = "'I'", "", CurTP) & """ shownames=""1"" showvalues=""0""  showSum=""1"" decimals=""0"" useRoundEdges=""1"">" & vbNewLine)
                            strbhtml_T.Append("-<categories>" & vbNewLine)
                            For j = 0 To dt_tpdef.Rows.Count - 1
                                ' Categories are the nodes in first-seen order, cut to 12
                                ' characters plus ".." as in DrawMetrics.
                                colname1 = obj_Matrix.NodeDesc(dt_tpdef.Rows(j).Item(0))
                                If colname1.Length > 12 Then
                                    colname1 = obj_Matrix.NodeDesc(dt_tpdef.Rows(j).Item(0)).Substring(0, 12) + ".."
                                End If

                                strbhtml_T.Append("<category label=""" & colname1 & """ toolText=""" & obj_Matrix.NodeDesc(dt_tpdef.Rows(j).Item(0)) & """ />" & vbNewLine)

                            Next
                            strbhtml_T.Append("</categories>" & vbNewLine)


                            'extract out in columns wise
                            For j = 0 To rowmm.Length - 1
                                If rowmm(j).Item(1).ToString.IndexOf("ID") = "-1" Then
                                    rowmm1 = tbdefmm.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & rowmm(j).Item(1) & "'")
                                    strbhtml_T.Append("-<dataset seriesName=""" & rowmm1(0).Item(2) & """ >" & vbNewLine)
                                    For k = 0 To dt_tpdef.Rows.Count - 1
                                        ' Each point is a node's summed value for that column, so
                                        ' a node with rows 10 and 30 plots 40.
                                        strbhtml_T.Append("<set value=""" & dt_tpdef.Rows(k).Item(j + 1) & """/>" & vbNewLine)
                                    Next
                                    strbhtml_T.Append("</dataset>" & vbNewLine)
                                End If

                            Next
                            strbhtml_T.Append("</chart>")

                            ' The file name matches DrawMetrics' stacked chart, so this redraw
                            ' replaces the file from the first load.
                            strChartFileName = System.AppDomain.CurrentDomain.BaseDirectory + "Controls\XMLReport\StaChart" & colcount.ToString & "_" & UserID & "_" & tabNo & ".xml"
                            destfile = "../Controls/XMLReport/StaChart" & colcount.ToString & "_" & UserID & "_" & tabNo & ".xml"
                            tbclass = "Sta_" & tbdefmm1.Rows(i).Item(1) & "_" & tabNo

                            If File.Exists(strChartFileName) = True Then
                                File.Delete(strChartFileName)
                            End If

                            File.WriteAllText(strChartFileName, strbhtml_T.ToString)
                            If CounterRow = 1 Then
                                strbhtml.Append("<td align=""left"">")
                            ElseIf CounterRow = 0 Then
                                strbhtml.Append("<tr><td align=""left"">")
                            End If

                            strbhtml.Append("<div width=""450px"" height=""400px"" id=""" & tbclass & """ ><EMBED src=""../Controls/XMLReport/StackedBar2D.swf"" FlashVars=""&dataURL=" & destfile & """ quality=high bgcolor=#FFFFFF menu=""false""  wmode=""transparent"" width=""670px"" height=""400px"" NAME=""FusionCharts"" ALIGN="""" TYPE=""application/x-shockwave-flash"" ></EMBED></div>")
                            CounterRow += 1
                            If CounterRow = 1 Then
                                strbhtml.Append("</td>")
                            ElseIf CounterRow = 2 Then
                                strbhtml.Append("</td></tr>")
                                CounterRow = 0
                            End If

                        End If
                    ElseIf type = 2 Then
                        'pie graph
                        tbvalue = obj_Matrix.FindMatricData(colname, strCurTP, tblid, tabNo, TPList)

                        Dim dt_tpdef As DataTable = tbvalue.Clone

                        Dim ArrayNodeNo As New ArrayList

                        For num As Integer = 0 To tbvalue.Rows.Count - 1
                            If Not ArrayNodeNo.Contains(tbvalue.Rows(num).Item(0)) Then
                                ArrayNodeNo.Add(tbvalue.Rows(num).Item(0))
                            End If
                        Next

                        For num As Integer = 0 To ArrayNodeNo.Count - 1
                            Dim dr_newtpdef As DataRow = dt_tpdef.NewRow
                            dr_newtpdef(0) = ArrayNodeNo(num)
                            Dim tpdef_rows As DataRow() = tbvalue.Select("NODE_NO=" & ArrayNodeNo(num))
                            For num2 As Integer = 1 To tbvalue.Columns.Count - 2
                                For num3 As Integer = 0 To tpdef_rows.Length - 1
                                    startTP += IIf(IsDBNull(tpdef_rows(num3).Item(num2)), 0, tpdef_rows(num3).Item(num2))
                                Next
                                dr_newtpdef(num2) = startTP
                                startTP = 0
                            Next
                            dt_tpdef.Rows.Add(dr_newtpdef)
                        Next

                        'number of rows
                        strbhtml_T = New StringBuilder
                        ' One pie per node rather than per column. Slices are that node's summed
                        ' columns, coloured by column position, so the first column is #9370D8.
                        For j = 0 To dt_tpdef.Rows.Count - 1
                            strbhtml_T = New StringBuilder

                            If CurTP = "'I'" Then
                                CurTP = ""
                            Else
                                CurTP = "-" + ddTimePeriod.SelectedItem.Text
                            End If
                            ' The caption is the node's full description followed by the period
                            ' CurTP now holds.
                            strbhtml_T.Append("<graph caption=""" & obj_Matrix.NodeDesc(dt_tpdef.Rows(j).Item(0)) & CurTP & """ showNames=""1"">")

                            For i1 As Integer = 0 To rowmm.Length - 1
                                rowmm1 = tbdefmm.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & rowmm(i1).Item(1) & "'")
                                strbhtml_T.Append("<set name=""" & rowmm1(0).Item(2) & """ value=""" & dt_tpdef.Rows(j).Item(i1 + 1) & """ color=""" & FindColor(i1 + 1) & """ />")
                            Next
                            strbhtml_T.Append("</graph>")

                            strChartFileName = System.AppDomain.CurrentDomain.BaseDirectory + "Controls\XMLReport\PieChart" & colcount.ToString & "_" & j.ToString & "_" & UserID & "_" & tabNo & ".xml"
                            destfile = "../Controls/XMLReport/PieChart" & colcount.ToString & "_" & j.ToString & "_" & UserID & "_" & tabNo & ".xml"

                            ' The div id includes the node's position and the node count, for
                            ' example Pie_3_7_0_4.
                            tbclass = "Pie_" & tbdefmm1.Rows(i).Item(1) & "_" & tabNo & "_" & j & "_" & dt_tpdef.Rows.Count

                            If File.Exists(strChartFileName) = True Then
                                File.Delete(strChartFileName)
                            End If

                            File.WriteAllText(strChartFileName, strbhtml_T.ToString)

                            If CounterRow = 1 Then
                                strbhtml.Append("<td align=""left"">")
                            ElseIf CounterRow = 0 Then
                                strbhtml.Append("<tr><td align=""left"">")
                            End If

                            strbhtml.Append("<div width=""400px"" height=""260px"" id=""" & tbclass & """ ><EMBED src=""../Controls/XMLReport/Max_charts/pie-chart.swf"" wmode=""transparent"" menu=""false"" FlashVars=""&dataURL=" & destfile & """ quality=high bgcolor=#FFFFFF  width=""400px"" height=""260px"" NAME=""FC_2_3_Pie3D"" ALIGN="""" TYPE=""application/x-shockwave-flash""></EMBED></div>")

                            CounterRow += 1
                            If CounterRow = 1 Then
                                strbhtml.Append("</td>")
                            ElseIf CounterRow = 2 Then
                                strbhtml.Append("</td></tr>")
                                CounterRow = 0
                            End If
                        Next

                    ElseIf type = 3 Then
                        'vertical
                        tbvalue = obj_Matrix.FindMatricData(colname, strCurTP, tblid, tabNo, TPList)

                        ' Column charts use the same per-node summing as the stacked chart.
                        Dim dt_tpdef As DataTable = tbvalue.Clone

                        Dim ArrayNodeNo As New ArrayList

                        For num As Integer = 0 To tbvalue.Rows.Count - 1
                            If Not ArrayNodeNo.Contains(tbvalue.Rows(num).Item(0)) Then
                                ArrayNodeNo.Add(tbvalue.Rows(num).Item(0))
                            End If
                        Next

                        For num As Integer = 0 To ArrayNodeNo.Count - 1
                            Dim dr_newtpdef As DataRow = dt_tpdef.NewRow
                            dr_newtpdef(0) = ArrayNodeNo(num)
                            Dim tpdef_rows As DataRow() = tbvalue.Select("NODE_NO=" & ArrayNodeNo(num))
                            For num2 As Integer = 1 To tbvalue.Columns.Count - 2
                                For num3 As Integer = 0 To tpdef_rows.Length - 1
                                    startTP += IIf(IsDBNull(tpdef_rows(num3).Item(num2)), 0, tpdef_rows(num3).Item(num2))
                                Next
                                dr_newtpdef(num2) = startTP
                                startTP = 0
                            Next
                            dt_tpdef.Rows.Add(dr_newtpdef)
                        Next
                        If dt_tpdef.Rows.Count > 0 Then
                            strbhtml_T = New StringBuilder
                            'colname
                            If CurTP = "'I'" Then
                                CurTP = ""
                            Else
                                CurTP = ddTimePeriod.SelectedItem.Text
                            End If
                            colname1 = ""
                            ' This caption uses CurTP directly, after it has been set to blank or
                            ' the picked text above.
                            strbhtml_T.Append("<chart palette=""2"" bgcolor=""FFFFFF"" outCnvBaseFont=""Verdana"" outCnvbaseFontSize=""8"" caption=""" & CurTP & """ labelDisplay=""Rotate"" slantLabels=""1"">" & vbNewLine)
                            strbhtml_T.Append("-<categories>" & vbNewLine)
                            For j = 0 To dt_tpdef.Rows.Count - 1
                                colname1 = obj_Matrix.NodeDesc(dt_tpdef.Rows(j).Item(0))
                                If colname1.Length > 12 Then
                                    colname1 = obj_Matrix.NodeDesc(dt_tpdef.Rows(j).Item(0)).Substring(0, 12) + ".."
                                End If
                                strbhtml_T.Append("<category label=""" & colname1 & """ toolText=""" & obj_Matrix.NodeDesc(dt_tpdef.Rows(j).Item(0)) & """ />" & vbNewLine)

                            Next
                            strbhtml_T.Append("</categories>" & vbNewLine)


                            'extract out in columns wise
                            For j = 0 To rowmm.Length - 1
                                If rowmm(j).Item(1).ToString.IndexOf("ID") = "-1" Then
                                    rowmm1 = tbdefmm.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & rowmm(j).Item(1) & "'")
                                    strbhtml_T.Append("-<dataset seriesName=""" & rowmm1(0).Item(2) & """ >" & vbNewLine)
                                    For k = 0 To dt_tpdef.Rows.Count - 1
                                        ' Values here are the summed whole numbers, so no CInt
                                        ' rounding is needed, unlike DrawMetrics.
                                        strbhtml_T.Append("<set value=""" & dt_tpdef.Rows(k).Item(j + 1) & """/>" & vbNewLine)
                                    Next
                                    strbhtml_T.Append("</dataset>" & vbNewLine)
                                End If

                            Next
                            strbhtml_T.Append("</chart>")


                            ' Same file name as DrawMetrics' column chart, so the redraw replaces
                            ' it.
                            strChartFileName = System.AppDomain.CurrentDomain.BaseDirectory + "Controls\XMLReport\BarChart" & colcount.ToString & "_" & UserID & "_" & tabNo & ".xml"
                            destfile = "../Controls/XMLReport/BarChart" & colcount.ToString & "_" & UserID & "_" & tabNo & ".xml"
                            tbclass = "Bar_" & tbdefmm1.Rows(i).Item(1) & "_" & tabNo

                            If File.Exists(strChartFileName) = True Then
                                File.Delete(strChartFileName)
                            End If
                            File.WriteAllText(strChartFileName, strbhtml_T.ToString)
                            If CounterRow = 1 Then
                                strbhtml.Append("<td align=""left"">")
                            ElseIf CounterRow = 0 Then
                                strbhtml.Append("<tr><td align=""left"">")
                            End If
                            strbhtml.Append("<div width=""450px"" height=""400px"" id=""" & tbclass & """ ><EMBED src=""../Controls/XMLReport/MSColumn2D.swf"" FlashVars=""&dataURL=" & destfile & """ quality=high bgcolor=#FFFFFF menu=""false""  wmode=""transparent"" width=""670px"" height=""400px"" NAME=""FusionCharts"" ALIGN="""" TYPE=""application/x-shockwave-flash"" ></EMBED></div>")
                            CounterRow += 1
                            If CounterRow = 1 Then
                                strbhtml.Append("</td>")
                            ElseIf CounterRow = 2 Then
                                strbhtml.Append("</td></tr>")
                                CounterRow = 0
                            End If

                        End If

                    ElseIf type = 5 Then
                        'normal grid

                        If hdnTPChanged.Value = 1 Then
                            ' The fetch argument depends on the hidden fields. The period list is
                            ' used when the period was changed or the original display was a line
                            ' chart; otherwise the single CurTP is used.
                            tbvalue = obj_Matrix.FindMatricData(colname, strCurTP, tblid, tabNo, TPList)
                        Else
                            If hdnOriginalGraph.Value = 4 Then
                                tbvalue = obj_Matrix.FindMatricData(colname, strCurTP, tblid, tabNo, TPList)
                            Else
                                tbvalue = obj_Matrix.FindMatricData(colname, strCurTP, tblid, tabNo, CurTP)
                            End If

                        End If

                        Dim dt_tpdef As DataTable = tbvalue.Clone

                        Dim ArrayNodeNo As New ArrayList

                        For num As Integer = 0 To tbvalue.Rows.Count - 1
                            If Not ArrayNodeNo.Contains(tbvalue.Rows(num).Item(0)) Then
                                ArrayNodeNo.Add(tbvalue.Rows(num).Item(0))
                            End If
                        Next

                        For num As Integer = 0 To ArrayNodeNo.Count - 1
                            Dim dr_newtpdef As DataRow = dt_tpdef.NewRow
                            dr_newtpdef(0) = ArrayNodeNo(num)
                            Dim tpdef_rows As DataRow() = tbvalue.Select("NODE_NO=" & ArrayNodeNo(num))
                            For num2 As Integer = 1 To tbvalue.Columns.Count - 2
                                For num3 As Integer = 0 To tpdef_rows.Length - 1
                                    ' Null values count as 0.
                                    startTP += IIf(IsDBNull(tpdef_rows(num3).Item(num2)), 0, tpdef_rows(num3).Item(num2))
                                Next
                                dr_newtpdef(num2) = startTP
                                startTP = 0
                            Next
                            dt_tpdef.Rows.Add(dr_newtpdef)
                        Next

                        ' Unlike DrawMetrics' grid, this grid has no period narrowing and no
                        ' scroll box, and its values are the per-node sums, shown unformatted.
                        tbclass = "Grid_" & tbdefmm1.Rows(i).Item(1) & "_" & tabNo
                        If dt_tpdef.Rows.Count > 0 Then
                            If CounterRow = 1 Then
                                strbhtml.Append("<td align=""left"">")
                            ElseIf CounterRow = 0 Then
                                strbhtml.Append("<tr><td align=""left"">")
                            End If

                            strbhtml.Append("<br><div width=""400px"" height=""260px"" id=""" & tbclass & """  style=""position:relative;""><table >")
                            ' The heading row is skipped only for the quoted 'I' period, and the
                            ' quotes are removed from the text shown.
                            If CurTP <> "'I'" Then
                                strbhtml.Append("<tr><td class='TDBorder'>&nbsp;</td><td class='TDColorHeading' align='center' colspan='" & CStr(rowmm.Length) & "'>" & CurTP.Replace("'", "") & "</td></tr>")
                            End If
                            strbhtml.Append("<tr>")
                            strbhtml.Append("<td class='TDBorder'>&nbsp;</td>")
                            For j = 0 To rowmm.Length - 1
                                rowmm1 = tbdefmm.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & rowmm(j).Item(1) & "'")
                                strbhtml.Append("<td class='TDColorBorder'>" & rowmm1(0).Item(2) & "</td>")
                            Next
                            strbhtml_T.Append("</tr>")
                            For j = 0 To dt_tpdef.Rows.Count - 1
                                strbhtml.Append("<tr>")
                                ' Rows are labelled with each node's full description, with no
                                ' 12-character cut.
                                strbhtml.Append("<td class='TDColorBorder'>" & obj_Matrix.NodeDesc(dt_tpdef.Rows(j).Item(0)) & "</td>")

                                For k1 As Integer = 0 To rowmm.Length - 1
                                    strbhtml.Append("<td class='TDBorder'>" & dt_tpdef.Rows(j).Item(k1 + 1) & "</td>")
                                Next

                                strbhtml.Append("</tr>")
                            Next
                            strbhtml.Append("<tr>")
                            strbhtml.Append("<td class='TDNoBorder'></td>")
                            'do the final row calculation
                            value = 0
                            ' Totals add the non-null summed values of each column and reset after
                            ' each column. Nodes summing to 40 and 6 total 46.
                            For k = 0 To rowmm.Length - 1
                                For j = 0 To dt_tpdef.Rows.Count - 1
                                    If Not IsDBNull(dt_tpdef.Rows(j).Item(k + 1)) Then
                                        value = value + dt_tpdef.Rows(j).Item(k + 1)
                                    End If

                                Next
                                strbhtml.Append("<td class='TDShadowBorder'>" & value & "</td>")
                                value = 0
                            Next
                            strbhtml.Append("</tr>")
                            strbhtml.Append("</table></div>")

                            CounterRow += 1
                            If CounterRow = 1 Then
                                strbhtml.Append("</td>")
                            ElseIf CounterRow = 2 Then
                                strbhtml.Append("</td></tr>")
                                CounterRow = 0
                            End If

                        End If

                    ElseIf type = 4 Then

                        'line chart

                        tbvalue = obj_Matrix.FindMatricData(colname, strCurTP, tblid, tabNo, TPList)

                        ' The line branch skips the per-node summing. Each node gets its own
                        ' chart, and each series has one point per raw row of that node, in the
                        ' order Select returns the rows.
                        If tbvalue.Rows.Count > 0 Then

                            Dim ArrayNodeNo As New ArrayList

                            For num As Integer = 0 To tbvalue.Rows.Count - 1
                                If Not ArrayNodeNo.Contains(tbvalue.Rows(num).Item(0)) Then
                                    ArrayNodeNo.Add(tbvalue.Rows(num).Item(0))
                                End If
                            Next


                            For num As Integer = 0 To ArrayNodeNo.Count - 1
                                Dim tpdef_rows As DataRow() = tbvalue.Select("NODE_NO=" & ArrayNodeNo(num))
                                strbhtml_T = New StringBuilder

                                ' The caption is the node's description, read from the first row
                                ' of that node.
                                strbhtml_T.Append("<graph caption=""" & obj_Matrix.NodeDesc(tpdef_rows(0).Item(0)) & """>")
                                strbhtml_T.Append("<categories>")

                                ' Quotes are stripped so that the periods become category names.
                                ' For example, 'Q3-YYYY' becomes Q3-YYYY. On later passes there
                                ' are no quotes left, so repeating the replace changes nothing.
                                TPList = TPList.Replace("'", "")
                                Dim Token As Array = TPList.Split(","c)

                                ' For periods other than 'I', there is one category per period in
                                ' the list. For 'I', a single blank category is used.
                                If CurTP <> "'I'" Then
                                    For i1 As Integer = 0 To Token.Length - 1
                                        strbhtml_T.Append("<category name=""" & Token(i1) & """ hoverText=""1"" />")
                                    Next
                                    strbhtml_T.Append("</categories>")
                                Else
                                    strbhtml_T.Append("<category name="""" hoverText=""1"" /></categories>")
                                End If

                                For j = 0 To rowmm.Length - 1
                                    If rowmm(j).Item(1).ToString.IndexOf("ID") = "-1" Then
                                        rowmm1 = tbdefmm.Select("tableno='" & tabNo & "' and COLUMN_NAME='" & rowmm(j).Item(1) & "'")
                                        ' Series colours come from FindColor by column position,
                                        ' so the first series is #9370D8.
                                        strbhtml_T.Append("<dataset seriesName=""" & rowmm1(0).Item(2) & """ color=""" & FindColor(j + 1) & """  showValues=""0"" anchorBgColor=""ffffff"" anchorRadius=""2"" anchorSides=""15"" >")
                                        For k = 0 To tpdef_rows.Length - 1
                                            strbhtml_T.Append("<set value=""" & tpdef_rows(k).Item(j + 1) & """/>")
                                        Next
                                        strbhtml_T.Append("</dataset>")
                                    End If

                                Next
                                strbhtml_T.Append("</graph>")

                                ' The node's position is part of the name, so each node's chart
                                ' has its own file. For example, colcount 0, UserID 42, tabNo 7
                                ' and the second node give LineChart0_42_7_1.xml.
                                strChartFileName = System.AppDomain.CurrentDomain.BaseDirectory + "Controls\XMLReport\LineChart" & colcount.ToString & "_" & UserID & "_" & tabNo & "_" & num & ".xml"
                                destfile = "../Controls/XMLReport/LineChart" & colcount.ToString & "_" & UserID & "_" & tabNo & "_" & num & ".xml"

                                ' The div id includes the node's position and the node count, for
                                ' example Line_3_7_1_4.
                                tbclass = "Line_" & tbdefmm1.Rows(i).Item(1) & "_" & tabNo & "_" & num & "_" & ArrayNodeNo.Count

                                If File.Exists(strChartFileName) = True Then
                                    File.Delete(strChartFileName)
                                End If

                                File.WriteAllText(strChartFileName, strbhtml_T.ToString)

                                If CounterRow = 1 Then
                                    strbhtml.Append("<td align=""left"">")
                                ElseIf CounterRow = 0 Then
                                    strbhtml.Append("<tr><td align=""left"">")
                                End If

                                strbhtml.Append("<div width=""450px"" height=""450px"" id=""" & tbclass & """ ><EMBED src=""../Controls/XMLReport/Max_charts/line-chart.swf"" FlashVars=""&dataURL=" & destfile & """ quality=""high"" wmode=""transparent"" bgcolor=""#FFFFFF""  width=""670px"" height=""450px"" menu=""false"" NAME=""line-chart"" ALIGN="""" TYPE=""application/x-shockwave-flash"" ></EMBED></div>")

                                CounterRow += 1
                                If CounterRow = 1 Then
                                    strbhtml.Append("</td>")
                                ElseIf CounterRow = 2 Then
                                    strbhtml.Append("</td></tr>")
                                    CounterRow = 0
                                End If
                            Next


                        End If

                        ' The counter moves once per group whatever the type, and the Exit For
                        ' below ends the scan right after.
                        colcount += 1
                    End If

                    'empty
                    colname = ""
                    TPList = ""

                    ' Only the first matching meta-group row is drawn, as in DrawMetrics.
                    Exit For


                End If
            End If
        Next
        ' The Cancel button returns to the home page one level up.
        strbhtml.Append("<br><table><tr><td align='right'><input type='button' onclick='javascript:location.href=""../home.aspx""' class='gButton' value='Cancel' /></td></tr></table><br>")
        ' Replaces MainDiv's whole content with this period's layout.
        MainDiv.InnerHtml = strbhtml.ToString


    End Sub


End Class
