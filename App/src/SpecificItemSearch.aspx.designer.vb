Partial Public Class Searches_SpecificItemSearch

    '''<summary>
    '''lblWindowTitle control.
    '''</summary>
    Protected WithEvents lblWindowTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SearchResultdiv control.
    '''</summary>
    Protected WithEvents SearchResultdiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnCancel control.
    '''</summary>
    Protected WithEvents btnCancel As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
