Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class document_documentproperties_aspx
        Inherits Global.Document_DocumentProperties

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Document/DocumentProperties.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(35) As String
                dependencies(0) = "~/Main Controls/navigationbar.ascx.vb"
                dependencies(1) = "~/Controls/Metrics.ascx"
                dependencies(2) = "~/Main Controls/NodalDisplayArea.ascx"
                dependencies(3) = "~/Nodal Display/MyData.ascx.vb"
                dependencies(4) = "~/Main Controls/header.ascx.vb"
                dependencies(5) = "~/Main Controls/DocumentArea.ascx.vb"
                dependencies(6) = "~/Controls/MyData.ascx.vb"
                dependencies(7) = "~/Controls/Documents.ascx"
                dependencies(8) = "~/Main Controls/footer.ascx"
                dependencies(9) = "~/Document/DocumentProperties.aspx.vb"
                dependencies(10) = "~/Controls/Nodes.ascx.vb"
                dependencies(11) = "~/Nodal Display/MyData.ascx"
                dependencies(12) = "~/Main Controls/NodalDisplayArea.ascx.vb"
                dependencies(13) = "~/Controls/Documents.ascx.vb"
                dependencies(14) = "~/Nodal Display/Alerts.ascx"
                dependencies(15) = "~/Controls/favourites.ascx.vb"
                dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(17) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(18) = "~/Nodal Display/Metrics.ascx"
                dependencies(19) = "~/Controls/Alerts.ascx.vb"
                dependencies(20) = "~/Controls/favourites.ascx"
                dependencies(21) = "~/Controls/Alerts.ascx"
                dependencies(22) = "~/Controls/MyData.ascx"
                dependencies(23) = "~/Main Controls/navigationbar.ascx"
                dependencies(24) = "~/Nodal Display/Nodes.ascx"
                dependencies(25) = "~/Main Controls/DocumentArea.ascx"
                dependencies(26) = "~/Nodal Display/Metrics.ascx.vb"
                dependencies(27) = "~/Main Controls/header.ascx"
                dependencies(28) = "~/MasterPage/MasterPage.master.vb"
                dependencies(29) = "~/Nodal Display/Nodes.ascx.vb"
                dependencies(30) = "~/MasterPage/MasterPage.master"
                dependencies(31) = "~/Document/DocumentProperties.aspx"
                dependencies(32) = "~/Main Controls/footer.ascx.vb"
                dependencies(33) = "~/Controls/Nodes.ascx"
                dependencies(34) = "~/Controls/Metrics.ascx.vb"
                dependencies(35) = "~/Nodal Display/Documents.ascx"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnDOC_NO() As HiddenField
            Dim __ctrl As HiddenField = New HiddenField()
            Me.hdnDOC_NO = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ID = "hdnDOC_NO"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnDOC_STATUS() As HiddenField
            Dim __ctrl As HiddenField = New HiddenField()
            Me.hdnDOC_STATUS = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ID = "hdnDOC_STATUS"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblError() As Label
            Dim __ctrl As Label = New Label()
            Me.lblError = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblError"
            __ctrl.Text = ""
            __ctrl.Visible = False
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblNodeDescription() As Label
            Dim __ctrl As Label = New Label()
            Me.lblNodeDescription = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblNodeDescription"
            __ctrl.CssClass = "gText"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlTableNo() As Label
            Dim __ctrl As Label = New Label()
            Me.TableNo = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "TableNo"
            __ctrl.Visible = False
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldrpDocumentNode() As DropDownList
            Dim __ctrl As DropDownList = New DropDownList()
            Me.drpDocumentNode = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpDocumentNode"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gDropDownList"
            __ctrl.Width = New Unit(254, UnitType.Pixel)
            __ctrl.AutoPostBack = True
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblDocumentAlertAction() As Label
            Dim __ctrl As Label = New Label()
            Me.lblDocumentAlertAction = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblDocumentAlertAction"
            __ctrl.CssClass = "gBoldText"
            __ctrl.Text = ""
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlImgForWatch() As ImageButton
            Dim __ctrl As ImageButton = New ImageButton()
            Me.ImgForWatch = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "ImgForWatch"
            __ctrl.Height = New Unit(20, UnitType.Pixel)
            __ctrl.Width = New Unit(50, UnitType.Pixel)
            __ctrl.ImageUrl = "../images/btn_eye_green.jpg"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlImgForCheckIn() As ImageButton
            Dim __ctrl As ImageButton = New ImageButton()
            Me.ImgForCheckIn = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "ImgForCheckIn"
            __ctrl.Height = New Unit(20, UnitType.Pixel)
            __ctrl.Width = New Unit(70, UnitType.Pixel)
            __ctrl.ImageUrl = "../images/btn_checkin.jpg"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlImgForCheckOut() As ImageButton
            Dim __ctrl As ImageButton = New ImageButton()
            Me.ImgForCheckOut = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "ImgForCheckOut"
            __ctrl.Height = New Unit(20, UnitType.Pixel)
            __ctrl.Width = New Unit(70, UnitType.Pixel)
            __ctrl.ImageUrl = "~/images/btn_checkout.jpg"
            __ctrl.OnClientClick = "javascript:checkDownload();javascript:return ShowAlertForCheckOut();"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlImgForReadDoc() As ImageButton
            Dim __ctrl As ImageButton = New ImageButton()
            Me.ImgForReadDoc = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "ImgForReadDoc"
            __ctrl.Height = New Unit(20, UnitType.Pixel)
            __ctrl.Width = New Unit(50, UnitType.Pixel)
            __ctrl.ImageUrl = "~/images/btn_read.jpg"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblLastStatusDetail() As Label
            Dim __ctrl As Label = New Label()
            Me.lblLastStatusDetail = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblLastStatusDetail"
            __ctrl.CssClass = "gNormalTextGroup"
            __ctrl.Width = New Unit(300, UnitType.Pixel)
            __ctrl.Text = ""
            __ctrl.ForeColor = System.Drawing.Color.Gray
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnApproveToNavigate() As Button
            Dim __ctrl As Button = New Button()
            Me.btnApproveToNavigate = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnApproveToNavigate"
            __ctrl.CssClass = "gButton"
            __ctrl.Text = "Approve Staus List"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnReviewToNavigate() As Button
            Dim __ctrl As Button = New Button()
            Me.btnReviewToNavigate = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnReviewToNavigate"
            __ctrl.CssClass = "gButton"
            __ctrl.Text = "Review Staus List"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlpnlStatusAndActions() As Panel
            Dim __ctrl As Panel = New Panel()
            Me.pnlStatusAndActions = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "pnlStatusAndActions"
            __ctrl.CssClass = "gNormalTextGroup"
            __ctrl.GroupingText = ChrW(160) & "Status And Actions: " & ChrW(160) & " "
            Dim __ctrl1 As Label = Me.__BuildControllblDocumentAlertAction()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__ctrl1)
            Dim __ctrl2 As ImageButton = Me.__BuildControlImgForWatch()
            __parser.AddParsedSubObject(__ctrl2)
            Dim __ctrl3 As ImageButton = Me.__BuildControlImgForCheckIn()
            __parser.AddParsedSubObject(__ctrl3)
            Dim __ctrl4 As ImageButton = Me.__BuildControlImgForCheckOut()
            __parser.AddParsedSubObject(__ctrl4)
            Dim __ctrl5 As ImageButton = Me.__BuildControlImgForReadDoc()
            __parser.AddParsedSubObject(__ctrl5)
            Dim __ctrl6 As Label = Me.__BuildControllblLastStatusDetail()
            __parser.AddParsedSubObject(__ctrl6)
            Dim __ctrl7 As Button = Me.__BuildControlbtnApproveToNavigate()
            __parser.AddParsedSubObject(__ctrl7)
            Dim __ctrl8 As Button = Me.__BuildControlbtnReviewToNavigate()
            __parser.AddParsedSubObject(__ctrl8)
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderpnlStatusAndActions))
            Return __ctrl
        End Function

        Private Sub __RenderpnlStatusAndActions(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            __w.Write(vbCrLf & "                    <table border=""0"" width=""100%"">" & vbCrLf & "                        <tr>" & vbCrLf & "                            <td align=""center"" colspan=""1"" class=""gBoldText"" style=""vertical-align: top; width: 70%"">" & vbCrLf & "                                ")
            parameterContainer.Controls(0).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 0, 350, True)
            parameterContainer.Controls(1).RenderControl(__w)
            __w.Write("&nbsp;" & vbCrLf & "                                        </td>" & vbCrLf & "                                        <td>" & vbCrLf & "                                            ")
            If DocStatus = "N" Or DocStatus = "O" Then
                parameterContainer.Controls(2).RenderControl(__w)
                __w.Write(vbCrLf & "                                            ")
            End If
            __w.Write(vbCrLf & "                                        </td>" & vbCrLf & "                                    </tr>" & vbCrLf & "                                    <tr>" & vbCrLf & "                                        <td>" & vbCrLf & "                                            ")
            If DocStatus = "I" Or DocStatus = "C" Then
                parameterContainer.Controls(3).RenderControl(__w)
                __w.Write("&nbsp;" & vbCrLf & "                                           ")
            End If
            __w.Write(vbCrLf & "                                        </td>" & vbCrLf & "                                        <td>" & vbCrLf & "                                            ")
            If DocHasBLOBData Then
                parameterContainer.Controls(4).RenderControl(__w)
                __w.Write(vbCrLf & "                                          ")
            End If
            Me.WriteUTF8ResourceString(__w, 350, 350, True)
            parameterContainer.Controls(5).RenderControl(__w)
            __w.Write("&nbsp;&nbsp;" & vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                        <tr>" & vbCrLf & "                            ")
            If DocStatus = "A" Then
                __w.Write(vbCrLf & "                            <td align=""center"">" & vbCrLf & "                                ")
                parameterContainer.Controls(6).RenderControl(__w)
                __w.Write("</td>" & vbCrLf & "                            ")
            End If
            If DocStatus = "R" Then
                __w.Write(vbCrLf & "                            <td align=""center"">" & vbCrLf & "                                ")
                parameterContainer.Controls(7).RenderControl(__w)
                __w.Write("</td>" & vbCrLf & "                            ")
            End If
            __w.Write(vbCrLf & "                        </tr>" & vbCrLf & "                    </table>" & vbCrLf & "                ")
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControldrpDocumentClass() As DropDownList
            Dim __ctrl As DropDownList = New DropDownList()
            Me.drpDocumentClass = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpDocumentClass"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gDropDownList"
            __ctrl.Width = New Unit(254, UnitType.Pixel)
            __ctrl.AutoPostBack = True
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "6"
            __ctrl.Text = "Access Database"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "18"
            __ctrl.Text = "Autocad Images"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "10"
            __ctrl.Text = "CSV/Text"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "17"
            __ctrl.Text = "Database Backups"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "2"
            __ctrl.Text = "Excel"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "4"
            __ctrl.Text = "Graphics"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "12"
            __ctrl.Text = "HTML"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "9"
            __ctrl.Text = "MindMaps"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "15"
            __ctrl.Text = "Movie Files"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "14"
            __ctrl.Text = "PDF"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "3"
            __ctrl.Text = "PowerPoint"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "5"
            __ctrl.Text = "Project Plans"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "7"
            __ctrl.Text = "Scripts"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "16"
            __ctrl.Text = "Sound Files"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "8"
            __ctrl.Text = "Visio Diagrams"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "1"
            __ctrl.Text = "Word Documents"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "11"
            __ctrl.Text = "XML"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "13"
            __ctrl.Text = "ZIP/Archive"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Value = "99"
            __ctrl.Text = "Other"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(ByVal __ctrl As ListItemCollection)
            Dim __item1 As ListItem = Me.__BuildControl__control3()
            __ctrl.Add(__item1)
            Dim __item2 As ListItem = Me.__BuildControl__control4()
            __ctrl.Add(__item2)
            Dim __item3 As ListItem = Me.__BuildControl__control5()
            __ctrl.Add(__item3)
            Dim __item4 As ListItem = Me.__BuildControl__control6()
            __ctrl.Add(__item4)
            Dim __item5 As ListItem = Me.__BuildControl__control7()
            __ctrl.Add(__item5)
            Dim __item6 As ListItem = Me.__BuildControl__control8()
            __ctrl.Add(__item6)
            Dim __item7 As ListItem = Me.__BuildControl__control9()
            __ctrl.Add(__item7)
            Dim __item8 As ListItem = Me.__BuildControl__control10()
            __ctrl.Add(__item8)
            Dim __item9 As ListItem = Me.__BuildControl__control11()
            __ctrl.Add(__item9)
            Dim __item10 As ListItem = Me.__BuildControl__control12()
            __ctrl.Add(__item10)
            Dim __item11 As ListItem = Me.__BuildControl__control13()
            __ctrl.Add(__item11)
            Dim __item12 As ListItem = Me.__BuildControl__control14()
            __ctrl.Add(__item12)
            Dim __item13 As ListItem = Me.__BuildControl__control15()
            __ctrl.Add(__item13)
            Dim __item14 As ListItem = Me.__BuildControl__control16()
            __ctrl.Add(__item14)
            Dim __item15 As ListItem = Me.__BuildControl__control17()
            __ctrl.Add(__item15)
            Dim __item16 As ListItem = Me.__BuildControl__control18()
            __ctrl.Add(__item16)
            Dim __item17 As ListItem = Me.__BuildControl__control19()
            __ctrl.Add(__item17)
            Dim __item18 As ListItem = Me.__BuildControl__control20()
            __ctrl.Add(__item18)
            Dim __item19 As ListItem = Me.__BuildControl__control21()
            __ctrl.Add(__item19)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControldrpDocumentType() As DropDownList
            Dim __ctrl As DropDownList = New DropDownList()
            Me.drpDocumentType = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpDocumentType"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gDropDownList"
            __ctrl.Width = New Unit(254, UnitType.Pixel)
            Me.__BuildControl__control2(__ctrl.Items)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtDocumentReference() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            Me.txtDocumentReference = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtDocumentReference"
            __ctrl.CssClass = "gTextField"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.Width = New Unit(145, UnitType.Pixel)
            __ctrl.MaxLength = 20
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnNewDocumentReference() As Button
            Dim __ctrl As Button = New Button()
            Me.btnNewDocumentReference = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnNewDocumentReference"
            __ctrl.Text = "New"
            __ctrl.CssClass = "gButton"
            __ctrl.OnClientClick = "if (!ValidateInput()) return false;return confirm('Do you want to generate the new reference no. for the selected Document Node and Document Class?'); "
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnDownLoadTemplate() As Button
            Dim __ctrl As Button = New Button()
            Me.btnDownLoadTemplate = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnDownLoadTemplate"
            __ctrl.Text = "Download Template"
            __ctrl.OnClientClick = "javascript:return ValidateInput();"
            __ctrl.CssClass = "gButton"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtDocumentDescription() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            Me.txtDocumentDescription = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtDocumentDescription"
            __ctrl.CssClass = "gTextField"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.Width = New Unit(435, UnitType.Pixel)
            __ctrl.MaxLength = 80
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtDocumentVersion() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            Me.txtDocumentVersion = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtDocumentVersion"
            __ctrl.CssClass = "gTextField"
            __ctrl.Width = New Unit(75, UnitType.Pixel)
            __ctrl.MaxLength = 10
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnMajor() As Button
            Dim __ctrl As Button = New Button()
            Me.btnMajor = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnMajor"
            __ctrl.CssClass = "gButton"
            __ctrl.Width = New Unit(61, UnitType.Pixel)
            __ctrl.Text = "+ Major"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnMinor() As Button
            Dim __ctrl As Button = New Button()
            Me.btnMinor = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnMinor"
            __ctrl.CssClass = "gButton"
            __ctrl.Width = New Unit(60, UnitType.Pixel)
            __ctrl.Text = "+ Minor"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnSub() As Button
            Dim __ctrl As Button = New Button()
            Me.btnSub = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnSub"
            __ctrl.CssClass = "gButton"
            __ctrl.Width = New Unit(43, UnitType.Pixel)
            __ctrl.Text = "+ Sub"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnSeePreviousVersions() As Button
            Dim __ctrl As Button = New Button()
            Me.btnSeePreviousVersions = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnSeePreviousVersions"
            __ctrl.CssClass = "gButton"
            __ctrl.Width = New Unit(192, UnitType.Pixel)
            __ctrl.Text = "See Previous Versions"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblVersion() As Label
            Dim __ctrl As Label = New Label()
            Me.lblVersion = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblVersion"
            __ctrl.CssClass = "gText"
            __ctrl.Width = New Unit(296, UnitType.Pixel)
            __ctrl.Visible = False
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtSynopsis() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            Me.txtSynopsis = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtSynopsis"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.TextMode = TextBoxMode.MultiLine
            __ctrl.CssClass = "gText"
            __ctrl.Height = New Unit(68, UnitType.Pixel)
            __ctrl.Width = New Unit(300, UnitType.Pixel)
            __ctrl.BackColor = System.Drawing.Color.White
            __ctrl.BorderColor = System.Drawing.Color.FromArgb(224, 224, 224)
            __ctrl.BorderWidth = New Unit(1, UnitType.Pixel)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblCreationDetail() As Label
            Dim __ctrl As Label = New Label()
            Me.lblCreationDetail = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblCreationDetail"
            __ctrl.Text = ""
            __ctrl.CssClass = "gText"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblSubmissionDate() As Label
            Dim __ctrl As Label = New Label()
            Me.lblSubmissionDate = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblSubmissionDate"
            __ctrl.CssClass = "gBoldBlackText"
            __ctrl.Visible = False
            __ctrl.Text = "Last Submitted:"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblSubmissionDetail() As Label
            Dim __ctrl As Label = New Label()
            Me.lblSubmissionDetail = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblSubmissionDetail"
            __ctrl.BorderColor = System.Drawing.SystemColors.GrayText
            __ctrl.BorderStyle = BorderStyle.Solid
            __ctrl.BorderWidth = New Unit(1, UnitType.Pixel)
            __ctrl.Text = ""
            __ctrl.CssClass = "gText"
            __ctrl.Visible = False
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlpnlCreationAndSubmissionDetails() As Panel
            Dim __ctrl As Panel = New Panel()
            Me.pnlCreationAndSubmissionDetails = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "pnlCreationAndSubmissionDetails"
            __ctrl.CssClass = "gNormalTextGroup"
            __ctrl.GroupingText = ChrW(160) & "Document Creation  and Submission Details: " & ChrW(160) & " "
            __ctrl.Height = New Unit(100, UnitType.Pixel)
            __ctrl.Width = New Unit(80, UnitType.Percentage)
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(700, 523, True))
            Dim __ctrl1 As Label = Me.__BuildControllblCreationDetail()
            __parser.AddParsedSubObject(__ctrl1)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1223, 336, True))
            Dim __ctrl2 As Label = Me.__BuildControllblSubmissionDate()
            __parser.AddParsedSubObject(__ctrl2)
            __parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                            <td align=""left"">" & vbCrLf & "                                <table>" & vbCrLf & "                                    <tr>" & vbCrLf & "                                        <td>" & vbCrLf & "                                            "))
            Dim __ctrl3 As Label = Me.__BuildControllblSubmissionDetail()
            __parser.AddParsedSubObject(__ctrl3)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                    </tr>" & vbCrLf & "                                </table>" & vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                    </table>" & vbCrLf & "                "))
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblSubmittedFileURL() As Label
            Dim __ctrl As Label = New Label()
            Me.lblSubmittedFileURL = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.CssClass = "gText"
            __ctrl.ID = "lblSubmittedFileURL"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblAlertDescription() As Label
            Dim __ctrl As Label = New Label()
            Me.lblAlertDescription = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblAlertDescription"
            __ctrl.Text = "Attention: You have a new version available for this document. Select to upload new version."
            __ctrl.ForeColor = System.Drawing.Color.Red
            __ctrl.Font.Names = New String() {"verdana"}
            __ctrl.Font.Size = New FontUnit(New Unit(11, UnitType.Pixel))
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnUploadNewVersion() As Button
            Dim __ctrl As Button = New Button()
            Me.btnUploadNewVersion = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnUploadNewVersion"
            __ctrl.CssClass = "gButton"
            __ctrl.Text = "Upload New Verison"
            __ctrl.Width = New Unit(170, UnitType.Pixel)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlFileUpd() As HtmlInputFile
            Dim __ctrl As HtmlInputFile = New HtmlInputFile()
            Me.FileUpd = __ctrl
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "file")
            __ctrl.ID = "FileUpd"
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width: 298px")
            CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gText")
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlpnlAlerts() As Panel
            Dim __ctrl As Panel = New Panel()
            Me.pnlAlerts = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "pnlAlerts"
            __ctrl.CssClass = "gNormalTextGroup"
            __ctrl.Visible = False
            __ctrl.GroupingText = ChrW(160) & "Alert: " & ChrW(160) & " "
            __ctrl.Height = New Unit(100, UnitType.Percentage)
            __ctrl.Width = New Unit(80, UnitType.Percentage)
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1559, 339, True))
            Dim __ctrl1 As Label = Me.__BuildControllblSubmittedFileURL()
            __parser.AddParsedSubObject(__ctrl1)
            __parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                                            </tr>" & vbCrLf & "                                            -->" & vbCrLf & "                        <tr>" & vbCrLf & "                            <td style=""width: 75%;"" colspan=""3"">" & vbCrLf & "                                "))
            Dim __ctrl2 As Label = Me.__BuildControllblAlertDescription()
            __parser.AddParsedSubObject(__ctrl2)
            __parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                            <!--" & vbCrLf & "                                                "))
            Dim __ctrl3 As Button = Me.__BuildControlbtnUploadNewVersion()
            __parser.AddParsedSubObject(__ctrl3)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                -->" & vbCrLf & "                        </tr>" & vbCrLf & "                        <tr>" & vbCrLf & "                            <td colspan=""3"">" & vbCrLf & "                                "))
            Dim __ctrl4 As HtmlInputFile = Me.__BuildControlFileUpd()
            __parser.AddParsedSubObject(__ctrl4)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                    </table>" & vbCrLf & "                "))
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnSaveDocumentProperties() As Button
            Dim __ctrl As Button = New Button()
            Me.btnSaveDocumentProperties = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnSaveDocumentProperties"
            __ctrl.Text = "Save"
            __ctrl.CssClass = "gButton"
            __ctrl.ToolTip = "Click to save document properties."
            __ctrl.OnClientClick = "javascript:return ValidateFormInput();"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnCancel() As Button
            Dim __ctrl As Button = New Button()
            Me.btnCancel = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnCancel"
            __ctrl.Text = "Cancel"
            __ctrl.CssClass = "gButton"
            __ctrl.OnClientClick = "return OnCancelBtn('../home.aspx')"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlBtnDelete() As Button
            Dim __ctrl As Button = New Button()
            Me.BtnDelete = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "BtnDelete"
            __ctrl.Text = "Delete"
            __ctrl.CssClass = "gButton"
            __ctrl.ToolTip = "Click to Delete Document."
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnCheckIn() As Button
            Dim __ctrl As Button = New Button()
            Me.btnCheckIn = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnCheckIn"
            __ctrl.Text = "Check In"
            __ctrl.CssClass = "gButton"
            __ctrl.OnClientClick = "javascript:return ValidateFormInput();"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContentID(ByVal __ctrl As Control)
            Dim __ctrl1 As HiddenField = Me.__BuildControlhdnDOC_NO()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__ctrl1)
            Dim __ctrl2 As HiddenField = Me.__BuildControlhdnDOC_STATUS()
            __parser.AddParsedSubObject(__ctrl2)
            Dim __ctrl3 As Label = Me.__BuildControllblError()
            __parser.AddParsedSubObject(__ctrl3)
            Dim __ctrl4 As Label = Me.__BuildControllblNodeDescription()
            __parser.AddParsedSubObject(__ctrl4)
            Dim __ctrl5 As Label = Me.__BuildControlTableNo()
            __parser.AddParsedSubObject(__ctrl5)
            Dim __ctrl6 As DropDownList = Me.__BuildControldrpDocumentNode()
            __parser.AddParsedSubObject(__ctrl6)
            Dim __ctrl7 As Panel = Me.__BuildControlpnlStatusAndActions()
            __parser.AddParsedSubObject(__ctrl7)
            Dim __ctrl8 As DropDownList = Me.__BuildControldrpDocumentClass()
            __parser.AddParsedSubObject(__ctrl8)
            Dim __ctrl9 As DropDownList = Me.__BuildControldrpDocumentType()
            __parser.AddParsedSubObject(__ctrl9)
            Dim __ctrl10 As TextBox = Me.__BuildControltxtDocumentReference()
            __parser.AddParsedSubObject(__ctrl10)
            Dim __ctrl11 As Button = Me.__BuildControlbtnNewDocumentReference()
            __parser.AddParsedSubObject(__ctrl11)
            Dim __ctrl12 As Button = Me.__BuildControlbtnDownLoadTemplate()
            __parser.AddParsedSubObject(__ctrl12)
            Dim __ctrl13 As TextBox = Me.__BuildControltxtDocumentDescription()
            __parser.AddParsedSubObject(__ctrl13)
            Dim __ctrl14 As TextBox = Me.__BuildControltxtDocumentVersion()
            __parser.AddParsedSubObject(__ctrl14)
            Dim __ctrl15 As Button = Me.__BuildControlbtnMajor()
            __parser.AddParsedSubObject(__ctrl15)
            Dim __ctrl16 As Button = Me.__BuildControlbtnMinor()
            __parser.AddParsedSubObject(__ctrl16)
            Dim __ctrl17 As Button = Me.__BuildControlbtnSub()
            __parser.AddParsedSubObject(__ctrl17)
            Dim __ctrl18 As Button = Me.__BuildControlbtnSeePreviousVersions()
            __parser.AddParsedSubObject(__ctrl18)
            Dim __ctrl19 As Label = Me.__BuildControllblVersion()
            __parser.AddParsedSubObject(__ctrl19)
            Dim __ctrl20 As TextBox = Me.__BuildControltxtSynopsis()
            __parser.AddParsedSubObject(__ctrl20)
            Dim __ctrl21 As Panel = Me.__BuildControlpnlCreationAndSubmissionDetails()
            __parser.AddParsedSubObject(__ctrl21)
            Dim __ctrl22 As Panel = Me.__BuildControlpnlAlerts()
            __parser.AddParsedSubObject(__ctrl22)
            Dim __ctrl23 As Button = Me.__BuildControlbtnSaveDocumentProperties()
            __parser.AddParsedSubObject(__ctrl23)
            Dim __ctrl24 As Button = Me.__BuildControlbtnCancel()
            __parser.AddParsedSubObject(__ctrl24)
            Dim __ctrl25 As Button = Me.__BuildControlBtnDelete()
            __parser.AddParsedSubObject(__ctrl25)
            Dim __ctrl26 As Button = Me.__BuildControlbtnCheckIn()
            __parser.AddParsedSubObject(__ctrl26)
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderContentID))
        End Sub

        Private Sub __RenderContentID(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            Me.WriteUTF8ResourceString(__w, 1898, 5291, True)
            parameterContainer.Controls(0).RenderControl(__w)
            __w.Write(vbCrLf & "            </td>" & vbCrLf & "            <td>" & vbCrLf & "                ")
            parameterContainer.Controls(1).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 7189, 1901, True)
            If DOC_NO <> 0 Then
                __w.Write(DOC_NO)
                __w.Write(vbCrLf & "                                        ")
            Else
                __w.Write(vbCrLf & "                                        New Document" & vbCrLf & "                                        ")
            End If
            Me.WriteUTF8ResourceString(__w, 9090, 540, True)
            parameterContainer.Controls(2).RenderControl(__w)
            __w.Write(vbCrLf & "            </td>" & vbCrLf & "        </tr>" & vbCrLf & "        <tr>" & vbCrLf & "            <td>" & vbCrLf & "            </td>" & vbCrLf & "            <td colspan=""2"" style=""height: 18px"">" & vbCrLf & "                ")
            parameterContainer.Controls(3).RenderControl(__w)
            __w.Write("</td>" & vbCrLf & "        </tr>" & vbCrLf & "        <!--Document Node -->" & vbCrLf & "        <tr>" & vbCrLf & "            <td style=""width: 25%"">" & vbCrLf & "                &nbsp;")
            parameterContainer.Controls(4).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 9630, 570, True)
            parameterContainer.Controls(5).RenderControl(__w)
            __w.Write(vbCrLf & "            </td>" & vbCrLf & "            &nbsp;&nbsp;" & vbCrLf & "            <td rowspan=""3"" style=""vertical-align: top; width: 50%"">" & vbCrLf & "                <!--Status & Action -->" & vbCrLf & "                ")
            parameterContainer.Controls(6).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 10200, 317, True)
            parameterContainer.Controls(7).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 10517, 336, True)
            parameterContainer.Controls(8).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 10853, 433, True)
            parameterContainer.Controls(9).RenderControl(__w)
            __w.Write(vbCrLf & "                        </td>" & vbCrLf & "                        ")
            If sMode = "N" Then
                __w.Write(vbCrLf & "                        <td>" & vbCrLf & "                            ")
                parameterContainer.Controls(10).RenderControl(__w)
                __w.Write(vbCrLf & "                        </td>" & vbCrLf & "                        <td>" & vbCrLf & "                            ")
                parameterContainer.Controls(11).RenderControl(__w)
                __w.Write(vbCrLf & "                        </td>" & vbCrLf & "                        ")
            End If
            Me.WriteUTF8ResourceString(__w, 11286, 749, True)
            parameterContainer.Controls(12).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 12035, 847, True)
            parameterContainer.Controls(13).RenderControl(__w)
            __w.Write(vbCrLf & "                            ")
            parameterContainer.Controls(14).RenderControl(__w)
            __w.Write(vbCrLf & "                            ")
            parameterContainer.Controls(15).RenderControl(__w)
            __w.Write(vbCrLf & "                            ")
            parameterContainer.Controls(16).RenderControl(__w)
            __w.Write("</td>" & vbCrLf & "                        ")
            If sMode = "E" Or DocPreviousVersion Then
                __w.Write(vbCrLf & "                        <td>" & vbCrLf & "                            &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp;" & vbCrLf & "                            ")
                parameterContainer.Controls(17).RenderControl(__w)
                __w.Write("</td>" & vbCrLf & "                        ")
            End If
            Me.WriteUTF8ResourceString(__w, 12882, 457, True)
            parameterContainer.Controls(18).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 13339, 276, True)
            parameterContainer.Controls(19).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 13615, 309, True)
            parameterContainer.Controls(20).RenderControl(__w)
            __w.Write(vbCrLf & "            </td>" & vbCrLf & "        </tr>" & vbCrLf & "        <!--Alerts -->" & vbCrLf & "        <tr>" & vbCrLf & "            <td style=""width: 45%; vertical-align: top;"" colspan=""3"" align=""center"">" & vbCrLf & "                ")
            parameterContainer.Controls(21).RenderControl(__w)
            __w.Write(vbCrLf & "            </td>" & vbCrLf & "        </tr>" & vbCrLf & "        <tr>" & vbCrLf & "            <td align=""center"" colspan=""3"" valign=""top"">" & vbCrLf & "                ")
            parameterContainer.Controls(22).RenderControl(__w)
            __w.Write(vbCrLf & "                &nbsp; &nbsp;")
            parameterContainer.Controls(23).RenderControl(__w)
            __w.Write("&nbsp; &nbsp;")
            parameterContainer.Controls(24).RenderControl(__w)
            __w.Write("&nbsp; &nbsp;" & vbCrLf & "                ")
            parameterContainer.Controls(25).RenderControl(__w)
            __w.Write(vbCrLf & "                " & vbCrLf & "            </td>" & vbCrLf & "        </tr>" & vbCrLf & "    </table>" & vbCrLf & vbCrLf & "    <script language=""javascript"" type=""text/javascript"">" & vbCrLf & "             doLoad();" & vbCrLf & "function TABLE1_onclick() {" & vbCrLf & vbCrLf & "}" & vbCrLf & vbCrLf & "    </script>" & vbCrLf & vbCrLf)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As document_documentproperties_aspx)
            __ctrl.MasterPageFile = "../MasterPage/MasterPage.master"
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            Me.AddContentTemplate("ContentPlaceHolder1", CType(New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContentID)), ITemplate))
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1757216224
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class
End Namespace
