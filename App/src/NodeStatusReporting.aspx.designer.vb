Option Strict On
Option Explicit On


Partial Public Class Nodes_NodeStatusReporting

    '''<summary>
    '''lblError control.
    '''</summary>
    Protected WithEvents lblError As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblHeaderDetail control.
    '''</summary>
    Protected WithEvents lblHeaderDetail As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtNodeStatus control.
    '''</summary>
    Protected WithEvents txtNodeStatus As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtStatusFirstDate control.
    '''</summary>
    Protected WithEvents txtStatusFirstDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''MasterDiv control.
    '''</summary>
    Protected WithEvents MasterDiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''txtSubNodeStatus control.
    '''</summary>
    Protected WithEvents txtSubNodeStatus As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnSave control.
    '''</summary>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnCancel control.
    '''</summary>
    Protected WithEvents btnCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnExportToWord control.
    '''</summary>
    Protected WithEvents btnExportToWord As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''hdnParamNode control.
    '''</summary>
    Protected WithEvents hdnParamNode As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hdnUserId control.
    '''</summary>
    Protected WithEvents hdnUserId As Global.System.Web.UI.WebControls.HiddenField
End Class
