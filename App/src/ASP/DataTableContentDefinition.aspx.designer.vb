Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class table_datatablecontentdefinition_aspx
    Inherits Global.Table_DataTableContentDefinition
    Implements System.Web.SessionState.IRequiresSessionState

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()> _
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Table/DataTableContentDefinition.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies(35) As String
            dependencies(0) = "~/Main Controls/navigationbar.ascx.vb"
            dependencies(1) = "~/Controls/Metrics.ascx"
            dependencies(2) = "~/Main Controls/NodalDisplayArea.ascx"
            dependencies(3) = "~/Nodal Display/MyData.ascx.vb"
            dependencies(4) = "~/Main Controls/header.ascx.vb"
            dependencies(5) = "~/Main Controls/DocumentArea.ascx.vb"
            dependencies(6) = "~/Controls/MyData.ascx.vb"
            dependencies(7) = "~/Controls/Documents.ascx"
            dependencies(8) = "~/Main Controls/footer.ascx"
            dependencies(9) = "~/Controls/Nodes.ascx.vb"
            dependencies(10) = "~/Nodal Display/MyData.ascx"
            dependencies(11) = "~/Main Controls/NodalDisplayArea.ascx.vb"
            dependencies(12) = "~/Table/DataTableContentDefinition.aspx.vb"
            dependencies(13) = "~/Controls/Documents.ascx.vb"
            dependencies(14) = "~/Nodal Display/Alerts.ascx"
            dependencies(15) = "~/Controls/favourites.ascx.vb"
            dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
            dependencies(17) = "~/Nodal Display/Documents.ascx.vb"
            dependencies(18) = "~/Nodal Display/Metrics.ascx"
            dependencies(19) = "~/Controls/Alerts.ascx.vb"
            dependencies(20) = "~/Controls/favourites.ascx"
            dependencies(21) = "~/Controls/Alerts.ascx"
            dependencies(22) = "~/Controls/MyData.ascx"
            dependencies(23) = "~/Main Controls/navigationbar.ascx"
            dependencies(24) = "~/Nodal Display/Nodes.ascx"
            dependencies(25) = "~/Table/DataTableContentDefinition.aspx"
            dependencies(26) = "~/Main Controls/DocumentArea.ascx"
            dependencies(27) = "~/Nodal Display/Metrics.ascx.vb"
            dependencies(28) = "~/Main Controls/header.ascx"
            dependencies(29) = "~/MasterPage/MasterPage.master.vb"
            dependencies(30) = "~/Nodal Display/Nodes.ascx.vb"
            dependencies(31) = "~/MasterPage/MasterPage.master"
            dependencies(32) = "~/Main Controls/footer.ascx.vb"
            dependencies(33) = "~/Controls/Nodes.ascx"
            dependencies(34) = "~/Controls/Metrics.ascx.vb"
            dependencies(35) = "~/Nodal Display/Documents.ascx"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    <DebuggerNonUserCode()> _
    Private Function __BuildControllblTableDescription() As Label
        Dim ctrl As New Label()
        Me.lblTableDescription = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblTableDescription"
        ctrl.Width = New Unit(100.0R, UnitType.Percentage)
        ctrl.Text = "Data Table Definiton - Data Content: " & ChrW(&HA0) & " <%=TableNo%>"
        ctrl.ForeColor = System.Drawing.Color.Black
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControllblError() As Label
        Dim ctrl As New Label()
        Me.lblError = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblError"
        ctrl.Text = ""
        ctrl.Visible = False
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control3() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        cell.ColSpan = 2
        CType(cell, IAttributeAccessor).SetAttribute("class", "BadMsg")
        cell.Align = "center"
        CType(cell, IAttributeAccessor).SetAttribute("style", "width: 572px")
        Dim label As Label = Me.__BuildControllblError()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(label)
        Return cell
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control2(ByVal __ctrl As HtmlTableCellCollection)
        Dim cell As HtmlTableCell = Me.__BuildControl__control3()
        __ctrl.Add(cell)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlBadMsgRow() As HtmlTableRow
        Dim ctrl As New HtmlTableRow()
        Me.BadMsgRow = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "BadMsgRow"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none;")
        Me.__BuildControl__control2(ctrl.Cells)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControllblMssgForGrid() As Label
        Dim ctrl As New Label()
        Me.lblMssgForGrid = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblMssgForGrid"
        ctrl.CssClass = "gText"
        ctrl.Text = "No Columns defninitions available for the table."
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "color:Gray;width:100%;")
        ctrl.Visible = False
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control5() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        cell.ColSpan = 2
        cell.Align = "center"
        CType(cell, IAttributeAccessor).SetAttribute("style", "width: 572px")
        Dim label As Label = Me.__BuildControllblMssgForGrid()
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(label)
        Return cell
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control4(ByVal __ctrl As HtmlTableCellCollection)
        Dim cell As HtmlTableCell = Me.__BuildControl__control5()
        __ctrl.Add(cell)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlBadMsgForGridRow() As HtmlTableRow
        Dim ctrl As New HtmlTableRow()
        Me.BadMsgForGridRow = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "BadMsgForGridRow"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none;")
        Me.__BuildControl__control4(ctrl.Cells)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlMMDataTable1() As ZenleVan.MMDataTable
        Dim ctrl As New ZenleVan.MMDataTable()
        Me.MMDataTable1 = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "MMDataTable1"
        ctrl.TableAlign = "Center"
        ctrl.HeaderAlign = "left"
        ctrl.ItemAlign = "left"
        ctrl.TDHeight = 7
        ctrl.TableWidth = 400
        ctrl.TableBorder = 1
        ctrl.StyleClassForHeader = "gGridColorHeader"
        ctrl.StyleClassForRows = "gText"
        ctrl.ClientScript = "javascript:GetRowId(this);"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControllblMssgForGrid1() As Label
        Dim ctrl As New Label()
        Me.lblMssgForGrid1 = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblMssgForGrid1"
        ctrl.CssClass = "gText"
        ctrl.Text = "No Columns defninitions available for the table."
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "color:Gray;width:100%;")
        ctrl.Visible = False
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltxtColumnName() As TextBox
        Dim ctrl As New TextBox()
        Me.txtColumnName = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtColumnName"
        ctrl.CssClass = "gTextField"
        ctrl.Width = New Unit(200.0R, UnitType.Pixel)
        CType(ctrl, IAttributeAccessor).SetAttribute("onChange", "setEntryLabel()")
        ctrl.MaxLength = 80
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpDataStore() As DropDownList
        Dim ctrl As New DropDownList()
        Me.drpDataStore = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpDataStore"
        ctrl.CssClass = "gDropDownList"
        CType(ctrl, IAttributeAccessor).SetAttribute("onChange", "disableMetaSpread()")
        ctrl.Width = New Unit(150.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltxtEntryLabel() As TextBox
        Dim ctrl As New TextBox()
        Me.txtEntryLabel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtEntryLabel"
        ctrl.CssClass = "gTextField"
        ctrl.Width = New Unit(200.0R, UnitType.Pixel)
        ctrl.MaxLength = 40
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpDataSource() As DropDownList
        Dim ctrl As New DropDownList()
        Me.drpDataSource = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpDataSource"
        ctrl.CssClass = "gDropDownList"
        ctrl.Width = New Unit(150.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlpnlColumnSettings() As Panel
        Dim ctrl As New Panel()
        Me.pnlColumnSettings = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "pnlColumnSettings"
        ctrl.GroupingText = "Column Settings:"
        ctrl.CssClass = "gNormalTextGroup"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "text-align:left; width:100%; border:1px;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 469, True))
        parser.AddParsedSubObject(Me.__BuildControltxtColumnName())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(469, 495, True))
        parser.AddParsedSubObject(Me.__BuildControldrpDataStore())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(964, 333, True))
        parser.AddParsedSubObject(Me.__BuildControltxtEntryLabel())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1297, 549, True))
        parser.AddParsedSubObject(Me.__BuildControldrpDataSource())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1846, 340, True))
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControllblMetaError() As Label
        Dim ctrl As New Label()
        Me.lblMetaError = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblMetaError"
        ctrl.Text = ""
        ctrl.Visible = False
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltxtMetaName() As TextBox
        Dim ctrl As New TextBox()
        Me.txtMetaName = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtMetaName"
        ctrl.CssClass = "gTextField"
        CType(ctrl, IAttributeAccessor).SetAttribute("onChange", "javascript:validateMetaname();checkUnqMeta();")
        ctrl.Width = New Unit(200.0R, UnitType.Pixel)
        ctrl.MaxLength = 80
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltxtMetaDesc() As TextBox
        Dim ctrl As New TextBox()
        Me.txtMetaDesc = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtMetaDesc"
        ctrl.Enabled = False
        ctrl.CssClass = "gTextField"
        ctrl.Width = New Unit(150.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltxtMetaGroup() As TextBox
        Dim ctrl As New TextBox()
        Me.txtMetaGroup = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtMetaGroup"
        ctrl.Enabled = False
        CType(ctrl, IAttributeAccessor).SetAttribute("onChange", "return validateMetaGroup()")
        ctrl.CssClass = "gTextField"
        ctrl.Width = New Unit(20.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control7() As ListItem
        Dim item As New ListItem()
        item.Text = "No meta flow"
        item.Value = "N"
        item.Selected = True
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control8() As ListItem
        Dim item As New ListItem()
        item.Text = "Upward flow"
        item.Value = "U"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control9() As ListItem
        Dim item As New ListItem()
        item.Text = "Downward flow"
        item.Value = "D"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control10() As ListItem
        Dim item As New ListItem()
        item.Text = "Unidirectional flow"
        item.Value = "B"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control6(ByVal __ctrl As ListItemCollection)
        __ctrl.Add(Me.__BuildControl__control7())
        __ctrl.Add(Me.__BuildControl__control8())
        __ctrl.Add(Me.__BuildControl__control9())
        __ctrl.Add(Me.__BuildControl__control10())
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpMetaSpread() As DropDownList
        Dim ctrl As New DropDownList()
        Me.drpMetaSpread = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpMetaSpread"
        ctrl.Enabled = False
        ctrl.CssClass = "gDropDownList"
        CType(ctrl, IAttributeAccessor).SetAttribute("onChange", "javascript:disableMetaUplink();")
        ctrl.Width = New Unit(110.0R, UnitType.Pixel)
        Me.__BuildControl__control6(ctrl.Items)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpUpLink() As DropDownList
        Dim ctrl As New DropDownList()
        Me.drpUpLink = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpUpLink"
        ctrl.Enabled = False
        ctrl.Width = New Unit(99.0R, UnitType.Pixel)
        CType(ctrl, IAttributeAccessor).SetAttribute("onChange", "disableMetaUplinkId()")
        ctrl.CssClass = "gDropDownList"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControllblID1() As Label
        Dim ctrl As New Label()
        Me.lblID1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblID1"
        ctrl.CssClass = "gBoldBlackText"
        ctrl.Text = "ID:"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpID1() As DropDownList
        Dim ctrl As New DropDownList()
        Me.drpID1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpID1"
        ctrl.Enabled = False
        ctrl.CssClass = "gDropDownList"
        ctrl.Width = New Unit(110.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpDownLink() As DropDownList
        Dim ctrl As New DropDownList()
        Me.drpDownLink = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpDownLink"
        ctrl.Enabled = False
        ctrl.Width = New Unit(99.0R, UnitType.Pixel)
        CType(ctrl, IAttributeAccessor).SetAttribute("onChange", "disableMetaDownlinkId()")
        ctrl.CssClass = "gDropDownList"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControllblID2() As Label
        Dim ctrl As New Label()
        Me.lblID2 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblID2"
        ctrl.CssClass = "gBoldBlackText"
        ctrl.Text = "ID:"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpID2() As DropDownList
        Dim ctrl As New DropDownList()
        Me.drpID2 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpID2"
        ctrl.Enabled = False
        ctrl.CssClass = "gDropDownList"
        ctrl.Width = New Unit(110.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control12() As ListItem
        Dim item As New ListItem()
        item.Text = "Stacked budget bar"
        item.Value = "1"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control13() As ListItem
        Dim item As New ListItem()
        item.Text = "Pie Chart"
        item.Value = "2"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control14() As ListItem
        Dim item As New ListItem()
        item.Text = "Bar Chart"
        item.Value = "3"
        item.Selected = True
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control15() As ListItem
        Dim item As New ListItem()
        item.Text = "Line Chart"
        item.Value = "4"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control16() As ListItem
        Dim item As New ListItem()
        item.Text = "Data Grid"
        item.Value = "5"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control11(ByVal __ctrl As ListItemCollection)
        __ctrl.Add(Me.__BuildControl__control12())
        __ctrl.Add(Me.__BuildControl__control13())
        __ctrl.Add(Me.__BuildControl__control14())
        __ctrl.Add(Me.__BuildControl__control15())
        __ctrl.Add(Me.__BuildControl__control16())
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpShowType() As DropDownList
        Dim ctrl As New DropDownList()
        Me.drpShowType = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpShowType"
        ctrl.Enabled = False
        ctrl.Width = New Unit(99.0R, UnitType.Pixel)
        ctrl.CssClass = "gDropDownList"
        Me.__BuildControl__control11(ctrl.Items)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlLabel1() As Label
        Dim ctrl As New Label()
        Me.Label1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Label1"
        ctrl.CssClass = "gBoldBlackText"
        ctrl.Text = "xAxis:"
        ctrl.Width = New Unit(42.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpID3() As DropDownList
        Dim ctrl As New DropDownList()
        Me.drpID3 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpID3"
        ctrl.Enabled = False
        ctrl.CssClass = "gDropDownList"
        ctrl.Width = New Unit(94.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlpnlMetaDataFlow() As Panel
        Dim ctrl As New Panel()
        Me.pnlMetaDataFlow = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "pnlMetaDataFlow"
        ctrl.GroupingText = "Meta Data Flow:"
        ctrl.CssClass = "gNormalTextGroup"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "text-align:left; width:100%; height:100%;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2186, 297, True))
        parser.AddParsedSubObject(Me.__BuildControllblMetaError())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2483, 512, True))
        parser.AddParsedSubObject(Me.__BuildControltxtMetaName())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2995, 521, True))
        parser.AddParsedSubObject(Me.__BuildControltxtMetaDesc())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3516, 795, True))
        parser.AddParsedSubObject(Me.__BuildControltxtMetaGroup())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4311, 482, True))
        parser.AddParsedSubObject(Me.__BuildControldrpMetaSpread())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4793, 420, True))
        parser.AddParsedSubObject(Me.__BuildControldrpUpLink())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                                   "))
        parser.AddParsedSubObject(Me.__BuildControllblID1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                                   "))
        parser.AddParsedSubObject(Me.__BuildControldrpID1())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5213, 661, True))
        parser.AddParsedSubObject(Me.__BuildControldrpDownLink())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                                 "))
        parser.AddParsedSubObject(Me.__BuildControllblID2())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                                 "))
        parser.AddParsedSubObject(Me.__BuildControldrpID2())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5874, 587, True))
        parser.AddParsedSubObject(Me.__BuildControldrpShowType())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                              "))
        parser.AddParsedSubObject(Me.__BuildControlLabel1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                              "))
        parser.AddParsedSubObject(Me.__BuildControldrpID3())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6461, 311, True))
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltxtMaxLength() As TextBox
        Dim ctrl As New TextBox()
        Me.txtMaxLength = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtMaxLength"
        ctrl.CssClass = "gTextField"
        ctrl.Width = New Unit(34.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control18() As ListItem
        Dim item As New ListItem()
        item.Text = "--Select--"
        item.Selected = True
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control19() As ListItem
        Dim item As New ListItem()
        item.Text = "DD/MM/YY"
        item.Value = "DD/MM/YY"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control20() As ListItem
        Dim item As New ListItem()
        item.Text = "DD/MM/YYYY"
        item.Value = "DD/MM/YYYY"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control21() As ListItem
        Dim item As New ListItem()
        item.Text = "MM/DD/YY"
        item.Value = "MM/DD/YY"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control22() As ListItem
        Dim item As New ListItem()
        item.Text = "MM/DD/YYYY"
        item.Value = "MM/DD/YYYY"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control23() As ListItem
        Dim item As New ListItem()
        item.Text = "HH:MM:SS"
        item.Value = "HH:MM:SS"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control24() As ListItem
        Dim item As New ListItem()
        item.Text = "HH:MM"
        item.Value = "HH:MM"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control25() As ListItem
        Dim item As New ListItem()
        item.Text = "DD MMM YY"
        item.Value = "DD MMM YY"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control26() As ListItem
        Dim item As New ListItem()
        item.Text = "DD MMM YYYY"
        item.Value = "DD MMM YYYY"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control27() As ListItem
        Dim item As New ListItem()
        item.Text = "MM DDD YY"
        item.Value = "MM DDD YY"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control28() As ListItem
        Dim item As New ListItem()
        item.Text = "MM DDD YYYY"
        item.Value = "MM DDD YYYY"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control29() As ListItem
        Dim item As New ListItem()
        item.Text = "#.00"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control30() As ListItem
        Dim item As New ListItem()
        item.Text = "#,###.00"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control31() As ListItem
        Dim item As New ListItem()
        item.Text = "#,###"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control32() As ListItem
        Dim item As New ListItem()
        item.Text = "Other"
        item.Value = "Other"
        Return item
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control17(ByVal __ctrl As ListItemCollection)
        __ctrl.Add(Me.__BuildControl__control18())
        __ctrl.Add(Me.__BuildControl__control19())
        __ctrl.Add(Me.__BuildControl__control20())
        __ctrl.Add(Me.__BuildControl__control21())
        __ctrl.Add(Me.__BuildControl__control22())
        __ctrl.Add(Me.__BuildControl__control23())
        __ctrl.Add(Me.__BuildControl__control24())
        __ctrl.Add(Me.__BuildControl__control25())
        __ctrl.Add(Me.__BuildControl__control26())
        __ctrl.Add(Me.__BuildControl__control27())
        __ctrl.Add(Me.__BuildControl__control28())
        __ctrl.Add(Me.__BuildControl__control29())
        __ctrl.Add(Me.__BuildControl__control30())
        __ctrl.Add(Me.__BuildControl__control31())
        __ctrl.Add(Me.__BuildControl__control32())
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpFormat() As DropDownList
        Dim ctrl As New DropDownList()
        Me.drpFormat = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpFormat"
        ctrl.CssClass = "gDropDownList"
        CType(ctrl, IAttributeAccessor).SetAttribute("onChange", "visibleTextbox()")
        ctrl.Width = New Unit(100.0R, UnitType.Pixel)
        Me.__BuildControl__control17(ctrl.Items)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltxtFormat() As TextBox
        Dim ctrl As New TextBox()
        Me.txtFormat = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtFormat"
        ctrl.MaxLength = 20
        ctrl.CssClass = "gTextField"
        ctrl.Width = New Unit(45.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltxtEntryList() As TextBox
        Dim ctrl As New TextBox()
        Me.txtEntryList = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtEntryList"
        ctrl.CssClass = "gTextField"
        ctrl.Width = New Unit(202.0R, UnitType.Pixel)
        CType(ctrl, IAttributeAccessor).SetAttribute("onChange", "checkEntrylist()")
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpValidTable() As DropDownList
        Dim ctrl As New DropDownList()
        Me.drpValidTable = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpValidTable"
        ctrl.CssClass = "gDropDownList"
        CType(ctrl, IAttributeAccessor).SetAttribute("onChange", "fillValidColumn()")
        ctrl.Width = New Unit(157.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpValidColumn() As DropDownList
        Dim ctrl As New DropDownList()
        Me.drpValidColumn = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpValidColumn"
        ctrl.CssClass = "gDropDownList"
        ctrl.Width = New Unit(157.0R, UnitType.Pixel)
        ctrl.Enabled = False
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlchkMandatory() As CheckBox
        Dim ctrl As New CheckBox()
        Me.chkMandatory = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "chkMandatory"
        ctrl.Checked = True
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlpnlValidationSettings() As Panel
        Dim ctrl As New Panel()
        Me.pnlValidationSettings = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "pnlValidationSettings"
        ctrl.GroupingText = "Validation Settings:"
        ctrl.CssClass = "gNormalTextGroup"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "text-align:left; width:100%; height:100%;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6772, 474, True))
        parser.AddParsedSubObject(Me.__BuildControltxtMaxLength())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(7246, 369, True))
        parser.AddParsedSubObject(Me.__BuildControldrpFormat())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                            "))
        parser.AddParsedSubObject(Me.__BuildControltxtFormat())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(7615, 578, True))
        parser.AddParsedSubObject(Me.__BuildControltxtEntryList())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(8193, 328, True))
        parser.AddParsedSubObject(Me.__BuildControldrpValidTable())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(8521, 536, True))
        parser.AddParsedSubObject(Me.__BuildControldrpValidColumn())
        parser.AddParsedSubObject(New LiteralControl("<input type=""button"" value=""Display Columns"" onclick=""LanmetecValue('drpValidTable') && LanmetecPopup('Table/TableLayoutDefinition.aspx?VTabNo=' + LanmetecValue('drpValidTable'), 'ValidDisplay', 500, 400);"" />"))
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(9057, 1322, True))
        parser.AddParsedSubObject(Me.__BuildControlchkMandatory())
        parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                                    </tr>" & vbCrLf & "                            </table>" & vbCrLf & "                            "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControldrpCalculation() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        Me.drpCalculation = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ctrl.ID = "drpCalculation"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:150px;")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "gTextField")
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlequation() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.equation = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "equation"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlchkDataFilter() As CheckBox
        Dim ctrl As New CheckBox()
        Me.chkDataFilter = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "chkDataFilter"
        ctrl.Checked = True
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlchkShowSummary() As CheckBox
        Dim ctrl As New CheckBox()
        Me.chkShowSummary = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "chkShowSummary"
        ctrl.Checked = True
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlpnlcalculation() As Panel
        Dim ctrl As New Panel()
        Me.pnlcalculation = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "pnlcalculation"
        ctrl.GroupingText = "Validation Settings:"
        ctrl.CssClass = "gNormalTextGroup"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "text-align:left; width:100%; height:100%;")
        Dim calculationInput As HtmlInputText = Me.__BuildControldrpCalculation()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(calculationInput)
        parser.AddParsedSubObject(Me.__BuildControlequation())
        parser.AddParsedSubObject(Me.__BuildControlchkDataFilter())
        parser.AddParsedSubObject(Me.__BuildControlchkShowSummary())
        ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__Renderpnlcalculation))
        Return ctrl
    End Function

    Private Sub __Renderpnlcalculation(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        Me.WriteUTF8ResourceString(__w, 10379, 373, True)
        parameterContainer.Controls(0).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 10752, 433, True)
        __w.Write("<input type=""button"" value=""Parse"" onclick=""javascript:CalculationDef('parse','" & CStr(TableNo) & "');"" />")
        Me.WriteUTF8ResourceString(__w, 11185, 474, True)
        __w.Write("<input type=""button"" value=""Wizard"" onclick=""javascript:CalculationDef('wizard','" & CStr(TableNo) & "');"" title=""Calculation Wizard"" />" & vbCrLf & "                                   ")
        parameterContainer.Controls(1).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 11659, 693, True)
        parameterContainer.Controls(2).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 12352, 266, True)
        parameterContainer.Controls(3).RenderControl(__w)
        __w.Write("</td>" & vbCrLf & "                                </tr>" & vbCrLf & "                            </table>" & vbCrLf & "                        ")
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlButton1() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        Me.Button1 = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "Button1"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ctrl.Name = "btnPropertiesSave"
        ctrl.Value = "Add"
        CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "Addnewrow();")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlButton2() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        Me.Button2 = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "Button2"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
        ctrl.Value = "New"
        CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "return EmptyFormValues();")
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlbtnDisplayLayout() As Button
        Dim ctrl As New Button()
        Me.btnDisplayLayout = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnDisplayLayout"
        ctrl.CssClass = "gButton"
        ctrl.Text = "Display Layout"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlbtnSave() As Button
        Dim ctrl As New Button()
        Me.btnSave = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnSave"
        ctrl.CssClass = "gButton"
        ctrl.Text = "Save"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlhdnTableNo() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnTableNo = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnTableNo"
        ctrl.Name = "hdnTableNo"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlhdnSelectedRow() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnSelectedRow = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnSelectedRow"
        ctrl.Name = "hdnSelectedRow"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlhdnRowid() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnRowid = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnRowid"
        ctrl.Name = "hdnRowid"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlhdnParam() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnParam = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnParam"
        ctrl.Name = "hdnParam"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlhdnSelect() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnSelect = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnSelect"
        ctrl.Name = "hdnSelect"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlhdnConnectType() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnConnectType = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnConnectType"
        ctrl.Name = "hdnConnectType"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlhdnExistcol() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnExistcol = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnExistcol"
        ctrl.Name = "hdnExistcol"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlhdnMetaName() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnMetaName = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnMetaName"
        ctrl.Name = "hdnMetaName"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlhdnMetaDesc() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnMetaDesc = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnMetaDesc"
        ctrl.Name = "hdnMetaDesc"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlhdnValidColumn() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnValidColumn = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnValidColumn"
        ctrl.Name = "hdnValidColumn"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlContentID(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(12618, 43268, True))
        parser.AddParsedSubObject(Me.__BuildControllblTableDescription())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(55886, 496, True))
        parser.AddParsedSubObject(Me.__BuildControlBadMsgRow())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                   "))
        parser.AddParsedSubObject(Me.__BuildControlBadMsgForGridRow())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(56382, 382, True))
        parser.AddParsedSubObject(Me.__BuildControlMMDataTable1())
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "                              "))
        parser.AddParsedSubObject(Me.__BuildControllblMssgForGrid1())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(56764, 1031, True))
        parser.AddParsedSubObject(Me.__BuildControlpnlColumnSettings())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(57795, 415, True))
        parser.AddParsedSubObject(Me.__BuildControlpnlMetaDataFlow())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(58210, 296, True))
        parser.AddParsedSubObject(Me.__BuildControlpnlValidationSettings())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </td>" & vbCrLf & "                    </tr>" & vbCrLf & "                    <tr>" & vbCrLf & "                        <td colspan=""2"" style=""vertical-align:top"">" & vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlpnlcalculation())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </td>" & vbCrLf & "                  </tr>" & vbCrLf & "                  <tr><td align=""center"">" & vbCrLf & "                  "))
        parser.AddParsedSubObject(Me.__BuildControlButton1())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(58506, 539, True))
        parser.AddParsedSubObject(Me.__BuildControlButton2())
        parser.AddParsedSubObject(New LiteralControl(" <input type=""button"" id=""btnRemove"" class=""gButton"" value=""Remove"" onclick=""Removerow();"" />"))
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(59045, 321, True))
        parser.AddParsedSubObject(Me.__BuildControlbtnDisplayLayout())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
        parser.AddParsedSubObject(Me.__BuildControlbtnSave())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </td>" & vbCrLf & "                    </tr> " & vbCrLf & "                     " & vbCrLf & "    </table> <!-- Closing the outer table -->   " & vbCrLf & "    " & vbCrLf & "    "))
        parser.AddParsedSubObject(Me.__BuildControlhdnTableNo())
        parser.AddParsedSubObject(New LiteralControl("   " & vbCrLf & "    "))
        parser.AddParsedSubObject(Me.__BuildControlhdnSelectedRow())
        parser.AddParsedSubObject(New LiteralControl("        " & vbCrLf & "     "))
        parser.AddParsedSubObject(Me.__BuildControlhdnRowid())
        parser.AddParsedSubObject(New LiteralControl("   " & vbCrLf & "     "))
        parser.AddParsedSubObject(Me.__BuildControlhdnParam())
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "     "))
        parser.AddParsedSubObject(Me.__BuildControlhdnSelect())
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "      "))
        parser.AddParsedSubObject(Me.__BuildControlhdnConnectType())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     "))
        parser.AddParsedSubObject(Me.__BuildControlhdnExistcol())
        parser.AddParsedSubObject(New LiteralControl("            " & vbCrLf & "     "))
        parser.AddParsedSubObject(Me.__BuildControlhdnMetaName())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     "))
        parser.AddParsedSubObject(Me.__BuildControlhdnMetaDesc())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "      "))
        parser.AddParsedSubObject(Me.__BuildControlhdnValidColumn())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     <script type=""text/javascript"" language=""javascript"">" & vbCrLf & "      document.getElementById(""ctl00_ContentPlaceHolder1_txtFormat"").style.visibility='hidden';" & vbCrLf & "      LoadDataSource()" & vbCrLf & "     </script>" & vbCrLf & "      "))
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As table_datatablecontentdefinition_aspx)
        __ctrl.MasterPageFile = "../MasterPage/MasterPage.master"
        __ctrl.EnableEventValidation = False
        Me.InitializeCulture()
        Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContentID)))
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
    End Sub

    <DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return -148022704
    End Function

    <DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
