Option Strict On
Option Explicit On


Partial Public Class Table_GroupOrderNo
    
    '''<summary>
    '''hdnItem コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents hdnItem As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    
    '''<summary>
    '''frmGroupOrderNo コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents frmGroupOrderNo As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
