' Supplies the grant grid's department column. Each row gets a dropdown filled from the
' constructor's department table, using DEPARTMENT for both text and value. When the grid binds
' the row, BindSelectColumn picks an entry from the bound row's fields through the dropdown's
' DataBinding event.
Imports System.web
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports MM_CommonFunctions

Public Class MMGrantGridTemplate_For_Col2
    Implements ITemplate

#Region "VariableDeclaration"

    Private DrpDownDeptt As DropDownList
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
        ''/////////////////////////////////////////////////////
        ''//Constructor with DataTable Passed to bind 
        ''/////////////////////////////////////////////////////
    End Sub

#End Region

#Region "Function"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Method Name:	Public Sub InstantiateIn(ByVal container As Control)
    ''' </summary>
    ''' <param name="container"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn

        DrpDownDeptt = New DropDownList
        DrpDownDeptt.ID = "ddlDepttCode"
        DrpDownDeptt.DataTextField = "DEPARTMENT"
        DrpDownDeptt.DataValueField = "DEPARTMENT"
        DrpDownDeptt.DataSource = Dtable
        ' The list is filled here, before the handler is attached, so this bind does not run
        ' BindSelectColumn. The handler runs later, when the grid binds the row and the dropdown
        ' has a DataGridItem as its naming container.
        DrpDownDeptt.DataBind()
        ' Uses the same client-side handlers as the user dropdown: CheckUserCode on change and
        ' Save on focus.
        DrpDownDeptt.Attributes.Add("OnChange", "javascript:CheckUserCode(this);")
        DrpDownDeptt.Attributes.Add("onfocus", "javascript:Save(this);")
        AddHandler DrpDownDeptt.DataBinding, AddressOf BindSelectColumn
        DrpDownDeptt.CssClass = "gDropDownList"
        DrpDownDeptt.Width = System.Web.UI.WebControls.Unit.Pixel(120)
        container.Controls.Add(DrpDownDeptt)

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
        Dim DrpDownDeptt As DropDownList
        Dim DG As DataGridItem
        Dim LstItem As New ListItem
        DrpDownDeptt = CType(Sender, DropDownList)
        DG = CType(DrpDownDeptt.NamingContainer, DataGridItem)
        ' IndexOf looks for an entry whose value equals the row's User_Code and whose text equals
        ' its User_name. When none does, it returns -1 and the selection is cleared.
        LstItem.Value = DataBinder.Eval(DG.DataItem, "User_Code")
        LstItem.Text = DataBinder.Eval(DG.DataItem, "User_name")
        LstItem.Selected = True
        DrpDownDeptt.SelectedIndex = DrpDownDeptt.Items.IndexOf(LstItem)
    End Sub

#End Region

End Class
