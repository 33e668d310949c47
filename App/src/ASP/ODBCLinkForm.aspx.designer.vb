Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class table_odbclinkform_aspx
        Inherits Global.Table_ODBCLinkForm

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Table/ODBCLinkForm.aspx"
            If Not table_odbclinkform_aspx.__initialized Then
                table_odbclinkform_aspx.__stringResource = Me.ReadStringResource()
                Dim dependencies As String() = New String(1) {}
                dependencies(0) = "~/Table/ODBCLinkForm.aspx"
                dependencies(1) = "~/Table/ODBCLinkForm.aspx.vb"
                table_odbclinkform_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                table_odbclinkform_aspx.__initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As HtmlTitle
            Dim ctrl As HtmlTitle = New HtmlTitle()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("Data Link Properties"))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlLink
            Dim ctrl As HtmlLink = New HtmlLink()
            ctrl.Href = "../includes/style.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "Stylesheet")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlHead1() As HtmlHead
            Dim ctrl As HtmlHead = New HtmlHead("head")
            Me.Head1 = ctrl
            ctrl.ID = "Head1"
            Dim title As HtmlTitle = Me.__BuildControl__control2()
            Dim link As HtmlLink
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(title)
            link = Me.__BuildControl__control3()
            parser.AddParsedSubObject(link)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnTxtButton() As HtmlInputHidden
            Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnTxtButton = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnTxtButton"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control4(ByVal __ctrl As MenuItemStyle)
            __ctrl.CssClass = "tabItem"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control5(ByVal __ctrl As MenuItemStyle)
            __ctrl.CssClass = "tabSelected"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control6(ByVal __ctrl As Style)
            __ctrl.CssClass = "tabHover"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control7(ByVal __ctrl As SubMenuStyle)
            __ctrl.CssClass = "tab"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As MenuItem
            Dim ctrl As MenuItem = New MenuItem()
            ctrl.Text = "<a href='#' onclick=ShowPanels('Connection');>Connection</a>"
            ctrl.NavigateUrl = "#"
            ctrl.Target = "_self"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As MenuItem
            Dim ctrl As MenuItem = New MenuItem()
            ctrl.Text = "<a href='#' onclick=ShowPanels('Refresh');>Refresh</a>"
            ctrl.NavigateUrl = "#"
            ctrl.Target = "_self"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As MenuItem
            Dim ctrl As MenuItem = New MenuItem()
            ctrl.Text = "<a href='#' onclick=ShowPanels('Filter');>Filter</a>"
            ctrl.NavigateUrl = "#"
            ctrl.Target = "_self"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control8(ByVal __ctrl As MenuItemCollection)
            Dim connectionItem As MenuItem = Me.__BuildControl__control9()
            __ctrl.Add(connectionItem)
            Dim refreshItem As MenuItem = Me.__BuildControl__control10()
            __ctrl.Add(refreshItem)
            Dim filterItem As MenuItem = Me.__BuildControl__control11()
            __ctrl.Add(filterItem)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlMenuLinkForms() As Menu
            Dim ctrl As Menu = New Menu()
            Me.MenuLinkForms = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "MenuLinkForms"
            ctrl.DynamicHorizontalOffset = 0
            ctrl.Orientation = Orientation.Horizontal
            Me.__BuildControl__control4(ctrl.StaticMenuItemStyle)
            Me.__BuildControl__control5(ctrl.StaticSelectedStyle)
            Me.__BuildControl__control6(ctrl.StaticHoverStyle)
            Me.__BuildControl__control7(ctrl.StaticMenuStyle)
            Me.__BuildControl__control8(ctrl.Items)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlImage1() As Image
            Dim ctrl As Image = New Image()
            Me.Image1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Image1"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "cursor:hand;")
            ctrl.ImageUrl = "~/images/Reminder.ico"
            ctrl.ToolTip = "Lanmetec is unable to open DSN connection from this computer. It may be deleted, renamed, defined on some other system or not a ODBC Connection!"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlWarning() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.Warning = ctrl
            ctrl.ID = "Warning"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Dim image As Image
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "      "))
            image = Me.__BuildControlImage1()
            parser.AddParsedSubObject(image)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "      <span class=""gText"" style=""color:orange"" >Lanmetec Reminder</span>" & vbCrLf & "               " & vbCrLf & "                        "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlradDataSource() As HtmlInputRadioButton
            Dim ctrl As HtmlInputRadioButton = New HtmlInputRadioButton()
            Me.radDataSource = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "radio")
            ctrl.Name = "Rad"
            ctrl.ID = "radDataSource"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gBoldBlackText")
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "JavaScript:EnableOptions();")
            ctrl.Checked = True
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpDataSource() As DropDownList
            Dim ctrl As DropDownList = New DropDownList()
            Me.drpDataSource = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "drpDataSource"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gText")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:238px")
            CType(ctrl, IAttributeAccessor).SetAttribute("onchange", "document.getElementById('drpInitialCatalog').options.length=0;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnRefresh() As HtmlInputButton
            Dim ctrl As HtmlInputButton = New HtmlInputButton()
            Me.btnRefresh = ctrl
            ctrl.ID = "btnRefresh"
            ctrl.EnableViewState = True
            CType(ctrl, IAttributeAccessor).SetAttribute("title", "Refresh DSN List")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "border-right: 1px solid; border-top: 1px solid; background-image: url(../images/Refresh.ico);" & vbCrLf & "               border-left: 1px solid; width: 35px; border-bottom: 1px solid; background-color: #ff9933; background-position: center center; background-repeat: no-repeat;")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlradConnectionString() As HtmlInputRadioButton
            Dim ctrl As HtmlInputRadioButton = New HtmlInputRadioButton()
            Me.radConnectionString = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "radio")
            ctrl.Name = "Rad"
            ctrl.ID = "radConnectionString"
            ctrl.Value = "Use Connection String:"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gBoldBlackText")
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "JavaScript:EnableOptions();")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtConnection() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtConnection = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtConnection"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gText")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:239px")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnBuild() As HtmlInputButton
            Dim ctrl As HtmlInputButton = New HtmlInputButton()
            Me.btnBuild = ctrl
            ctrl.ID = "btnBuild"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "JavaScript:BuildConnection()")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "border-right: 1px solid; background-position: center center; border-top: 1px solid; background-image: url(../images/ComponentPiece.ico); border-left: 1px solid; width: 29px; border-bottom: 1px solid; background-repeat: no-repeat; background-color: lavender")
            CType(ctrl, IAttributeAccessor).SetAttribute("title", "Build a Connection")
            ctrl.EnableViewState = True
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtUserName() As HtmlInputText
            Dim ctrl As HtmlInputText = New HtmlInputText()
            Me.txtUserName = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            ctrl.ID = "txtUserName"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gText")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:170px")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtPassword() As HtmlInputPassword
            Dim ctrl As HtmlInputPassword = New HtmlInputPassword()
            Me.txtPassword = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "password")
            ctrl.ID = "txtPassword"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gText")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:170px")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As ListItem
            Dim ctrl As ListItem = New ListItem()
            ctrl.Selected = True
            ctrl.Value = "-1"
            ctrl.Text = "--Please Select--"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control12(ByVal __ctrl As ListItemCollection)
            Dim selectItem As ListItem = Me.__BuildControl__control13()
            __ctrl.Add(selectItem)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpInitialCatalog() As DropDownList
            Dim ctrl As DropDownList = New DropDownList()
            Me.drpInitialCatalog = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "drpInitialCatalog"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gText")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 238px")
            CType(ctrl, IAttributeAccessor).SetAttribute("onfocus", "javascript:GetCatalogs();")
            CType(ctrl, IAttributeAccessor).SetAttribute("onchange", "ForQueryBuilder();")
            Me.__BuildControl__control12(ctrl.Items)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnTestConnection() As HtmlInputButton
            Dim ctrl As HtmlInputButton = New HtmlInputButton()
            Me.btnTestConnection = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btnTestConnection"
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "TestConnection1();")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            ctrl.Value = "Test Connection"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "background-image: url(../images/GreenLight.ico); background-repeat: no-repeat")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlConnectionPanel() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.ConnectionPanel = ctrl
            ctrl.ID = "ConnectionPanel"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none; border-style:outset; margin-left:10px;margin-top:10px; border-width:1px;border-color:Gray; height:300px;width:350px;")
            Dim dataSourceRadio As HtmlInputRadioButton
            Dim testButton As HtmlInputButton
            Dim dataSourceList As DropDownList
            Dim refreshButton As HtmlInputButton
            Dim connectionRadio As HtmlInputRadioButton
            Dim connectionText As TextBox
            Dim buildButton As HtmlInputButton
            Dim userNameText As HtmlInputText
            Dim passwordText As HtmlInputPassword
            Dim catalogList As DropDownList
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 286, True))
            dataSourceRadio = Me.__BuildControlradDataSource()
            parser.AddParsedSubObject(dataSourceRadio)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "               <span class=""gBoldBlackText"">Use Data Source Name </span>" & vbCrLf & "          " & vbCrLf & "           </td></tr>" & vbCrLf & "       <tr><td>" & vbCrLf & "       " & vbCrLf & "           "))
            dataSourceList = Me.__BuildControldrpDataSource()
            parser.AddParsedSubObject(dataSourceList)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "         " & vbCrLf & "            "))
            refreshButton = Me.__BuildControlbtnRefresh()
            parser.AddParsedSubObject(refreshButton)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(286, 427, True))
            connectionRadio = Me.__BuildControlradConnectionString()
            parser.AddParsedSubObject(connectionRadio)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "          <span class=""gBoldBlackText"">Use Connection String:</span>" & vbCrLf & "        </td></tr>" & vbCrLf & "        <tr><td> " & vbCrLf & "            "))
            connectionText = Me.__BuildControltxtConnection()
            parser.AddParsedSubObject(connectionText)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "               "))
            buildButton = Me.__BuildControlbtnBuild()
            parser.AddParsedSubObject(buildButton)
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "        <tr><td class=""gBoldBlackText"" style=""height: 14px""> 2. Enter information to log on to the server</td></tr>" & vbCrLf & "         <tr><td class=""gBoldBlackText""> User Name: " & vbCrLf & "           "))
            userNameText = Me.__BuildControltxtUserName()
            parser.AddParsedSubObject(userNameText)
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "        <tr id=""Pwd""><td style=""height: 20px"" class=""gBoldBlackText""> Password:&nbsp;&nbsp;" & vbCrLf & "            "))
            passwordText = Me.__BuildControltxtPassword()
            parser.AddParsedSubObject(passwordText)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(713, 565, True))
            catalogList = Me.__BuildControldrpInitialCatalog()
            parser.AddParsedSubObject(catalogList)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1278, 638, True))
            testButton = Me.__BuildControlbtnTestConnection()
            parser.AddParsedSubObject(testButton)
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "         " & vbCrLf & "       </table>" & vbCrLf & "       "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllastrefresh() As HtmlInputText
            Dim ctrl As HtmlInputText = New HtmlInputText()
            Me.lastrefresh = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            ctrl.ID = "lastrefresh"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gText")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:212px")
            ctrl.Disabled = True
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlRefreshPanel() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.RefreshPanel = ctrl
            ctrl.ID = "RefreshPanel"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none; border-style:outset; margin-left:10px;margin-top:10px; border-width:1px;border-color:Gray; height:300px;width:350px;")
            Dim lastRefreshText As HtmlInputText
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1916, 876, True))
            parser.AddParsedSubObject(New LiteralControl("<table><tr><td class=""gBoldBlackText"">Refresh every <input type=""text"" id=""txtRefreshTime"" class=""gText"" style=""width:40px"" value=""60"" /> minutes</td></tr>" & vbCrLf & "       <tr><td class=""gBoldBlackText"">Refresh by <select id=""drpRefreshType"" class=""gText""><option value=""0"">Overwrite</option><option value=""1"">New rows</option><option value=""2"">Merge</option><option value=""3"">Merge, new day table</option></select></td></tr>" & vbCrLf & "       <tr><td class=""gBoldBlackText"">Last refresh: "))
            lastRefreshText = Me.__BuildControllastrefresh()
            parser.AddParsedSubObject(lastRefreshText)
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "       </table>" & vbCrLf & "       "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnFilterBuild() As HtmlInputButton
            Dim ctrl As HtmlInputButton = New HtmlInputButton()
            Me.btnFilterBuild = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btnFilterBuild"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            ctrl.Value = "Build"
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:CheckPage();")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlFilterPanel() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.FilterPanel = ctrl
            ctrl.ID = "FilterPanel"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none; border-style:outset; margin-left:10px;margin-top:10px; border-width:1px;border-color:Gray;height:300px;width:350px;")
            Dim filterBuildButton As HtmlInputButton
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2792, 420, True))
            filterBuildButton = Me.__BuildControlbtnFilterBuild()
            parser.AddParsedSubObject(filterBuildButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "       </td></tr>" & vbCrLf & "       </table>" & vbCrLf & "       "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnOK() As HtmlInputButton
            Dim ctrl As HtmlInputButton = New HtmlInputButton()
            Me.btnOK = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btnOK"
            ctrl.Value = "OK"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:TestConnectionOK();")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:60px;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnCancel() As HtmlInputButton
            Dim ctrl As HtmlInputButton = New HtmlInputButton()
            Me.btnCancel = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btnCancel"
            ctrl.Value = "Cancel"
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:window.close();")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:60px;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnHelp() As HtmlInputButton
            Dim ctrl As HtmlInputButton = New HtmlInputButton()
            Me.btnHelp = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btnHelp"
            ctrl.Value = "Help"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:Show_Help();")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:60px;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlMainPanel() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.MainPanel = ctrl
            ctrl.ID = "MainPanel"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "background-color:#F0F0F0; height:350px; width:380px; border-style:ridge; border-width:1px;border-color:Gray;")
            Dim warningPanel, connectionPanelCtrl, refreshPanelCtrl, filterPanelCtrl As HtmlGenericControl
            Dim okButton, cancelButton, helpButton As HtmlInputButton
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "      "))
            warningPanel = Me.__BuildControlWarning()
            parser.AddParsedSubObject(warningPanel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "       "))
            connectionPanelCtrl = Me.__BuildControlConnectionPanel()
            parser.AddParsedSubObject(connectionPanelCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "       "))
            refreshPanelCtrl = Me.__BuildControlRefreshPanel()
            parser.AddParsedSubObject(refreshPanelCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "       "))
            filterPanelCtrl = Me.__BuildControlFilterPanel()
            parser.AddParsedSubObject(filterPanelCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "       <div id=""PanelButton"">" & vbCrLf & "       <table style=""width:100%"">" & vbCrLf & "       <tr><td style=""width:60%""></td><td>" & vbCrLf & "       " & vbCrLf & "           "))
            okButton = Me.__BuildControlbtnOK()
            parser.AddParsedSubObject(okButton)
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "           <td>" & vbCrLf & "           "))
            cancelButton = Me.__BuildControlbtnCancel()
            parser.AddParsedSubObject(cancelButton)
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "           <td>" & vbCrLf & "           "))
            helpButton = Me.__BuildControlbtnHelp()
            parser.AddParsedSubObject(helpButton)
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "           " & vbCrLf & "       </table>" & vbCrLf & "       <div>" & vbCrLf & "  </div>" & vbCrLf & "  " & vbCrLf & "      </div>" & vbCrLf & "      "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnDsnName() As HtmlInputHidden
            Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnDsnName = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnDsnName"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnUid() As HtmlInputHidden
            Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnUid = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnUid"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnPwd() As HtmlInputHidden
            Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnPwd = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnPwd"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnDatabase() As HtmlInputHidden
            Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnDatabase = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnDatabase"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim ctrl As HtmlForm = New HtmlForm()
            Me.form1 = ctrl
            ctrl.ID = "form1"
            Dim txtButtonHidden As HtmlInputHidden
            Dim menuCtrl As Menu
            Dim mainPanelCtrl As HtmlGenericControl
            Dim dsnNameHidden, uidHidden, pwdHidden, databaseHidden As HtmlInputHidden
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            txtButtonHidden = Me.__BuildControlhdnTxtButton()
            parser.AddParsedSubObject(txtButtonHidden)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            menuCtrl = Me.__BuildControlMenuLinkForms()
            parser.AddParsedSubObject(menuCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    " & vbCrLf & "      " & vbCrLf & "      "))
            mainPanelCtrl = Me.__BuildControlMainPanel()
            parser.AddParsedSubObject(mainPanelCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "      " & vbCrLf & "     "))
            dsnNameHidden = Me.__BuildControlhdnDsnName()
            parser.AddParsedSubObject(dsnNameHidden)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     "))
            uidHidden = Me.__BuildControlhdnUid()
            parser.AddParsedSubObject(uidHidden)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     "))
            pwdHidden = Me.__BuildControlhdnPwd()
            parser.AddParsedSubObject(pwdHidden)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     "))
            databaseHidden = Me.__BuildControlhdnDatabase()
            parser.AddParsedSubObject(databaseHidden)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     " & vbCrLf & "    "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As table_odbclinkform_aspx)
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            Dim headCtrl As HtmlHead
            Dim formCtrl As HtmlForm
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            headCtrl = Me.__BuildControlHead1()
            parser.AddParsedSubObject(headCtrl)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3212, 30824, True))
            parser.AddParsedSubObject(New LiteralControl("<script type=""text/javascript"" src=""../JavaScripts/Lanmetec.js""></script>"))
            formCtrl = Me.__BuildControlform1()
            parser.AddParsedSubObject(formCtrl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<script type=""text/javascript"">LanmetecStoredLink();</script>" & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(table_odbclinkform_aspx.__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(table_odbclinkform_aspx.__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 917965612
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
