' Wraps a DataGrid in a composite control for editing access grants. Each row offers user and
' department dropdowns, grant level and flow dropdowns, a read-only name box, a Grant Set column
' and a delete checkbox. The row data, user list and department list live in ViewState and must be
' set before DataBind, because CreateChildControls reads all three while it builds the columns.
' The row table must carry the User_Code, User_Name, Grant_Level and Grant_Down fields that the
' column templates evaluate.
Imports System.web
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports system.drawing

Imports MM_CommonFunctions
<ToolboxData("<{0}:MMGrantGrid runat=server></{0}:MMGrantGrid>")> _
Public Class MMGrantGrid
    Inherits CompositeControl

#Region "Public Field"

    ''' <summary>
    ''' One grid instance lasts as long as the control; its columns and controls are cleared and
    ''' rebuilt on each build.
    ''' </summary>
    Protected Dg As New System.Web.UI.WebControls.DataGrid

#End Region

#Region "Public Properties"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Property Name:	DataSource. To set Grant Datasource
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Bindable(True), _
    System.ComponentModel.Category("Behavior"), _
    System.ComponentModel.DefaultValue("NULL"), _
    System.ComponentModel.Description("DataSource To Bound grid")> _
    Public Property DataSource() As DataTable
        Get
            ' Kept in ViewState so the table survives postbacks. It is Nothing until set, and
            ' CreateChildControls then builds no grid.
            Dim o As DataTable = CType(ViewState("DataSource"), DataTable)
            If o Is Nothing Then
                Return Nothing
            Else
                Return o
            End If
        End Get

        Set(ByVal Value As DataTable)
            ' Setting the table does not rebuild the grid; DataBind must be called afterwards.
            ViewState("DataSource") = Value
        End Set
    End Property
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Property Name:	UserDataSource-= Used To get User list
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Bindable(True), _
     System.ComponentModel.Category("Behavior"), _
     System.ComponentModel.DefaultValue("NULL"), _
     System.ComponentModel.Description("DataSource To Bound Users")> _
    Public Property UserDataSource() As DataTable
        Get
            ' Read once per build and passed to the user column's template, which binds every
            ' row's dropdown to it.
            Dim o As DataTable = CType(ViewState("UserDataSource"), DataTable)
            If o Is Nothing Then
                Return Nothing
            Else
                Return o
            End If
        End Get

        Set(ByVal Value As DataTable)
            ViewState("UserDataSource") = Value
        End Set
    End Property
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Property Name:	DepttDataSource. USed To get Department List
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Bindable(True), _
     System.ComponentModel.Category("Behavior"), _
     System.ComponentModel.DefaultValue("NULL"), _
     System.ComponentModel.Description("DataSource To Bound Department")> _
    Public Property DepttDataSource() As DataTable
        Get
            ' Passed the same way to the department column's template when the grid is built.
            Dim o As DataTable = CType(ViewState("DepttDataSource"), DataTable)
            If o Is Nothing Then
                Return Nothing
            Else
                Return o
            End If
        End Get

        Set(ByVal Value As DataTable)
            ViewState("DepttDataSource") = Value
        End Set
    End Property
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Property Name:	Items
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Bindable(True), _
     System.ComponentModel.Category("Behavior"), _
     System.ComponentModel.DefaultValue("NULL"), _
     System.ComponentModel.Description("DataSource To Bound")> _
    Public ReadOnly Property Items() As DataGridItemCollection
        Get

            ' Exposes the rows made by the grid's last bind, so a page can reach each row's
            ' controls by their IDs, such as ddlusercode.
            Dim o As DataGridItemCollection = Dg.Items

            If o Is Nothing Then
                Return Nothing
            Else
                Return o
            End If
        End Get
    End Property
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Property Name:	DrpUserWidth. USED TO set ddlusercode dropdown's width coz when this control is being used with other window so Width varies.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Bindable(True), _
     System.ComponentModel.Category("Behavior"), _
     System.ComponentModel.DefaultValue(100), _
     System.ComponentModel.Description("set ddlusercode dropdown width")> _
    Public Property DrpUserWidth() As Integer
        Get
            ' Reads 0 until set, since converting a missing ViewState entry to Integer gives 0.
            Return CType(ViewState("DrpUserWidth"), Integer)
        End Get

        Set(ByVal Value As Integer)
            ViewState("DrpUserWidth") = Value
        End Set
    End Property

