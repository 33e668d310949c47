Partial Public Class Controls_Alerts

    '''<summary>
    '''MaxbtnLink control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MaxbtnLink As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''drpAlertType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpAlertType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblNoAlert control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNoAlert As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MMPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MMPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''hndAlertStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hndAlertStatus As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hnddrpAlertType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hnddrpAlertType As Global.System.Web.UI.HtmlControls.HtmlInputHidden

End Class
