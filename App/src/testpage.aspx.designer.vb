Option Strict On
Option Explicit On

Partial Public Class testpage

    '''<summary>
    '''frame1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frame1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl
End Class
