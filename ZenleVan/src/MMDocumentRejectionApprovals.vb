' Builds an inner DataGrid with eight template columns, running from a comment number through
' accept/reject notes to a delete column. It binds the grid to the DataTable stored in DataSource
' and adds it to this control's Controls. Five of the column templates receive GridModeType when
' they are constructed, so the mode must be set before the grid is built. DataBind triggers the
' build explicitly, and Items then exposes the grid's generated rows. The comment-number template
' at the end shows the per-row pattern: each row gets its own disabled TextBox, filled from the
' row's NUMBER field during data binding.
Imports System
Imports System.Data
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

<ToolboxData("<{0}:MMDocumentRejectionApprovalGrid runat=server></{0}:MMDocumentRejectionApprovalGrid>")> _
Public Class MMDocumentRejectionApprovalGrid : Inherits CompositeControl

#Region "Properties"
    'Datasource.
#Region "Datasource.."
    ''' <summary>
    ''' The single DataGrid, created with the control and reused. CreateChildControls clears and
    ''' rebuilds its columns and rows each time it runs.
    ''' </summary>
    Dim dg As New DataGrid()
    <Description("DataSource To Bound"), Bindable(True), Category("Behavior"), DefaultValue("NULL")> _
    Public Property DataSource() As DataTable
        Get
            ' The table lives in ViewState, so it persists across postbacks. The getter returns
            ' Nothing when none has been stored.
            Dim dtData As DataTable = CType(ViewState("DataSource"), DataTable)
            If (dtData Is Nothing) Then
                Return Nothing
            Else
                Return dtData
            End If
        End Get
        Set(ByVal Value As DataTable)
            ViewState("DataSource") = Value
        End Set
    End Property

#End Region

    <DefaultValue("NULL"), Description("DataSource To Bound"), Category("Behavior"), Bindable(True)> _
    Public Property UserDataSource() As DataTable
        Get
            ' A second DataTable, kept in ViewState under its own key. The grid built below binds
            ' only DataSource.
            Dim dtData As DataTable = CType(ViewState("UserDataSource"), DataTable)
            If (dtData Is Nothing) Then
                Return Nothing
            Else
                Return dtData
            End If
        End Get
        Set(ByVal Value As DataTable)
            ViewState("UserDataSource") = Value
        End Set
    End Property

    'NavigateURLForStatus
    <Bindable(True), Category("Behavior"), Description("NavigateURL for the Status"), DefaultValue("")> _
     Public Property NavigateURLForStatus() As String
        Get
            ' A string kept in ViewState. Returns Nothing when unset.
            Dim strValue As String = CStr(ViewState("NavigateURLForStatus"))
            If (strValue Is Nothing) Then
                Return Nothing
            Else
                Return strValue
            End If

        End Get
        Set(ByVal Value As String)
            ViewState("NavigateURLForStatus") = Value
        End Set
    End Property

    'GridMode
    <Description("Select Grid Mode Type"), Bindable(True), DefaultValue(""), Category("Behavior")> _
    Public Property GridModeType() As String
        Get
            ' Passed into five of the column templates when the grid is built, so a change takes
            ' effect only on the next CreateChildControls. Returns Nothing when unset.
            Dim strValue As String = CStr(ViewState("GridModeType"))
            If (strValue Is Nothing) Then
                Return Nothing
            Else
                Return strValue
            End If
        End Get

        Set(ByVal Value As String)
            ViewState("GridModeType") = Value
        End Set
    End Property

    'GridReadOnly
    <Description("Enable / Disable DataGrid"), Category("Behavior"), Bindable(True), DefaultValue(True)> _
    Public Property GridReadOnly() As Boolean
        Get
            ' CBool of a missing ViewState entry is False, so an unset value reads False even
            ' though DefaultValue says True.
            Return CBool(ViewState("GridReadOnly"))
        End Get
        Set(ByVal Value As Boolean)
            ViewState("GridReadOnly") = Value

        End Set
    End Property

#Region "Data Grid To Show The items "
    'DataGrid
    <Bindable(True), Description("DataSource To Bound"), Category("Behavior"), DefaultValue("NULL")> _
       Public ReadOnly Property Items() As DataGridItemCollection
        Get
            ' Hands out the inner grid's item collection, which holds the rows created by its
            ' latest binding.
            Dim dgItems As DataGridItemCollection = dg.Items
            If (dgItems Is Nothing) Then
                Return Nothing
            End If
            Return dgItems
        End Get

    End Property
#End Region


#End Region

#Region "DataBind"
    Public Overrides Sub DataBind()
        ' Builds the columns and binds the inner grid before the base DataBind runs for this
        ' control.
        CreateChildControls()
        MyBase.DataBind()
    End Sub
#End Region

