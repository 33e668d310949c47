Partial Public Class Table_DataTableContentDefinition

    '''<summary>
    '''lblTableDescription control.
    '''</summary>
    Protected WithEvents lblTableDescription As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblError control.
    '''</summary>
    Protected WithEvents lblError As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''BadMsgRow control.
    '''</summary>
    Protected WithEvents BadMsgRow As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''lblMssgForGrid control.
    '''</summary>
    Protected WithEvents lblMssgForGrid As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''BadMsgForGridRow control.
    '''</summary>
    Protected WithEvents BadMsgForGridRow As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''MMDataTable1 control.
    '''</summary>
    Protected WithEvents MMDataTable1 As Global.ZenleVan.MMDataTable

    '''<summary>
    '''lblMssgForGrid1 control.
    '''</summary>
    Protected WithEvents lblMssgForGrid1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtColumnName control.
    '''</summary>
    Protected WithEvents txtColumnName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''drpDataStore control.
    '''</summary>
    Protected WithEvents drpDataStore As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtEntryLabel control.
    '''</summary>
    Protected WithEvents txtEntryLabel As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''drpDataSource control.
    '''</summary>
    Protected WithEvents drpDataSource As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''pnlColumnSettings control.
    '''</summary>
    Protected WithEvents pnlColumnSettings As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblMetaError control.
    '''</summary>
    Protected WithEvents lblMetaError As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtMetaName control.
    '''</summary>
    Protected WithEvents txtMetaName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtMetaDesc control.
    '''</summary>
    Protected WithEvents txtMetaDesc As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtMetaGroup control.
    '''</summary>
    Protected WithEvents txtMetaGroup As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''drpMetaSpread control.
    '''</summary>
    Protected WithEvents drpMetaSpread As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpUpLink control.
    '''</summary>
    Protected WithEvents drpUpLink As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblID1 control.
    '''</summary>
    Protected WithEvents lblID1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''drpID1 control.
    '''</summary>
    Protected WithEvents drpID1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpDownLink control.
    '''</summary>
    Protected WithEvents drpDownLink As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblID2 control.
    '''</summary>
    Protected WithEvents lblID2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''drpID2 control.
    '''</summary>
    Protected WithEvents drpID2 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpShowType control.
    '''</summary>
    Protected WithEvents drpShowType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''drpID3 control.
    '''</summary>
    Protected WithEvents drpID3 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''pnlMetaDataFlow control.
    '''</summary>
    Protected WithEvents pnlMetaDataFlow As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''txtMaxLength control.
    '''</summary>
    Protected WithEvents txtMaxLength As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''drpFormat control.
    '''</summary>
    Protected WithEvents drpFormat As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtFormat control.
    '''</summary>
    Protected WithEvents txtFormat As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtEntryList control.
    '''</summary>
    Protected WithEvents txtEntryList As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''drpValidTable control.
    '''</summary>
    Protected WithEvents drpValidTable As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpValidColumn control.
    '''</summary>
    Protected WithEvents drpValidColumn As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chkMandatory control.
    '''</summary>
    Protected WithEvents chkMandatory As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''pnlValidationSettings control.
    '''</summary>
    Protected WithEvents pnlValidationSettings As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''drpCalculation control.
    '''</summary>
    Protected WithEvents drpCalculation As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''equation control.
    '''</summary>
    Protected WithEvents equation As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''chkDataFilter control.
    '''</summary>
    Protected WithEvents chkDataFilter As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkShowSummary control.
    '''</summary>
    Protected WithEvents chkShowSummary As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''pnlcalculation control.
    '''</summary>
    Protected WithEvents pnlcalculation As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Button1 control.
    '''</summary>
    Protected WithEvents Button1 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Button2 control.
    '''</summary>
    Protected WithEvents Button2 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btnDisplayLayout control.
    '''</summary>
    Protected WithEvents btnDisplayLayout As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnSave control.
    '''</summary>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''hdnTableNo control.
    '''</summary>
    Protected WithEvents hdnTableNo As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnSelectedRow control.
    '''</summary>
    Protected WithEvents hdnSelectedRow As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnRowid control.
    '''</summary>
    Protected WithEvents hdnRowid As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnParam control.
    '''</summary>
    Protected WithEvents hdnParam As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnSelect control.
    '''</summary>
    Protected WithEvents hdnSelect As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnConnectType control.
    '''</summary>
    Protected WithEvents hdnConnectType As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnExistcol control.
    '''</summary>
    Protected WithEvents hdnExistcol As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnMetaName control.
    '''</summary>
    Protected WithEvents hdnMetaName As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnMetaDesc control.
    '''</summary>
    Protected WithEvents hdnMetaDesc As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnValidColumn control.
    '''</summary>
    Protected WithEvents hdnValidColumn As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
