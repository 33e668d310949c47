Option Strict On
Option Explicit On

Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System


Namespace ASP
    
    <System.Runtime.CompilerServices.CompilerGlobalScope()>  _
    Public Class table_displaylayout_aspx
        Inherits Global.Table_DisplayLayout
        Implements System.Web.SessionState.IRequiresSessionState
        
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlTitle
            Dim ctrl As System.Web.UI.HtmlControls.HtmlTitle
            ctrl = New System.Web.UI.HtmlControls.HtmlTitle()
            
            Dim parser As System.Web.UI.IParserAccessor
            parser = CType(ctrl,System.Web.UI.IParserAccessor)
            
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl("DataSheet Preview"))
            
            Return ctrl
        End Function
        
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function __BuildControl__control4() As System.Web.UI.HtmlControls.HtmlLink
            Dim ctrl As System.Web.UI.HtmlControls.HtmlLink
            ctrl = New System.Web.UI.HtmlControls.HtmlLink()
            
            CType(ctrl,System.Web.UI.IAttributeAccessor).SetAttribute("rel", "stylesheet")
            
            ctrl.Href = "../includes/style.css"
            
            Return ctrl
        End Function
        
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function __BuildControl__control5() As System.Web.UI.HtmlControls.HtmlLink
            Dim ctrl As System.Web.UI.HtmlControls.HtmlLink
            ctrl = New System.Web.UI.HtmlControls.HtmlLink()
            
            CType(ctrl,System.Web.UI.IAttributeAccessor).SetAttribute("rel", "stylesheet")
            
            ctrl.Href = "../includes/calendar.css"
            
            Return ctrl
        End Function
        
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function __BuildControl__control2() As System.Web.UI.HtmlControls.HtmlHead
            Dim ctrl As System.Web.UI.HtmlControls.HtmlHead
            ctrl = New System.Web.UI.HtmlControls.HtmlHead("head")
            
            Dim __ctrl As System.Web.UI.HtmlControls.HtmlTitle
            __ctrl = Me.__BuildControl__control3
            
            Dim __parser As System.Web.UI.IParserAccessor
            __parser = CType(ctrl,System.Web.UI.IParserAccessor)
            
            __parser.AddParsedSubObject(__ctrl)
            
            Dim __ctrl1 As System.Web.UI.HtmlControls.HtmlLink
            __ctrl1 = Me.__BuildControl__control4
            
            __parser.AddParsedSubObject(__ctrl1)
            
            Dim __ctrl2 As System.Web.UI.HtmlControls.HtmlLink
            __ctrl2 = Me.__BuildControl__control5
            
            __parser.AddParsedSubObject(__ctrl2)
            
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 4724, true))
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl("<script type=""text/javascript"" src=""../JavaScripts/Lanmetec.js""></script>"))
            
            Return ctrl
        End Function
        
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function __BuildControllblTableDescription() As System.Web.UI.WebControls.Label
            Dim ctrl As System.Web.UI.WebControls.Label
            ctrl = New System.Web.UI.WebControls.Label()
            
            Me.lblTableDescription = ctrl
            
            ctrl.ApplyStyleSheetSkin(Me)
            
            ctrl.ID = "lblTableDescription"
            ctrl.Width = New System.Web.UI.WebControls.Unit(100.0R, System.Web.UI.WebControls.UnitType.Percentage)
            ctrl.Text = "DataSheet DataEntry Preview"
            ctrl.ForeColor = System.Drawing.Color.Black
            
            Return ctrl
        End Function
        
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function __BuildControllblError() As System.Web.UI.WebControls.Label
            Dim ctrl As System.Web.UI.WebControls.Label
            ctrl = New System.Web.UI.WebControls.Label()
            
            Me.lblError = ctrl
            
            ctrl.ApplyStyleSheetSkin(Me)
            
            ctrl.ID = "lblError"
            ctrl.Text = ""
            ctrl.Visible = false
            
            Return ctrl
        End Function
        
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function __BuildControllblMssgForGrid() As System.Web.UI.WebControls.Label
            Dim ctrl As System.Web.UI.WebControls.Label
            ctrl = New System.Web.UI.WebControls.Label()
            
            Me.lblMssgForGrid = ctrl
            
            ctrl.ApplyStyleSheetSkin(Me)
            
            ctrl.ID = "lblMssgForGrid"
            ctrl.Text = ""
            ctrl.Visible = false
            
            Return ctrl
        End Function
        
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function __BuildControlDisplayLayoutsheet1() As Global.ZenleVan.DisplayLayoutsheet
            Dim ctrl As Global.ZenleVan.DisplayLayoutsheet
            ctrl = New Global.ZenleVan.DisplayLayoutsheet()
            
            Me.DisplayLayoutsheet1 = ctrl
            
            ctrl.ApplyStyleSheetSkin(Me)
            
            ctrl.ID = "DisplayLayoutsheet1"
            
            Return ctrl
        End Function
        
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function __BuildControlbtnClose() As System.Web.UI.HtmlControls.HtmlInputButton
            Dim ctrl As System.Web.UI.HtmlControls.HtmlInputButton
            ctrl = New System.Web.UI.HtmlControls.HtmlInputButton()
            
            Me.btnClose = ctrl
            
            CType(ctrl,System.Web.UI.IAttributeAccessor).SetAttribute("type", "button")
            
            ctrl.ID = "btnClose"
            ctrl.Name = "btnClose"
            CType(ctrl,System.Web.UI.IAttributeAccessor).SetAttribute("OnClick", "javascript:window.close();")
            ctrl.Value = "Close"
            CType(ctrl,System.Web.UI.IAttributeAccessor).SetAttribute("class", "gButton")
            
            Return ctrl
        End Function
        
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Function __BuildControlaspnetForm() As System.Web.UI.HtmlControls.HtmlForm
            Dim ctrl As System.Web.UI.HtmlControls.HtmlForm
            ctrl = New System.Web.UI.HtmlControls.HtmlForm()
            
            Me.aspnetForm = ctrl
            
            ctrl.ID = "aspnetForm"
            
            Dim __parser As System.Web.UI.IParserAccessor
            __parser = CType(ctrl,System.Web.UI.IParserAccessor)
            
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4724, 886, true))
            
            Dim __ctrl As System.Web.UI.WebControls.Label
            __ctrl = Me.__BuildControllblTableDescription
            
            __parser.AddParsedSubObject(__ctrl)
            
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5610, 669, true))
            
            Dim __ctrl1 As System.Web.UI.WebControls.Label
            __ctrl1 = Me.__BuildControllblError
            
            __parser.AddParsedSubObject(__ctrl1)
            
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl("</td>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                   </tr>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                   <tr>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                          <td colspan=""2"" class=""BadMsg"" align=""center"" style=""width: 572px"">"))
            
            Dim __ctrl2 As System.Web.UI.WebControls.Label
            __ctrl2 = Me.__BuildControllblMssgForGrid
            
            __parser.AddParsedSubObject(__ctrl2)
            
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6279, 586, true))
            
            Dim __ctrl3 As Global.ZenleVan.DisplayLayoutsheet
            __ctrl3 = Me.__BuildControlDisplayLayoutsheet1
            
            __parser.AddParsedSubObject(__ctrl3)
            
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6865, 500, true))
            
            Dim __ctrl4 As System.Web.UI.HtmlControls.HtmlInputButton
            __ctrl4 = Me.__BuildControlbtnClose
            
            __parser.AddParsedSubObject(__ctrl4)
            
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(7365, 336, true))
            
            Return ctrl
        End Function
        
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub __BuildControlTree(ByVal __ctrl As table_displaylayout_aspx)
            __ctrl.EnableEventValidation = false
            Me.InitializeCulture
            Dim __parser As System.Web.UI.IParserAccessor
            __parser = CType(__ctrl,System.Web.UI.IParserAccessor)
            
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-trans"& _ 
                        "itional.dtd"">"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<html xmlns=""http://www.w3.org/"& _ 
                        "1999/xhtml"" >"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)))
            
            Dim __ctrl1 As System.Web.UI.HtmlControls.HtmlHead
            __ctrl1 = Me.__BuildControl__control2
            
            __parser.AddParsedSubObject(__ctrl1)
            
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<body>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"    "))
            
            Dim __ctrl2 As System.Web.UI.HtmlControls.HtmlForm
            __ctrl2 = Me.__BuildControlaspnetForm
            
            __parser.AddParsedSubObject(__ctrl2)
            
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"</body>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"</html>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)))
            
        End Sub
        
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput
        End Sub
        
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1098405403
        End Function
        
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
        
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return false
            End Get
        End Property
        
        <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New()
            MyBase.New
            Me.AppRelativeVirtualPath = "~/Table/DisplayLayout.aspx"
            If (Global.ASP.table_displaylayout_aspx.__initialized = false) Then
                Global.ASP.table_displaylayout_aspx.__stringResource = Me.ReadStringResource
                Global.ASP.table_displaylayout_aspx.__fileDependencies = Me.GetWrappedFileDependencies(New String() {"~/Table/DisplayLayout.aspx", "~/Table/DisplayLayout.aspx.vb"})
                Global.ASP.table_displaylayout_aspx.__initialized = true
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub
        
        Private Shared __initialized As Boolean
        
        Private Shared __stringResource As Object
        
        Private Shared __fileDependencies As Object
    End Class
End Namespace

Namespace __ASP
    
    Friend Class FastObjectFactory_app_web_displaylayout_aspx_bd2a0289
        
        Private Sub New()
            MyBase.New
        End Sub
        
        Public Shared Function Create_ASP_table_displaylayout_aspx() As Object
            Return New ASP.table_displaylayout_aspx
        End Function
        
    End Class
End Namespace
