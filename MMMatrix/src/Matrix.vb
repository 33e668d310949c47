Imports System.IO
Imports PrivaNor
Imports System.Drawing
Imports System.Drawing.Imaging
Public Class Matrix : Implements IDisposable
    'For Generating Database Helper
    Dim _Helper As Object
    ''' <summary>
    ''' Holds "Oracle" or "SqlServer" after construction. Each DataRequest is built from it, and
    ''' Sel_Data_MMColumndef branches on it to pick the SQL dialect.
    ''' </summary>
    Dim _Provider As String
    ''' <summary>
    ''' Set only by the three-argument constructor. Of the methods here, only NodeControledByUser
    ''' reads it, as the OWNED_BY parameter.
    ''' </summary>
    Dim _UserId As String
    'Constructor create the respective DBHelper object
    Public Sub New(ByVal provider As String, ByVal connection As String, ByVal UserId As String)
        ' The helper is held as Object, so ConnectionString and every Execute call on it are bound
        ' late and resolved at run time. A provider string other than the two cases leaves both
        ' _Helper and _Provider unset, and any later query then fails.
        Select Case provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New MM_Oracle_DBConnection.OracleDataHelper
                _Helper.ConnectionString = connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New ValtaNix.SQLDataHelper
                _Helper.ConnectionString = connection
        End Select
        _UserId = UserId
    End Sub
    'overloaded constructor to create the respective DBHelper object
    Public Sub New(ByVal provider As String, ByVal connection As String)
        ' Makes the same provider choice as the three-argument constructor, but _UserId stays
        ' unset here.
        Select Case provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New MM_Oracle_DBConnection.OracleDataHelper
                _Helper.ConnectionString = connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New ValtaNix.SQLDataHelper
                _Helper.ConnectionString = connection
        End Select
    End Sub
    ''' <summary>
    ''' Walks up the node tree by always looking up the parents of the last element, so the list
    ''' grows in place until a node has no 'P' link. Example: starting from {5}, if 5's parent is 3
    ''' and 3's parent is 1, the list becomes {5, 3, 1}, and the walk stops when 1 returns no rows.
    ''' The caller's own list object is extended and also returned.
    ''' </summary>
    Public Function Recursively_FindParentNode(ByRef ArrList_ParentNode As ArrayList) As ArrayList
        Dim count As Integer 'Get the count 
        Dim i As Integer
        count = ArrList_ParentNode.Count

        Dim Obj_Req As New DataRequest(_Provider)
        Dim Ds_ParentNode As New DataSet

        Obj_Req.RequestCommandType = CommandType.Text
        ' Only the last element is looked up; with an empty list, count - 1 is -1 and the
        ' ArrayList indexer throws, so the list must hold at least one node.
        Obj_Req.RequestCommand = "SELECT NODE_FROM FROM MMNODESTRUCTURE WHERE NODE_TO=" _
                                    & ArrList_ParentNode(count - 1) & " AND " _
                                    & "LINK_TYPE='P'"

        Ds_ParentNode = _Helper.ExecuteDataSet(Obj_Req) 'get the node or sub-node

        If Ds_ParentNode.Tables(0).Rows.Count > 0 Then 'check dataset's table count

            ' When a node has several parents, all are appended, but only the last one appended is
            ' walked further by the recursive call.
            For i = 0 To Ds_ParentNode.Tables(0).Rows.Count - 1
                ArrList_ParentNode.Add(Ds_ParentNode.Tables(0).Rows(i).Item(0)) 'add parent node to arraylist 
            Next

            ' The returned list is discarded because the recursion extends this same list; the
            ' recursion ends on the first lookup that returns no rows.
            Recursively_FindParentNode(ArrList_ParentNode) 'call recursively_findparentnode
            Return ArrList_ParentNode
        Else
            Return ArrList_ParentNode
        End If
    End Function
    ''' <summary>
    ''' Appends the rows linked to the last element by LINK_TYPE 'C', one level only. There is no
    ''' recursive call here, so further levels are not collected.
    ''' </summary>
    Public Function Recursively_FindSubNode(ByRef ArrList_SubNode As ArrayList) As ArrayList
        Dim count As Integer
        Dim i As Integer
        count = ArrList_SubNode.Count

        Dim Obj_Req As New DataRequest(_Provider)
        Dim Ds_SubNode As New DataSet

        Obj_Req.RequestCommandType = CommandType.Text
        Obj_Req.RequestCommand = "SELECT NODE_FROM FROM MMNODESTRUCTURE WHERE NODE_TO=" _
                                    & ArrList_SubNode(count - 1) & " AND " _
                                    & "LINK_TYPE='C'"
        Ds_SubNode = _Helper.ExecuteDataSet(Obj_Req)

        If Ds_SubNode.Tables(0).Rows.Count > 0 Then
            For i = 0 To Ds_SubNode.Tables(0).Rows.Count - 1
                ArrList_SubNode.Add(Ds_SubNode.Tables(0).Rows(i).Item(0))
            Next
            Return ArrList_SubNode
        Else
            Return ArrList_SubNode
        End If
    End Function
    ''' <summary>
    ''' Runs the stored procedure SEL_NODE_CONTROL_BY_USER with the constructor's user id and a
    ''' status of "D", and returns the first column of each result row as a string; no rows gives an
    ''' empty list.
    ''' </summary>
    Public Function NodeControledByUser() As ArrayList
        'to find Nodes controlled by user

        Dim Ds_NodeControl As New DataSet
        Dim ArrNode As New ArrayList
        Dim DT_BaseNode As DataTable = New DataTable("BaseNode")
        Dim Req_Node_Control As New DataRequest(_Provider) 'call DataRequest class object
        Req_Node_Control.RequestCommand = "SEL_NODE_CONTROL_BY_USER" 'set Requestcommand by call stored procedure
        Req_Node_Control.RequestCommandType = CommandType.StoredProcedure 'set RequestCommandType by stored procedure
        'Add parameter in stored procedure
        Req_Node_Control.AddParameter("OWNED_BY", _UserId, DataRequest.datatype.number)
        Req_Node_Control.AddParameter("NODE_STATUS", "D", DataRequest.datatype.yes_no)

        Ds_NodeControl = _Helper.ExecuteDataSet(Req_Node_Control) 'Fetch value from DB

        If Ds_NodeControl.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To Ds_NodeControl.Tables(0).Rows.Count - 1
                ArrNode.Add(Ds_NodeControl.Tables(0).Rows(i).Item(0).ToString)
            Next
        End If

        Return ArrNode
    End Function
    ''' <summary>
    ''' Turns the node list into a comma-separated literal for an IN clause, e.g. {5, 3, 1} becomes
    ''' "5,3,1". It then returns, as strings, the TABLENO of every table on those nodes that is
    ''' active, or inactive but sharable. An empty list returns an empty list without touching the
    ''' database.
    ''' </summary>
    Public Function FindTableNo(ByVal Arr_ParentNode As ArrayList) As ArrayList
        Dim Ds_TableNo As New DataSet
        Dim Arr_TableNo As New ArrayList
        Dim Str_BaseNode As String = ""
        Dim Obj_Req As New DataRequest(_Provider)
        Dim i, j As Integer

        If Arr_ParentNode.Count > 0 Then
            For i = 0 To Arr_ParentNode.Count - 1
                ' The empty string marks the first item, so no leading comma is written.
                If Str_BaseNode = "" Then
                    Str_BaseNode = Arr_ParentNode(i)
                Else
                    Str_BaseNode = Str_BaseNode & "," & Arr_ParentNode(i)
                End If
            Next

            'Matrix should not display the table for Inactive Nodes which is not sharable,
            'If Inactive table is public then take that tables also in Matrix
            Obj_Req.RequestCommand = "SELECT TABLENO FROM MMTABLEDEF WHERE (NODE_NO IN ( " & Str_BaseNode & " ) AND ACTIVE = 'Y') OR (NODE_NO IN ( " & Str_BaseNode & " ) AND ACTIVE = 'N' AND SHARABLE = 'Y')"
            Obj_Req.RequestCommandType = CommandType.Text

            Ds_TableNo = _Helper.ExecuteDataSet(Obj_Req)

            For j = 0 To Ds_TableNo.Tables(0).Rows.Count - 1
                Arr_TableNo.Add(Ds_TableNo.Tables(0).Rows(j).Item(0).ToString)
            Next

            Return Arr_TableNo

        End If

        Return Arr_TableNo
    End Function
    ''' <summary>
    ''' Builds the same comma-separated IN list from table numbers and returns one row per distinct
    ''' (TABLENO, META_GROUP) pair with META_GROUP of zero or more, ordered by table then group. For
    ''' an empty list it returns a DataTable with no columns.
    ''' </summary>
    Public Function FindTableNo_GroupByMeta(ByVal Arr_TableNo As ArrayList) As DataTable
        Dim Obj_Req As New DataRequest(_Provider)
        Dim i, j As Integer
        Dim Str_TableNo As String = ""
        Dim Dt_ColumnDef As New DataTable

        If Arr_TableNo.Count > 0 Then

            For i = 0 To Arr_TableNo.Count - 1
                If Str_TableNo = "" Then
                    Str_TableNo = Arr_TableNo(i)
                Else
                    Str_TableNo = Str_TableNo & "," & Arr_TableNo(i)
                End If
            Next

            Obj_Req.RequestCommand = "SELECT TABLENO, META_GROUP FROM MMCOLUMNDEF Where TABLENO in(" & Str_TableNo & ") and META_GROUP >= 0 " _
                                    & "GROUP BY TABLENO, META_GROUP ORDER BY TABLENO, META_GROUP"
            Obj_Req.RequestCommandType = CommandType.Text

            Dt_ColumnDef = _Helper.ExecuteDataTable(Obj_Req)
            ' ArrayList is a reference type, so clearing it here empties the caller's list too,
            ' even though the parameter is ByVal.
            Arr_TableNo.Clear()

            Return Dt_ColumnDef
        End If

        Return Dt_ColumnDef
    End Function
    ''' <summary>
    ''' Returns one row per node across the listed tables. Column 0 is the node description cut to
    ''' 20 characters, and val1 to val20 are the floored averages of VALUE1 to VALUE20 over all
    ''' MMDATA rows of that node. Example: if a node's VALUE1 averages 7.6, val1 is 7. For an empty
    ''' list it returns a DataSet with no tables, which FindData tests for.
    ''' </summary>
    Public Function GetColumnValue(ByVal Arr_TableNo As ArrayList) As DataSet
        Dim Obj_Req As New DataRequest(_Provider)
        Dim Ds_ColumnValue As New DataSet
        Dim i, j As Integer
        Dim Str_TableNo As String = ""

        If Arr_TableNo.Count > 0 Then

            For i = 0 To Arr_TableNo.Count - 1
                If Str_TableNo = "" Then
                    Str_TableNo = Arr_TableNo(i)
                Else
                    Str_TableNo = Str_TableNo & "," & Arr_TableNo(i)
                End If
            Next

            'value1 to value20
            Obj_Req.RequestCommand = "SELECT convert(varchar(20),N.NODE_DESC) as NodeDesc," _
            & "floor(avg(D.VALUE1)) val1," _
            & "floor(avg(D.VALUE2)) val2," _
            & "floor(avg(D.VALUE3)) val3," _
            & "floor(avg(D.VALUE4)) val4," _
            & "floor(avg(D.VALUE5)) val5," _
            & "floor(avg(D.VALUE6)) val6," _
            & "floor(avg(D.VALUE7)) val7," _
            & "floor(avg(D.VALUE8)) val8," _
            & "floor(avg(D.VALUE9)) val9," _
            & "floor(avg(D.VALUE10)) val10," _
            & "floor(avg(D.VALUE11)) val11," _
            & "floor(avg(D.VALUE12)) val12," _
            & "floor(avg(D.VALUE13)) val13," _
            & "floor(avg(D.VALUE14)) val14," _
            & "floor(avg(D.VALUE15)) val15," _
            & "floor(avg(D.VALUE16)) val16," _
            & "floor(avg(D.VALUE17)) val17," _
            & "floor(avg(D.VALUE18)) val18," _
            & "floor(avg(D.VALUE19)) val19," _
            & "floor(avg(D.VALUE20)) val20 " _
            & "FROM MMDATA D,MMNODES N WHERE D.NODE_NO = N.NODE_NUM and D.TABLENO in(" _
            & Str_TableNo & ") group by D.NODE_NO , N.NODE_NUM ,N.NODE_DESC "

            Obj_Req.RequestCommandType = CommandType.Text

            ' Grouping by D.NODE_NO together with N.NODE_NUM and N.NODE_DESC yields one row per
            ' node, and the join keeps only data rows whose node exists in MMNODES.
            Ds_ColumnValue = _Helper.ExecuteDataSet(Obj_Req)

            Return Ds_ColumnValue
        End If

        Return Ds_ColumnValue
    End Function
    ''' <summary>
    ''' Chains the lookups that feed the grid and the graphs: parent walk, then table list, then
    ''' averaged values. The walk extends the caller's list in place, so after the call that list
    ''' also holds the ancestors. Every early exit returns an empty DataTable with no columns.
    ''' </summary>
    Public Function FindData(ByVal ArrList_Node As ArrayList) As DataTable
        Dim DT_Data As New DataTable
        Dim Arr_ParentNode As New ArrayList

        Arr_ParentNode = Recursively_FindParentNode(ArrList_Node)

        ' Requires more than one entry after the walk, so a single starting node with no parent
        ' yields an empty table even if its own tables hold data.
        If Arr_ParentNode.Count > 1 Then
            Dim Arr_TableNo As New ArrayList
            Arr_TableNo = FindTableNo(Arr_ParentNode) 'Find the Tables which are available in User's Nodes structure

            ' This is the same list object, not a copy.
            Dim Arr_MetaGroup As ArrayList = Arr_TableNo

            If Arr_MetaGroup.Count > 0 Then
                Dim DS_ColumnValue As DataSet = GetColumnValue(Arr_MetaGroup)
                If DS_ColumnValue.Tables.Count > 0 Then
                    DT_Data = DS_ColumnValue.Tables(0)
                    ' A value column with no data averages to NULL; the graphs draw it as 0.
                    For Each DR As DataRow In DT_Data.Rows
                        ' Starts at 1 because column 0 holds the node description text.
                        For i As Integer = 1 To DT_Data.Columns.Count - 1
                            If IsDBNull(DR(i)) Then DR(i) = 0
                        Next
                    Next
                    Return DT_Data
                Else
                    Return DT_Data
                End If

            Else
                Return DT_Data
            End If
        Else
            Return DT_Data
        End If

    End Function
    ''' <summary>
    ''' Transposes the data table: one output row per value column, and one output column per input
    ''' row, named after that row's first cell. Example: two nodes A and B with 20 value columns
    ''' give 20 rows by 2 columns, with row 0 holding A's and B's val1. Every cell is stored as a
    ''' string.
    ''' </summary>
    Public Function DataTable_PieChart(ByVal DTable As DataTable) As DataTable
        Dim Dt_PieChart As New DataTable
        Dim i, j As Integer
        Dim DR As DataRow

        ' The rows exist before any column does, so each column added later starts as DBNull in
        ' every row and is then filled by the inner loop.
        For i = 0 To DTable.Columns.Count - 2
            DR = Dt_PieChart.NewRow
            Dt_PieChart.Rows.Add(DR)
        Next

        For i = 0 To DTable.Rows.Count - 1
            ' Columns.Add throws a DuplicateNameException if two input rows share the same first
            ' cell.
            Dt_PieChart.Columns.Add(DTable.Rows(i).Item(0).ToString)
            For j = 0 To DTable.Columns.Count - 2
                Dt_PieChart.Rows(j).Item(i) = DTable.Rows(i).Item(j + 1).ToString
            Next
        Next

        Return Dt_PieChart
    End Function
    ''' <summary>
    ''' Returns the FindData rows plus a totals row; when there is no data, the empty table is
    ''' returned unchanged.
    ''' </summary>
    Public Function GenerateDataGrid(ByVal ArrList_Node As ArrayList) As DataTable
        Dim DT_Data As New DataTable
        Dim DR As DataRow
        Dim i As Integer

        DT_Data = FindData(ArrList_Node).Copy

        If DT_Data.Rows.Count > 0 Then
            ' The new row is not yet in the table, so each SUM covers only the data rows, and
            ' column 0 of the totals row stays empty. Example: val1 values 3 and 5 give a total of
            ' 8.
            DR = DT_Data.NewRow
            For i = 0 To DT_Data.Columns.Count - 2
                ' Compute takes an expression such as "SUM(val1)" and an empty filter, which means
                ' all rows.
                DR(i + 1) = DT_Data.Compute("SUM(" & DT_Data.Columns(i + 1).ColumnName & ")", "").ToString
            Next
            DT_Data.Rows.Add(DR)
            Return DT_Data
        Else
            Return DT_Data
        End If
    End Function
    ''' <summary>
    ''' Draws a grouped bar chart as a GIF in a MemoryStream: one group per node, one bar per value
    ''' column, with bar height in pixels equal to the value. With no data the stream is returned
    ''' empty. The stream's position is left after the written image, so a reader must seek back to
    ''' 0.
    ''' </summary>
    Public Function GenerateBarGraph(ByVal ArrList_Node As ArrayList) As System.IO.Stream

        Dim Str_Stream As System.IO.Stream = New MemoryStream
        Dim DT_Data As New DataTable
        DT_Data = FindData(ArrList_Node).Copy 'get the table value(node-wise max value of table)

        Dim Arr_Color() = {"245,109,107", "186,220,247", "209,230,204"} 'assign color
        Dim Barx As Integer = 20 'X-Axis
        Dim Barx1 As Integer
        Dim i As Integer
        Dim Value As New ArrayList
        Dim ArrNode As New ArrayList
        Dim ArrList_MaxValue As New ArrayList
        Dim x As Integer
        Dim Str_RGB() As String
        Dim j As Integer

        Dim Font As New Font("Arial", 7, System.Drawing.FontStyle.Bold)

        If DT_Data.Rows.Count > 0 Then

            For i = 0 To DT_Data.Columns.Count - 2
                ' CInt works here because FindData replaced NULLs with 0. The maxima size the
                ' bitmap height.
                ArrList_MaxValue.Add(CInt(DT_Data.Compute("Max(" & DT_Data.Columns(i + 1).ColumnName & ")", ""))) 'Get max value for particular column(table-wise)
                Value.Add(DT_Data.Columns(i + 1).ColumnName)
            Next

            For i = 0 To DT_Data.Rows.Count - 1
                ArrNode.Add(DT_Data.Rows(i).Item(0).ToString)
            Next

            ' After sorting ascending and reversing, item 0 is the largest value found in any
            ' column.
            ArrList_MaxValue.Sort() 'Sort ArrlistMaxValue
            ArrList_MaxValue.Reverse() 'Reverse ArrlistMaxValue

            Dim iBmapWidth As Integer
            Dim iBmapHeight As Integer
            ' Example: 5 nodes with a largest value of 120 give a 280 by 235 bitmap (40*5+80 wide,
            ' 120+80+7*5 high). With three nodes, the same maximum gives 200 by 200.
            If DT_Data.Rows.Count > 3 Then
                iBmapWidth = (40 * DT_Data.Rows.Count) + 80
                iBmapHeight = ArrList_MaxValue.Item(0) + 80 + (7 * DT_Data.Rows.Count)
            Else
                iBmapWidth = 200
                iBmapHeight = ArrList_MaxValue.Item(0) + 80
            End If

            Dim oBmp As New Bitmap(iBmapWidth, iBmapHeight, PixelFormat.Format32bppRgb) 'draw the bitmap object
            Dim g As Graphics = Graphics.FromImage(oBmp) 'assign the Graphic class object type
            ' The whole bitmap is filled as a border, then a white plot area is inset 10 pixels
            ' from the top and left and 40 from the right and bottom.
            g.FillRectangles(Brushes.LightPink, New Rectangle() {New Rectangle(0, 0, iBmapWidth, iBmapHeight)})
            g.FillRectangles(Brushes.White, New Rectangle() {New Rectangle(10, 10, iBmapWidth - 50, iBmapHeight - 50)})

            For i = 0 To Value.Count - 1

                ' Colours cycle through the three RGB triples by index mod 3, so val1, val4, val7
                ' and so on share a colour.
                Str_RGB = Arr_Color(i Mod Arr_Color.Length).Split(",") 'get RGB value

                Dim c As System.Drawing.Color = System.Drawing.Color.FromArgb(Convert.ToInt16(Str_RGB(0)), Convert.ToInt16(Str_RGB(1)), Convert.ToInt16(Str_RGB(2)))
                Dim n As New System.Drawing.SolidBrush(c)

                ' Legend squares sit at x = width - 35, spaced 13 pixels apart: y is 20 for i = 0,
                ' 33 for i = 1 and 46 for i = 2.
                g.FillRectangles(n, New Rectangle() {New Rectangle(iBmapWidth - 35, (10 * (i + 1)) + 10 + (i * 3), 10, 10)}) 'fill the rectangle
                g.DrawString(Value(i), Font, Brushes.Black, iBmapWidth - 23, (10 * (i + 1)) + 10 + (i * 3))
                n.Dispose()
            Next

            For x = 0 To DT_Data.Rows.Count - 1

                For j = 0 To DT_Data.Columns.Count - 2

                    Str_RGB = Arr_Color(j Mod Arr_Color.Length).Split(",") 'get RGB value
                    Dim c As System.Drawing.Color = System.Drawing.Color.FromArgb(Convert.ToInt16(Str_RGB(0)), Convert.ToInt16(Str_RGB(1)), Convert.ToInt16(Str_RGB(2)))
                    Dim n As New System.Drawing.SolidBrush(c)
                    ' The bar's top is value pixels above the baseline at height - 40, so each bar
                    ' rests on the bottom edge of the plot area. Bars are 10 pixels wide, and Barx
                    ' advances 10 after each one.
                    g.FillRectangles(n, New Rectangle() {New Rectangle(Barx, iBmapHeight - 40 - CInt(DT_Data.Rows(x).Item(j + 1).ToString), 10, CInt(DT_Data.Rows(x).Item(j + 1).ToString))})
                    n.Dispose()
                    Barx = Barx + 10
                Next
                ' Barx1 holds the x where the next group starts, so each group label sits under
                ' the first bar of its group; the first group starts at 20.
                If x = 0 Then
                    g.DrawString("Graph" & x + 1, Font, Brushes.Black, 20, iBmapHeight - 38)
                Else
                    g.DrawString("Graph" & x + 1, Font, Brushes.Black, Barx1, iBmapHeight - 38)
                End If
                ' The key line for node x is written 9 pixels lower per node, below the baseline:
                ' y = height - 38 + 9(x + 1).
                g.DrawString("Graph" & x + 1 & " = " & ArrNode(x), Font, Brushes.Blue, 12, iBmapHeight - (38 - ((x + 1) * 9)))
                ' Leaves a 10-pixel gap between groups; with 20 value columns, each group spans
                ' 200 pixels plus the gap.
                Barx = Barx + 10
                Barx1 = Barx
            Next

            ' Saved before the Graphics and Bitmap are disposed, because the image must still
            ' exist to be encoded.
            oBmp.Save(Str_Stream, System.Drawing.Imaging.ImageFormat.Gif)
            g.Dispose()
            oBmp.Dispose()
            Font.Dispose()

            Return Str_Stream

        End If

        Font.Dispose()
        Return Str_Stream

    End Function
    ''' <summary>
    ''' Draws a 150-pixel pie on a 200 by 170 GIF, one slice per value column, each sized by that
    ''' column's SUM over all nodes read as a percentage. The stream is left empty when there is no
    ''' data.
    ''' </summary>
    Public Function GeneratePieGraph(ByVal ArrList_Node As ArrayList) As System.IO.Stream
        Dim Str_Stream As System.IO.Stream = New MemoryStream
        Dim DT_Data As New DataTable
        DT_Data = FindData(ArrList_Node).Copy 'get the table value(node-wise max value of table)

        Dim Font As New Font("Arial", 7, System.Drawing.FontStyle.Bold)

        Dim Arr_Color() = {"245,109,107", "186,220,247", "209,230,204"} 'assign color

        If DT_Data.Rows.Count > 0 Then

            ' Negative, so each slice sweeps counter-clockwise from where the previous slice
            ' ended; 1 percent is 3.6 degrees.
            Dim DegreesPerPercent As Double = -3.6		' 360/100

            Dim m_Bi As New Bitmap(200, 170, PixelFormat.Format16bppArgb1555)
            Dim m_g As Graphics = Graphics.FromImage(m_Bi)
            Dim m_brush As SolidBrush
            Dim PieX As Single = 10
            Dim PieY As Single = 10
            Dim PieWidth As Single = 150
            Dim PieHeight As Single = 150
            Dim StartAngle As Single = 0
            Dim SweepAngle As Single = 0
            Dim m_p1 As String = "100" 'percentage 
            Dim MaxPercent As Integer = 100 'percentage 
            Dim PercentTotal As Integer = 0
            Dim SlicePercent As Integer
            Dim j As Integer
            m_g.Clear(Color.White)
            StartAngle = 0

            For j = 0 To DT_Data.Columns.Count - 2

                Dim Str_RGB() As String = Arr_Color(j Mod Arr_Color.Length).Split(",") 'get RGB value
                Dim c As System.Drawing.Color = System.Drawing.Color.FromArgb(Convert.ToInt16(Str_RGB(0)), Convert.ToInt16(Str_RGB(1)), Convert.ToInt16(Str_RGB(2)))
                m_brush = New SolidBrush(c)


                ' The SUM comes back as a string and is converted implicitly to Integer on
                ' assignment.
                SlicePercent = DT_Data.Compute("SUM(" & DT_Data.Columns(j + 1).ColumnName & ")", "").ToString

                ' The running total is capped at 100: once it is passed, the current slice is
                ' trimmed to the remainder and every later slice becomes 0. Example: sums of 60,
                ' 30 and 25 give slices of 60, 30 and 10 percent, sweeping -216, -108 and -36
                ' degrees.
                PercentTotal = PercentTotal + SlicePercent
                If PercentTotal > MaxPercent Then
                    SlicePercent = Math.Max(0, SlicePercent - (PercentTotal - MaxPercent))
                End If
                SweepAngle = DegreesPerPercent * SlicePercent
                m_g.FillPie(m_brush, PieX, PieY, PieWidth, PieHeight, StartAngle, SweepAngle)
                m_brush.Dispose()
                StartAngle = StartAngle + DegreesPerPercent * SlicePercent
            Next

            m_Bi.Save(Str_Stream, System.Drawing.Imaging.ImageFormat.Gif)
            m_g.Dispose()
            m_Bi.Dispose()
        End If

        Font.Dispose()
        Return Str_Stream

    End Function
    ''' <summary>
    ''' Draws one row of overlaid horizontal bars per node into a GIF sized from the largest value:
    ''' the width is that value plus 50, and the height is 12 per node plus 50. Example: 3 nodes
    ''' with a maximum of 100 give 150 by 86. With no data the stream stays empty.
    ''' </summary>
    Public Function GenerateStackBar(ByVal ArrList_Node As ArrayList) As System.IO.Stream
        Dim Str_Stream As System.IO.Stream = New MemoryStream
        Dim DT_Data As New DataTable
        DT_Data = FindData(ArrList_Node).Copy 'get the table value(node-wise max value of table)

        Dim Font As New Font("Arial", 7, System.Drawing.FontStyle.Bold)

        Dim Arr_Color() = {"245,109,107", "186,220,247", "209,230,204"} 'assign color
        Dim Value As New ArrayList

        If DT_Data.Rows.Count > 0 Then

            Dim ArrList_MaxValue As New ArrayList
            Dim y1 As Integer = 0
            Dim i, j As Integer
            For i = 0 To DT_Data.Columns.Count - 2
                ArrList_MaxValue.Add(CInt(DT_Data.Compute("Max(" & DT_Data.Columns(i + 1).ColumnName & ")", "")))
                Value.Add(DT_Data.Columns(i + 1).ColumnName)
            Next

            ArrList_MaxValue.Sort() 'Sort in ascending
            ArrList_MaxValue.Reverse() 'Reverse to descending

            Dim iMaxValue As Integer = ArrList_MaxValue.Item(0)
            Dim iBmapWidth As Integer = CInt(ArrList_MaxValue.Item(0)) + 50 'Width of Bitmapimage
            Dim iBmapHeight As Integer = (12 * DT_Data.Rows.Count) + 50 'Height of Bitmapimage

            Dim oBmp As New Bitmap(iBmapWidth, iBmapHeight, PixelFormat.Format32bppRgb) 'draw the bitmap object
            Dim g As Graphics = Graphics.FromImage(oBmp) 'assign the Graphic class object type
            g.FillRectangles(Brushes.White, New Rectangle() {New Rectangle(0, 0, iBmapWidth, iBmapHeight)})

            For i = 0 To DT_Data.Rows.Count - 1

                ' The row's values are held as strings, then sorted and reversed before drawing.
                ' All bars of a row start at x = 10, so each later bar is painted over the earlier
                ' ones.
                Dim ArrSortData As New ArrayList
                For j = 0 To DT_Data.Columns.Count - 2
                    ArrSortData.Add(DT_Data.Rows(i).Item(j + 1).ToString)
                Next

                ArrSortData.Sort() 'Sort the Value(Node Wise)
                ArrSortData.Reverse() 'To make the accending to descending order

                For j = 0 To ArrSortData.Count - 1
                    ' The colour follows the bar's position after sorting, not its column.
                    Dim Str_RGB() As String = Arr_Color(j Mod Arr_Color.Length).Split(",")
                    Dim c As System.Drawing.Color = System.Drawing.Color.FromArgb(Convert.ToInt16(Str_RGB(0)), Convert.ToInt16(Str_RGB(1)), Convert.ToInt16(Str_RGB(2)))
                    Dim n As New System.Drawing.SolidBrush(c)
                    ' Row i sits at y = 10(i + 1) + y1, where y1 grows by 2 per row, giving 10, 22
                    ' and 34 for the first three rows. Each bar is its value plus 2 pixels wide.
                    g.FillRectangles(n, New Rectangle() {New Rectangle(10, (10 * (i + 1)) + y1, CInt(ArrSortData(j)) + 2, 10)})

                Next

                ' A legend entry is drawn only beside the first Value.Count rows, labelling row i
                ' with value column i. It is placed at 15 plus the largest value, to the right of
                ' the widest bar.
                If i < Value.Count Then
                Dim Str_RGB1() As String = Arr_Color(i Mod Arr_Color.Length).Split(",")
                Dim c1 As System.Drawing.Color = System.Drawing.Color.FromArgb(Convert.ToInt16(Str_RGB1(0)), Convert.ToInt16(Str_RGB1(1)), Convert.ToInt16(Str_RGB1(2)))
                Dim n1 As New System.Drawing.SolidBrush(c1)
                g.FillRectangles(n1, New Rectangle() {New Rectangle(15 + iMaxValue, (10 * (i + 1)) + y1, 10, 10)}) 'fill the rectangle
                g.DrawString(Value(i), Font, Brushes.Black, 25 + iMaxValue, (10 * (i + 1)) + y1)
                End If
                y1 = y1 + 2

            Next

            ' The stream's position is left after the image, as in the other graph methods.
            oBmp.Save(Str_Stream, System.Drawing.Imaging.ImageFormat.Gif)

            Return Str_Stream

        End If

        Return Str_Stream

    End Function
    ''' <summary>
    ''' Runs the stored procedure SEL_NODENO for the given user outside a transaction and returns
    ''' its rows as they come.
    ''' </summary>
    Public Function Nodes_Under_Control(ByVal USER_ID As Integer) As DataTable

        Dim Req_Nodeno As New DataRequest(_Provider)

        Req_Nodeno.RequestCommand = "SEL_NODENO"
        Req_Nodeno.RequestCommandType = CommandType.StoredProcedure

        Req_Nodeno.AddParameter("USER_ID", USER_ID, DataRequest.datatype.number)

        Req_Nodeno.RequestTransactional = False
        Return _Helper.ExecuteDataTable(Req_Nodeno)

    End Function
    ''' <summary>
    ''' Returns an empty list without querying when no nodes are given; otherwise it gives the same
    ''' result as FindTableNo.
    ''' </summary>
    Public Function Table_List(ByVal Arr_ParentNode As ArrayList) As ArrayList

        Dim Arr_TableNo As New ArrayList

        If Arr_ParentNode.Count > 0 Then
            Arr_TableNo = FindTableNo(Arr_ParentNode)
        End If
        Return Arr_TableNo

    End Function
    ''' <summary>
    ''' Returns the column definitions that carry a META_NAME for the listed tables, with SHOW_X
    ''' replaced by the text 'NODE_NO' when it is NULL. An empty list returns a table with no
    ''' columns.
    ''' </summary>
    Public Function Sel_Data_MMColumndef(ByVal Arr_TableNo As ArrayList) As DataTable
        Dim Obj_Req As New DataRequest(_Provider)
        Dim i, j As Integer
        Dim Str_TableNo As String = ""
        Dim Dt_Columndef As New DataTable

        If Arr_TableNo.Count > 0 Then

            For i = 0 To Arr_TableNo.Count - 1
                If Str_TableNo = "" Then
                    Str_TableNo = Arr_TableNo(i)
                Else
                    Str_TableNo = Str_TableNo & "," & Arr_TableNo(i)
                End If
            Next

            ' The branches differ in dialect: NVL for Oracle and ISNULL otherwise. Oracle stores
            ' an empty string as NULL, so IS NOT NULL there already excludes empty names.
            If _Provider = "Oracle" Then
                Obj_Req.RequestCommand = "SELECT TABLENO,COLUMN_NAME,META_NAME,META_GROUP,SHOW_TYPE, NVL(SHOW_X,'NODE_NO') SHOW_X FROM MMCOLUMNDEF Where TABLENO in(" & Str_TableNo & ") AND META_NAME IS NOT NULL"
            Else
                Obj_Req.RequestCommand = "SELECT TABLENO,COLUMN_NAME,META_NAME,META_GROUP,SHOW_TYPE, ISNULL(SHOW_X,'NODE_NO') SHOW_X FROM MMCOLUMNDEF Where TABLENO in(" & Str_TableNo & ") AND META_NAME IS NOT NULL AND META_NAME <> ''"
            End If
            Obj_Req.RequestCommandType = CommandType.Text

            Dt_Columndef = _Helper.ExecuteDatatable(Obj_Req)

            Return Dt_Columndef

        End If

        Return Dt_Columndef
    End Function
    ''' <summary>
    ''' Collects the node references granted at level 'A' and type 'N' whose grant code appears in
    ''' any set starting with 'A', in set 'D' matching the user's department, or in set 'U' matching
    ''' the user's code. It then extends the list with the parent chain of the last one.
    ''' </summary>
    Public Function GrantedNode(ByVal USER_ID As Integer) As ArrayList
        Dim ArrNode As New ArrayList
        Dim Obj_Req As New DataRequest(_Provider)
        Dim Dt_Node As New DataTable
        Dim i As Integer

        Obj_Req.RequestCommandType = CommandType.Text

        ' The COLLATE clauses make each code comparison case-insensitive and accent-sensitive
        ' whatever the column collations are; this syntax is SQL Server's.
        Obj_Req.RequestCommand = "SELECT GRANT_REF FROM MMGRANTS G, MMNODES N " & _
                "WHERE GRANT_LEVEL='A' AND GRANT_TYPE='N' AND N.NODE_STATUS='Y' AND " & _
                "G.GRANT_CODE COLLATE SQL_Latin1_General_CP1_CI_AS IN " & _
                "(SELECT GRANT_CODE from MMGRANTS Where GRANT_SET Like 'A%' " & _
                "UNION SELECT GRANT_CODE from MMGRANTS Where GRANT_SET = 'D' AND GRANT_CODE COLLATE SQL_Latin1_General_CP1_CI_AS IN (Select DEPARTMENT from MMUSER where USER_ID =" & USER_ID & ")" & _
                   " UNION SELECT GRANT_CODE from MMGRANTS Where GRANT_SET = 'U' AND GRANT_CODE COLLATE SQL_Latin1_General_CP1_CI_AS IN (Select USER_CODE from MMUSER where USER_ID =" & USER_ID & ") )"

        Dt_Node = _Helper.ExecuteDataTable(Obj_Req)

        If Dt_Node.Rows.Count > 0 Then
            For i = 0 To Dt_Node.Rows.Count - 1
                ArrNode.Add(Dt_Node.Rows(i).Item(0))
            Next
        Else
            ' Returning here skips the parent walk, which needs at least one entry.
            Return ArrNode
        End If

        ' The walk extends ArrNode in place, so its return value is not needed.
        Recursively_FindParentNode(ArrNode)

        Return ArrNode
    End Function
    ''' <summary>
    ''' strColList, NodeList and TPList are spliced into the SQL as written, so callers pass ready
    ''' comma-separated fragments such as "VALUE1,VALUE2" and "5,3,1". Rows come back ordered by ID,
    ''' with NODE_NO first and ID last.
    ''' </summary>
    Public Function FindMatricData(ByVal strColList As String, ByVal MetaLike As String, ByVal NodeList As String, ByVal TabNo As Integer, ByVal TPList As String) As DataTable
        Dim ObjReq As New DataRequest(_Provider)
        Dim StrSql As String

        ObjReq.RequestCommandType = CommandType.Text
        ' MetaLike has each single quote doubled so it stays inside the '%...%' literal; for
        ' example, a'b is matched as the text a'b anywhere in ID.
        StrSql = "SELECT NODE_NO," & strColList & ",ID FROM MMDATA " & _
            " WHERE TABLENO = " & TabNo & " AND NODE_NO IN(" & NodeList & ")" & _
            " AND TIMEPERIOD IN(" & TPList & ") AND ID LIKE '%" & Replace(MetaLike, "'", "''") & "%' order by ID"

        ObjReq.RequestCommand = StrSql

        Return _Helper.ExecuteDataTable(ObjReq)
    End Function
    ''' <summary>
    ''' Reads the TIME_PERIOD column of the table's MMTABLEDEF row as a string, outside a
    ''' transaction, through the helper's ExecuteAndReadString.
    ''' </summary>
    Public Function GetTimePeriod(ByVal TABLE_NO As Integer) As String
        Dim Req As New DataRequest(_Provider)

        Req.RequestCommand = "Select TIME_PERIOD from MMTABLEDEF Where TABLENO = " & TABLE_NO
        Req.RequestCommandType = CommandType.Text
        Req.RequestTransactional = False
        Return _Helper.ExecuteAndReadString(Req, "TIME_PERIOD")

    End Function
    ''' <summary>
    ''' Follows the same pattern as GetTimePeriod, reading the node's NODE_DESC from MMNODES.
    ''' </summary>
    Public Function NodeDesc(ByVal NODE_NO As Integer) As String
        Dim Req As New DataRequest(_Provider)

        Req.RequestCommand = "Select NODE_DESC from MMNODES Where NODE_NUM = " & NODE_NO
        Req.RequestCommandType = CommandType.Text
        Req.RequestTransactional = False
        Return _Helper.ExecuteAndReadString(Req, "NODE_DESC")

    End Function
    ''' <summary>
    ''' Releases no resources; it only tells the garbage collector to skip finalization of this
    ''' object.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        GC.SuppressFinalize(Me)
    End Sub

End Class
