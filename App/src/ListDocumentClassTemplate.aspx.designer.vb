Option Strict On
Option Explicit On


Partial Public Class Document_ListDoumentClassTemplate

    '''<summary>
    '''drpForNode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpForNode As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblNoDocClassTemplate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNoDocClassTemplate As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''GrdDocClassTemplate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents GrdDocClassTemplate As Global.System.Web.UI.WebControls.DataGrid
End Class
