' Builds a signed-in user's metric charts and grids inside a user control, and on first load also
' fills a document dropdown. For each group of column definitions tied to the user's tables,
' DrawMetrics writes a chart data XML file under Controls/XMLReport and adds a div that embeds a
' Flash movie reading that file, or it adds an inline HTML table. Two node helpers feed it:
' Nodes_Under_Control collects ancestor nodes to choose tables, and SubNodeList collects the
' user's own, descendant and granted nodes to filter data rows. TimePeriodList must run before
' each group's data query because it sets CurTP, which both filters the rows and captions the
' output. Div ids and file paths are also '#'-joined into two hidden fields for client script, and
' the MM query value registers a minimize or maximize script during Init.
Imports System.IO
Imports System.Xml
Imports System.Configuration
Imports System.Web.UI
Imports System.Web.UI.Webcontrols
Imports System.Data
Imports System.Text
Imports System.Web.HttpContext
Imports ZenleVan

''' <summary>
''' User control whose visible output is the markup DrawMetrics places in MMDIV; all data access
''' goes through helper objects built from the Provider and ConnectionString app settings.
''' </summary>
Public Class Controls_Metrics
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Filled from the identity name by implicit conversion, so the signed-in name must be numeric
    ''' text or Page_Load throws.
    ''' </summary>
    Private UserID As Integer
    Private Connection As String
    Private Provider As String
    Private oDocument As MM_Document.Document
    Private oCommonFunction As MM_CommonFunctions.CommonFunctions
    Public CounterRow As Integer = 1
    Public TotalRow As Integer
    Public NodeNumber As String
    Protected UserType As String
    ''' <summary>
    ''' Created with the control from app settings; it supplies the XML string bound to the document
    ''' dropdown.
    ''' </summary>
    Private XMLDoc As New ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
    Private MMDoc As New MM_Document.Document(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
    Private NodeTable As New DataTable
    Private MyTree As New TreeView
    Private DOCXMLDataSource As XmlDataSource
    Private tablenode As XmlNode
    Private fldnode As XmlNode
    Private root As XmlElement
    Private MainNodeName As String
    Private Att As XmlAttribute
    ''' <summary>
    ''' Bound only on the first request; its ID is changed to drpDocument before binding, so client
    ''' code must use that id.
    ''' </summary>
    Protected WithEvents drpDocumentAccess As DropDownList
    Private obj_Matrix As MM_Matrix.Matrix
    ''' <summary>
    ''' Written by TimePeriodList and read by DrawMetrics as the period filter and caption; it holds
    ''' a single-quoted value such as 'Q2-&lt;year&gt;' or 'I'.
    ''' </summary>
    Private CurTP As String
    Private NodeID As String
    ''' <summary>
    ''' Receives all generated chart and grid markup in one assignment at the end of DrawMetrics.
    ''' </summary>
    Protected WithEvents MMDIV As HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' '#'-separated list of generated div ids; each entry lines up by position with an entry in
    ''' hdnFileList.
    ''' </summary>
    Protected WithEvents hdnDivList As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Collects the absolute paths of the chart XML files written in this request, joined with '#'.
    ''' </summary>
    Private strFileexist As String = ""
    ''' <summary>
    ''' '#'-separated relative URLs of chart data files, kept in step with hdnDivList so client
    ''' script can pair each div with its file.
    ''' </summary>
    Protected WithEvents hdnFileList As System.Web.UI.HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' Casts the context profile to the typed profile so members can be used without casting at
    ''' each call.
    ''' </summary>
    Protected Shadows ReadOnly Property Profile As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Casts the running application instance to the site's global_asax type; this throws if the
    ''' instance is of another type.
    ''' </summary>
    Protected Shadows ReadOnly Property ApplicationInstance As ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Controls_Metrics_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

    End Sub
    ''' <summary>
    ''' Reads settings and creates the helper objects on every request, then binds the dropdown and
    ''' draws the metrics only on the first request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        UserID = Page.User.Identity.Name

        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        oDocument = New MM_Document.Document(Provider, Connection)
        oCommonFunction = New MM_CommonFunctions.CommonFunctions(Provider, Connection)
        obj_Matrix = New MM_Matrix.Matrix(Provider, Connection)
        ' Session must already hold UserType; if it is missing, calling ToString on Nothing throws
        ' before any drawing.
        UserType = Session("UserType").ToString.ToUpper
        If Not Page.IsPostBack Then

            ' A fresh XmlDataSource with caching turned off, so each first load binds the current
            ' string rather than a cached copy.
            DOCXMLDataSource = New XmlDataSource
            DOCXMLDataSource.CacheDuration = 0
            DOCXMLDataSource.EnableCaching = False
            DOCXMLDataSource.ID = "MMXmlDocument"
            ' The XML must have elements whose Name and ID attributes become the text and value of
            ' each dropdown item.
            DOCXMLDataSource.Data = XMLDoc.XMLComboDataString(UserID, False, False)
            drpDocumentAccess.ID = "drpDocument"
            drpDocumentAccess.DataSource = DOCXMLDataSource
            drpDocumentAccess.DataTextField = "Name"
            drpDocumentAccess.DataValueField = "ID"
            drpDocumentAccess.DataBind()
            ' The items are already copied into the dropdown by DataBind, so the source can be
            ' released.
            DOCXMLDataSource = Nothing
            '========= Load Combobox ==========='
            DrawMetrics()
        Else

            If System.Web.HttpContext.Current.Session("Node_No") <> "" Then

            End If

        End If
    End Sub


    ''' <summary>
    ''' Any unhandled error raised to this control's Error event sends the browser to the shared
    ''' exception page through a relative URL.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, _
 ByVal e As EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")

    End Sub
    ''' <summary>
    ''' Draws one output per group row: stacked bar (type 1), one pie per column (2), column chart
    ''' (3), line chart (4) or HTML grid (5). Chart types write an XML file and an embed div, the
    ''' grid writes a table, and every output's id is added to the hidden lists. A chart type with
    ''' no matching branch produces nothing for that group.
    ''' </summary>
    Private Sub DrawMetrics()
        Dim NodeList As New ArrayList
        Dim GroupBy_NodeList As ArrayList
        Dim drhold() As DataRow
        Dim ParentNodeList As New ArrayList
        Dim DrCol() As DataRow
        Dim DrColumnHeader() As DataRow
        Dim ColumnDefTable As DataTable
        Dim dtChartData As DataTable
        Dim CategoryValue As String
        Dim AppPath As String
        Dim FileName As String
        Dim DivId As String
        Dim TimePeriod_No As Integer
        Dim Chart_Type As Integer
        Dim XMLDataFile As System.Text.StringBuilder
        Dim NewXMLDataFile As System.Text.StringBuilder
        Dim Col_Name As String
        Dim i, j As Integer
        Dim cateList, FilterNodeNo, ColumnNameList, TotalColumn As String
        Dim NodeNo_No As Double
        Dim TotalBalance As Double = 0
        Dim MinimumValue As String
        Dim MaxArrayValue As Short
        Dim GroupTableNo As Integer
        Dim MaxOfNodeNo As Short
        Dim chartcol As String
        Dim curChartCol As String
        Dim FontClass As String
        Dim SelTP As String
        Dim BaseFontSize As String
        Dim m, p As Integer
        Dim ColumnTotal As Double
        Dim dtGroupBy_No As New DataTable
        Dim cn As Integer = 0
        GroupBy_NodeList = New ArrayList
        ' Ancestor nodes of the user's nodes decide which tables are listed; their column
        ' definitions drive every group below.
        ParentNodeList = Nodes_Under_Control()
        NodeList = obj_Matrix.Table_List(ParentNodeList)
        ColumnDefTable = obj_Matrix.Sel_Data_MMColumndef(NodeList)

        ' The column definitions and group table are published through SharedValues, where other
        ' code can read them after this request.
        SharedValues.ShMMColumnDefData = ColumnDefTable

        ' Each row holds a table number in column 0 and a meta group name in column 1; together
        ' they select one set of column definitions.
        dtGroupBy_No = obj_Matrix.FindTableNo_GroupByMeta(NodeList)
        SharedValues.ShTblListGroupByMeta = dtGroupBy_No
        ' The user's own, descendant and granted nodes; they become the category filter passed to
        ' every data query.
        GroupBy_NodeList = SubNodeList()
        cateList = ""
        ' Turns the node list into a quoted, comma-joined list, e.g. nodes 4 and 7 give '4','7';
        ' an empty list leaves cateList empty.
        For i = cn To GroupBy_NodeList.Count - 1
            If cateList = "" Then
                cateList = "'" & GroupBy_NodeList.Item(i) & "'"
            Else
                cateList = cateList & "," & "'" & GroupBy_NodeList.Item(i) & "'"
            End If
        Next

        ' Published so other code can reuse the same node filter.
        SharedValues.ShIDList = cateList

        ColumnNameList = ""
        SelTP = ""
        FileName = ""
        DivId = ""
        AppPath = ""
        TimePeriod_No = 0

        XMLDataFile = New System.Text.StringBuilder
        NewXMLDataFile = New System.Text.StringBuilder
        ' Each group is handled on its own; ColumnNameList and SelTP are cleared at the bottom so
        ' one group's columns never leak into the next.
        For m = 0 To dtGroupBy_No.Rows.Count - 1
            GroupTableNo = dtGroupBy_No.Rows(m)(0)
            ' Picks the definitions for this table and meta group. Item(1) is the column name,
            ' Item(2) the display header, Item(4) the chart type and SHOW_X the category column.
            DrCol = ColumnDefTable.Select("tableno='" & GroupTableNo & "' and meta_group='" & dtGroupBy_No.Rows(m)(1) & "'")
            chartcol = ""
            For i = 0 To DrCol.Length - 1
                ' The chart type comes from the first definition row, so all rows of one group
                ' share one type. An empty group leaves ColumnNameList empty and skips drawing, even
                ' though Chart_Type keeps the previous group's value.
                Chart_Type = DrCol(0)(4)
                ' The category column comes from the first definition whose SHOW_X is non-empty,
                ' in practice the first row.
                If chartcol = "" Then

                    chartcol = DrCol(i)("SHOW_X")
                End If
                ' Comma-joined column names in definition order, e.g. SALES,COST; the data query
                ' returns value columns in this same order.
                If ColumnNameList = "" Then
                    ColumnNameList = DrCol(i).Item(1).ToString()
                Else
                    ColumnNameList = ColumnNameList & "," & DrCol(i).Item(1).ToString
                End If
            Next
            If ColumnNameList <> "" Then
                ' GetTimePeriod gives a period letter (Y, Q, M, W or I). TimePeriodList is called
                ' for its side effect of setting CurTP, which the query below uses.
                SelTP = obj_Matrix.GetTimePeriod(GroupTableNo)
                SelTP = TimePeriodList(SelTP)
                If Chart_Type = 1 Then
                    ' Returned rows carry the category key in column 0, an ID text column, and
                    ' then one value column per definition, so definition j is read from column
                    ' j+1 below.
                    dtChartData = obj_Matrix.FindMatricData(ColumnNameList, chartcol, cateList, GroupTableNo, CurTP)
                    drhold = dtChartData.Select()
                    ' For a date category the rows are narrowed to the finest period level that
                    ' fits. Weekly ids are tried first, then monthly, quarterly and yearly while
                    ' more than 40 rows remain; e.g. 52 weekly rows exceed 40, so monthly is used
                    ' and its 12 rows are kept.
                    If UCase(Microsoft.VisualBasic.Left(chartcol, 4)) = "DATE" Then

                        drhold = dtChartData.Select("id like '%" & chartcol & "W%'")

                        If drhold.Length > 40 Then
                            drhold = dtChartData.Select("id like '%" & chartcol & "M%'")
                            If drhold.Length > 40 Then
                                drhold = dtChartData.Select("id like '%" & chartcol & "Q%'")
                                If drhold.Length > 40 Then
                                    drhold = dtChartData.Select("id like '%" & chartcol & "Y%'")
                                End If
                            End If
                        End If
                    End If

                    ' With no rows left after the period narrowing, no file, div or hidden-field
                    ' entry is made for this group.
                    If drhold.Length > 0 Then
                        XMLDataFile = New StringBuilder
                        CategoryValue = ""
                        ' The caption is blank for the 'I' period; otherwise CurTP is shown with
                        ' its quotes. Every text put into attributes goes through XmlText so
                        ' quotes and angle brackets cannot break the XML.
                        XMLDataFile.Append("<chart palette=""2"" caption=""" & IIf(CurTP = "'I'", "", CurTP) & """ shownames=""1"" showvalues=""0""  showSum=""1"" decimals=""0"" useRoundEdges=""1"">" & vbNewLine)
                        XMLDataFile.Append("<categories>" & vbCrLf)
                        For i = 0 To drhold.Length - 1
                            ' Node categories are labelled by node description, cut to 12
                            ' characters plus ".." with the full text kept as the tooltip.
                            If chartcol = "NODE_NO" Then
                                CategoryValue = obj_Matrix.NodeDesc(CInt(drhold(i)(0)))
                                If CategoryValue.Length > 12 Then
                                    CategoryValue = obj_Matrix.NodeDesc(CInt(drhold(i)(0))).Substring(0, 12) & ".."
                                End If

                                XMLDataFile.Append("<category label=""" & XmlText(CategoryValue) & """ toolText=""" & XmlText(obj_Matrix.NodeDesc(CInt(drhold(i)(0)))) & """ />" & vbCrLf)
                            Else
                                ' Other categories use the text after the first "=" in ID, or the
                                ' whole ID when there is none. For example "Region=Southwestern
                                ' Area" gives the label "Southwestern.." and the tooltip
                                ' "Southwestern Area".
                                CategoryValue = Mid(drhold(i)("ID"), InStr(drhold(i)("ID"), "=") + 1, 999)
                                If CategoryValue.Length > 12 Then
                                    CategoryValue = Mid(drhold(i)("ID"), InStr(drhold(i)("ID"), "=") + 1, 12) & ".."
                                End If

                                XMLDataFile.Append("<category label=""" & XmlText(CategoryValue) & """ toolText=""" & XmlText(Mid(drhold(i)("ID"), InStr(drhold(i)("ID"), "=") + 1, 999)) & """ />" & vbCrLf)
                            End If
                        Next
                        XMLDataFile.Append("</categories>" & vbCrLf)
                        ' Counters indexed by column position; only the first DrCol.Length entries
                        ' are used.
                        Dim valLen() As Short
                        ReDim valLen(99999)
                        ' For each row, while scanning columns left to right, one count is added
                        ' to the column holding the lowest value seen so far. A column that is
                        ' lowest early in many rows collects the most counts.
                        For i = 0 To drhold.Length - 1
                            MaxArrayValue = 0
                            MinimumValue = "99999999999"
                            For j = 0 To DrCol.Length - 1
                                If Val(drhold(i)(j + 1)) < MinimumValue Then
                                    MinimumValue = Val(drhold(i)(j + 1))
                                    MaxArrayValue = j
                                End If
                                valLen(MaxArrayValue) = valLen(MaxArrayValue) + 1

                            Next
                        Next

                        ' Picks the column with the highest count; a tie keeps the lower index
                        ' because the comparison is strict.
                        MaxArrayValue = 0
                        MinimumValue = 0

                        For j = 0 To DrCol.Length - 1

                            If valLen(j) > MinimumValue Then
                                MinimumValue = valLen(j)
                                MaxArrayValue = j
                            End If
                        Next


                        ' One dataset per column. The base column is plotted as is and each other
                        ' column as its excess over the base, so the stacked height matches the
                        ' largest value in the row.
                        For p = 0 To DrCol.Length - 1

                            DrColumnHeader = ColumnDefTable.Select("tableno='" & GroupTableNo & "' and COLUMN_NAME='" & DrCol(p).Item(1) & "'")
                            XMLDataFile.Append("<dataset seriesName=""" & XmlText(DrColumnHeader(0)(2)) & """ >" & vbCrLf)
                            For i = 0 To drhold.Length - 1
                                ' The base column is plotted at its raw value; every tooltip shows
                                ' the raw value, formatted with thousands separators.
                                If p = MaxArrayValue Then
                                    XMLDataFile.Append("<set value=""" & XmlText(drhold(i)(p + 1)) & """ tooltext='" & XmlText(DrColumnHeader(0)(2)) & " - " & Val(drhold(i)(p + 1)).ToString("#,###,###") & "'/>" & vbCrLf)
                                Else
                                    ' For example, with row values 5 and 8 and base column 0, the
                                    ' second segment is plotted as 8-5=3, so the bar totals 8. A
                                    ' column below the base is clamped to 0.
                                    curChartCol = Val(drhold(i)(p + 1))
                                    curChartCol = curChartCol - drhold(i)(MaxArrayValue + 1)
                                    If curChartCol < 0 Then curChartCol = 0
                                    XMLDataFile.Append("<set value=""" & curChartCol & """ tooltext='" & XmlText(DrColumnHeader(0)(2)) & " - " & Val(drhold(i)(p + 1)).ToString("#,###,###") & "'/>" & vbCrLf)
                                End If

                            Next

                            XMLDataFile.Append("</dataset>" & vbCrLf)
                        Next

                        XMLDataFile.Append("</chart>")
                        ' The name joins TimePeriod_No, which is always 0 here, then the user id
                        ' and the table number, e.g. user 12 and table 3 give StaChart0_12_3.xml.
                        ' AppPath must build the same name as a relative URL.
                        FileName = AppDomain.CurrentDomain.BaseDirectory & "Controls\XMLReport\StaChart" & TimePeriod_No.ToString & "_" & UserID & "_" & GroupTableNo & ".xml"
                        AppPath = "Controls/XMLReport/StaChart" & TimePeriod_No.ToString & "_" & UserID & "_" & GroupTableNo & ".xml"
                        DivId = "Sta_" & dtGroupBy_No.Rows(m)(1) & "_" & CStr(GroupTableNo)
                        ' An existing file is deleted and rewritten inside a Try that ignores
                        ' failures, so the div below still points at this path when replacement
                        ' fails. A first write has no Try, so its errors reach the page.
                        If IO.File.Exists(FileName) Then
                            Try
                                IO.File.Delete(FileName)
                                IO.File.WriteAllText(FileName, XMLDataFile.ToString)
                            Catch ex As Exception

                            End Try
                        Else
                            IO.File.WriteAllText(FileName, XMLDataFile.ToString)

                        End If

                        ' The div id carries the chart kind, meta group and table number, and the
                        ' embedded movie loads its data from AppPath relative to the page.
                        ' Clicking the div calls the client handleclick function.
                        NewXMLDataFile.Append("<div id=""" & HtmlText(DivId) & """ onmousedown=""handleclick(this)""><embed src=""Controls/XMLReport/StackedBar2D.swf"" flashVars=""&dataURL=" & AppPath & """ quality=high bgcolor=#FFFFFF  WIDTH=""280"" wmode=""transparent"" height=""250""  align=""""  ></embed></div>")

                        ' The first entry is stored bare and later ones are prefixed with '#', so
                        ' the list has no leading separator.
                        If hdnDivList.Value = "" Then
                            hdnDivList.Value = DivId
                            hdnFileList.Value = AppPath
                        Else
                            hdnDivList.Value = hdnDivList.Value + "#" + DivId
                            hdnFileList.Value = hdnFileList.Value + "#" + AppPath
                        End If

                        If strFileexist = "" Then
                            strFileexist = FileName
                        Else
                            strFileexist = strFileexist + "#" + FileName
                        End If


                    End If
                ElseIf Chart_Type = 2 Then


                    ' The pie branch does not check for an empty row set. It always writes one
                    ' file per column, so an empty period still produces a pie with no slices.
                    dtChartData = obj_Matrix.FindMatricData(ColumnNameList, chartcol, cateList, GroupTableNo, CurTP)
                    XMLDataFile = New StringBuilder
                    drhold = dtChartData.Select()
                    If UCase(Microsoft.VisualBasic.Left(chartcol, 4)) = "DATE" Then

                        drhold = dtChartData.Select("id like '%" & chartcol & "W%'")

                        ' Pies step to a coarser period as soon as more than 10 rows remain, a
                        ' lower limit than the bar charts use.
                        If drhold.Length > 10 Then
                            drhold = dtChartData.Select("id like '%" & chartcol & "M%'")
                            If drhold.Length > 10 Then
                                drhold = dtChartData.Select("id like '%" & chartcol & "Q%'")
                                If drhold.Length > 10 Then
                                    drhold = dtChartData.Select("id like '%" & chartcol & "Y%'")
                                End If
                            End If

                        End If
                    End If
                    ' One separate pie per value column, each with a fresh builder and a caption
                    ' that joins the column header and the period.
                    For j = 0 To DrCol.Length - 1
                        XMLDataFile = New StringBuilder
                        DrColumnHeader = ColumnDefTable.Select("tableno='" & GroupTableNo & "' and COLUMN_NAME='" & DrCol(j).Item(1) & "'")
                        XMLDataFile.Append("<graph palette=""2"" caption=""" & XmlText(DrColumnHeader(0)(2)) & "-" & IIf(CurTP = "'I'", "", CurTP) & """ enableSmartLabels=""0"" enableRotation=""0"" plotBorderColor=""FFFFFF"" plotBorderThickness=""1"" showValues=""1"" numberSuffix="""" shadowXShift=""10"" shadowYShift=""5"" shadowAlpha=""60"" pie3DRadius=""60"">")

                        For i = 0 To drhold.Length - 1
                            If chartcol = "NODE_NO" Then
                                ' Slice colors follow row position through FindColor, so rows
                                ' beyond the 20th all get the default color.
                                XMLDataFile.Append("<set name=""" & XmlText(obj_Matrix.NodeDesc(CInt(drhold(i)(0)))) & "-" & IIf(CurTP = "'I'", "", CurTP) & """ value=""" & XmlText(drhold(i)(j + 1)) & """ color=""" & FindColor(i + 1) & """ />")
                            Else
                                CategoryValue = Mid(drhold(i)("ID"), InStr(drhold(i)("ID"), "=") + 1, 999)

                                XMLDataFile.Append("<set name=""" & XmlText(CategoryValue) & "-" & IIf(CurTP = "'I'", "", CurTP) & """ value=""" & XmlText(drhold(i)(j + 1)) & """ color=""" & FindColor(i + 1) & """ />")
                            End If
                        Next
                        XMLDataFile.Append("</graph>")
                        ' The column index j is part of the file name, so the pies of one table do
                        ' not overwrite each other.
                        FileName = AppDomain.CurrentDomain.BaseDirectory & "Controls\XMLReport\PieChart" & TimePeriod_No.ToString & "_" & j.ToString & "_" & UserID & "_" & GroupTableNo & ".xml"
                        AppPath = "Controls/XMLReport/PieChart" & TimePeriod_No.ToString & "_" & j.ToString & "_" & UserID & "_" & GroupTableNo & ".xml"
                        ' The id also carries the column index and the total row count of the
                        ' unfiltered query result.
                        DivId = "Pie_" & dtGroupBy_No.Rows(m)(1) & "_" & CStr(GroupTableNo) & "_" & CStr(j) & "_" & CStr(dtChartData.Rows.Count)
                        If IO.File.Exists(FileName) Then
                            Try
                                IO.File.Delete(FileName)
                                IO.File.WriteAllText(FileName, XMLDataFile.ToString)
                            Catch ex As Exception

                            End Try
                        Else
                            IO.File.WriteAllText(FileName, XMLDataFile.ToString)

                        End If

                        NewXMLDataFile.Append("<div id=""" & HtmlText(DivId) & """ onmousedown=""handleclick(this)""><EMBED src=""Controls/XMLReport/FC_2_3_Pie3D.swf"" wmode=""transparent"" FlashVars=""&dataURL=" & AppPath & """ quality=high bgcolor=#FFFFFF  WIDTH=""280"" NAME=""FC_2_3_Pie3D"" ALIGN="""" TYPE=""application/x-shockwave-flash""></EMBED></div>")

                        If hdnDivList.Value = "" Then
                            hdnDivList.Value = DivId
                            hdnFileList.Value = AppPath
                        Else
                            hdnDivList.Value = hdnDivList.Value + "#" + DivId
                            hdnFileList.Value = hdnFileList.Value + "#" + AppPath
                        End If

                        If strFileexist = "" Then
                            strFileexist = FileName
                        Else
                            strFileexist = strFileexist + "#" + FileName
                        End If
                    Next

                ElseIf Chart_Type = 3 Then

                    ' The column chart follows the stacked bar flow: period narrowing, categories,
                    ' then one dataset per value column, but it plots raw values.
                    dtChartData = obj_Matrix.FindMatricData(ColumnNameList, chartcol, cateList, GroupTableNo, CurTP)
                    drhold = dtChartData.Select()
                    If UCase(Microsoft.VisualBasic.Left(chartcol, 4)) = "DATE" Then

                        drhold = dtChartData.Select("id like '%" & chartcol & "W%'")

                        If drhold.Length > 40 Then
                            drhold = dtChartData.Select("id like '%" & chartcol & "M%'")
                            If drhold.Length > 40 Then
                                drhold = dtChartData.Select("id like '%" & chartcol & "Q%'")
                                If drhold.Length > 40 Then
                                    drhold = dtChartData.Select("id like '%" & chartcol & "Y%'")
                                End If
                            End If

                        End If
                    End If

                    If drhold.Length > 0 Then
                        XMLDataFile = New StringBuilder
                        CategoryValue = ""
                        BaseFontSize = ""
                        ' Value labels are switched off once there are more than 20 points, e.g. 5
                        ' rows by 5 columns gives 25.
                        If (drhold.Length * DrCol.Length) > 20 Then BaseFontSize = "showvalues=""0"""
                        XMLDataFile.Append("<chart palette=""2"" bgcolor=""FFFFFF"" outCnvBaseFont=""Verdana"" outCnvbaseFontSize=""8"" caption=""" & IIf(CurTP = "'I'", "", CurTP) & """ labelDisplay=""Rotate"" " & BaseFontSize & " slantLabels=""1"">" & vbNewLine)
                        XMLDataFile.Append("-<categories>" & vbCrLf)
                        For i = 0 To drhold.Length - 1
                            If chartcol = "NODE_NO" Then
                                CategoryValue = obj_Matrix.NodeDesc(CInt(drhold(i)(0)))
                                If CategoryValue.Length > 12 Then
                                    CategoryValue = obj_Matrix.NodeDesc(CInt(drhold(i)(0))).Substring(0, 12) & ".."
                                End If

                                XMLDataFile.Append("<category label=""" & XmlText(CategoryValue) & """ toolText=""" & XmlText(obj_Matrix.NodeDesc(CInt(drhold(i)(0)))) & """ />" & vbCrLf)
                            Else
                                CategoryValue = Mid(drhold(i)("ID"), InStr(drhold(i)("ID"), "=") + 1, 999)
                                If CategoryValue.Length > 12 Then
                                    CategoryValue = Mid(drhold(i)("ID"), InStr(drhold(i)("ID"), "=") + 1, 12) & ".."
                                End If
                                XMLDataFile.Append("<category label=""" & XmlText(CategoryValue) & """ toolText=""" & XmlText(Mid(drhold(i)("ID"), InStr(drhold(i)("ID"), "=") + 1, 999)) & """ />" & vbCrLf)
                            End If
                        Next
                        XMLDataFile.Append("</categories>" & vbCrLf)
                        For j = 0 To DrCol.Length - 1
                            ' Columns whose names contain the upper-case text ID are left out of
                            ' the series; the check is case-sensitive.
                            If DrCol(j)(1).ToString.IndexOf("ID") = -1 Then
                                DrColumnHeader = ColumnDefTable.Select("tableno='" & GroupTableNo & "' and COLUMN_NAME='" & DrCol(j).Item(1) & "'")
                                XMLDataFile.Append("-<dataset seriesName=""" & XmlText(DrColumnHeader(0)(2)) & """ >" & vbCrLf)
                                For i = 0 To drhold.Length - 1
                                    ' Values are converted with CInt, which rounds half to even,
                                    ' e.g. 2.5 becomes 2 and 3.5 becomes 4.
                                    XMLDataFile.Append("<set value=""" & CInt(drhold(i)(j + 1)) & """/>" & vbCrLf)
                                Next
                                XMLDataFile.Append("</dataset>" & vbCrLf)
                            End If
                        Next
                        XMLDataFile.Append("</chart>")
                        FileName = AppDomain.CurrentDomain.BaseDirectory & "Controls\XMLReport\BarChart" & TimePeriod_No.ToString & "_" & UserID & "_" & GroupTableNo & ".xml"
                        AppPath = "Controls/XMLReport/BarChart" & TimePeriod_No.ToString & "_" & UserID & "_" & GroupTableNo & ".xml"
                        DivId = "Bar_" & dtGroupBy_No.Rows(m)(1) & "_" & CStr(GroupTableNo)

                        If IO.File.Exists(FileName) Then
                            Try
                                IO.File.Delete(FileName)
                                IO.File.WriteAllText(FileName, XMLDataFile.ToString)
                            Catch ex As Exception

                            End Try
                        Else
                            IO.File.WriteAllText(FileName, XMLDataFile.ToString)

                        End If

                        NewXMLDataFile.Append("<div id=""" & HtmlText(DivId) & """ onmousedown=""handleclick(this)""><embed src=""Controls/XMLReport/MSColumn2D.swf"" flashVars=""&dataURL=" & AppPath & """ quality=high bgcolor=#FFFFFF  WIDTH=""280"" wmode=""transparent"" height=""250"" name=""FusionCharts"" align="""" type=""application/x-shockwave-flash"" ></embed></div>")
                        If hdnDivList.Value = "" Then
                            hdnDivList.Value = DivId
                            hdnFileList.Value = AppPath
                        Else
                            hdnDivList.Value = hdnDivList.Value + "#" + DivId
                            hdnFileList.Value = hdnFileList.Value + "#" + AppPath
                        End If

                        If strFileexist = "" Then
                            strFileexist = FileName
                        Else
                            strFileexist = strFileexist + "#" + FileName
                        End If
                    End If

                ElseIf Chart_Type = 5 Then


                    ' The grid uses a limit of 13 rows before stepping to a coarser period.
                    dtChartData = obj_Matrix.FindMatricData(ColumnNameList, chartcol, cateList, GroupTableNo, CurTP)

                    drhold = dtChartData.Select()
                    If UCase(Microsoft.VisualBasic.Left(chartcol, 4)) = "DATE" Then

                        drhold = dtChartData.Select("id like '%" & chartcol & "W%'")

                        If drhold.Length > 13 Then
                            drhold = dtChartData.Select("id like '%" & chartcol & "M%'")
                            If drhold.Length > 13 Then
                                drhold = dtChartData.Select("id like '%" & chartcol & "Q%'")
                                If drhold.Length > 13 Then
                                    drhold = dtChartData.Select("id like '%" & chartcol & "Y%'")
                                End If
                            End If
                        End If
                    End If
                    ' The id is set before the empty check, but nothing is emitted for an empty
                    ' row set.
                    DivId = "Grid_" & dtGroupBy_No.Rows(m)(1) & "_" & CStr(GroupTableNo)
                    If drhold.Length > 0 Then

                        ' If any value in any column has a fractional part, every cell and total
                        ' in the grid shows two decimals; otherwise all show none. For example,
                        ' 1.5 and 2 appear as 1.50 and 2.00.
                        Dim chkDecimal As Boolean = False
                        For i = 0 To DrCol.Length - 1

                            For j = 0 To drhold.Length - 1
                                If Int(drhold(j)(i + 1)) <> drhold(j)(i + 1) Then
                                    chkDecimal = True
                                End If
                            Next
                        Next
                        ' The table sits in a fixed-size div that scrolls, so large grids do not
                        ' stretch the layout.
                        NewXMLDataFile.Append("<div id=""" & HtmlText(DivId) & """ onmousedown=""handleclick(this)"" style=""width:250px;height:20px;position:relative;overflow:auto""><table >")
                        ' The period heading spans all value columns and shows CurTP with its
                        ' quotes removed.
                        If CurTP <> "I" Then
                            NewXMLDataFile.Append("<tr><td class='TDBorder'>&nbsp;</td><td class='TDColorHeading' align='center' colspan='" & DrCol.Length & "'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif"">" & CurTP.Replace("'", "") & "</font></td></tr>")
                        End If
                        NewXMLDataFile.Append("<tr>")
                        NewXMLDataFile.Append("<td class='TDBorder'>&nbsp;</td>")
                        ' Header cells use each column's display name from the definitions,
                        ' HTML-encoded.
                        For p = 0 To DrCol.Length - 1
                            DrColumnHeader = ColumnDefTable.Select("tableno='" & GroupTableNo & "' and COLUMN_NAME='" & DrCol(p).Item(1) & "'")
                            NewXMLDataFile.Append("<td class='TDColorBorder'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif"">" & HtmlText(DrColumnHeader(0)(2)) & "</font></td>")
                        Next
                        XMLDataFile.Append("</tr>")

                        For j = 0 To drhold.Length - 1
                            NewXMLDataFile.Append("<tr>")

                            ' Row labels follow the same rules as the chart categories but are not
                            ' cut to 12 characters.
                            If chartcol = "NODE_NO" Then
                                NewXMLDataFile.Append("<td class='TDColorBorder'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif"">" & HtmlText(obj_Matrix.NodeDesc(CInt(drhold(j)(0)))) & "</font></td>")
                            Else
                                NewXMLDataFile.Append("<td class='TDColorBorder'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif"">" & HtmlText(Mid(drhold(j)("ID"), InStr(drhold(j)("ID"), "=") + 1, 999)) & "</font></td>")
                            End If


                            For i = 0 To DrCol.Length - 1
                                If chkDecimal = True Then
                                    NewXMLDataFile.Append("<td class='TDBorder'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif""><div align=""right"">" & FormatNumber(drhold(j)(i + 1), 2, TriState.True) & "</font></td>")
                                Else
                                    NewXMLDataFile.Append("<td class='TDBorder'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif""><div align=""right"">" & FormatNumber(drhold(j)(i + 1), 0, TriState.True) & "</font></td>")
                                End If
                            Next
                            NewXMLDataFile.Append("</tr>")
                        Next

                        NewXMLDataFile.Append("<tr>")
                        NewXMLDataFile.Append("<td class='TDNoBorder'></td>")
                        ' Column totals skip DBNull cells, and TotalBalance is reset after each
                        ' column so the sums stay separate.
                        TotalBalance = 0
                        For j = 0 To DrCol.Length - 1
                            For i = 0 To drhold.Length - 1
                                If Not IsDBNull(drhold(i)(j + 1)) Then
                                    TotalBalance += drhold(i)(j + 1)
                                End If
                            Next
                            If chkDecimal = True Then
                                NewXMLDataFile.Append("<td class='TDShadowBorder'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif""><div align=""right"">" & FormatNumber(TotalBalance, 2, TriState.True) & "</font></td>")
                            Else
                                NewXMLDataFile.Append("<td class='TDShadowBorder'><font size=""1"" face=""Verdana, Arial, Helvetica, sans-serif""><div align=""right"">" & FormatNumber(TotalBalance, 0, TriState.True) & "</font></td>")
                            End If


                            TotalBalance = 0
                        Next
                        NewXMLDataFile.Append("</tr>")

                        NewXMLDataFile.Append("</table></div>")
                        ' The grid writes no data file, but AppPath is still added so hdnFileList
                        ' keeps one entry per entry in hdnDivList.
                        If hdnDivList.Value = "" Then
                            hdnDivList.Value = DivId
                            hdnFileList.Value = AppPath
                        Else
                            hdnDivList.Value = hdnDivList.Value + "#" + DivId
                            hdnFileList.Value = hdnFileList.Value + "#" + AppPath
                        End If
                    End If

                ElseIf Chart_Type = 4 Then


                    ' The line chart builds exactly the same XML as the column chart; only the
                    ' file prefix, div prefix and embedded movie differ.
                    dtChartData = obj_Matrix.FindMatricData(ColumnNameList, chartcol, cateList, GroupTableNo, CurTP)
                    drhold = dtChartData.Select()
                    If UCase(Microsoft.VisualBasic.Left(chartcol, 4)) = "DATE" Then

                        drhold = dtChartData.Select("id like '%" & chartcol & "W%'")

                        If drhold.Length > 40 Then
                            drhold = dtChartData.Select("id like '%" & chartcol & "M%'")
                            If drhold.Length > 40 Then
                                drhold = dtChartData.Select("id like '%" & chartcol & "Q%'")
                                If drhold.Length > 40 Then
                                    drhold = dtChartData.Select("id like '%" & chartcol & "Y%'")
                                End If
                            End If

                        End If
                    End If

                    If drhold.Length > 0 Then
                        XMLDataFile = New StringBuilder
                        CategoryValue = ""
                        BaseFontSize = ""
                        If (drhold.Length * DrCol.Length) > 20 Then BaseFontSize = "showvalues=""0"""
                        XMLDataFile.Append("<chart palette=""2"" bgcolor=""FFFFFF"" outCnvBaseFont=""Verdana"" outCnvbaseFontSize=""8"" caption=""" & IIf(CurTP = "'I'", "", CurTP) & """ labelDisplay=""Rotate"" " & BaseFontSize & " slantLabels=""1"">" & vbNewLine)
                        XMLDataFile.Append("-<categories>" & vbCrLf)
                        For i = 0 To drhold.Length - 1
                            If chartcol = "NODE_NO" Then
                                CategoryValue = obj_Matrix.NodeDesc(CInt(drhold(i)(0)))
                                If CategoryValue.Length > 12 Then
                                    CategoryValue = obj_Matrix.NodeDesc(CInt(drhold(i)(0))).Substring(0, 12) & ".."
                                End If

                                XMLDataFile.Append("<category label=""" & XmlText(CategoryValue) & """ toolText=""" & XmlText(obj_Matrix.NodeDesc(CInt(drhold(i)(0)))) & """ />" & vbCrLf)
                            Else
                                CategoryValue = Mid(drhold(i)("ID"), InStr(drhold(i)("ID"), "=") + 1, 999)
                                If CategoryValue.Length > 12 Then
                                    CategoryValue = Mid(drhold(i)("ID"), InStr(drhold(i)("ID"), "=") + 1, 12) & ".."
                                End If
                                XMLDataFile.Append("<category label=""" & XmlText(CategoryValue) & """ toolText=""" & XmlText(Mid(drhold(i)("ID"), InStr(drhold(i)("ID"), "=") + 1, 999)) & """ />" & vbCrLf)
                            End If
                        Next
                        XMLDataFile.Append("</categories>" & vbCrLf)
                        For j = 0 To DrCol.Length - 1
                            If DrCol(j)(1).ToString.IndexOf("ID") = -1 Then
                                DrColumnHeader = ColumnDefTable.Select("tableno='" & GroupTableNo & "' and COLUMN_NAME='" & DrCol(j).Item(1) & "'")
                                XMLDataFile.Append("-<dataset seriesName=""" & XmlText(DrColumnHeader(0)(2)) & """ >" & vbCrLf)
                                For i = 0 To drhold.Length - 1
                                    XMLDataFile.Append("<set value=""" & CInt(drhold(i)(j + 1)) & """/>" & vbCrLf)
                                Next
                                XMLDataFile.Append("</dataset>" & vbCrLf)
                            End If
                        Next
                        XMLDataFile.Append("</chart>")
                        ' The Line prefix keeps this file apart from the Bar and StaChart files of
                        ' the same user and table.
                        FileName = AppDomain.CurrentDomain.BaseDirectory & "Controls\XMLReport\LineChart" & TimePeriod_No.ToString & "_" & UserID & "_" & GroupTableNo & ".xml"
                        AppPath = "Controls/XMLReport/LineChart" & TimePeriod_No.ToString & "_" & UserID & "_" & GroupTableNo & ".xml"
                        DivId = "Line_" & dtGroupBy_No.Rows(m)(1) & "_" & CStr(GroupTableNo)
                        If IO.File.Exists(FileName) Then
                            Try
                                IO.File.Delete(FileName)
                                IO.File.WriteAllText(FileName, XMLDataFile.ToString)
                            Catch ex As Exception

                            End Try
                        Else
                            IO.File.WriteAllText(FileName, XMLDataFile.ToString)

                        End If
                        NewXMLDataFile.Append("<div id=""" & HtmlText(DivId) & """ onmousedown=""handleclick(this)""><EMBED src=""Controls/XMLReport/MSLine.swf"" FlashVars=""&dataURL=" & AppPath & """ quality=""high"" wmode=""transparent"" bgcolor=""#FFFFFF""  WIDTH=""280"" menu=""false"" NAME=""FC_2_3_MSLine"" ALIGN="""" TYPE=""application/x-shockwave-flash"" ></EMBED></div>")

                        If hdnDivList.Value = "" Then
                            hdnDivList.Value = DivId
                            hdnFileList.Value = AppPath
                        Else
                            hdnDivList.Value = hdnDivList.Value + "#" + DivId
                            hdnFileList.Value = hdnFileList.Value + "#" + AppPath
                        End If

                        If strFileexist = "" Then
                            strFileexist = FileName
                        Else
                            strFileexist = strFileexist + "#" + FileName
                        End If
                    End If
                End If
            End If
            ' Cleared for every group, including groups that drew nothing, so the next group
            ' starts with an empty column list.
            ColumnNameList = ""
            SelTP = ""
        Next

        ' All divs are set at once in group order, replacing whatever MMDIV held before.
        MMDIV.InnerHtml = NewXMLDataFile.ToString



    End Sub

    ''' <summary>
    ''' Returns the user's directly assigned nodes first, then their descendants, then granted
    ''' nodes, each added only once.
    ''' </summary>
    Protected Function SubNodeList() As ArrayList
        Dim SelectNode As New ArrayList
        Dim GetSubNodeList As New ArrayList
        Dim FoundSubNodeList As ArrayList
        Dim UserGrantedNode As New ArrayList
        Dim SubNodeListDR As DataTable
        ' The first column of each row is taken as a node number.
        SubNodeListDR = obj_Matrix.Nodes_Under_Control(UserID)
        Dim UserNodeList As New ArrayList
        Dim i, j, k, l As Integer

        If SubNodeListDR.Rows.Count > 0 Then
            For i = 0 To SubNodeListDR.Rows.Count - 1
                UserNodeList.Add(SubNodeListDR.Rows(i)(0))
            Next
        End If

        FoundSubNodeList = New ArrayList
        If UserNodeList.Count > 0 Then
            For i = 0 To UserNodeList.Count - 1
                ' The selection is cleared so each recursive lookup starts from a single node.
                SelectNode.Clear()
                SelectNode.Add(UserNodeList.Item(i))
                GetSubNodeList = obj_Matrix.Recursively_FindSubNode(SelectNode)
                For j = 0 To GetSubNodeList.Count - 1
                    ' Descendants shared by several starting nodes are kept only once.
                    If Not FoundSubNodeList.Contains(GetSubNodeList.Item(j)) Then
                        FoundSubNodeList.Add(GetSubNodeList.Item(j))
                    End If
                Next
            Next
        End If

        ' Descendants already in the direct list are skipped, so each node appears once and the
        ' direct nodes keep their place at the front.
        For k = 0 To FoundSubNodeList.Count - 1
            If Not UserNodeList.Contains(FoundSubNodeList(k)) Then
                UserNodeList.Add(FoundSubNodeList(k))
            End If
        Next

        ' Nodes granted to the user separately are added last, again without duplicates.
        UserGrantedNode = obj_Matrix.GrantedNode(UserID)
        For L = 0 To UserGrantedNode.Count - 1
            If Not UserNodeList.Contains(UserGrantedNode(L)) Then
                UserNodeList.Add(UserGrantedNode(L))
            End If
        Next

        Return UserNodeList
    End Function
    ''' <summary>
    ''' Collects the ancestors of each of the user's nodes, without duplicates, in the order they
    ''' are first found. An empty node table gives an empty list.
    ''' </summary>
    Protected Function Nodes_Under_Control() As ArrayList
        Dim CheckExistArrayList As New ArrayList
        Dim GetNodeList As New ArrayList
        Dim SelectedNode As New ArrayList
        Dim UserNodeDR As DataTable
        Dim i, j, k, l As Integer
        UserNodeDR = obj_Matrix.Nodes_Under_Control(UserID)
        If UserNodeDR.Rows.Count > 0 Then
            For i = 0 To UserNodeDR.Rows.Count - 1
                SelectedNode.Clear()
                SelectedNode.Add(UserNodeDR.Rows(i)(0))
                GetNodeList = obj_Matrix.Recursively_FindParentNode(SelectedNode)
                For j = 0 To GetNodeList.Count - 1
                    If Not CheckExistArrayList.Contains(GetNodeList(j)) Then
                        CheckExistArrayList.Add(GetNodeList(j))
                    End If

                Next

            Next
        End If

        Return CheckExistArrayList
    End Function

    ''' <summary>
    ''' Sets CurTP to the current period for the letter given and returns a quoted, comma-joined
    ''' list of nearby periods. An unrecognised letter returns an empty string and leaves CurTP
    ''' unchanged.
    ''' </summary>
    Private Function TimePeriodList(ByVal TPList As String) As String
        Dim iMonth, iYear As Integer
        Dim myCal As System.Globalization.Calendar
        Dim myCI As System.Globalization.CultureInfo
        Dim myCWR As System.Globalization.CalendarWeekRule
        Dim myFDOW As System.DayOfWeek
        Dim iWeek As Integer
        Dim iWeekCount As Integer
        Dim drTP As DataTable
        Dim TP_List As String = ""
        Dim datMyDate As DateTime = DateTime.Now
        iYear = datMyDate.Year
        ' Years: the current year, and a list running from three years back to one year ahead.
        If TPList = "Y" Then
            ' Get Dropdown Current Time Period ' 
            CurTP = "'" & iYear & "'"
            TP_List = "'" & (iYear - 3) & "','" & (iYear - 2) & "','" & (iYear - 1) & "','" & iYear & "','" & (iYear + 1) & "'"
        ElseIf TPList = "Q" Then
            datMyDate = DateTime.Now
            iMonth = datMyDate.Month
            ' Quarters: month 5 gives 'Q2-<year>'. The list runs from Q4 of last year to Q1 of
            ' next year.
            If iMonth >= 1 And iMonth <= 3 Then
                CurTP = "'Q1-" & iYear & "'"
            ElseIf iMonth >= 4 And iMonth <= 6 Then
                CurTP = "'Q2-" & iYear & "'"
            ElseIf iMonth >= 7 And iMonth <= 9 Then
                CurTP = "'Q3-" & iYear & "'"
            ElseIf iMonth >= 10 And iMonth <= 12 Then
                CurTP = "'Q4-" & iYear & "'"
            End If
            TP_List = "'Q4-" & (iYear - 1) & "','Q1-" & iYear & "','Q2-" & iYear & "','Q3-" & iYear & "','Q4-" & iYear & "','Q1-" & (iYear + 1) & "'"
        ElseIf TPList = "M" Then
            datMyDate = DateTime.Now
            iMonth = datMyDate.Month
            ' Months are zero-padded to two digits, e.g. month 3 gives '03-<year>'; the list runs
            ' from December of last year to January of next year.
            If iMonth < 10 Then
                CurTP = "'0" & iMonth & "-" & iYear & "'"
            Else
                CurTP = "'" & iMonth & "-" & iYear & "'"
            End If
            TP_List = "'12-" & (iYear - 1) & "','01-" & iYear & "','02-" & iYear & "','03-" & iYear & "','04-" & iYear & "','05-" & iYear & "','06-" & iYear & "','07-" & iYear & "','08-" & iYear & "','09-" & iYear & "','10-" & iYear & "','11-" & iYear & "','12-" & iYear & "','01-" & (iYear + 1) & "'"
        ElseIf TPList = "W" Then
            ' Week numbers use the en-US calendar week rule and first day of the week; week 7
            ' gives '07-<year>'.
            myCI = New System.Globalization.CultureInfo("en-US")
            myCal = myCI.Calendar
            myCWR = myCI.DateTimeFormat.CalendarWeekRule
            myFDOW = myCI.DateTimeFormat.FirstDayOfWeek

            iWeek = myCal.GetWeekOfYear(System.DateTime.Now, myCWR, myFDOW)
            If iWeek < 10 Then
                CurTP = "'0" & iWeek & "-" & iYear & "'"
            Else
                CurTP = "'" & iWeek & "-" & iYear & "'"
            End If
            iWeekCount = 0
            ' Count 0 adds '52' of last year, 1 to 9 are zero-padded, 10 to 51 are added as they
            ' are, 52 matches no branch and adds nothing, and 53 adds '53' of next year.
            Do

                If iWeekCount = 0 Then
                    TP_List = "'52-" & (iYear - 1) & "'"
                ElseIf iWeekCount > 0 And iWeekCount < 10 Then
                    TP_List = TP_List & ",'0" & iWeekCount & "-" & iYear & "'"
                ElseIf iWeekCount >= 10 And iWeekCount < 52 Then
                    TP_List = TP_List & ",'" & iWeekCount & "-" & iYear & "'"
                ElseIf iWeekCount = 53 Then
                    TP_List = TP_List & ",'53-" & (iYear + 1) & "'"
                End If
                iWeekCount = iWeekCount + 1
            Loop While iWeekCount <= 53
        ElseIf TPList = "I" Then
            TP_List = "'I'"
            CurTP = "'I'"
        End If
        Return TP_List
    End Function
    ''' <summary>
    ''' Escapes XML special characters (&amp;, &lt;, &gt;, quotes) for use in attributes; Nothing
    ''' and DBNull become an empty string.
    ''' </summary>
    Private Function XmlText(ByVal value As Object) As String
        Return System.Security.SecurityElement.Escape(Convert.ToString(value))
    End Function

    ''' <summary>
    ''' HTML-encodes a value for markup written straight into the page; Nothing and DBNull become an
    ''' empty string.
    ''' </summary>
    Private Function HtmlText(ByVal value As Object) As String
        Return Server.HtmlEncode(Convert.ToString(value))
    End Function

    ''' <summary>
    ''' Maps positions 1 to 20 to a fixed palette; any other number, including 0, gets the default
    ''' blue.
    ''' </summary>
    Private Function FindColor(ByVal intColor As Integer) As String
        Dim color As String = "#0000FF"
        Select Case intColor
            Case 1
                color = "#9370D8"
            Case 2
                color = "#D87093"
            Case 3
                color = "#7FFF00"
            Case 4
                color = "#A52A2A"
            Case 5
                color = "#00FFFF"
            Case 6
                color = "#00008B"
            Case 7
                color = "#B8860B"
            Case 8
                color = "#FF7F50"
            Case 9
                color = "#8A2BE2"
            Case 10
                color = "#006400"
            Case 11
                color = "#BDB76B"
            Case 12
                color = "#8B008B"
            Case 13
                color = "#FFB6C1"
            Case 14
                color = "#DEB887"
            Case 15
                color = "#FF1493"
            Case 16
                color = "#5F9EA0"
            Case 17
                color = "#6495ED"
            Case 18
                color = "#FFFF00"
            Case 19
                color = "#F5DEB3"
            Case 20
                color = "#708090"
        End Select
        Return color
    End Function


    ''' <summary>
    ''' Runs before Load and reads the MM query value. MIN registers a script that minimizes the
    ''' metrics cells, and MAX registers one that enlarges the named panels. Each script is
    ''' registered once per control type, and any other value does nothing.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Dim cs As ClientScriptManager = Page.ClientScript
        ' The query value is checked for Nothing first, so a request without MM skips both
        ' scripts.
        If IsNothing(Request.QueryString("MM")) = False Then
            If Request.QueryString("MM").ToString = "MIN" Then
                If (Not cs.IsStartupScriptRegistered(Me.GetType(), "MinimizeWindow")) Then
                    cs.RegisterStartupScript(Me.GetType(), "MinimizeWindow", "javascript:MinimizeWindow('TDMetrics0','TDMetrics','TDMetrics2');", True)
                End If
            ElseIf Request.QueryString("MM").ToString = "MAX" Then
                If (Not cs.IsStartupScriptRegistered(Me.GetType(), "FullWindow")) Then
                    cs.RegisterStartupScript(Me.GetType(), "FullWindow", "javascript:FullWindow('Alerts','Nodes','Data','Table','Metrics');", True)
                End If
            End If

        End If

    End Sub

End Class