#End Region

#Region "Functions"

    ''' <summary>
    ''' Builds the grid explicitly before the base binding, so the columns and rows exist as soon as
    ''' a page calls DataBind, rather than when child controls are first requested.
    ''' </summary>
    Public Overrides Sub DataBind()
        CreateChildControls()
        MyBase.DataBind()
    End Sub

    Protected Overrides Sub CreateChildControls()


        ' With no DataSource nothing is built and the grid is never added, so no grid renders.
        If (Not Me.DataSource Is Nothing) Then

            ' Clearing the controls and columns first lets DataBind run again without stacking
            ' duplicate columns.
            Me.Dg.Controls.Clear()
            ' Only the template columns added below appear; the table's own columns are not turned
            ' into grid columns.
            Me.Dg.AutoGenerateColumns = False
            Me.Dg.Columns.Clear()

            Me.Dg.HeaderStyle.CssClass = "gGridColorHeader"
            Me.Dg.BorderStyle = BorderStyle.Solid
            Me.Dg.BorderColor = Color.Black
            Me.Dg.HorizontalAlign = HorizontalAlign.Center
            Me.Dg.Width = Unit.Percentage(100)

            ' The grid instantiates each column's template once per data row, so one template
            ' object produces the controls of every row. The user and department tables are read
            ' from ViewState at this point.
            Dim Col1 As TemplateColumn = New TemplateColumn
            Dim Col2 As TemplateColumn = New TemplateColumn
            Dim Col3 As TemplateColumn = New TemplateColumn
            Dim Col4 As TemplateColumn = New TemplateColumn
            Dim Col5 As TemplateColumn = New TemplateColumn
            Dim Col6 As TemplateColumn = New TemplateColumn
            Dim Col7 As TemplateColumn = New TemplateColumn
            'Bound the First Column and add it to the Datagrid


            Col1.ItemTemplate = New MMGrantGridTemplate_For_Col1(UserDataSource)
            Col1.HeaderText = "User Name"
            Col1.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            Col1.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            ' The header widths add up to 785 pixels (165 × 3 + 100 + 100 + 50 + 40), inside a
            ' grid stretched to the full width of its container.
            Col1.HeaderStyle.Width = Unit.Pixel(165)
            Me.Dg.Columns.Add(Col1)

            Col2.ItemTemplate = New MMGrantGridTemplate_For_Col2(DepttDataSource)
            Col2.HeaderText = "Department"
            Col2.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            Col2.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            Col2.HeaderStyle.Width = Unit.Pixel(165)
            Me.Dg.Columns.Add(Col2)

            Col3.ItemTemplate = New MMGrantGridTemplate_For_Col3()
            Col3.HeaderText = "Grant Level"
            Col3.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            Col3.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            Col3.HeaderStyle.Width = Unit.Pixel(165)
            Me.Dg.Columns.Add(Col3)

            Col4.ItemTemplate = New MMGrantGridTemplate_For_Col4()
            Col4.HeaderText = "Grant Flow"
            Col4.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            Col4.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            Col4.HeaderStyle.Width = Unit.Pixel(100)
            Me.Dg.Columns.Add(Col4)


            Col6.ItemTemplate = New MMGrantGridTemplate_For_Col6()
            Col6.HeaderText = "Grant Code"
            Col6.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            Col6.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            Col6.HeaderStyle.Width = Unit.Pixel(100)
            Me.Dg.Columns.Add(Col6)

            Col7.ItemTemplate = New MMGrantGridTemplate_For_Col7()
            Col7.HeaderText = "Grant Set"
            Col7.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            Col7.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            Col7.HeaderStyle.Width = Unit.Pixel(50)
            Me.Dg.Columns.Add(Col7)


            ' Added last, so the column order is user, department, level, flow, code, set, delete,
            ' which differs from the template numbering.
            Col5.ItemTemplate = New MMGrantGridTemplate_For_Col5()
            Col5.HeaderText = "Delete"
            Col5.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            Col5.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            Col5.HeaderStyle.Width = System.Web.UI.WebControls.Unit.Pixel(40)
            Me.Dg.Columns.Add(Col5)




            'Set the DataSource of the Grid
            Me.Dg.DataSource = DataSource

            'bind the datagrid
            Me.Dg.DataBind()

            'Add the grid to the control collection so the elements are also added
            Me.Controls.Add(Dg)
        End If

    End Sub


#End Region

End Class
