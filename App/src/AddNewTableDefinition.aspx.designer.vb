Partial Public Class Table_AddNewTableDefinition

    '''<summary>
    '''hdntblid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdntblid As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''lblWindowTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblWindowTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtDescription control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtDescription As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''drpRecordType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpRecordType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtSynopsis control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSynopsis As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''drpDataEditMode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpDataEditMode As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpDataTimePeriod control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpDataTimePeriod As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpStartYear control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpStartYear As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpActiveStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpActiveStatus As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpShareStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpShareStatus As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtDefaultReviewPeriod control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtDefaultReviewPeriod As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''drpNode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpNode As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblCreationDesc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCreationDesc As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTableOwner control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTableOwner As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''drpOwner control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpOwner As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''CreationPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CreationPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''divDataConnection control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divDataConnection As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblTypes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTypes As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''drpType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblExternalDesc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblExternalDesc As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnConType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnConType As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''DataConnectionPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DataConnectionPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblCountContent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCountContent As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnContent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnContent As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ContentPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ContentPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblCountDocClassForTable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCountDocClassForTable As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnTableDocClass control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnTableDocClass As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DocClassPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DocClassPanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''btnSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''hdnusertype control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnusertype As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''btnCancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCancel As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnDelete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnDelete As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''hdnDATACONNECTSELECT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnDATACONNECTSELECT As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnDATACONNECTPARAM control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnDATACONNECTPARAM As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnDATACONNECTREFRESHTIME control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnDATACONNECTREFRESHTIME As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnDATACONNECTREFRESHTYPE control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnDATACONNECTREFRESHTYPE As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnLASTREFRESHTIME control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnLASTREFRESHTIME As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnReviewPeriod control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnReviewPeriod As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnDsnName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnDsnName As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnUid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnUid As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnPwd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnPwd As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnDatabase control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnDatabase As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnTxtButton control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnTxtButton As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnoffice control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnoffice As Global.System.Web.UI.HtmlControls.HtmlInputHidden

End Class
