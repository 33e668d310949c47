Partial Public Class DataGridDataEntry_DataSummary

    '''<summary>
    '''Head1 control.
    '''</summary>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''PHeader control.
    '''</summary>
    Protected WithEvents PHeader As Global.ASP.main_controls_header_ascx

    '''<summary>
    '''Navigationbar control.
    '''</summary>
    Protected WithEvents Navigationbar As Global.ASP.main_controls_navigationbar_ascx

    '''<summary>
    '''lblWindowTitle control.
    '''</summary>
    Protected WithEvents lblWindowTitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblTimePeriod control.
    '''</summary>
    Protected WithEvents lblTimePeriod As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtTimePeriod control.
    '''</summary>
    Protected WithEvents txtTimePeriod As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnless control.
    '''</summary>
    Protected WithEvents btnless As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btngreater control.
    '''</summary>
    Protected WithEvents btngreater As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''SummaryFilter1 control.
    '''</summary>
    Protected WithEvents SummaryFilter1 As Global.ZenleVan.SummaryFilter

    '''<summary>
    '''divFilter control.
    '''</summary>
    Protected WithEvents divFilter As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnFilter control.
    '''</summary>
    Protected WithEvents btnFilter As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btnShowAll control.
    '''</summary>
    Protected WithEvents btnShowAll As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btnClear control.
    '''</summary>
    Protected WithEvents btnClear As Global.System.Web.UI.HtmlControls.HtmlInputSubmit

    '''<summary>
    '''btnNew control.
    '''</summary>
    Protected WithEvents btnNew As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btnDelete control.
    '''</summary>
    Protected WithEvents btnDelete As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''lblmsg control.
    '''</summary>
    Protected WithEvents lblmsg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divPageList control.
    '''</summary>
    Protected WithEvents divPageList As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''PFooter control.
    '''</summary>
    Protected WithEvents PFooter As Global.ASP.main_controls_footer_ascx

    '''<summary>
    '''hdnXmlString control.
    '''</summary>
    Protected WithEvents hdnXmlString As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnTimePeriod control.
    '''</summary>
    Protected WithEvents hdnTimePeriod As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnCurrentTPeriod control.
    '''</summary>
    Protected WithEvents hdnCurrentTPeriod As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnTableNo control.
    '''</summary>
    Protected WithEvents hdnTableNo As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnIntEditType control.
    '''</summary>
    Protected WithEvents hdnIntEditType As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnTableActive control.
    '''</summary>
    Protected WithEvents hdnTableActive As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnColumnCount control.
    '''</summary>
    Protected WithEvents hdnColumnCount As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnFieldName control.
    '''</summary>
    Protected WithEvents hdnFieldName As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnRowCount control.
    '''</summary>
    Protected WithEvents hdnRowCount As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnFormatList control.
    '''</summary>
    Protected WithEvents hdnFormatList As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnFieldType control.
    '''</summary>
    Protected WithEvents hdnFieldType As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnStrEditType control.
    '''</summary>
    Protected WithEvents hdnStrEditType As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnFieldTypeList control.
    '''</summary>
    Protected WithEvents hdnFieldTypeList As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnCurPage control.
    '''</summary>
    Protected WithEvents hdnCurPage As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnTotPage control.
    '''</summary>
    Protected WithEvents hdnTotPage As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnPageSize control.
    '''</summary>
    Protected WithEvents hdnPageSize As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnDeleteList control.
    '''</summary>
    Protected WithEvents hdnDeleteList As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnLastPageSize control.
    '''</summary>
    Protected WithEvents hdnLastPageSize As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnFilterList control.
    '''</summary>
    Protected WithEvents hdnFilterList As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnColumnList control.
    '''</summary>
    Protected WithEvents hdnColumnList As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnCheckEditable control.
    '''</summary>
    Protected WithEvents hdnCheckEditable As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnIntialWidth control.
    '''</summary>
    Protected WithEvents hdnIntialWidth As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnColAllign control.
    '''</summary>
    Protected WithEvents hdnColAllign As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnTPColDefined control.
    '''</summary>
    Protected WithEvents hdnTPColDefined As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnOrgTP control.
    '''</summary>
    Protected WithEvents hdnOrgTP As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnLinkedDocCellID control.
    '''</summary>
    Protected WithEvents hdnLinkedDocCellID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnLinkedClick control.
    '''</summary>
    Protected WithEvents hdnLinkedClick As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnMultiDoc control.
    '''</summary>
    Protected WithEvents hdnMultiDoc As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hndNodeNoList control.
    '''</summary>
    Protected WithEvents hndNodeNoList As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''aspnetForm control.
    '''</summary>
    Protected WithEvents aspnetForm As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
