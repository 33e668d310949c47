Namespace ASP
<Global.System.Runtime.CompilerServices.CompilerGlobalScopeAttribute()> _
Public Class table_testfordatasheet_aspx
    Inherits Global.Table_TestforDatasheet

    Private Shared __initialized As Boolean

    Private Shared __stringResource As Object

    Private Shared __fileDependencies As Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub New()
        MyBase.New
        Me.AppRelativeVirtualPath = "~/Table/TestforDatasheet.aspx"
        If (table_testfordatasheet_aspx.__initialized = False) Then
            table_testfordatasheet_aspx.__stringResource = Me.ReadStringResource
            Dim dependencies() As String
            ReDim dependencies(35)
            dependencies(0) = "~/Main Controls/navigationbar.ascx.vb"
            dependencies(1) = "~/Controls/Metrics.ascx"
            dependencies(2) = "~/Main Controls/NodalDisplayArea.ascx"
            dependencies(3) = "~/Nodal Display/MyData.ascx.vb"
            dependencies(4) = "~/Main Controls/header.ascx.vb"
            dependencies(5) = "~/Main Controls/DocumentArea.ascx.vb"
            dependencies(6) = "~/Controls/MyData.ascx.vb"
            dependencies(7) = "~/Controls/Documents.ascx"
            dependencies(8) = "~/Main Controls/footer.ascx"
            dependencies(9) = "~/Controls/Nodes.ascx.vb"
            dependencies(10) = "~/Nodal Display/MyData.ascx"
            dependencies(11) = "~/Main Controls/NodalDisplayArea.ascx.vb"
            dependencies(12) = "~/Controls/Documents.ascx.vb"
            dependencies(13) = "~/Nodal Display/Alerts.ascx"
            dependencies(14) = "~/Controls/favourites.ascx.vb"
            dependencies(15) = "~/Nodal Display/Alerts.ascx.vb"
            dependencies(16) = "~/MasterPage.master.vb"
            dependencies(17) = "~/Nodal Display/Metrics.ascx"
            dependencies(18) = "~/Table/TestforDatasheet.aspx.vb"
            dependencies(19) = "~/Controls/Alerts.ascx.vb"
            dependencies(20) = "~/Controls/favourites.ascx"
            dependencies(21) = "~/Controls/Alerts.ascx"
            dependencies(22) = "~/Controls/MyData.ascx"
            dependencies(23) = "~/Main Controls/navigationbar.ascx"
            dependencies(24) = "~/Nodal Display/Nodes.ascx"
            dependencies(25) = "~/Main Controls/DocumentArea.ascx"
            dependencies(26) = "~/Nodal Display/Metrics.ascx.vb"
            dependencies(27) = "~/Main Controls/header.ascx"
            dependencies(28) = "~/Nodal Display/Nodes.ascx.vb"
            dependencies(29) = "~/Table/TestforDatasheet.aspx"
            dependencies(30) = "~/Main Controls/footer.ascx.vb"
            dependencies(31) = "~/Controls/Nodes.ascx"
            dependencies(32) = "~/Controls/Metrics.ascx.vb"
            dependencies(33) = "~/Nodal Display/Documents.ascx"
            dependencies(34) = "~/Nodal Display/Documents.ascx.vb"
            dependencies(35) = "~/MasterPage.master"
            table_testfordatasheet_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            table_testfordatasheet_aspx.__initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    '''<summary>
    '''Control __BuildControllblWindowTitle.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControllblWindowTitle() As Global.System.Web.UI.WebControls.Label
        Dim __ctrl As Global.System.Web.UI.WebControls.Label
        __ctrl = New Global.System.Web.UI.WebControls.Label
        Me.lblWindowTitle = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblWindowTitle"
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("style", "width:100%")
        __ctrl.ForeColor = Global.System.Drawing.Color.Black
        Return __ctrl
    End Function

    '''<summary>
    '''Control __BuildControlDrpDataNode.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlDrpDataNode() As Global.System.Web.UI.WebControls.DropDownList
        Dim __ctrl As Global.System.Web.UI.WebControls.DropDownList
        __ctrl = New Global.System.Web.UI.WebControls.DropDownList
        Me.DrpDataNode = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "DrpDataNode"
        __ctrl.CssClass = "gDropDownList"
        Return __ctrl
    End Function

    '''<summary>
    '''Control __BuildControlDataSheetDataEntry1.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlDataSheetDataEntry1() As Global.ZenleVan.DataSheetDataEntry
        Dim __ctrl As Global.ZenleVan.DataSheetDataEntry
        __ctrl = New Global.ZenleVan.DataSheetDataEntry
        Me.DataSheetDataEntry1 = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "DataSheetDataEntry1"
        Return __ctrl
    End Function

    '''<summary>
    '''Control __BuildControlbtnCancel.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlbtnCancel() As Global.System.Web.UI.WebControls.Button
        Dim __ctrl As Global.System.Web.UI.WebControls.Button
        __ctrl = New Global.System.Web.UI.WebControls.Button
        Me.btnCancel = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.Text = "Cancel"
        __ctrl.ID = "btnCancel"
        __ctrl.CssClass = "gButton"
        Return __ctrl
    End Function

    '''<summary>
    '''Control __BuildControlhdnTableNo.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnTableNo() As Global.System.Web.UI.HtmlControls.HtmlInputHidden
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlInputHidden
        __ctrl = New Global.System.Web.UI.HtmlControls.HtmlInputHidden
        Me.hdnTableNo = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnTableNo"
        __ctrl.Value = "0"
        __ctrl.Name = "hdnTableNo"
        Return __ctrl
    End Function

    '''<summary>
    '''Control __BuildControlhdnAssignUserId.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlhdnAssignUserId() As Global.System.Web.UI.HtmlControls.HtmlInputHidden
        Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlInputHidden
        __ctrl = New Global.System.Web.UI.HtmlControls.HtmlInputHidden
        Me.hdnAssignUserId = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnAssignUserId"
        __ctrl.Value = "0"
        __ctrl.Name = "hdnAssignUserId"
        Return __ctrl
    End Function

    '''<summary>
    '''Control __BuildControlContent1.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControlContent1(ByVal __ctrl As Global.System.Web.UI.Control)
        Dim __parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl,Global.System.Web.UI.IParserAccessor)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 12746, true))
        Dim __ctrl1 As Global.System.Web.UI.WebControls.Label
        __ctrl1 = Me.__BuildControllblWindowTitle
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(12746, 523, true))
        Dim __ctrl2 As Global.System.Web.UI.WebControls.DropDownList
        __ctrl2 = Me.__BuildControlDrpDataNode
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(""&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"    &nbsp;"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"    </div>   "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"    <div>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"    </div>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"     "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"    <div id=""controldiv"" style=""position:absolute;height:420px;width:100%;overflow:auto;border:solid 1px #cccccc;background-color:#E6E6E6;"">"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"            "))
        Dim __ctrl3 As Global.ZenleVan.DataSheetDataEntry
        __ctrl3 = Me.__BuildControlDataSheetDataEntry1
        __parser.AddParsedSubObject(__ctrl3)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("                "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"     </div> "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"     "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"    </div>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"    "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"    <div style=""position:relative;top:430px;left:280px;"">  "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"    <input type=""button""  class=""gButton"" id=""btnSave"" value=""Save Data""  onclick=""return SaveAllData();""/> "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"     "))
        Dim __ctrl4 As Global.System.Web.UI.WebControls.Button
        __ctrl4 = Me.__BuildControlbtnCancel
        __parser.AddParsedSubObject(__ctrl4)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("&nbsp;"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"    </div>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"   "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&" "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&" "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"    "))
        Dim __ctrl5 As Global.System.Web.UI.HtmlControls.HtmlInputHidden
        __ctrl5 = Me.__BuildControlhdnTableNo
        __parser.AddParsedSubObject(__ctrl5)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(""&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"    "))
        Dim __ctrl6 As Global.System.Web.UI.HtmlControls.HtmlInputHidden
        __ctrl6 = Me.__BuildControlhdnAssignUserId
        __parser.AddParsedSubObject(__ctrl6)
        __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(""&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&""))
    End Sub

    '''<summary>
    '''Control __BuildControlTree.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControlTree(ByVal __ctrl As table_testfordatasheet_aspx)
        __ctrl.MasterPageFile = "~/MasterPage.master"
        __ctrl.Title = "DatasheetDataEntryPanel"
        __ctrl.EnableEventValidation = false
        Me.InitializeCulture
        Me.AddContentTemplate("ContentPlaceHolder1", New Global.System.Web.UI.CompiledTemplateBuilder(AddressOf Me.__BuildControlContent1))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize
        Me.SetStringResourcePointer(table_testfordatasheet_aspx.__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(table_testfordatasheet_aspx.__fileDependencies)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return -113356539
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Overrides Sub ProcessRequest(ByVal context As Global.System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace

Namespace __ASP
    Friend Class [FastObjectFactory_app_web_testfordatasheet_aspx_bd2a0289]

        Private Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        '''  Creates an instance of System.Web.UI.Control.  This version of the function is called when no context is passed
        '''  in and is for types that inherit from System.Web.UI.Page.
        ''' </summary>
        Public Shared Function Create_ASP_table_testfordatasheet_aspx() As Object
            Return New ASP.table_testfordatasheet_aspx()
        End Function
    End Class
End Namespace
