Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class controls_documents_ascx
        Inherits Global.Controls_Documents

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Controls/Documents.ascx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                __initialized = True
            End If
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlchkOption() As CheckBox
            Dim ctrl As New CheckBox()
            chkOption = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "chkOption"
            ctrl.Checked = False
            ctrl.AutoPostBack = True
            ctrl.ToolTip = "Click to put tick box selectors against each listed document."
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlMaxbtnLink() As HtmlAnchor
            Dim ctrl As New HtmlAnchor()
            MaxbtnLink = ctrl
            ctrl.ID = "MaxbtnLink"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                        <img src=""images/Close_Icon.gif"" id=""DataMaxImage"" width=""16"" height=""13"" style=""border: 0;""" & vbCrLf & "                                                            alt=""Click to maximize"" />"))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpDocumentAccess() As DropDownList
            Dim ctrl As New DropDownList()
            drpDocumentAccess = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "drpDocumentAccess"
            ctrl.CssClass = "gDropDownList"
            ctrl.Width = New Unit(200.0R, UnitType.Pixel)
            ctrl.EnableViewState = True
            ctrl.AutoPostBack = True
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As ListItem
            Dim item As New ListItem()
            item.Text = "All"
            item.Value = "-1"
            item.Selected = True
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As ListItem
            Dim item As New ListItem()
            item.Text = "Access Database"
            item.Value = "6"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As ListItem
            Dim item As New ListItem()
            item.Text = "Autocad Images"
            item.Value = "18"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As ListItem
            Dim item As New ListItem()
            item.Text = "CSV/Text"
            item.Value = "10"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As ListItem
            Dim item As New ListItem()
            item.Text = "Database Backups"
            item.Value = "17"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As ListItem
            Dim item As New ListItem()
            item.Text = "Excel"
            item.Value = "2"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As ListItem
            Dim item As New ListItem()
            item.Text = "Graphics"
            item.Value = "4"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As ListItem
            Dim item As New ListItem()
            item.Text = "HTML"
            item.Value = "12"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As ListItem
            Dim item As New ListItem()
            item.Text = "MindMaps"
            item.Value = "9"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As ListItem
            Dim item As New ListItem()
            item.Text = "Movie Files"
            item.Value = "15"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As ListItem
            Dim item As New ListItem()
            item.Text = "PDF"
            item.Value = "14"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As ListItem
            Dim item As New ListItem()
            item.Text = "PowerPoint"
            item.Value = "3"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As ListItem
            Dim item As New ListItem()
            item.Text = "Projet Plans"
            item.Value = "5"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As ListItem
            Dim item As New ListItem()
            item.Text = "Scripts"
            item.Value = "7"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As ListItem
            Dim item As New ListItem()
            item.Text = "Sound Files"
            item.Value = "16"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As ListItem
            Dim item As New ListItem()
            item.Text = "Visios"
            item.Value = "8"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As ListItem
            Dim item As New ListItem()
            item.Text = "Word"
            item.Value = "1"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As ListItem
            Dim item As New ListItem()
            item.Text = "XML"
            item.Value = "11"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As ListItem
            Dim item As New ListItem()
            item.Text = "ZIP"
            item.Value = "13"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As ListItem
            Dim item As New ListItem()
            item.Text = "Other"
            item.Value = "99"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(ByVal __ctrl As ListItemCollection)
            __ctrl.Add(__BuildControl__control3())
            __ctrl.Add(__BuildControl__control4())
            __ctrl.Add(__BuildControl__control5())
            __ctrl.Add(__BuildControl__control6())
            __ctrl.Add(__BuildControl__control7())
            __ctrl.Add(__BuildControl__control8())
            __ctrl.Add(__BuildControl__control9())
            __ctrl.Add(__BuildControl__control10())
            __ctrl.Add(__BuildControl__control11())
            __ctrl.Add(__BuildControl__control12())
            __ctrl.Add(__BuildControl__control13())
            __ctrl.Add(__BuildControl__control14())
            __ctrl.Add(__BuildControl__control15())
            __ctrl.Add(__BuildControl__control16())
            __ctrl.Add(__BuildControl__control17())
            __ctrl.Add(__BuildControl__control18())
            __ctrl.Add(__BuildControl__control19())
            __ctrl.Add(__BuildControl__control20())
            __ctrl.Add(__BuildControl__control21())
            __ctrl.Add(__BuildControl__control22())
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpDocumentType() As DropDownList
            Dim ctrl As New DropDownList()
            drpDocumentType = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "drpDocumentType"
            ctrl.Width = New Unit(100.0R, UnitType.Pixel)
            ctrl.CssClass = "gDropDownList"
            ctrl.AutoPostBack = True
            ctrl.EnableViewState = True
            __BuildControl__control2(ctrl.Items)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpDocumentClass() As DropDownList
            Dim ctrl As New DropDownList()
            drpDocumentClass = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.Width = New Unit(130.0R, UnitType.Pixel)
            ctrl.ID = "drpDocumentClass"
            ctrl.CssClass = "gDropDownList"
            ctrl.AutoPostBack = True
            ctrl.EnableViewState = True
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlTDdrpDocumentClass() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            TDdrpDocumentClass = cell
            DirectCast(cell, IAttributeAccessor).SetAttribute("style", "height: 22px")
            cell.VAlign = "middle"
            cell.ID = "TDdrpDocumentClass"
            DirectCast(cell, IAttributeAccessor).SetAttribute("class", "gNormalText")
            cell.Visible = False
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                       Class:&nbsp;" & vbCrLf & "                        "))
            Dim classList As DropDownList = __BuildControldrpDocumentClass()
            parser.AddParsedSubObject(classList)
            Return cell
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlchkShowHiddenDoc() As CheckBox
            Dim ctrl As New CheckBox()
            chkShowHiddenDoc = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "chkShowHiddenDoc"
            ctrl.AutoPostBack = True
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblNoDocument() As Label
            Dim ctrl As New Label()
            lblNoDocument = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lblNoDocument"
            ctrl.CssClass = "gNormalText"
            ctrl.Text = "There are no action items to display"
            ctrl.Visible = False
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlMMPanel() As Panel
            Dim ctrl As New Panel()
            MMPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "MMPanel"
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 97%;")
            ctrl.EnableViewState = False
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlmyGrd() As DataGrid
            Dim ctrl As New DataGrid()
            myGrd = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "myGrd"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlgrdNodeAccess() As DataGrid
            Dim ctrl As New DataGrid()
            grdNodeAccess = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "grdNodeAccess"
            ctrl.Width = New Unit(97.0R, UnitType.Percentage)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlNewNodeBtn() As Button
            Dim ctrl As New Button()
            NewNodeBtn = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "NewNodeBtn"
            ctrl.Text = "New"
            ctrl.CssClass = "gButton"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblNoDocChecked() As Label
            Dim ctrl As New Label()
            lblNoDocChecked = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lblNoDocChecked"
            ctrl.Text = "Select document for status update"
            ctrl.Visible = False
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As ListItem
            Dim item As New ListItem()
            item.Value = "-1"
            item.Text = "--select--"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As ListItem
            Dim item As New ListItem()
            item.Value = "A"
            item.Text = "Active"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As ListItem
            Dim item As New ListItem()
            item.Value = "H"
            item.Text = "Hidden"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control23(ByVal __ctrl As ListItemCollection)
            __ctrl.Add(__BuildControl__control24())
            __ctrl.Add(__BuildControl__control25())
            __ctrl.Add(__BuildControl__control26())
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpStatus() As DropDownList
            Dim ctrl As New DropDownList()
            drpStatus = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.CssClass = "gDropDownList"
            ctrl.ID = "drpStatus"
            __BuildControl__control23(ctrl.Items)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As ListItem
            Dim item As New ListItem()
            item.Value = "-1"
            item.Text = "--select--"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control27(ByVal __ctrl As ListItemCollection)
            __ctrl.Add(__BuildControl__control28())
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpOwningNode() As DropDownList
            Dim ctrl As New DropDownList()
            drpOwningNode = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "drpOwningNode"
            ctrl.CssClass = "gDropDownList"
            ctrl.Width = New Unit(245.0R, UnitType.Pixel)
            ctrl.EnableViewState = True
            __BuildControl__control27(ctrl.Items)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnUpdateDocument() As Button
            Dim ctrl As New Button()
            btnUpdateDocument = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "btnUpdateDocument"
            ctrl.Text = "Update Document"
            ctrl.CssClass = "gButton"
            ctrl.OnClientClick = "javascript:return CheckSelectedItem();"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlpnlStatusAndActions() As Panel
            Dim ctrl As New Panel()
            pnlStatusAndActions = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "pnlStatusAndActions"
            ctrl.CssClass = "gNormalTextGroup"
            ctrl.GroupingText = ChrW(160) & ChrW(160) & ChrW(160) & ChrW(160) & "Bulk Changes(on selected documents)" & ChrW(160) & " "
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 293, True))
            Dim statusList As DropDownList = __BuildControldrpStatus()
            parser.AddParsedSubObject(statusList)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </td>" & vbCrLf & "                                    <td style=""height: 22px"" align=""left"" class=""gNormalText"">" & vbCrLf & "                                        Owning Node: &nbsp;" & vbCrLf & "                                        "))
            Dim owningNodeList As DropDownList = __BuildControldrpOwningNode()
            parser.AddParsedSubObject(owningNodeList)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </td>" & vbCrLf & "                                    <td>" & vbCrLf & "                                        "))
            Dim updateButton As Button = __BuildControlbtnUpdateDocument()
            parser.AddParsedSubObject(updateButton)
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                                </tr>" & vbCrLf & "                            </table>" & vbCrLf & "                        "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlDocumentSelected() As HiddenField
            Dim ctrl As New HiddenField()
            DocumentSelected = ctrl
            ctrl.ID = "DocumentSelected"
            ctrl.Value = "N"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlUpdateStatus() As HiddenField
            Dim ctrl As New HiddenField()
            UpdateStatus = ctrl
            ctrl.ID = "UpdateStatus"
            ctrl.Value = "N"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As controls_documents_ascx)
            Dim optionBox As CheckBox = __BuildControlchkOption()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(optionBox)
            Dim maxLink As HtmlAnchor = __BuildControlMaxbtnLink()
            parser.AddParsedSubObject(maxLink)
            Dim accessList As DropDownList = __BuildControldrpDocumentAccess()
            parser.AddParsedSubObject(accessList)
            Dim typeList As DropDownList = __BuildControldrpDocumentType()
            parser.AddParsedSubObject(typeList)
            Dim classCell As HtmlTableCell = __BuildControlTDdrpDocumentClass()
            parser.AddParsedSubObject(classCell)
            Dim showHiddenBox As CheckBox = __BuildControlchkShowHiddenDoc()
            parser.AddParsedSubObject(showHiddenBox)
            Dim noDocumentLabel As Label = __BuildControllblNoDocument()
            parser.AddParsedSubObject(noDocumentLabel)
            Dim mainPanel As Panel = __BuildControlMMPanel()
            parser.AddParsedSubObject(mainPanel)
            Dim docGrid As DataGrid = __BuildControlmyGrd()
            parser.AddParsedSubObject(docGrid)
            Dim nodeAccessGrid As DataGrid = __BuildControlgrdNodeAccess()
            parser.AddParsedSubObject(nodeAccessGrid)
            Dim newButton As Button = __BuildControlNewNodeBtn()
            parser.AddParsedSubObject(newButton)
            Dim noCheckedLabel As Label = __BuildControllblNoDocChecked()
            parser.AddParsedSubObject(noCheckedLabel)
            Dim actionsPanel As Panel = __BuildControlpnlStatusAndActions()
            parser.AddParsedSubObject(actionsPanel)
            Dim selectedField As HiddenField = __BuildControlDocumentSelected()
            parser.AddParsedSubObject(selectedField)
            Dim statusField As HiddenField = __BuildControlUpdateStatus()
            parser.AddParsedSubObject(statusField)
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __Render__control1))
        End Sub

        Private Sub __Render__control1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            Me.WriteUTF8ResourceString(__w, 293, 2552, True)
            If Not IsNothing(Request.QueryString("FEV")) Then
                Me.WriteUTF8ResourceString(__w, 2845, 301, True)
            Else
                Me.WriteUTF8ResourceString(__w, 3146, 317, True)
            End If
            Me.WriteUTF8ResourceString(__w, 3463, 613, True)
            If Not IsNothing(Request.QueryString("FEV")) Then
                __w.Write(vbCrLf & "                                                <td colspan=""2"">" & vbCrLf & "                                                    ")
                parameterContainer.Controls(0).RenderControl(__w)
                Me.WriteUTF8ResourceString(__w, 4076, 919, True)
            Else
                Me.WriteUTF8ResourceString(__w, 4995, 1386, True)
                parameterContainer.Controls(1).RenderControl(__w)
                __w.Write("</td>" & vbCrLf & "                                                ")
            End If
            Me.WriteUTF8ResourceString(__w, 6381, 986, True)
            If Request.QueryString("FEV") = "DOC" Then
                Me.WriteUTF8ResourceString(__w, 7367, 495, True)
            Else
                Me.WriteUTF8ResourceString(__w, 7862, 1030, True)
            End If
            Me.WriteUTF8ResourceString(__w, 8892, 673, True)
            If Not IsNothing(Request.QueryString("FEV")) Then
                __w.Write(vbCrLf & "                    <td style=""background-image: url(images/IPmLeftBg.gif); height: 22px;"">" & vbCrLf & "                        &nbsp</td>" & vbCrLf & "                    ")
            Else
                __w.Write(vbCrLf & "                    <td style=""background-image: url(images/IPmLeftBg.gif); height: 22px;"">" & vbCrLf & "                        &nbsp</td>" & vbCrLf & "                    ")
            End If
            __w.Write(vbCrLf & "                    <td style=""height: 22px"" align=""left"" valign=""middle"" class=""gNormalText"">" & vbCrLf & "                        Document to show:</td>" & vbCrLf & "                    <td style=""height: 22px;"" align=""left"">" & vbCrLf & "                        ")
            parameterContainer.Controls(2).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 9565, 268, True)
            parameterContainer.Controls(3).RenderControl(__w)
            __w.Write(vbCrLf & "                        </td>" & vbCrLf & "                    ")
            parameterContainer.Controls(4).RenderControl(__w)
            __w.Write(vbCrLf & "                    ")
            If Not IsNothing(Request.QueryString("FEV")) Then
                __w.Write(vbCrLf & "                    <td  style=""height: 22px"" align=""right"" valign=""middle"" class=""gNormalText"">" & vbCrLf & "                        Show Hidden:&nbsp;")
                parameterContainer.Controls(5).RenderControl(__w)
                __w.Write("</td>" & vbCrLf & "                    ")
            End If
            Me.WriteUTF8ResourceString(__w, 9833, 463, True)
            If Not IsNothing(Request.QueryString("FEV")) Then
                __w.Write(vbCrLf & "                                <td style=""background-image: url(images/IPmLeftBg.gif)"">" & vbCrLf & "                                    &nbsp;</td>" & vbCrLf & "                                ")
            Else
                __w.Write(vbCrLf & "                                <td style=""background-image: url(images/IPmLeftBg.gif)"">" & vbCrLf & "                                    &nbsp;</td>" & vbCrLf & "                                ")
            End If
            __w.Write(vbCrLf & "                                <td style=""width: 100%;"" valign=""top"">" & vbCrLf & "                                    <div id=""DIVData"">" & vbCrLf & "                                        ")
            parameterContainer.Controls(6).RenderControl(__w)
            __w.Write(vbCrLf & "                                        ")
            parameterContainer.Controls(7).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 10296, 911, True)
            If Not IsNothing(Request.QueryString("FEV")) Then
                __w.Write(vbCrLf & "                                <td style=""background-image: url(images/IPmLeftBg.gif)"">" & vbCrLf & "                                    &nbsp;</td>" & vbCrLf & "                                ")
            Else
                __w.Write(vbCrLf & "                                <td style=""background-image: url(images/IPmLeftBg.gif)"">" & vbCrLf & "                                    &nbsp;</td>" & vbCrLf & "                                ")
            End If
            __w.Write(vbCrLf & "                            </tr>" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td>" & vbCrLf & "                                    ")
            parameterContainer.Controls(8).RenderControl(__w)
            __w.Write(vbCrLf & "                                </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                        </table>" & vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & "        </td>" & vbCrLf & "    </tr>" & vbCrLf & "    <tr>" & vbCrLf & "        <td>" & vbCrLf & "            ")
            parameterContainer.Controls(9).RenderControl(__w)
            __w.Write(vbCrLf & "        </td>" & vbCrLf & "    </tr>" & vbCrLf & "    <tr>" & vbCrLf & "        <td id=""TDData2"" valign=""top"">" & vbCrLf & "            <table style=""width: 100%; background-color: #EDE6D5"" cellpadding=""0"" cellspacing=""0"">" & vbCrLf & "                <tr>" & vbCrLf & "                    ")
            If Not IsNothing(Request.QueryString("FEV")) Then
                __w.Write(vbCrLf & "                    <td style=""background-image: url(images/IPmLeftBg.gif)"">" & vbCrLf & "                        &nbsp;</td>" & vbCrLf & "                    ")
            Else
                __w.Write(vbCrLf & "                    <td style=""background-image: url(images/IPmLeftBg.gif)"">" & vbCrLf & "                        &nbsp;</td>" & vbCrLf & "                    ")
            End If
            __w.Write(vbCrLf & "                    <td style=""width: 14%"" class=""gNormalText"">" & vbCrLf & "                        &nbsp;" & vbCrLf & "                        ")
            If UserType.ToUpper() <> "V" Then
                parameterContainer.Controls(10).RenderControl(__w)
                __w.Write(vbCrLf & "                        ")
            End If
            Me.WriteUTF8ResourceString(__w, 11207, 343, True)
            parameterContainer.Controls(11).RenderControl(__w)
            __w.Write("</td>" & vbCrLf & "    </tr>" & vbCrLf & "    <tr>" & vbCrLf & "       ")
            If Not IsNothing(Request.QueryString("FEV")) Then
                __w.Write(vbCrLf & "        <td style=""width: 100%"" colspan=""4"">" & vbCrLf & "            <table style=""width: 100%"" cellpadding=""0"" cellspacing=""0"">" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>" & vbCrLf & "                        ")
                parameterContainer.Controls(12).RenderControl(__w)
                __w.Write(vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & "        </td>" & vbCrLf & "        ")
            End If
            __w.Write(vbCrLf & "    </tr>" & vbCrLf & "    <tr>" & vbCrLf & "        <td>" & vbCrLf & "            ")
            parameterContainer.Controls(13).RenderControl(__w)
            __w.Write("            " & vbCrLf & "            ")
            parameterContainer.Controls(14).RenderControl(__w)
            __w.Write(" " & vbCrLf & "        </td>" & vbCrLf & "    </tr>" & vbCrLf & "</table>" & vbCrLf & "</td> </tr> </table> " & vbCrLf & " ")
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
        End Sub
    End Class
End Namespace
