' Supplies a read-only grant grid column that shows each row's user name in a disabled text box.
' The box is filled when the grid binds the row.
Imports System.web
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class MMGrantGridTemplate_For_Col6
    Implements ITemplate

#Region "VariableDeclaration"
    Private TxtUserName As TextBox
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

        TxtUserName = New TextBox
        TxtUserName.ID = "txtusername"
        ' The handler runs only after the box sits inside a DataGridItem, because it reads the
        ' bound row through the naming container.
        AddHandler TxtUserName.DataBinding, AddressOf BindUserNameColumn
        ' Disabled so the name cannot be edited. Browsers do not submit disabled fields, so the
        ' box is for display only on postback.
        TxtUserName.Enabled = False
        TxtUserName.Width = Unit.Pixel(100)
        TxtUserName.BorderStyle = BorderStyle.Solid
        TxtUserName.CssClass = "gTextField"
        container.Controls.Add(TxtUserName)

    End Sub
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Method Name:	Public Sub BindUserNameColumn(ByVal Sender As Object, ByVal e As EventArgs)
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub BindUserNameColumn(ByVal Sender As Object, ByVal e As EventArgs)
        Dim TxtUserName As TextBox
        Dim DG As DataGridItem
        TxtUserName = CType(Sender, TextBox)
        DG = CType(TxtUserName.NamingContainer, DataGridItem)
        ' Fills in User_Name, the same field the user column's dropdown matches against, so each
        ' row shows its own user's name here.
        TxtUserName.Text = DataBinder.Eval(DG.DataItem, "User_Name")
    End Sub
#End Region

End Class
