' Supplies the grant grid's user column. Each row gets a dropdown listing every user from the
' table given to the constructor. When the grid binds the row, the entry for that row's user is
' selected. InstantiateIn fills the list, and BindSelectColumn makes the selection from the
' dropdown's DataBinding event.
Imports System.web
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports System.Data

Imports MM_CommonFunctions
Public Class MMGrantGridTemplate_For_Col1
    Implements ITemplate

#Region "VariableDeclaration"

    Private DrpDownUser As DropDownList
    Private Dtable As DataTable
    Private GrantSet As String

#End Region

#Region "Constructor"
    Public Sub New()
        '/////////////////////////////////////////////////////
        '//Handling constructor with no parameter.
        '/////////////////////////////////////////////////////
    End Sub

    Public Sub New(ByVal Dt As DataTable)

        Dtable = Dt
        '/////////////////////////////////////////////////////
        '/Constructor with DataTable Passed to bind 
        '/////////////////////////////////////////////////////
    End Sub

#End Region

#Region "Functions"

    Public Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn

        DrpDownUser = New DropDownList
        DrpDownUser.ID = "ddlusercode"
        ' These names differ in case from the fields read in BindSelectColumn. That works because
        ' DataBinder looks field names up without regard to case.
        DrpDownUser.DataTextField = "user_name"
        DrpDownUser.DataValueField = "User_code"


        DrpDownUser.DataSource = Dtable
        DrpDownUser.DataBind()
        DrpDownUser.Attributes.Add("OnChange", "javascript:CheckUserCode(this);")
        DrpDownUser.Attributes.Add("onfocus", "javascript:Save(this);")
        ' The handler is attached after the first DataBind, so that call only fills the list. The
        ' handler runs on the grid's later bind, once the dropdown sits inside a DataGridItem.
        AddHandler DrpDownUser.DataBinding, AddressOf BindSelectColumn
        DrpDownUser.CssClass = "gDropDownList"
        DrpDownUser.Width = System.Web.UI.WebControls.Unit.Pixel(120)
        container.Controls.Add(DrpDownUser)

    End Sub
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Method Name:	Public Sub BindSelectColumn(ByVal Sender As Object, ByVal e As EventArgs)
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub BindSelectColumn(ByVal Sender As Object, ByVal e As EventArgs)
        Dim DrpDownUser As DropDownList
        Dim DG As DataGridItem
        Dim LstItem As New ListItem
        DrpDownUser = CType(Sender, DropDownList)
        DG = CType(DrpDownUser.NamingContainer, DataGridItem)
        LstItem.Value = DataBinder.Eval(DG.DataItem, "User_Code")
        LstItem.Text = DataBinder.Eval(DG.DataItem, "User_Name")
        LstItem.Selected = True
        ' IndexOf looks for an entry with the same value and text. For example, User_Code 12
        ' selects the entry with value 12 and the matching name. With no match it gives -1, which
        ' clears the selection.
        DrpDownUser.SelectedIndex = DrpDownUser.Items.IndexOf(LstItem)
    End Sub

#End Region

End Class
