' Builds the child controls of the nodal display area user control, and provides a factory that
' creates instances of it. The constructor reads a string resource once per type.
' FrameworkInitialize hands that resource to the base class and then calls __BuildControlTree,
' which appends children in render order: static markup, a synopsis table, and the alerts, nodes,
' documents, my-data and metrics sub-controls, with a hidden flag and a node image before the
' metrics. Each builder creates one control, assigns it to the matching protected field of
' NodalDisplayArea so Page_Load there can use it, sets its ID and styles, and returns it for the
' caller to attach. The synopsis table helpers nest as table, row collection, row, cell
' collection, then three cells.
Imports System
Imports System.Web
Imports System.Web.UI

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScopeAttribute()> _
    Public Class main_controls_nodaldisplayarea_ascx
        Inherits Global.NodalDisplayArea

        ''' <summary>
        ''' Shared by every instance in the application domain and set after the first construction,
        ''' so the string resource is read only once rather than on each request.
        ''' </summary>
        Private Shared __initialized As Boolean

        ''' <summary>
        ''' Holds what ReadStringResource returned; FrameworkInitialize passes it to
        ''' SetStringResourcePointer so CreateResourceBasedLiteralControl can take markup spans from
        ''' it.
        ''' </summary>
        Private Shared __stringResource As Object

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Sub New()
            MyBase.New()
            ' Gives the control its app-relative path, which relative URLs inside the control are
            ' resolved against.
            Me.AppRelativeVirtualPath = "~/Main Controls/NodalDisplayArea.ascx"
            ' Only the first instance reads the resource; later instances reuse the shared value.
            If (__initialized = False) Then
                __stringResource = Me.ReadStringResource()
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False means handlers are not wired up by method name; the base class attaches
        ''' Page_Load through Handles Me.Load instead.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Left padding cell of the synopsis row; its only content is the background image in its
        ''' inline style.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControl__control5() As System.Web.UI.HtmlControls.HtmlTableCell
            Dim __ctrl As System.Web.UI.HtmlControls.HtmlTableCell
            __ctrl = New System.Web.UI.HtmlControls.HtmlTableCell("td")
            CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", " background-image:url(images/IPmLeftBg.gif)")
            Return __ctrl
        End Function

        ''' <summary>
        ''' Stores the label in sSynopsis before returning so Page_Load can set its text; the page
        ''' theme skin is applied before the ID and CssClass are set.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControlsSynopsis() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label
            __ctrl = New System.Web.UI.WebControls.Label()
            Me.sSynopsis = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "sSynopsis"
            __ctrl.CssClass = "gText"
            Return __ctrl
        End Function

        ''' <summary>
        ''' Middle cell: wraps the synopsis label in a scrolling div whose height is a script
        ''' expression, auto while the content is under 100px tall and capped at 100px otherwise.
        ''' Children are added as opening literal, label, closing literal, so the label renders
        ''' inside the div.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControl__control6() As System.Web.UI.HtmlControls.HtmlTableCell
            Dim __ctrl As System.Web.UI.HtmlControls.HtmlTableCell
            __ctrl = New System.Web.UI.HtmlControls.HtmlTableCell("td")
            Dim __parser As System.Web.UI.IParserAccessor
            __parser = CType(__ctrl, System.Web.UI.IParserAccessor)
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "            <div id =""DIVSynopsis"" style=""height:expression(this.scrollHeight< 100 ? 'auto' : '100px'); width:100%;overflow:auto;position:relative;"">" & vbCrLf & "            "))
            Dim label As System.Web.UI.WebControls.Label
            label = Me.__BuildControlsSynopsis()
            __parser.AddParsedSubObject(label)
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl("                                                           " & vbCrLf & "            </div>" & vbCrLf & "            "))
            Return __ctrl
        End Function

        ''' <summary>
        ''' Right padding cell, styled the same as the left one.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControl__control7() As System.Web.UI.HtmlControls.HtmlTableCell
            Dim __ctrl As System.Web.UI.HtmlControls.HtmlTableCell
            __ctrl = New System.Web.UI.HtmlControls.HtmlTableCell("td")
            CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", " background-image:url(images/IPmLeftBg.gif)")
            Return __ctrl
        End Function

        ''' <summary>
        ''' Fills the row's cells left to right; the order of the Add calls is the order the cells
        ''' render in.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Sub __BuildControl__control4(ByVal __ctrl As System.Web.UI.HtmlControls.HtmlTableCellCollection)
            Dim cell As System.Web.UI.HtmlControls.HtmlTableCell
            cell = Me.__BuildControl__control5()
            __ctrl.Add(cell)
            cell = Me.__BuildControl__control6()
            __ctrl.Add(cell)
            cell = Me.__BuildControl__control7()
            __ctrl.Add(cell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlTableRow
            Dim __ctrl As System.Web.UI.HtmlControls.HtmlTableRow
            __ctrl = New System.Web.UI.HtmlControls.HtmlTableRow()
            Me.__BuildControl__control4(__ctrl.Cells)
            Return __ctrl
        End Function

        ''' <summary>
        ''' Adds the single row of the synopsis table.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Sub __BuildControl__control2(ByVal __ctrl As System.Web.UI.HtmlControls.HtmlTableRowCollection)
            Dim row As System.Web.UI.HtmlControls.HtmlTableRow
            row = Me.__BuildControl__control3()
            __ctrl.Add(row)
        End Sub

        ''' <summary>
        ''' Builds the bordered, full-width table that holds the synopsis; keeping it in sSynTab
        ''' lets Page_Load hide it with display:none when there is no synopsis.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControlsSynTab() As System.Web.UI.HtmlControls.HtmlTable
            Dim __ctrl As System.Web.UI.HtmlControls.HtmlTable
            __ctrl = New System.Web.UI.HtmlControls.HtmlTable()
            Me.sSynTab = __ctrl
            __ctrl.ID = "sSynTab"
            CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width:100%;border:solid 1px #cccccc;")
            __ctrl.CellPadding = 0
            __ctrl.CellSpacing = 0
            Me.__BuildControl__control2(__ctrl.Rows)
            Return __ctrl
        End Function

        ''' <summary>
        ''' The sub-control is constructed directly, so InitializeAsUserControl attaches it to the
        ''' page and runs its own initialization before it joins the tree; the same pattern repeats
        ''' for Nodes1, Documents1, MyData1 and Metrics1.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControlAlerts1() As nodal_display_alerts_ascx
            Dim __ctrl As nodal_display_alerts_ascx
            __ctrl = New nodal_display_alerts_ascx()
            Me.Alerts1 = __ctrl
            CType(__ctrl, System.Web.UI.UserControl).InitializeAsUserControl(Me.Page)
            __ctrl.ID = "Alerts1"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControlNodes1() As nodal_display_nodes_ascx
            Dim __ctrl As nodal_display_nodes_ascx
            __ctrl = New nodal_display_nodes_ascx()
            Me.Nodes1 = __ctrl
            CType(__ctrl, System.Web.UI.UserControl).InitializeAsUserControl(Me.Page)
            __ctrl.ID = "Nodes1"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControlDocuments1() As nodal_display_documents_ascx
            Dim __ctrl As nodal_display_documents_ascx
            __ctrl = New nodal_display_documents_ascx()
            Me.Documents1 = __ctrl
            CType(__ctrl, System.Web.UI.UserControl).InitializeAsUserControl(Me.Page)
            __ctrl.ID = "Documents1"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControlMyData1() As nodal_display_mydata_ascx
            Dim __ctrl As nodal_display_mydata_ascx
            __ctrl = New nodal_display_mydata_ascx()
            Me.MyData1 = __ctrl
            CType(__ctrl, System.Web.UI.UserControl).InitializeAsUserControl(Me.Page)
            __ctrl.ID = "MyData1"
            Return __ctrl
        End Function

        ''' <summary>
        ''' Page_Load sets this hidden field to "1" when the node has an icon and to empty
        ''' otherwise, so the value is rendered into the page with the markup.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControlImgExist() As System.Web.UI.WebControls.HiddenField
            Dim __ctrl As System.Web.UI.WebControls.HiddenField
            __ctrl = New System.Web.UI.WebControls.HiddenField()
            Me.ImgExist = __ctrl
            __ctrl.ID = "ImgExist"
            Return __ctrl
        End Function

        ''' <summary>
        ''' Node image with a fixed 300 by 90 pixel box; Page_Load either points it at the image
        ''' page or shrinks it to zero and hides it.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControlimgNode() As System.Web.UI.WebControls.Image
            Dim __ctrl As System.Web.UI.WebControls.Image
            __ctrl = New System.Web.UI.WebControls.Image()
            Me.imgNode = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "imgNode"
            CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", " vertical-align :top ; height:90px;width:300px; border:1px;border-color:#cccccc; border-style:solid;")
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Function __BuildControlMetrics1() As nodal_display_metrics_ascx
            Dim __ctrl As nodal_display_metrics_ascx
            __ctrl = New nodal_display_metrics_ascx()
            Me.Metrics1 = __ctrl
            CType(__ctrl, System.Web.UI.UserControl).InitializeAsUserControl(Me.Page)
            __ctrl.ID = "Metrics1"
            Return __ctrl
        End Function

        ''' <summary>
        ''' Appends every top-level child in document order. The literal controls carry the static
        ''' HTML between server controls, so moving any AddParsedSubObject call would move markup
        ''' and break the table nesting that the literals open and close.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Sub __BuildControlTree(ByVal __ctrl As main_controls_nodaldisplayarea_ascx)
            Dim __parser As System.Web.UI.IParserAccessor
            __parser = CType(__ctrl, System.Web.UI.IParserAccessor)
            ' The first two arguments select a span of the shared string resource. This span
            ' starts at 0 and is 268 characters long, and the next one starts at 268, where this
            ' one ends, and is 353 long.
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 268, True))
            Dim SynTab As System.Web.UI.HtmlControls.HtmlTable
            SynTab = Me.__BuildControlsSynTab()
            __parser.AddParsedSubObject(SynTab)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(268, 353, True))
            Dim Alerts1 As nodal_display_alerts_ascx
            Alerts1 = Me.__BuildControlAlerts1()
            __parser.AddParsedSubObject(Alerts1)
            ' Closes the cell holding the alerts and opens the Nodes cell for section B.
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "    " & vbCrLf & "<!-- *************************************************** -->" & vbCrLf & "</td>" & vbCrLf & "</tr>" & vbCrLf & "<tr>" & vbCrLf & "</tr>" & vbCrLf & vbCrLf & "<tr>" & vbCrLf & "<td id=""Nodes"" style=""vertical-align:top; "">" & vbCrLf & "<!-- ******************** SECTION B ******************** -->" & vbCrLf & "    "))
            Dim Nodes1 As nodal_display_nodes_ascx
            Nodes1 = Me.__BuildControlNodes1()
            __parser.AddParsedSubObject(Nodes1)
            ' Closes the Nodes cell and opens the Data cell for section C, which holds the
            ' documents control.
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!-- *************************************************** -->" & vbCrLf & "</td>" & vbCrLf & "</tr>" & vbCrLf & "<tr>" & vbCrLf & "</tr>" & vbCrLf & "<tr>" & vbCrLf & "<td id=""Data"" style=""vertical-align:top;"">" & vbCrLf & "<!-- ******************** SECTION C ******************** -->" & vbCrLf & "   "))
            Dim Documents1 As nodal_display_documents_ascx
            Documents1 = Me.__BuildControlDocuments1()
            __parser.AddParsedSubObject(Documents1)
            ' Closes the Data cell and opens the Table cell for section D, which holds the my-data
            ' control.
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<!-- *************************************************** --></td>" & vbCrLf & "</tr>" & vbCrLf & "<tr>" & vbCrLf & "</tr>" & vbCrLf & "<tr>" & vbCrLf & "<td id=""Table"" style=""vertical-align:top;"">" & vbCrLf & "<!-- ******************** SECTION D ******************** -->" & vbCrLf & "   "))
            Dim MyData1 As nodal_display_mydata_ascx
            MyData1 = Me.__BuildControlMyData1()
            __parser.AddParsedSubObject(MyData1)
            ' Closes the inner table and its column, then opens the Metrics column at 30% width,
            ' which holds the image flag, the node image and the metrics control.
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<!-- *************************************************** --></td>" & vbCrLf & "</tr>" & vbCrLf & "</table>" & vbCrLf & vbCrLf & "</td>" & vbCrLf & vbCrLf & vbCrLf & "<td id=""Metrics"" style=""width:30%;vertical-align:top;"" align=""left"">" & vbCrLf))
            Dim ImgExist As System.Web.UI.WebControls.HiddenField
            ImgExist = Me.__BuildControlImgExist()
            __parser.AddParsedSubObject(ImgExist)
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim imgNode As System.Web.UI.WebControls.Image
            imgNode = Me.__BuildControlimgNode()
            __parser.AddParsedSubObject(imgNode)
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & vbCrLf & "<!-- ******************** SECTION E ******************** -->" & vbCrLf & "   "))
            Dim Metrics1 As nodal_display_metrics_ascx
            Metrics1 = Me.__BuildControlMetrics1()
            __parser.AddParsedSubObject(Metrics1)
            ' Closes the Metrics cell, its row and the outermost table.
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!-- *************************************************** -->" & vbCrLf & "</td>" & vbCrLf & vbCrLf & "</tr>" & vbCrLf & "</table> " & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf))
        End Sub

        ''' <summary>
        ''' The resource pointer must be set before __BuildControlTree runs, because the tree's
        ''' first literals are taken from that resource.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
        End Sub
    End Class
End Namespace

Namespace __ASP

    ''' <summary>
    ''' Creates the control with a plain constructor call. The private constructor stops instances
    ''' of this class from being made, so it is used only through its shared method.
    ''' </summary>
    Friend Class FastObjectFactory_app_web_nodaldisplayarea_ascx_9745d89f

        Private Sub New()
        End Sub

        Public Shared Function Create_ASP_main_controls_nodaldisplayarea_ascx() As Object
            Dim __o As Object
            __o = New Global.ASP.main_controls_nodaldisplayarea_ascx()
            Return __o
        End Function
    End Class
End Namespace
