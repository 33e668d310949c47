Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic


Public Class MMGrantGridTemplate_For_Col7
    Implements ITemplate


    Private TxtGrantSet As TextBox

    Sub New()

    End Sub

    ' InstantiateIn is called on initializeComponent
    '    so that the Dgi column templates are filled out with controls and values for each
    '    row of the col template's parent Dgi collection.
    '  So we add controls to the column template.  Not values...
    Public Sub InstantiateIn(ByVal container As Control) _
            Implements ITemplate.InstantiateIn

        TxtGrantSet = New TextBox()
        TxtGrantSet.ID = "txtGrant_Set"

        ' Text is filled at DataBind, when each row's DataItem exists.
        AddHandler TxtGrantSet.DataBinding, AddressOf BindGrantSetColumn

        TxtGrantSet.Enabled = False
        TxtGrantSet.Width = Unit.Pixel(50)
        TxtGrantSet.BorderStyle = BorderStyle.Solid
        TxtGrantSet.CssClass = "gTextField"
        container.Controls.Add(TxtGrantSet)

    End Sub


    'This is called on dataBind.
    Public Sub BindGrantSetColumn(ByVal Sender As Object, ByVal e As EventArgs)
        Dim txt As TextBox = CType(Sender, TextBox)
        ' The cast assumes the text box's naming container is a DataGridItem, so this template
        ' only works inside a DataGrid.
        Dim container As DataGridItem = CType(txt.NamingContainer, DataGridItem)
        ' Grant_Set must be a field of the row's data; a DBNull value shows as empty text.
        txt.Text = DataBinder.Eval(container.DataItem, "Grant_Set").ToString.Trim

    End Sub

End Class