#Region "Creating Child controls"
    Protected Overrides Sub CreateChildControls()

        ' Without a DataSource, nothing is built or added to Controls.
        If (Me.DataSource Is Nothing) Then

        Else
            ' Clearing rows and columns first lets this run more than once without stacking
            ' duplicate columns.
            dg.Controls.Clear()
            ' Columns come only from the templates below, never from the DataTable's schema.
            dg.AutoGenerateColumns = False
            dg.Columns.Clear()

            'Property set For DataGrid
            dg.HeaderStyle.CssClass = "gGridColorHeader"
            dg.BorderStyle = BorderStyle.Solid
            dg.BorderColor = Color.Black
            dg.HorizontalAlign = HorizontalAlign.Center
            ' The grid stretches to its container. The fixed pixel item widths of the eight
            ' columns below add up to 1108 px.
            dg.Width = Unit.Percentage(100)
            dg.HeaderStyle.Width = Unit.Percentage(100)

            ' One template instance per column. The DataGrid calls each template's InstantiateIn
            ' once per item row, so every row gets its own controls.
            Dim txtCNo As New MMDocRejectionApprovalGridTemplate_For_CommentNo()
            ' GridModeType is read at this point, so it must already be set.
            Dim ddlPTS As New MMDocRejectionApprovalGridTemplate_For_PageTaskSection(GridModeType)
            Dim ddlT As New MMDocRejectionApprovalGridTemplate_For_Type(GridModeType)
            Dim txtRC As New MMDocRejectionApprovalGridTemplate_For_ReviewComment(GridModeType)
            Dim ddlS As New MMDocRejectionApprovalGridTemplate_For_Status(GridModeType)
            Dim ddlRB As New MMDocRejectionApprovalGridTemplate_For_ResponseBy()
            Dim ddlARN As New MMDocRejectionApprovalGridTemplate_For_AcceptRejectNotes(GridModeType)
            Dim chkD As New MMDocRejectionApprovalGridTemplate_For_DeleteCol()

            'Comment NumberTemp 
            Dim HeaderTemplateForCNo As New TemplateColumn

            HeaderTemplateForCNo.ItemTemplate = txtCNo
            HeaderTemplateForCNo.HeaderText = "Number"
            HeaderTemplateForCNo.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            HeaderTemplateForCNo.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            ' Every column except the last fixes item height at 50 px.
            HeaderTemplateForCNo.ItemStyle.Height = Unit.Pixel(50)
            HeaderTemplateForCNo.HeaderStyle.Width = Unit.Pixel(130)
            HeaderTemplateForCNo.ItemStyle.Width = Unit.Pixel(130)
            HeaderTemplateForCNo.ItemStyle.VerticalAlign = VerticalAlign.Top

            ' Columns are added in display order, and that order sets each cell's index within an
            ' item.
            dg.Columns.Add(HeaderTemplateForCNo)

            'Page/Task/Section
            Dim HeaderTemplateForPTS As New TemplateColumn

            HeaderTemplateForPTS.ItemTemplate = ddlPTS

            HeaderTemplateForPTS.HeaderText = "Page/Task/Section"
            HeaderTemplateForPTS.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            HeaderTemplateForPTS.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            HeaderTemplateForPTS.ItemStyle.Height = Unit.Pixel(50)
            HeaderTemplateForPTS.ItemStyle.Width = Unit.Pixel(95)
            HeaderTemplateForPTS.HeaderStyle.Width = Unit.Pixel(95)
            HeaderTemplateForPTS.ItemStyle.VerticalAlign = VerticalAlign.Top
            dg.Columns.Add(HeaderTemplateForPTS)

            'Type
            Dim HeaderTemplateForT As New TemplateColumn

            HeaderTemplateForT.ItemTemplate = ddlT
            HeaderTemplateForT.HeaderText = "Type"
            HeaderTemplateForT.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            HeaderTemplateForT.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            HeaderTemplateForT.ItemStyle.Height = Unit.Pixel(50)
            HeaderTemplateForT.ItemStyle.Width = Unit.Pixel(140)
            HeaderTemplateForT.HeaderStyle.Width = Unit.Pixel(140)
            HeaderTemplateForT.ItemStyle.VerticalAlign = VerticalAlign.Top

            dg.Columns.Add(HeaderTemplateForT)

            'Review Comment
            Dim HeaderTemplateForRC As New TemplateColumn

            HeaderTemplateForRC.ItemTemplate = txtRC


            HeaderTemplateForRC.HeaderText = "Review Comment"
            HeaderTemplateForRC.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            HeaderTemplateForRC.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            HeaderTemplateForRC.ItemStyle.Height = Unit.Pixel(50)
            HeaderTemplateForRC.ItemStyle.Width = Unit.Pixel(203)
            HeaderTemplateForRC.HeaderStyle.Width = Unit.Pixel(203)
            HeaderTemplateForRC.ItemStyle.VerticalAlign = VerticalAlign.Top

            dg.Columns.Add(HeaderTemplateForRC)

            'Status
            Dim HeaderTemplateForS As New TemplateColumn

            HeaderTemplateForS.ItemTemplate = ddlS

            HeaderTemplateForS.HeaderText = "Status"
            HeaderTemplateForS.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            HeaderTemplateForS.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            HeaderTemplateForS.ItemStyle.Height = Unit.Pixel(50)
            HeaderTemplateForS.ItemStyle.Width = Unit.Pixel(120)
            HeaderTemplateForS.HeaderStyle.Width = Unit.Pixel(120)
            HeaderTemplateForS.ItemStyle.VerticalAlign = VerticalAlign.Top

            dg.Columns.Add(HeaderTemplateForS)

            'Response By
            Dim HeaderTemplateForRB As New TemplateColumn

            HeaderTemplateForRB.ItemTemplate = ddlRB

            HeaderTemplateForRB.HeaderText = "Response By"
            HeaderTemplateForRB.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            HeaderTemplateForRB.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            HeaderTemplateForRB.ItemStyle.Height = Unit.Pixel(50)
            HeaderTemplateForRB.ItemStyle.Width = Unit.Pixel(130)
            HeaderTemplateForRB.HeaderStyle.Width = Unit.Pixel(130)
            HeaderTemplateForRB.ItemStyle.VerticalAlign = VerticalAlign.Top

            dg.Columns.Add(HeaderTemplateForRB)

            'Accept/Reject Notes
            Dim HeaderTemplateForARN As New TemplateColumn

            HeaderTemplateForARN.ItemTemplate = ddlARN

            HeaderTemplateForARN.HeaderText = "Accept/Reject Notes"
            HeaderTemplateForARN.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            HeaderTemplateForARN.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            HeaderTemplateForARN.ItemStyle.Height = Unit.Pixel(50)
            HeaderTemplateForARN.ItemStyle.Width = Unit.Pixel(180)
            HeaderTemplateForARN.HeaderStyle.Width = Unit.Pixel(180)
            HeaderTemplateForARN.ItemStyle.VerticalAlign = VerticalAlign.Top

            dg.Columns.Add(HeaderTemplateForARN)

            'Delete
            Dim HeaderTemplateForD As New TemplateColumn

            HeaderTemplateForD.ItemTemplate = chkD

            HeaderTemplateForD.HeaderText = "Delete?"
            HeaderTemplateForD.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            HeaderTemplateForD.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            ' The delete column sets only an item width, leaving header width and item height to
            ' the browser.
            HeaderTemplateForD.ItemStyle.Width = Unit.Pixel(110)
            HeaderTemplateForD.ItemStyle.VerticalAlign = VerticalAlign.Top

            dg.Columns.Add(HeaderTemplateForD)

            ' Binding happens inside CreateChildControls, so each build recreates the rows from
            ' the stored table.
            dg.DataSource = Me.DataSource
            dg.DataBind()
            ' The grid is added to Controls only after it has been bound.
            Controls.Add(dg)
        End If
    End Sub
