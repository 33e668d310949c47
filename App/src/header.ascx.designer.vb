Option Strict On
Option Explicit On


Partial Public Class includes_header

    '''<summary>
    '''txtSearch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSearch As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnSubmit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSubmit As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ImgStoreMyView control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgStoreMyView As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''ImgLogIssue control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgLogIssue As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Logout control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Logout As Global.System.Web.UI.WebControls.ImageButton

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

    '''<summary>
    '''hndMyDocsStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hndMyDocsStatus As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hnddrpDocumentAccess control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hnddrpDocumentAccess As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hnddrpDocumentTypes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hnddrpDocumentTypes As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hndMyDataStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hndMyDataStatus As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hnddrpTableAccess control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hnddrpTableAccess As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hnddrpTableTypes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hnddrpTableTypes As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hndNodesStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hndNodesStatus As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hnddrpNodesAccess control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hnddrpNodesAccess As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hnddrpNodeTypes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hnddrpNodeTypes As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hnddrpNodeLevel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hnddrpNodeLevel As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hndMetricsStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hndMetricsStatus As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnVersion As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hdnVer As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hdnUserId As Global.System.Web.UI.WebControls.HiddenField
End Class
