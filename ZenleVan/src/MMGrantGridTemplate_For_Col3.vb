' Supplies the grant grid's level column. Each row gets a dropdown of four fixed levels, and the
' level stored in the row's Grant_Level field is selected when the grid binds the row. The list is
' built as a small in-memory table for each row and filled by that bind, so InstantiateIn and
' BindLevelColumn both run once per row.
Imports System.web
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports MM_CommonFunctions
Public Class MMGrantGridTemplate_For_Col3
    Implements ITemplate

#Region "VariableDeclaration"
    Private DrpDownLevel As DropDownList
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

        DrpDownLevel = New System.Web.UI.WebControls.DropDownList()
        DrpDownLevel.ID = "drpdownlevel"
        Dim NRow As DataRow
        ' A new table is made for each row. Its codes A, S, V and D are the values Grant_Level
        ' must hold for an entry to be selected.
        Dim Dt As New DataTable
        Dt.Columns.Add("text")
        Dt.Columns.Add("value")


        NRow = Dt.NewRow()
        NRow("text") = "Administrator"
        NRow("value") = "A"
        Dt.Rows.Add(NRow)

        NRow = Dt.NewRow()
        NRow("text") = "Submitter"
        NRow("value") = "S"
        Dt.Rows.Add(NRow)

        NRow = Dt.NewRow()
        NRow("text") = "Viewer"
        NRow("value") = "V"
        Dt.Rows.Add(NRow)

        NRow = Dt.NewRow()
        NRow("text") = "No Access"
        NRow("value") = "D"
        Dt.Rows.Add(NRow)

        ' DataBind is not called here. The grid's bind of the row fills the list and also raises
        ' DataBinding.
        DrpDownLevel.DataSource = Dt
        DrpDownLevel.DataTextField = "text"
        DrpDownLevel.DataValueField = "value"
        DrpDownLevel.CssClass = "gDropDownList"
        DrpDownLevel.Width = System.Web.UI.WebControls.Unit.Pixel(120)
        ' Both calls sit in one handler string, so SaveLevel runs before ModifyTempLevel on each
        ' change.
        DrpDownLevel.Attributes.Add("onChange", "javascript:SaveLevel(this);" & "javascript:ModifyTempLevel(this);")
        ' Attached before any bind, since this dropdown is bound only once, by the grid.
        AddHandler DrpDownLevel.DataBinding, AddressOf BindLevelColumn
        container.Controls.Add(DrpDownLevel)

    End Sub
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Method Name:	Public Sub BindLevelColumn(ByVal Sender As Object, ByVal e As EventArgs)
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub BindLevelColumn(ByVal Sender As Object, ByVal e As EventArgs)
        Dim DrpDownLevel As DropDownList
        Dim DG As DataGridItem
        DrpDownLevel = CType(Sender, DropDownList)
        DG = CType(DrpDownLevel.NamingContainer, DataGridItem)
        ' Selects by value: a Grant_Level of "V" shows Viewer, and "D" shows No Access.
        DrpDownLevel.SelectedValue = DataBinder.Eval(DG.DataItem, "Grant_Level")

    End Sub
#End Region

End Class
