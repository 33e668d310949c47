Partial Public Class Table_ForcheckColumn

    '''<summary>
    '''MMDataTable1 control.
    '''</summary>
    Protected WithEvents MMDataTable1 As Global.ZenleVan.MMDataTable

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
