' Renders a composite web control that draws nodes as draggable HTML boxes and writes the client
' script that links and places them. Render first calls DD_GetChildNodes. That method turns
' ChildTable, BaseTable and SiblingTable, plus a parent lookup per node, into two shared
' structures: DragDropTable, a list of directed links, and PositionList, a grid slot of column,
' row and band for each node. Render then reads the links to collect node ids, writes one box per
' id, and turns each grid slot into pixel coordinates in the emitted script. The table,
' connection, provider, user and BaseNode properties are read from ViewState during Render, so
' they must be set before the page renders.
#Region " Imports "

Imports System.Web.UI.WebControls
Imports MM_CommonFunctions
Imports System.ComponentModel
Imports MM_Nodes
Imports BrateZo
Imports System.Web.UI
Imports MM_User
Imports System.Type


#End Region

Namespace NodeControl

Public Class NodesDragNDrop : Inherits WebControls.CompositeControl

#Region " Variable Declaration "

    ''' <summary>
    ''' Links built for the current render, one row per link: Node_From, Node_To and LType ("P"
    ''' parent to child, "S" sibling, "" for a node with no link). A Node_To of -1 marks a row that
    ''' only makes its Node_From node appear.
    ''' </summary>
    Private DragDropTable As DataTable
    ''' <summary>
    ''' Script text defining SetRelationsInDiv, which adds both directions of every link to the
    ''' client RelationArray.
    ''' </summary>
    Private ScriptString As String
    ''' <summary>
    ''' Script lines that add each ChildTable node to the client BaseArray.
    ''' </summary>
    Private BaseString As String
    Private ControlString As String
    ''' <summary>
    ''' The SET_DHTML call that registers every drawn node element, built up with one argument per
    ''' node.
    ''' </summary>
    Private DefaultString As String
    ''' <summary>
    ''' Distinct node ids, as strings, in the order they are first met in DragDropTable. This order
    ''' sets both the order in which boxes are written and the order of the SET_DHTML arguments.
    ''' </summary>
    Private NodeIDArray As ArrayList = New ArrayList()
    Private ObjNodesFunction As CommonFunctions
    Private ObjNodes As Nodes
    Private ObjUserFunction As User
    ''' <summary>
    ''' One Integer array per placed node: {node number, column, row, band}. Columns and rows start
    ''' at 1, and the band groups nodes into vertical strips. Lookups by node number return the
    ''' first matching entry.
    ''' </summary>
    Private PositionList As New ArrayList
    Private TempTable As DataTable
    ''' <summary>
    ''' TempTable and this list collect only the subtree below BaseNode when BaseNode is not in
    ''' BaseTable; both then replace DragDropTable and PositionList.
    ''' </summary>
    Private TempPositionList As New ArrayList
    ''' <summary>
    ''' Number of columns to shift left so that BaseNode lands in column 1 during the subtree pass.
    ''' </summary>
    Private Difference As Integer = 0

#End Region

#Region " NodesDragNDrop Properties "

    ''' <summary>
    ''' Rows are read by their NODE_NUM column. Whether BaseNode appears here decides between
    ''' drawing all base nodes and drawing only BaseNode's subtree.
    ''' </summary>
    <Browsable(True), Category("Behaviour"), Description("Specify only base nodes of the logged user. Otherwise raise an exception.")> Public Property BaseTable() As DataTable
        Get
            Return CType(ViewState("BaseTable"), DataTable)
        End Get
        Set(ByVal Value As DataTable)
            ViewState("BaseTable") = Value
        End Set
    End Property

    ''' <summary>
    ''' Rows are read by NODE_FROM and NODE_TO. A row becomes an "S" link only if it touches a link
    ''' that is already drawn.
    ''' </summary>
    <Browsable(True), Category("Behaviour"), Description("Specify only sibling nodes of the logged user. Otherwise raise an exception.")> Public Property SiblingTable() As DataTable
        Get
            Return CType(ViewState("SiblingTable"), DataTable)
        End Get
        Set(ByVal Value As DataTable)
            ViewState("SiblingTable") = Value
        End Set
    End Property

    ''' <summary>
    ''' Rows are read by Node_Num. Each row's position in the table is passed as the band used when
    ''' placing its parents, and every row's node is also written to the client BaseArray.
    ''' </summary>
    <Browsable(True), Category("Behaviour"), Description("Specify only child nodes of the logged user. Otherwise raise an exception.")> Public Property ChildTable() As DataTable
        Get
            Return CType(ViewState("ChildTable"), DataTable)
        End Get
        Set(ByVal Value As DataTable)
            ViewState("ChildTable") = Value
        End Set
    End Property

    ''' <summary>
    ''' Prepended to the height and width declarations with no separator, so a non-empty value needs
    ''' a trailing semicolon.
    ''' </summary>
    <Browsable(True), DefaultValue(""), Category("Behaviour"), Description("Specify the style for the container that will hold nodes")> Public Property NodeContainerStyle() As String
        Get
            Return CType(ViewState("ContainerStyle"), String)
        End Get
        Set(ByVal Value As String)
            ViewState("ContainerStyle") = Value
        End Set
    End Property

    ''' <summary>
    ''' DefaultValue only informs the designer. An unset value reads back from ViewState as 0, which
    ''' cuts every header down to just "...".
    ''' </summary>
    <Browsable(True), DefaultValue(15), Category("Behaviour"), Description("Specify length for header.")> Public Property HeaderLength() As Integer
        Get
            Return CType(ViewState("HeaderLength"), Integer)
        End Get
        Set(ByVal Value As Integer)
            ViewState("HeaderLength") = Value
        End Set
    End Property

    <Browsable(True), DefaultValue(60), Category("Behaviour"), Description("Specify height for node.")> Public Property Node_Height() As Integer
        Get
            Return CType(ViewState("NodeHeight"), Integer)
        End Get
        Set(ByVal Value As Integer)
            ViewState("NodeHeight") = Value
        End Set
    End Property

    <Browsable(True), DefaultValue(180), Category("Behaviour"), Description("Specify width for node.")> Public Property Node_Width() As Integer
        Get
            Return CType(ViewState("NodeWidth"), Integer)
        End Get
        Set(ByVal Value As Integer)
            ViewState("NodeWidth") = Value
        End Set
    End Property

    <Browsable(True), DefaultValue(15), Category("Behaviour"), Description("Specify length for Synopsis.")> Public Property SynopsisLength() As Integer
        Get
            Return CType(ViewState("SynopsisLength"), Integer)
        End Get
        Set(ByVal Value As Integer)
            ViewState("SynopsisLength") = Value
        End Set
    End Property

    <Browsable(True), DefaultValue(""), Category("Behaviour"), Description("Specify the style for the general nodes")> Public Property NodeNormalStyle() As String
        Get
            Return CType(ViewState("NodeStyle"), String)
        End Get
        Set(ByVal Value As String)
            ViewState("NodeStyle") = Value
        End Set
    End Property

    <Browsable(True), DefaultValue(""), Category("Behaviour"), Description("Specify the style for the sibling nodes")> Public Property NodeSiblingStyle() As String
        Get
            Return CType(ViewState("SiblingStyle"), String)
        End Get
        Set(ByVal Value As String)
            ViewState("SiblingStyle") = Value
        End Set
    End Property

    <Browsable(True), DefaultValue(""), Category("Behaviour"), Description("Specify the style for the hidden nodes")> Public Property NodeHiddenStyle() As String
        Get
            Return CType(ViewState("HiddenStyle"), String)
        End Get
        Set(ByVal Value As String)
            ViewState("HiddenStyle") = Value
        End Set
    End Property

    <Browsable(True), DefaultValue(0), Category("Behaviour"), Description("Specify the height of the container Div ")> Public Property ContainerHeight() As Integer
        Get
            Return CType(ViewState("ContHeight"), Integer)
        End Get
        Set(ByVal Value As Integer)
            ViewState("ContHeight") = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to the VB Format function together with each node's Create_Date.
    ''' </summary>
    <Browsable(True), DefaultValue("MM/dd/YYYY"), Category("Behaviour"), Description("Specify the format in which you want to show date. ")> Public Property DateTimeFormat() As String
        Get
            Return CType(ViewState("DateTimeFormat"), String)
        End Get
        Set(ByVal Value As String)
            ViewState("DateTimeFormat") = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the container width and also the horizontal spacing, since each grid column is a third
    ''' of this value wide.
    ''' </summary>
    <Browsable(True), DefaultValue(0), Category("Behaviour"), Description("Specify the width of the container Div ")> Public Property ContainerWidth() As Integer
        Get
            Return CType(ViewState("ContWidth"), Integer)
        End Get
        Set(ByVal Value As Integer)
            ViewState("ContWidth") = Value
        End Set
    End Property

    <Browsable(True), DefaultValue(""), Category("Behaviour"), Description("Specify the style for the deleted nodes")> Public Property NodeDeleteStyle() As String
        Get
            Return CType(ViewState("DeleteStyle"), String)
        End Get
        Set(ByVal Value As String)
            ViewState("DeleteStyle") = Value
        End Set
    End Property


    <Browsable(True), DefaultValue(""), Category("Behaviour"), Description("Specify the style for the pop up window that will open when user drag a node and drop it on another node.")> Public Property NodeRelationStyle() As String
        Get
            Return CType(ViewState("RelationStyle"), String)
        End Get
        Set(ByVal Value As String)
            ViewState("RelationStyle") = Value
        End Set
    End Property

    ''' <summary>
    ''' The node shown in the caption, and the root of the subtree drawn when it is absent from
    ''' BaseTable. It is compared with numeric node columns, so it should hold a node number.
    ''' </summary>
    <Browsable(True), DefaultValue(""), Category("Behaviour"), Description("Specify here the inital node(Base Node) or starting point of the nodes.")> Public Property BaseNode() As String
        Get
            Return CType(ViewState("BaseNode"), String)
        End Get
        Set(ByVal Value As String)
            ViewState("BaseNode") = Value
        End Set
    End Property

    <Browsable(True), DefaultValue(""), Category("Behaviour"), Description("Provide here connection string to connect from database")> Public Property ConnectionString() As String
        Get
            Return CType(ViewState("ConnectionString"), String)
        End Get
        Set(ByVal Value As String)
            ViewState("ConnectionString") = Value
        End Set
    End Property

    <Browsable(True), DefaultValue(""), Category("Behaviour"), Description("Provide here the Provider Name (Oracle OR Sql Server)")> Public Property Provider() As String
        Get
            Return CType(ViewState("Provider"), String)
        End Get
        Set(ByVal Value As String)
            ViewState("Provider") = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to the parent and child lookups. GetChilds takes an Integer, so the value is
    ''' converted there.
    ''' </summary>
    <Browsable(True), DefaultValue(""), Category("Behaviour"), Description("Specify the userid of the currently logged user.")> Public Property LoggedUser() As String
        Get
            Return CType(ViewState("LoggedUser"), String)
        End Get
        Set(ByVal Value As String)
            ViewState("LoggedUser") = Value
        End Set
    End Property


#End Region

#Region " NodesDragNDrop Render Method "

    ''' <summary>
    ''' Rebuilds links and positions from the properties on each call, then writes its output in
    ''' this order: script include, caption, container with one box per node, two hidden popups,
    ''' relation script, registration and placement script, and BaseArray script.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        NodeIDArray.Clear()
        PositionList.Clear()
        Dim BaseRecord As DataRow
        ' Must run before anything below reads DragDropTable or PositionList.
        DD_GetChildNodes()

        writer.Write("<script type=""text/javascript"" src=""../JavaScripts/Nodes.js""></script>")

        'Creating a Div layer to display name of the Base Node.
        writer.AddAttribute("id", "DivLayerInfo")
        writer.AddAttribute("style", "background-color:#D1E6CC;width:100%; height:20px;border:1px solid #000099;")
        writer.AddAttribute("class", "gBoldBlackText")
        writer.RenderBeginTag(HtmlTextWriterTag.Div)
        ' Only the first row of the detail lookup is used; if the lookup returns no row, Rows(0)
        ' throws.
        BaseRecord = GetNodeDetail(BaseNode)
        Dim BaseText As Object = BaseNode & " - " & BaseRecord("Node_Desc")
        writer.Write("  From " & System.Web.HttpUtility.HtmlEncode(Convert.ToString(BaseText)))


        'Creating a Div Layer to contain all the draggable nodes.
        writer.RenderEndTag()
        writer.AddAttribute("id", "DivLayer")
        writer.AddAttribute("style", NodeContainerStyle & "Height: " & ContainerHeight.ToString & "px; Width:" & ContainerWidth.ToString & "px")
        writer.RenderBeginTag(HtmlTextWriterTag.Div)
        Dim NodeIndex As Integer
        Dim Ipos As Integer
        Dim PositionIndex As Integer
        Dim ObjRow As DataRow
        Dim DivWidth As Integer
        Dim DivHeight As Integer

        ' Only the opening of the call is written here: node ids are appended in the box loop, and
        ' ");" closes the call after that loop.
        DefaultString += "SET_DHTML(CURSOR_HAND,TRANSPARENT, SCROLL"

        If DragDropTable.Rows.Count > 0 Then
            ScriptString = "<script type=""text/javascript"">"
            ScriptString += "function SetRelationsInDiv(){ "
            ScriptString += " var Len;"
            For Each ObjRow In DragDropTable.Rows

                ' Adds both ends of the row to NodeIDArray, skipping ends equal to -1, so a
                ' placeholder row still makes its node appear.
                CheckExistance(CType(ObjRow("Node_From"), String), (CType(ObjRow("Node_To"), String)))

                ' Placeholder rows carry no link, so they add nothing to RelationArray.
                If ObjRow("Node_From") <> -1 And ObjRow("Node_To") <> -1 Then
                    ScriptString += "Len=RelationArray.length;"
                    ScriptString += "RelationArray[Len]= new Array(3);"
                    ScriptString += "RelationArray[Len][0]=""Node" & ObjRow("Node_From") & """;"
                    ScriptString += "RelationArray[Len][1]=""Node" & ObjRow("Node_To") & """;"
                    ScriptString += "RelationArray[Len][2]=""" & ObjRow("LType") & """;"

                    ' The reverse entry gives the type as seen from the other end: "P" becomes
                    ' "C", "S" stays "S", and any other type is kept. For a "P" row from 10 to 25,
                    ' the array gets Node10→Node25 "P" and Node25→Node10 "C".
                    ScriptString += "Len=RelationArray.length;"
                    ScriptString += "RelationArray[Len]= new Array(3);"
                    ScriptString += "RelationArray[Len][0]=""Node" & ObjRow("Node_To") & """;"
                    ScriptString += "RelationArray[Len][1]=""Node" & ObjRow("Node_From") & """;"
                    ScriptString += "RelationArray[Len][2]=""" & IIf(ObjRow("LType") = "P", "C", IIf(ObjRow("LType") = "S", "S", ObjRow("LType"))) & """;"
                End If
            Next
            ScriptString += "} </Script>"

        Else
            'If the details are not available or Data Table is with 0 rows then create a default Base Node.
            ScriptString = "<script type=""text/javascript"">"
            ScriptString += "function SetRelationsInDiv(){ "
            ScriptString += " var Len;"
            ScriptString += "} </Script>"
            ' With no links at all, only the BaseNode box is drawn.
            NodeIDArray.Insert(NodeIDArray.Count, BaseNode)
        End If

        'Creating Draggable Nodes.

        Dim DtRow As DataRow
        Dim ShortHeader As String
        Dim ShortSynopsis As String
        For NodeIndex = 0 To NodeIDArray.Count - 1
            DefaultString += ",""Node" & NodeIDArray(NodeIndex) & """"
            DtRow = GetNodeDetail(NodeIDArray(NodeIndex))
            ' A Node_Status of "D" picks the delete style, "H" the hidden style, and any other
            ' value the normal style.
            writer.AddAttribute("style", IIf(DtRow("Node_Status") = "D", NodeDeleteStyle, IIf(DtRow("Node_Status") = "H", NodeHiddenStyle, NodeNormalStyle)))
            ' The "Node" prefix ties this element to its SET_DHTML argument, its RelationArray
            ' entries and its dd.elements placement calls.
            writer.AddAttribute("id", ("Node" & CStr(NodeIDArray(NodeIndex))))
            writer.AddAttribute("onmousemove", "this.style.borderColor='Red';")
            writer.AddAttribute("onmouseout", "this.style.borderColor='darkgray';")
            writer.AddAttribute("onkeypress", "hotKeys(" & NodeIDArray(NodeIndex) & ");")
            writer.RenderBeginTag(HtmlTextWriterTag.Div)
            writer.AddAttribute("style", "width:100%;border:1px solid darkgray;")
            writer.AddAttribute("cellpadding", "0")
            writer.AddAttribute("cellspacing", "0")
            writer.RenderBeginTag(HtmlTextWriterTag.Table)
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            writer.AddAttribute("style", "vertical-align:top")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)

            writer.AddAttribute("style", "vertical-align:top;height:5%;")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)

            ShortHeader = NodeIDArray(NodeIndex) & " - " & DtRow("Node_Desc")

            ' Example: with HeaderLength 15, "1234 - Budget review" (20 characters) becomes "1234
            ' - Budget r...".
            If ShortHeader.Length > HeaderLength Then
                ShortHeader = Mid(ShortHeader, 1, HeaderLength) + "..."
            End If

            writer.AddAttribute("style", "background-color:#D1E6CC;width:100%; height:5px;border:1px solid #000099;")
            writer.AddAttribute("class", "gBoldBlackText")
            writer.AddAttribute("cellpadding", "0")
            writer.AddAttribute("cellspacing", "0")
            writer.RenderBeginTag(HtmlTextWriterTag.Table)
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            writer.AddAttribute("style", "width:85%; text-align:left; vertical-align:top;")

            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            writer.Write(System.Web.HttpUtility.HtmlEncode(ShortHeader))
            writer.RenderEndTag()
            writer.AddAttribute("style", "width:5%;")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            ' Minimize and Maximize receive the body cell id and the box id, which match the ids
            ' given to this node's elements.
            writer.Write("<a href=""#""><img src=""../images/Minimise_Icon.gif"" width=""16"" height=""13"" style=""border:0;"" alt=""Click to minimize."" onmousedown=""Minimize('Body" & NodeIDArray(NodeIndex) & "','" & "Node" & NodeIDArray(NodeIndex) & "')"" /></a>")
            writer.RenderEndTag()
            writer.AddAttribute("style", "width:5%;")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)

            writer.Write("<a href=""#""><img src=""../images/Close_Icon.gif"" width=""16"" height=""13"" style=""border:0;"" alt=""Click to maximize.""  onmousedown=""Maximize('Body" & NodeIDArray(NodeIndex) & "','" & "Node" & NodeIDArray(NodeIndex) & "')"" /></a>")

            writer.RenderEndTag()
            writer.AddAttribute("style", "width:5%;")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            writer.Write("<a href=""#""><img src=""../images/folder_icon.gif"" width=""16"" height=""13"" style=""border:0;"" alt=""Click to view node properties."" onmousedown=""ShowProperties('" & NodeIDArray(NodeIndex) & "')"" /></a>")
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()

            writer.AddAttribute("class", "gNodeText")
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            ' This is the id that the Minimize and Maximize buttons above pass.
            writer.AddAttribute("id", "Body" & NodeIDArray(NodeIndex))
            writer.AddAttribute("style", "vertical-align:top;height:95%")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)

            ' ** Synopsis ... , also checking if its null then don't display anything else display it. 
            If IsDBNull(DtRow("Synopsis")) = False Then
                ShortSynopsis = CType(DtRow("Synopsis"), String)

            Else
                ShortSynopsis = ""
            End If

            ' A null Synopsis becomes "", so only real text is ever cut. With SynopsisLength 15, a
            ' 40-character synopsis shows its first 15 characters plus "...".
            If ShortSynopsis.Length > SynopsisLength Then
                ShortSynopsis = Mid(CType(DtRow("Synopsis"), String), 1, SynopsisLength) + "..."
            End If

            writer.AddAttribute("style", "overflow:hidden; height:23px;vertical-align:middle;")
            writer.RenderBeginTag(HtmlTextWriterTag.Div)
            writer.Write(System.Web.HttpUtility.HtmlEncode(Convert.ToString(DtRow("Node_Desc"))))
            writer.RenderEndTag()
            writer.AddAttribute("style", "overflow:hidden; height:35px;vertical-align:middle")
            writer.RenderBeginTag(HtmlTextWriterTag.Div)
            ' Makes one user lookup per box; only the User_Name of the first returned row is read.
            writer.Write("Owner : " & System.Web.HttpUtility.HtmlEncode(Convert.ToString(GetUserDetails(DtRow("Owned_By"))("User_Name"))) & "<BR />" & "Created : " & System.Web.HttpUtility.HtmlEncode(Format(DtRow("Create_Date"), DateTimeFormat)) & "<BR />" & System.Web.HttpUtility.HtmlEncode(ShortSynopsis))
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()
            writer.RenderEndTag()
        Next

        DefaultString += ");"

        writer.RenderEndTag()

        ' Both popups start hidden at the top left. The first calls ChangeParent or JoinParents;
        ' the second calls ChangeParent or JoinSiblings.
        writer.AddAttribute("style", "position:absolute;left:0px;top:0px;height:30px;width:300px;visibility:hidden;border:1px solid #000099;background:#C8DABC; text-align:center;")
        writer.AddAttribute("id", "ChangeParentDiv1")
        writer.RenderBeginTag(HtmlTextWriterTag.Div)
        writer.Write("<span class=""gBoldBlackText""> Change of Parent Options: </span> <br />")
        writer.Write("<input type=""button"" id=""btnChangeParents1"" value=""Change Parents"" class=""gNormalButton""  runat=""server""  onclick=""ChangeParent();""  /> ")
        writer.Write("<input type=""button"" id=""JointParents"" value=""Joint Parents"" class=""gNormalButton"" runat=""server"" onclick=""JoinParents();""  />")
        writer.Write("<input type=""button"" id=""Cancel1"" value=""Cancel"" class=""gNormalButton"" runat=""server"" onclick=""document.getElementById('ChangeParentDiv1').style.visibility='hidden';""  />")
        writer.RenderEndTag()

        writer.AddAttribute("style", "position:absolute;left:0px;top:0px;height:30px;width:300px;visibility:hidden;border:1px solid #000099;background:#C8DABC; text-align:center;")
        writer.AddAttribute("id", "ChangeParentDiv2")
        writer.RenderBeginTag(HtmlTextWriterTag.Div)
        writer.Write("<span class=""gBoldBlackText""> Change of Parent Options: </span> <br />")
        writer.Write("<input type=""button"" id=""btnChangeParents2"" value=""Change Parents"" class=""gNormalButton""  runat=""server""  onclick=""ChangeParent();""  /> ")
        writer.Write("<input type=""button"" id=""Sibling"" value=""Sibling"" class=""gNormalButton"" runat=""server"" onclick=""JoinSiblings();""  />")
        writer.Write("<input type=""button"" id=""Cancel2"" value=""Cancel"" class=""gNormalButton"" runat=""server"" onclick=""document.getElementById('ChangeParentDiv2').style.visibility='hidden';""  />")
        writer.RenderEndTag()


        ' Written before the registration script; it only defines SetRelationsInDiv and does not
        ' call it.
        writer.Write(ScriptString)
        'Initializing Drag Drop Control.
        writer.Write("<script type=""text/javascript"">")
        writer.Write(DefaultString)


        DivWidth = ContainerWidth
        DivHeight = Node_Width


        ' Width of one grid column. CType rounds the quotient, so a width of 1000 gives 333.
        Dim DivQTR As Integer = CType(DivWidth / 3, Integer)
        Dim DivHQTR As Integer = 70
        Dim NodeColumn As Integer = 0
        Dim NodeRow As Integer = 0
        Dim BaseMAX As Integer = 0
        Dim ICount As Integer = 0
        Dim PrevPosY As Integer = 0
        Dim MaxColumnOnBase As Integer = 0
        Dim MaxRowOnBase As Integer = 0

        'Setting the Previous Position of the nodes.
        If PositionList.Count = 1 Then
            ' A single placed node, as when BaseNode has no drawn links, goes to a fixed 250, 250.
            writer.Write("dd.elements.Node" & PositionList(0)(0) & ".moveTo(250" & ",250" & ");")
            writer.Write("dd.elements.Node" & PositionList(0)(0) & ".show();")

        Else
            For PositionIndex = 0 To PositionList.Count - 1
                ' NodeColumn takes element 1 and NodeRow takes element 2. The left offset below comes
                ' from the column and the top offset from the row.
                NodeColumn = PositionList(PositionIndex)(1)
                NodeRow = PositionList(PositionIndex)(2)
                ' This node's band is used both to total the height of lower bands and to size
                ' rows within its own band.
                BaseMAX = PositionList(PositionIndex)(3)

                MaxRowOnBase = GetMaxYPosOnBase(BaseMAX)
                MaxColumnOnBase = GetMaxXPosOnBase(BaseMAX)
                PrevPosY = 0
                ' Adds the height of every band with a lower index: 70 per row, or 120 per row
                ' when that band has more than one row, plus a 70 gap. Example: band 0 with one
                ' row adds 140 and band 1 with three rows adds 430, so band 2 starts at 570. A
                ' band index with no nodes reports -1 rows and adds 0.
                For Ipos = 0 To BaseMAX - 1
                    If GetMaxYPosOnBase(Ipos) > 1 Then
                        DivHQTR = 120
                    Else
                        DivHQTR = 70
                    End If

                    PrevPosY = PrevPosY + (DivHQTR * GetMaxYPosOnBase(Ipos) + 70)
                Next
                ' Deepest row in this node's column within its band, at least 1. The band's height
                ' is shared among that many rows.
                ICount = GetMaxYonX(NodeColumn, BaseMAX)

                If GetMaxYPosOnBase(BaseMAX) > 1 Then
                    DivHQTR = 120
                Else
                    DivHQTR = 70
                End If

                ' A node alone in its column, in a band with several columns, is lifted by half a
                ' row. Example: with a band max row of 2 (DivHQTR 120), a lone node at row 1 adds
                ' 2*120*1/1-60 = 180, while row 2 of a two-row column adds 2*120*2/2 = 240.
                If ICount = 1 And MaxColumnOnBase > 1 Then
                    PrevPosY = PrevPosY + (MaxRowOnBase * DivHQTR * NodeRow) / ICount - (DivHQTR) / 2
                Else
                    PrevPosY = PrevPosY + (MaxRowOnBase * DivHQTR * NodeRow) / ICount
                End If

                ' Example with DivQTR 300: column 1 lands at left 100 and column 2 at left 400.
                ' The top is the running total minus 32.
                writer.Write("dd.elements.Node" & PositionList(PositionIndex)(0) & ".moveTo(" & Math.Round(NodeColumn * DivQTR + DivQTR / 2 - 350, 0) & "," & (Math.Round(PrevPosY - 32, 0)) & ");")
                writer.Write("dd.elements.Node" & PositionList(PositionIndex)(0) & ".setZ(1);")
                writer.Write("dd.elements.Node" & PositionList(PositionIndex)(0) & ".show();")
            Next
        End If
        writer.Write("</script>")


        'Setting the BaseArray(which will have the details of all the Base Nodes).
        writer.Write("<script type=""text/javascript"">")
        ' Lists every ChildTable node in BaseArray, whether or not it was drawn.
        For Each ObjRow In ChildTable.Rows
            BaseString += "BaseArray[BaseArray.length]='Node" & ObjRow("NODE_NUM") & "';"
        Next
        writer.Write(BaseString)
        writer.Write("</script>")

        ' Writes child controls, but CreateChildControls adds none.
        MyBase.Render(writer)

    End Sub

#End Region

#Region " NodesDragNDrop Method "

    Protected Overrides Sub CreateChildControls()
        MyBase.CreateChildControls()

    End Sub

    ''' <summary>
    ''' Each ChildTable node is placed first, together with its visible parents. Then either the
    ''' unplaced BaseTable nodes are added on new bands, or, when BaseNode is not in BaseTable,
    ''' everything is cut down to BaseNode's subtree. Sibling links are added last, and slots that
    ''' overlap are separated.
    ''' </summary>
    Private Sub DD_GetChildNodes()
        DD_NodeTableStructure()
        Dim RecCount As Integer
        For RecCount = 0 To ChildTable.Rows.Count - 1
            ' RecCount, the row's position in ChildTable, becomes the band used when the node has
            ' no parents.
            DD_RecursionForNodes(CType(ChildTable.Rows(RecCount)("Node_Num"), String), RecCount)
        Next

        Dim BaseArray() As DataRow = BaseTable.Select("Node_Num='" & BaseNode & "'")
        Dim ICount As Integer
        Dim NewRow As DataRow
        If BaseArray.Length = 0 Then
            ' Appends a slot for BaseNode. The lookup below returns the first entry for it, which
            ' is an earlier slot if BaseNode was already placed as a parent or child.
            AddToArrayWithPositions(BaseNode, 1, 1, 0)
            Dim IArrayIndex As Integer = CheckExistanceInArray(BaseNode)
            If IArrayIndex <> -1 Then
                ' Example: BaseNode found at column 3 gives a Difference of 2. BaseNode moves to
                ' column 1 on band 0, and each descendant reached below moves two columns left.
                Difference = PositionList(IArrayIndex)(1) - 1
                PositionList(IArrayIndex)(1) = PositionList(IArrayIndex)(1) - Difference
                PositionList(IArrayIndex)(3) = 0
                TempPositionList.Insert(TempPositionList.Count, PositionList(IArrayIndex))
            End If
            DD_NodeTempTableStructure()

            ' Copies the links below BaseNode into TempTable and collects their slots, so the two
            ' replacements that follow drop every node outside that subtree.
            GetNodesOfChildNodes(BaseNode)
            PositionList = TempPositionList
            DragDropTable = TempTable


            TempPositionList = Nothing
            TempTable = Nothing
        Else
            For ICount = 0 To BaseTable.Rows.Count - 1
                ' Only base nodes not yet placed are added. Each gets a placeholder link so it is
                ' drawn, and a slot at column 1, row 1 on a new band one above the highest.
                If CheckExistanceInArray(BaseTable.Rows(ICount)("NODE_NUM")) = -1 Then
                    NewRow = DragDropTable.NewRow
                    NewRow("Node_From") = BaseTable.Rows(ICount)("NODE_NUM")
                    NewRow("Node_To") = -1
                    NewRow("LType") = ""
                    DragDropTable.Rows.Add(NewRow)
                    AddToArrayWithPositions(BaseTable.Rows(ICount)("NODE_NUM"), 1, 1, GetMaxOfBase() + 1)
                End If
            Next
        End If

        For ICount = 0 To SiblingTable.Rows.Count - 1
            ' A sibling pair is added when its NODE_FROM already starts a link or its NODE_TO
            ' already ends one. It is skipped when the reversed pair exists; Render writes both
            ' directions anyway.
            If DragDropTable.Select("NODE_FROM='" & SiblingTable.Rows(ICount)("NODE_FROM") & "' OR NODE_TO='" & SiblingTable.Rows(ICount)("NODE_TO") & "'").Length > 0 Then
                If DragDropTable.Select("NODE_FROM='" & SiblingTable.Rows(ICount)("NODE_TO") & "' AND NODE_TO='" & SiblingTable.Rows(ICount)("NODE_FROM") & "'").Length = 0 Then
                    NewRow = DragDropTable.NewRow
                    NewRow("Node_From") = SiblingTable.Rows(ICount)("NODE_FROM")
                    NewRow("Node_To") = SiblingTable.Rows(ICount)("NODE_TO")
                    NewRow("LType") = "S"
                    DragDropTable.Rows.Add(NewRow)
                End If
            End If
        Next

        ' Runs last so that slots from every step above get separated.
        SwapSameItems(PositionList)

    End Sub

    ''' <summary>
    ''' Pulls apart nodes that share a slot by pushing one of them down a row, then restarts the
    ''' scan. Example: if nodes 5 and 8 are both at column 2, row 1, band 0, node 5 moves to row 2,
    ''' and moves again on the next pass if that slot is taken. Two entries for the same node number
    ''' never count as a clash.
    ''' </summary>
    Private Sub SwapSameItems(ByVal PosList As ArrayList)
Start:
        Dim CountFirst As Integer
        Dim CountInner As Integer
        For CountFirst = 0 To PosList.Count - 1
            For CountInner = 0 To PosList.Count - 1
                If PosList(CountFirst)(0) <> PosList(CountInner)(0) And PosList(CountFirst)(1) = PosList(CountInner)(1) And PosList(CountFirst)(2) = PosList(CountInner)(2) And PosList(CountFirst)(3) = PosList(CountInner)(3) Then
                    PosList(CountFirst)(2) += 1
                    GoTo Start
                End If

            Next

        Next
    End Sub

    ''' <summary>
    ''' Depth-first walk down DragDropTable from StartNode that copies each link found into
    ''' TempTable as type "P". Each reached node's slot is shifted left by Difference, moved to band
    ''' 0 and added to TempPositionList.
    ''' </summary>
    Private Sub GetNodesOfChildNodes(ByVal StartNode As Integer, Optional ByVal XPos As Integer = 1, Optional ByVal YPos As Integer = 1)
        Dim ArrayRecord() As DataRow = DragDropTable.Select("NODE_FROM='" & StartNode & "'")
        Dim Dtrow As DataRow
        Dim CheckPos As Integer
        Dim ICount As Integer
        For ICount = 0 To ArrayRecord.Length - 1
            Dtrow = ArrayRecord(ICount)
            Dim newrow As DataRow = TempTable.NewRow
            newrow("Node_From") = Dtrow("NODE_FROM")
            newrow("Node_To") = Dtrow("NODE_TO")
            newrow("LType") = "P"
            TempTable.Rows.Add(newrow)
            ' A child without a slot still has its link copied and is still walked.
            CheckPos = CheckExistanceInArray(Dtrow("NODE_TO"))
            ' A descendant reached again through a second parent keeps its link but is not shifted,
            ' listed or walked twice.
            If CheckPos <> -1 AndAlso TempPositionList.Contains(PositionList(CheckPos)) Then
                Continue For
            End If
            If CheckPos <> -1 Then
                ' Changes the shared slot array in place, so PositionList and TempPositionList
                ' hold the same object. The Contains test above depends on that identity.
                PositionList(CheckPos)(1) = PositionList(CheckPos)(1) - Difference
                PositionList(CheckPos)(3) = 0
                TempPositionList.Insert(TempPositionList.Count, PositionList(CheckPos))
            End If
            GetNodesOfChildNodes(CType(Dtrow("NODE_TO"), Integer))
        Next

    End Sub

    ''' <summary>
    ''' Creates an empty link table, so links from an earlier render never carry over.
    ''' </summary>
    Private Sub DD_NodeTableStructure()

        DragDropTable = New DataTable

        Dim Column0 As New DataColumn("Node_From")
        Column0.DataType = System.Type.GetType("System.Int32")
        DragDropTable.Columns.Add(Column0)
        Dim Column1 As New DataColumn("Node_To")
        Column1.DataType = System.Type.GetType("System.Int32")
        DragDropTable.Columns.Add(Column1)


        Dim Column3 As New DataColumn("LType")
        Column3.DataType = System.Type.GetType("System.String")
        DragDropTable.Columns.Add(Column3)
    End Sub

    'Data Table to hold the Nodes recursively currently Logged in Nodes.
    Private Sub DD_NodeTempTableStructure()

        ' Has the same three columns as DragDropTable, so it can replace that table without
        ' changing how Render reads rows.
        TempTable = New DataTable

        Dim Column0 As New DataColumn("Node_From")
        Column0.DataType = System.Type.GetType("System.Int32")
        TempTable.Columns.Add(Column0)
        Dim Column1 As New DataColumn("Node_To")
        Column1.DataType = System.Type.GetType("System.Int32")
        TempTable.Columns.Add(Column1)


        Dim Column3 As New DataColumn("LType")
        Column3.DataType = System.Type.GetType("System.String")
        TempTable.Columns.Add(Column3)
    End Sub

    ''' <summary>
    ''' Fetches the parents of StartNode that the logged user may see, then places the node and
    ''' those parents. A new CommonFunctions is made on each call.
    ''' </summary>
    Private Sub DD_RecursionForNodes(ByVal StartNode As Integer, ByVal IndexOfBase As Integer)
        ObjNodesFunction = New CommonFunctions(Provider, ConnectionString)
        Dim ParentDt As Object = ObjNodesFunction.SELECT_MMNODESTRUCTURE_PARENTNODES(StartNode, LoggedUser)
        AddNodeWithPostion(ParentDt, StartNode, IndexOfBase)
    End Sub

    ''' <summary>
    ''' Adds a "P" link from every parent row to Node, places the parents that have no slot, then
    ''' places Node. Each parent placed here gets a fresh band: 0 while PositionList is empty,
    ''' otherwise one above the highest. Example with PositionList empty and unplaced parents 7 and
    ''' 9 of node 20: 7 goes to column 1, row 1, band 0; 9 goes to column 1, row 2, band 1; node 20
    ''' goes to column 2, row 1 on band 0, the first parent's band.
    ''' </summary>
    Sub AddNodeWithPostion(ByVal ParentTable As DataTable, ByVal Node As Integer, ByVal PositionBase As Integer)
        Dim PosXval As Integer = 1
        Dim PosYval As Integer = 1
        Dim PosIndexval As Integer = PositionBase
        Dim ICount As Integer
        Dim FoundIndex As Integer = -1
        Dim DtRow As DataRow
        Dim FoundIndex1 As Integer = -1
        ' FoundIndex ends as the PositionList index of the first parent already positioned, or -1
        ' if none is (also when the user may see none of the node's parents).
        For ICount = 0 To ParentTable.Rows.Count - 1
            FoundIndex = CheckExistanceInArray(ParentTable.Rows(ICount)("Node_Num"))
            If Not FoundIndex = -1 Then
                Exit For
            End If
        Next

        Dim PosArray() As Integer
        Dim IAvaIndex As Integer = -1
        Dim IBase As Integer
        Dim IXval As Integer
        Dim IYval As Integer
        Dim BaseDt As DataTable
        Dim PosArray1() As Integer

        For ICount = 0 To ParentTable.Rows.Count - 1
            DtRow = DragDropTable.NewRow
            DtRow("Node_From") = ParentTable.Rows(ICount)("NODE_NUM")
            DtRow("Node_To") = Node
            DtRow("LType") = "P"
            DragDropTable.Rows.Add(DtRow)
            ' Node gets its slot only after this loop, so this finds a slot only if an earlier
            ' call already placed Node.
            IAvaIndex = CheckExistanceInArray(Node)

            If IAvaIndex = -1 Then
                ' ** Case 1 : When the Base Node is not found and the id of the First Parent is 0. So that is no parent for particular Base Id.
                ' ** In such case Create a base x and Y position as 1 and generate the index for the node as 1.
                If FoundIndex = -1 And ICount = 0 Then

                    PosXval = 1
                    PosYval = 1

                    ' ** Case 2 : If base node is not found but base node(Base Index) is found. Then set the xval as maxval returned 
                    ' ** from CheckBaseNode function and yval(x y coordinate) as 1, 2, 3... according to the ICount(which gives the 
                    ' ** index of the First Record.
                ElseIf FoundIndex = -1 Then
                    ' FoundIndex1 holds the first parent's number from the first pass, so this
                    ' parent takes the first parent's column and row ICount + 1.
                    PosArray = PositionList(CheckExistanceInArray(FoundIndex1))
                    PosXval = PosArray(1)
                    PosYval = ICount + 1
                    PosIndexval = PosArray(3)

                Else
                    ' ** Case 3 : When Base Index and Base Node both are found then ...
                    ' ** Get the PosXindex of that record first, then check if this parent is already present on Particular Node Parent which is not 0.
                    ' ** Neglect the Record, else take the Base x and y co-ordinate(first node is base node) +1...
                    If Not CheckExistanceInArray(ParentTable.Rows(ICount)("NODE_NUM")) = -1 Then
                        ' A parent that already has a slot keeps it, and FoundIndex1 is not
                        ' updated for it.
                        Continue For
                    Else
                        PosArray1 = PositionList(FoundIndex)
                        PosXval = PosArray1(1)
                        PosYval = PosArray1(2) + 1
                        PosIndexval = PosArray1(3)
                    End If
                End If

                ' Always the first parent row's number, whichever row is being processed; the
                ' final placement of Node falls back to it.
                FoundIndex1 = ParentTable.Rows(0)("NODE_NUM")
                ' The band passed is always a new one, and it is 0 only while PositionList is
                ' empty.
                If Not PositionList.Count > 0 Then
                    AddToArrayWithPositions(ParentTable.Rows(ICount)("NODE_NUM"), PosXval, PosYval, GetMaxOfBase())
                Else
                    AddToArrayWithPositions(ParentTable.Rows(ICount)("NODE_NUM"), PosXval, PosYval, GetMaxOfBase() + 1)
                End If

            Else
                IXval = PositionList(IAvaIndex)(1)
                IYval = PositionList(IAvaIndex)(2)
                IBase = PositionList(IAvaIndex)(3)
                FoundIndex1 = ParentTable.Rows(0)("NODE_NUM")

                ' When Node already has a slot, each parent goes to Node's column and band at row
                ' ICount + 1.
                AddToArrayWithPositions(ParentTable.Rows(ICount)("NODE_NUM"), IXval, ICount + 1, IBase)
            End If
        Next

        ' Node is placed once, by the first case that applies: no parent rows at all, a parent
        ' already placed before the loop, or the first parent placed during the loop.
        If CheckExistanceInArray(Node) = -1 Then
            If CheckExistanceInArray(Node) = -1 And FoundIndex1 = -1 And FoundIndex = -1 Then
                ' With no parents, Node goes one column right of the widest column on its
                ' ChildTable band. An empty band reports 1, so the first such node lands in column
                ' 2.
                PosXval = GetMaxXPosOnBase(PositionBase) + 1
                PosYval = 1
                PosIndexval = PositionBase
                AddToArrayWithPositions(Node, PosXval, PosYval, PosIndexval)
            Else
                If Not FoundIndex = -1 Then
                    ' Looks up the placed parent's children and puts Node below the lowest child
                    ' that already has a slot, on that parent's band.
                    BaseDt = GetChilds(PositionList(FoundIndex)(0), LoggedUser)
                    If BaseDt.Rows.Count > 0 Then
                        PosArray = GetPosOnChilds(BaseDt, GetMaxXPosOnBase(PositionList(FoundIndex)(3)))
                        PosXval = PosArray(0)
                        PosYval = PosArray(1)
                        PosIndexval = PositionList(FoundIndex)(3)
                        AddToArrayWithPositions(Node, PosXval, PosYval, PosIndexval)

                    Else
                        ' When the child lookup returns no rows, Node starts a new column on the
                        ' parent's band.
                        PosXval = GetMaxXPosOnBase(PositionList(FoundIndex)(3)) + 1
                        PosYval = 1
                        PosIndexval = PositionList(FoundIndex)(3)
                        AddToArrayWithPositions(Node, PosXval, PosYval, PosIndexval)
                    End If
                Else
                    Dim BaseIndex As Integer = CheckExistanceInArray(FoundIndex1)
                    PosXval = GetMaxXPosOnBase(PositionList(BaseIndex)(3)) + 1
                    PosYval = 1
                    PosIndexval = PositionList(BaseIndex)(3)
                    AddToArrayWithPositions(Node, PosXval, PosYval, PosIndexval)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shifts every node on the given band one column to the right.
    ''' </summary>
    Private Function IncXOnBase(ByVal Base As Integer)
        Dim ICount As Integer
        For ICount = 0 To PositionList.Count - 1
            If PositionList(ICount)(3) = Base Then
                PositionList(ICount)(1) = PositionList(ICount)(1) + 1
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns 0 both for an empty PositionList and for one that uses only band 0.
    ''' </summary>
    Private Function GetMaxOfBase() As Integer
        Dim PositionBase As Integer = 0
        Dim Maxpos As Integer = 0
        Dim ICount As Integer
        For ICount = 0 To PositionList.Count - 1
            PositionBase = PositionList(ICount)(3)
            If PositionBase > Maxpos Then
                Maxpos = PositionBase
            End If
        Next
        Return Maxpos
    End Function


    ''' <summary>
    ''' Returns {column, row} for a new node. That is one row below the lowest positioned child, in
    ''' the column of the last positioned child, or column PosX + 1, row 1 when no child is
    ''' positioned. PosY_t is not reset per row, so an unpositioned child reuses the previous value.
    ''' </summary>
    Private Function GetPosOnChilds(ByVal Dt As DataTable, ByVal PosX As Integer) As Integer()
        Dim PosY_t As Integer = -1
        Dim IMaxYVal As Integer = -1
        Dim iCount As Integer
        Dim IAvaIndex As Integer = -1
        Dim NodePos As Integer = -1

        ' Column 0 of each row is taken as the child's node number. Example: placed children at
        ' (3,1) and (3,2) give {3, 3}.
        For iCount = 0 To Dt.Rows.Count - 1
            IAvaIndex = CheckExistanceInArray(Dt.Rows(iCount)(0))
            If IAvaIndex <> -1 Then
                PosY_t = PositionList(IAvaIndex)(2)
                NodePos = PositionList(IAvaIndex)(1)
            End If
            If PosY_t > IMaxYVal Then
                IMaxYVal = PosY_t
            End If
        Next
        If IMaxYVal = -1 Then
            Return New Integer() {PosX + 1, 1}
        Else
            Return New Integer() {NodePos, IMaxYVal + 1}
        End If
    End Function

    ''' <summary>
    ''' Returns -1 when the band has no nodes. The sort is numeric because the values are boxed
    ''' Integers.
    ''' </summary>
    Private Function GetMaxYPosOnBase(ByVal Base As Integer) As Integer
        Dim Ycoordinates As ArrayList = New ArrayList
        Dim ICount As Integer
        For ICount = 0 To PositionList.Count - 1
            If PositionList(ICount)(3) = Base Then
                Ycoordinates.Insert(Ycoordinates.Count, PositionList(ICount)(2))
            End If
        Next
        If Ycoordinates.Count = 0 Then
            Return -1
        Else
            Ycoordinates.Sort()
            Return Ycoordinates(Ycoordinates.Count - 1)
        End If
    End Function

    ''' <summary>
    ''' Returns the highest row among nodes in the given column and band, never below 1, so Render's
    ''' division by it never divides by zero.
    ''' </summary>
    Private Function GetMaxYonX(ByVal XVal As Integer, ByVal Base As Integer) As Integer
        Dim I As Integer
        Dim MaxY As Integer = -1
        Dim MaxVal As Integer = 1

        For I = 0 To PositionList.Count - 1
            If (PositionList(I)(1) = XVal) And (PositionList(I)(3) = Base) Then
                MaxY = PositionList(I)(2)

            End If
            If MaxY > MaxVal Then
                MaxVal = MaxY
            End If
        Next
        Return MaxVal
    End Function

    ''' <summary>
    ''' Returns the highest column on a band, or 1 when the band has no nodes.
    ''' </summary>
    Private Function GetMaxXPosOnBase(ByVal Base As Integer) As Integer
        Dim Xcoordinates As ArrayList = New ArrayList
        Dim ICount As Integer
        For ICount = 0 To PositionList.Count - 1
            If PositionList(ICount)(3) = Base Then
                Xcoordinates.Insert(Xcoordinates.Count, PositionList(ICount)(1))
            End If
        Next
        If Xcoordinates.Count = 0 Then
            Return 1
        Else
            Xcoordinates.Sort()
            Return Xcoordinates(Xcoordinates.Count - 1)
        End If
    End Function

    ''' <summary>
    ''' Linear search that returns the index of the first entry for NodeNum, or -1 if there is none.
    ''' </summary>
    Private Function CheckExistanceInArray(ByVal NodeNum As Integer) As Integer
        Dim ICount As Integer
        For ICount = 0 To PositionList.Count - 1
            Dim List() As Integer = PositionList(ICount)
            If List(0) = NodeNum Then
                Return ICount
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Appends a slot in the {node, column, row, band} layout that every lookup here expects.
    ''' </summary>
    Private Sub AddToArrayWithPositions(ByVal NodeNum As Integer, ByVal PositionBaseX As Integer, ByVal PositionBaseY As Integer, ByVal PositionBaseIndex As Integer)
        Dim List() As Integer = {NodeNum, PositionBaseX, PositionBaseY, PositionBaseIndex}
        PositionList.Insert(PositionList.Count, List)
    End Sub

    ''' <summary>
    ''' Adds each end that is not -1 and not yet listed. The strings compare by value, so an id met
    ''' twice is kept once.
    ''' </summary>
    Private Sub CheckExistance(ByVal NodeFrom As String, ByVal NodeTo As String)

        If NodeFrom <> -1 Then
            If NodeIDArray.IndexOf(NodeFrom) = -1 Then
                NodeIDArray.Insert(NodeIDArray.Count, NodeFrom)
            End If
        End If
        If NodeTo <> -1 Then
            If NodeIDArray.IndexOf(NodeTo) = -1 Then
                NodeIDArray.Insert(NodeIDArray.Count, NodeTo)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens a new CommonFunctions on each call and returns only the first detail row; Rows(0)
    ''' throws if the lookup returns none.
    ''' </summary>
    Private Function GetNodeDetail(ByVal NodeId As Integer) As DataRow
        ObjNodesFunction = New CommonFunctions(Provider, ConnectionString)
        Return ObjNodesFunction.SELECT_NODES_INFO(NodeId).Rows(0)

    End Function

    ''' <summary>
    ''' Returns the lookup's table unchanged. AddNodeWithPostion checks its row count and passes it
    ''' to GetPosOnChilds.
    ''' </summary>
    Private Function GetChilds(ByVal Node As Integer, ByVal User As Integer) As DataTable
        ObjNodes = New Nodes(Provider, ConnectionString)
        Return ObjNodes.GET_CHILD_COUNTS(Node, User)
    End Function

    ''' <summary>
    ''' Returns the first row of the user lookup; Rows(0) throws when no row matches.
    ''' </summary>
    Private Function GetUserDetails(ByVal UserID As Integer) As DataRow
        ObjUserFunction = New MM_User.User(Provider, ConnectionString)
        Return ObjUserFunction.GetUserDetailsUserID(UserID).Rows(0)
    End Function

#End Region

End Class
End Namespace
