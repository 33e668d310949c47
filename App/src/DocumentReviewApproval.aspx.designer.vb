Partial Public Class Document_DocumentReviewApproval

    '''<summary>
    '''hdnReviewerName control.
    '''</summary>
    Protected WithEvents hdnReviewerName As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdntxtReviewerId control.
    '''</summary>
    Protected WithEvents hdntxtReviewerId As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdntxtActive control.
    '''</summary>
    Protected WithEvents hdntxtActive As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdtnChkReview control.
    '''</summary>
    Protected WithEvents hdtnChkReview As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdtnChkApprove control.
    '''</summary>
    Protected WithEvents hdtnChkApprove As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnReviewerCode control.
    '''</summary>
    Protected WithEvents hdnReviewerCode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnFileReferer control.
    '''</summary>
    Protected WithEvents hdnFileReferer As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''lblTitle control.
    '''</summary>
    Protected WithEvents lblTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblWindowTitle control.
    '''</summary>
    Protected WithEvents lblWindowTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblError control.
    '''</summary>
    Protected WithEvents lblError As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblDocuementReference control.
    '''</summary>
    Protected WithEvents lblDocuementReference As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblDocumentDescription control.
    '''</summary>
    Protected WithEvents lblDocumentDescription As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblDocumentVersion control.
    '''</summary>
    Protected WithEvents lblDocumentVersion As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label2 control.
    '''</summary>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''drpAction control.
    '''</summary>
    Protected WithEvents drpAction As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtDaysForAction control.
    '''</summary>
    Protected WithEvents txtDaysForAction As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblColumnSetting control.
    '''</summary>
    Protected WithEvents lblColumnSetting As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MMDocRvwApprovGrd control.
    '''</summary>
    Protected WithEvents MMDocRvwApprovGrd As Global.ZenleVan.MMDocumentReviewApprovalGrid

    '''<summary>
    '''drpNewRowReviewerCode control.
    '''</summary>
    Protected WithEvents drpNewRowReviewerCode As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtNewRowReviewerName control.
    '''</summary>
    Protected WithEvents txtNewRowReviewerName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNewRowActive control.
    '''</summary>
    Protected WithEvents txtNewRowActive As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkNewRowReview control.
    '''</summary>
    Protected WithEvents chkNewRowReview As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkNewRowApprove control.
    '''</summary>
    Protected WithEvents chkNewRowApprove As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''hylnkNewRowStatus control.
    '''</summary>
    Protected WithEvents hylnkNewRowStatus As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''chkNewRowDelete control.
    '''</summary>
    Protected WithEvents chkNewRowDelete As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''grd1 control.
    '''</summary>
    Protected WithEvents grd1 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''btnSave control.
    '''</summary>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnCancel control.
    '''</summary>
    Protected WithEvents btnCancel As Global.System.Web.UI.WebControls.Button
End Class