#End Region

End Class

''' <summary>
''' Template for the Number column. It creates a disabled, bordered TextBox in each cell and fills
''' it from the row's NUMBER field when that row is data-bound.
''' </summary>
Public Class MMDocRejectionApprovalGridTemplate_For_CommentNo
    Implements ITemplate

    ''' <summary>
    ''' Holds only the last TextBox created, because every InstantiateIn call replaces it. The
    ''' binding handler therefore works from Sender rather than this field.
    ''' </summary>
    Dim txtCommentNo As TextBox

    Public Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
        txtCommentNo = New TextBox
        ' The same ID in every row is allowed because each DataGridItem is a naming container,
        ' which keeps the rendered IDs distinct.
        txtCommentNo.ID = "txtCommentNo"

        'Event
        AddHandler txtCommentNo.DataBinding, AddressOf BindCommentNoColumnData

        ' Disabled, so the number is shown but cannot be edited, and browsers leave disabled
        ' inputs out of a postback.
        txtCommentNo.Enabled = False
        txtCommentNo.BorderStyle = BorderStyle.Solid
        txtCommentNo.CssClass = "gTextField"

        ' The container is the grid cell, so adding the box here places it in that row.
        container.Controls.Add(txtCommentNo)
    End Sub

    ''' <summary>
    ''' Runs when the row's binding reaches this TextBox, by which time the item's DataItem has been
    ''' set.
    ''' </summary>
    Public Sub BindCommentNoColumnData(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim txtVal As TextBox = CType(Sender, TextBox)
        ' The box's naming container is the DataGridItem, whose DataItem is the row being bound.
        Dim DataContainer As DataGridItem = CType(txtVal.NamingContainer, DataGridItem)
        ' DataBinder.Eval looks up the NUMBER field by name on that row.
        txtVal.Text = CStr(DataBinder.Eval(DataContainer.DataItem, "NUMBER"))
    End Sub
End Class
