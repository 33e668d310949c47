' Supplies the grant grid's flow column. Each row gets a Yes/No dropdown whose choice comes from
' the row's Grant_Down field when the grid binds it. As in the level column, the list is built for
' each row and filled by the grid's bind, and BindFlowColumn then sets the choice.
Imports System.web
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports MM_CommonFunctions
Public Class MMGrantGridTemplate_For_Col4
    Implements ITemplate

#Region "VariableDeclaration"
    Private DrpDownFlow As DropDownList
#End Region

#Region "Constructor"

    Public Sub New()
        '/////////////////////////////////////////////////////
        '//Handling constructor with no parameter.
        '/////////////////////////////////////////////////////
    End Sub

#End Region

#Region "Functions"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Method Name:	Public Sub InstantiateIn(ByVal container As Control)
    ''' </summary>
    ''' <param name="container"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn

        DrpDownFlow = New System.Web.UI.WebControls.DropDownList()
        DrpDownFlow.ID = "drpdownflow"
        Dim NRow As DataRow
        ' There are only two entries, so Grant_Down must be Y or N to pick one.
        Dim Dt As New DataTable
        Dt.Columns.Add("text")
        Dt.Columns.Add("value")

        NRow = Dt.NewRow()
        NRow("text") = "Yes"
        NRow("value") = "Y"
        Dt.Rows.Add(NRow)

        NRow = Dt.NewRow()
        NRow("text") = "No"
        NRow("value") = "N"
        Dt.Rows.Add(NRow)

        ' No DataBind here; the grid's bind of the row fills the list and raises DataBinding.
        DrpDownFlow.DataSource = Dt
        DrpDownFlow.DataTextField = "text"
        DrpDownFlow.DataValueField = "value"
        DrpDownFlow.Width = System.Web.UI.WebControls.Unit.Pixel(70)
        ' SaveFlow and ModifyTempFlow share one handler string and run in that order on each
        ' change.
        DrpDownFlow.Attributes.Add("onChange", "javascript:SaveFlow(this);" & "javascript:ModifyTempFlow(this);")
        DrpDownFlow.CssClass = "gDropDownList"
        ' Attached before any binding, so the handler runs on the single bind the grid performs.
        AddHandler DrpDownFlow.DataBinding, AddressOf BindFlowColumn
        container.Controls.Add(DrpDownFlow)

    End Sub
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Method Name:	Public Sub BindFlowColumn(ByVal Sender As Object, ByVal e As EventArgs)
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub BindFlowColumn(ByVal Sender As Object, ByVal e As EventArgs)
        Dim DrpDownFlow As DropDownList
        Dim DG As DataGridItem
        DrpDownFlow = CType(Sender, DropDownList)
        DG = CType(DrpDownFlow.NamingContainer, DataGridItem)
        ' The value comes from Grant_Down, though the column is headed Grant Flow; for example,
        ' "N" selects No.
        DrpDownFlow.SelectedValue = DataBinder.Eval(DG.DataItem, "Grant_Down")

    End Sub
#End Region

End Class
