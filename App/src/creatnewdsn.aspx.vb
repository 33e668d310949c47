''' <summary>
''' A three-step wizard on one page that shows one of the panels NDSN1, NDSN2 and NDSN3 at a time by
''' switching their Visible flags on each postback. Step one records whether a file or system data
''' source was picked, and step two records the chosen driver. A file source with one of four known
''' drivers moves on to the file panel. A system source with the SQL or Access driver redirects to
''' another page, passing the driver as the DVR query value. Choices live in ViewState because page
''' fields are rebuilt on every request.
''' </summary>
Public Class Table_CreatNewDsn
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents radFileDataSource As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents radSystemDataSource As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents btnback1 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnnext1 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btncancel1 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents NDSN1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Image2 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents ListDriver As Global.System.Web.UI.WebControls.ListBox
    Protected WithEvents btnback2 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnnext2 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btncancel2 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents NDSN2 As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Image4 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents DSnFile As Global.System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents btnback3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnnext3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btncancel3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents NDSN3 As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents CreatNewDsn As Global.System.Web.UI.HtmlControls.HtmlForm

    Dim strTemp, strDriver As String

    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Both statements after Then run only on the first request, so the page opens on step one.
        ' Later postbacks keep each panel's visibility from view state.
        If Not IsPostBack Then NDSN2.Visible = False : NDSN3.Visible = False


    End Sub


    Protected Sub btnnext1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnnext1.ServerClick
        ' Any state other than the file option checked, including neither option checked, counts
        ' as a system source.
        If radFileDataSource.Checked Then
            ViewState("strTemp") = "radFileDataSource"
        Else
            ViewState("strTemp") = "radSystemDataSource"
        End If
        NDSN1.Visible = False : NDSN2.Visible = True : NDSN3.Visible = False
    End Sub

    Protected Sub btnnext2_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnnext2.ServerClick
        ' The driver is saved before the branch so that the redirect URLs below can read it back
        ' from ViewState.
        ViewState("strDriver") = ListDriver.SelectedValue
        ' If step one never ran, neither key matches and the panels stay as they are. A driver
        ' outside the listed values also leaves step two showing; for example, "DEXCEL" with a
        ' system source matches no branch.
        If ViewState("strTemp") = "radFileDataSource" Then
            If ListDriver.SelectedValue = "DEXCEL" Then
                NDSN3.Visible = True : NDSN1.Visible = False : NDSN2.Visible = False
            ElseIf ListDriver.SelectedValue = "DACCESS" Then
                NDSN3.Visible = True : NDSN1.Visible = False : NDSN2.Visible = False
            ElseIf ListDriver.SelectedValue = "DORACLE" Then
                NDSN3.Visible = True : NDSN1.Visible = False : NDSN2.Visible = False
            ElseIf ListDriver.SelectedValue = "DSQL" Then
                NDSN3.Visible = True : NDSN1.Visible = False : NDSN2.Visible = False
            End If
        ElseIf ViewState("strTemp") = "radSystemDataSource" Then
            If ListDriver.SelectedValue = "DSQL" Then
                ' Redirect ends this response, so no panel changes follow. For example, "DSQL"
                ' gives createnewDSN2.aspx?DVR=DSQL.
                Response.Redirect("createnewDSN2.aspx?DVR=" + ViewState("strDriver"))
            ElseIf ListDriver.SelectedValue = "DACCESS" Then
                Response.Redirect("AccessDSNForm.aspx?DVR=" + ViewState("strDriver"))
            End If
        End If

    End Sub

    Protected Sub btnback3_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback3.ServerClick
        ' Returns from the file panel to driver selection.
        NDSN3.Visible = False : NDSN1.Visible = False : NDSN2.Visible = True
    End Sub


    Protected Sub btnback2_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnback2.ServerClick
        ' Returns to the data source choice. The value already stored in ViewState stays until
        ' step one is submitted again.
        NDSN3.Visible = False : NDSN1.Visible = True : NDSN2.Visible = False
    End Sub

End Class
