Partial Public Class Controls_MyData

    '''<summary>
    '''MaxbtnLink control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MaxbtnLink As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''drpTableAccess control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpTableAccess As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpTableTypes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpTableTypes As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblNoTableData control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNoTableData As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''GrdDataTable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents GrdDataTable As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''NewNodeButton control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents NewNodeButton As Global.System.Web.UI.HtmlControls.HtmlInputButton

End Class
