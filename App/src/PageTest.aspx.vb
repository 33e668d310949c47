' On every load, the page attaches a popup script to a link, reads connection settings from
' appSettings and asks MM_Matrix.Matrix for rows matching the single filter value "243". It then
' reshapes those rows with DataTable_PieChart and binds the result to the ReportViewer's local
' RDLC report.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class PageTest
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents ReportViewer1 As Global.Microsoft.Reporting.WebForms.ReportViewer
    Protected WithEvents hlnDocApprovReviw As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink1 As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Both settings are filled in Page_Load and passed straight to the Matrix constructor; a
    ''' missing appSettings key yields Nothing.
    ''' </summary>
    Dim Connection As String
    Dim Provider As String

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The onclick script opens DatadocTab.aspx in a 600 by 400 window, using fixed query
        ' values.
        HyperLink1.Attributes.Add("onclick", "window.open('./Document/DatadocTab.aspx?TableNo=3&ID=1033&TimePeriod=I',null,'height=400, width=600,status= no, resizable= yes, scrollbars=no, toolbar=no,location=yes,menubar=no ');")

        Connection = System.Configuration.ConfigurationManager.AppSettings.Item("ConnectionString")
        Provider = System.Configuration.ConfigurationManager.AppSettings.Item("Provider")

        Dim objDB As New MM_Matrix.Matrix(Provider, Connection)
        Dim objDS_View As New DataSet
        Dim ArrayList_WhereExpression As New ArrayList

        ArrayList_WhereExpression.Add("243")
        Dim DT_View As New DataTable
        Dim DT_Data As New DataTable
        DT_View = objDB.FindData(ArrayList_WhereExpression)

        DT_Data = objDB.DataTable_PieChart(DT_View)
        objDS_View.Tables.Add(DT_Data)
        objDS_View.DataSetName = "DataSet_PieChart"

        Dim LocalReportPath As String = ""
        LocalReportPath = "Controls/GraphLayout/TestReport.rdlc"

        ' The name "DataSet_PieChart" must match the dataset name used inside TestReport.rdlc,
        ' because the viewer binds report data by this string.
        ReportViewer1.LocalReport.DataSources.Add(New Microsoft.Reporting.WebForms.ReportDataSource("DataSet_PieChart", objDS_View.Tables(0)))
        ReportViewer1.LocalReport.ReportPath = LocalReportPath

    End Sub

End Class
