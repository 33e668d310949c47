Partial Public Class Nodal_Display_Documents

    '''<summary>
    '''chkOption control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkOption As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''drpDocumentAccess control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpDocumentAccess As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpDocumentType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpDocumentType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpDocumentClass control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpDocumentClass As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TDdrpDocumentClass control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TDdrpDocumentClass As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''chkShowHiddenDoc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowHiddenDoc As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''lblNoDocument control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNoDocument As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MMPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MMPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''NewNodeBtn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents NewNodeBtn As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lblNoDocChecked control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNoDocChecked As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''drpStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpStatus As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpOwningNode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpOwningNode As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''btnUpdateDocument control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnUpdateDocument As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''IsDocumentSelected control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IsDocumentSelected As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''UpdateStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdateStatus As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''pnlStatusAndActions control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlStatusAndActions As Global.System.Web.UI.WebControls.Panel
End Class
