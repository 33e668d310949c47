' Builds the alert-type user control's content at runtime by filling the lblNoNodes, AlertType,
' NewNodeBtn and Label1 members inherited from Controls_AlertDisplay with configured controls.
' FrameworkInitialize points the control at a string resource that is read once per type.
' __BuildControlTree then adds children in render order, interleaving server controls with HTML
' from inline literals or from slices of that resource. __BuildControlAlertType assembles the
' DataGrid's styles and columns through small helper methods, and the Actions column repeats one
' resource slice in every row.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class controls_alerttype_ascx
        Inherits Global.Controls_AlertDisplay

        ''' <summary>
        ''' Shared across all instances, so only the first constructed instance reads the string
        ''' resource; later instances reuse the cached object.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Controls/AlertType.ascx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False turns off name-based event wiring; Page_Load in the base class still
        ''' runs because it is attached with Handles Me.Load.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControllblNoNodes() As Label
            Dim label As New Label()
            Me.lblNoNodes = label
            ' The skin is applied before ID and Text are set, so these explicit values override
            ' any matching skin properties.
            label.ApplyStyleSheetSkin(Me.Page)
            label.ID = "lblNoNodes"
            label.Text = "There are no action items to display"
            ' Starts hidden, so the message renders nothing unless code turns it on.
            label.Visible = False
            Return label
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "gGridHeader"
            __ctrl.HorizontalAlign = HorizontalAlign.Center
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control3(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "gGridText"
            __ctrl.HorizontalAlign = HorizontalAlign.Center
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As BoundColumn
            Dim column As New BoundColumn()
            column.DataField = "ALERT_DESC_VERSION"
            ' Empty header text leaves this column's header cell blank; the header row itself
            ' still renders with the gGridHeader style.
            column.HeaderText = ""
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As BoundColumn
            Dim column As New BoundColumn()
            column.DataField = "ALERT_CREATE_DATE"
            column.HeaderText = ""
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control8(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            ' Runs once per data row when the item template is instantiated, so every Actions cell
            ' receives its own copy of resource characters 0 through 481.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 482, True))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As TemplateColumn
            Dim column As New TemplateColumn()
            column.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control8))
            column.HeaderText = "Actions"
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control4(ByVal __ctrl As DataGridColumnCollection)
            ' Columns render in the order added: description, creation date, then Actions.
            Dim descColumn As BoundColumn = __BuildControl__control5()
            __ctrl.Add(descColumn)
            Dim dateColumn As BoundColumn = __BuildControl__control6()
            __ctrl.Add(dateColumn)
            Dim actionsColumn As TemplateColumn = __BuildControl__control7()
            __ctrl.Add(actionsColumn)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlAlertType() As DataGrid
            Dim grid As New DataGrid()
            Me.AlertType = grid
            grid.ApplyStyleSheetSkin(Me.Page)
            grid.ID = "AlertType"
            ' With auto-generation off, only the three declared columns appear, whatever other
            ' fields the bound data carries.
            grid.AutoGenerateColumns = False
            grid.Width = New Unit(100.0R, UnitType.Percentage)
            grid.GridLines = GridLines.None
            __BuildControl__control2(grid.HeaderStyle)
            __BuildControl__control3(grid.ItemStyle)
            __BuildControl__control4(grid.Columns)
            Return grid
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlNewNodeBtn() As Button
            Dim btn As New Button()
            Me.NewNodeBtn = btn
            btn.ApplyStyleSheetSkin(Me.Page)
            btn.ID = "NewNodeBtn"
            btn.Text = "New"
            btn.CssClass = "gButton"
            Return btn
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlLabel1() As Label
            Dim label As New Label()
            Me.Label1 = label
            label.ApplyStyleSheetSkin(Me.Page)
            label.ID = "Label1"
            label.Text = "Label"
            label.Width = New Unit(150.0R, UnitType.Pixel)
            Return label
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As controls_alerttype_ascx)
            Dim noNodesLabel As Label
            Dim grid As DataGrid
            Dim newButton As Button
            Dim label As Label
            Dim parser As IParserAccessor = __ctrl
            ' This slice starts at offset 482 and spans 1550 characters, ending at 2031, so the
            ' later slice at offset 2032 continues directly after it in the resource.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(482, 1550, True))
            noNodesLabel = __BuildControllblNoNodes()
            parser.AddParsedSubObject(noNodesLabel)
            ' Closes the table cell holding lblNoNodes and opens the next row's cell that holds
            ' the grid; this markup must stay balanced with the resource slices around it.
            parser.AddParsedSubObject(New LiteralControl("</td>  " & vbCrLf & " </tr>" & vbCrLf & " <tr>" & vbCrLf & " <td style="" background-image:url(images/IPmLeftBg.gif)""></td>" & vbCrLf & "    <td class=""gNormalText"" style=""width:100%"">"))
            grid = __BuildControlAlertType()
            parser.AddParsedSubObject(grid)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2032, 425, True))
            newButton = __BuildControlNewNodeBtn()
            parser.AddParsedSubObject(newButton)
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                                      <td style=""width: 67%"" align=""left"" >&nbsp;</td>" & vbCrLf & "                                      <td style=""width: 19%"">&nbsp;</td>" & vbCrLf & " </tr>" & vbCrLf & "</table>" & vbCrLf & "    "))
            label = __BuildControlLabel1()
            parser.AddParsedSubObject(label)
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "</tr>" & vbCrLf & "</table>"))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The pointer must be set before the tree is built, because every
            ' CreateResourceBasedLiteralControl call reads its slice through it.
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
        End Sub
    End Class
End Namespace
