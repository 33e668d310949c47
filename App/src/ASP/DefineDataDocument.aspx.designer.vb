Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP

<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class document_definedatadocument_aspx
    Inherits Global.Document_DefineDataDocument
    Implements System.Web.SessionState.IRequiresSessionState

    Private Shared __initialized As Boolean

    Private Shared __stringResource As Object

    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Document/DefineDataDocument.aspx"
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
            dependencies(9) = "~/Controls/Nodes.ascx.vb"
            dependencies(10) = "~/Nodal Display/MyData.ascx"
            dependencies(11) = "~/Main Controls/NodalDisplayArea.ascx.vb"
            dependencies(12) = "~/Controls/Documents.ascx.vb"
            dependencies(13) = "~/Nodal Display/Alerts.ascx"
            dependencies(14) = "~/Controls/favourites.ascx.vb"
            dependencies(15) = "~/Nodal Display/Alerts.ascx.vb"
            dependencies(16) = "~/Nodal Display/Documents.ascx.vb"
            dependencies(17) = "~/Nodal Display/Metrics.ascx"
            dependencies(18) = "~/Document/DefineDataDocument.aspx.vb"
            dependencies(19) = "~/Controls/Alerts.ascx.vb"
            dependencies(20) = "~/Controls/favourites.ascx"
            dependencies(21) = "~/Controls/Alerts.ascx"
            dependencies(22) = "~/Document/DefineDataDocument.aspx"
            dependencies(23) = "~/Controls/MyData.ascx"
            dependencies(24) = "~/Main Controls/navigationbar.ascx"
            dependencies(25) = "~/Nodal Display/Nodes.ascx"
            dependencies(26) = "~/Main Controls/DocumentArea.ascx"
            dependencies(27) = "~/Nodal Display/Metrics.ascx.vb"
            dependencies(28) = "~/Main Controls/header.ascx"
            dependencies(29) = "~/MasterPage/MasterPage.master.vb"
            dependencies(30) = "~/Nodal Display/Nodes.ascx.vb"
            dependencies(31) = "~/MasterPage/MasterPage.master"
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

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblDocDataHeading() As Label
        Dim __ctrl As New Label()
        Me.lblDocDataHeading = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblDocDataHeading"
        __ctrl.CssClass = "gBoldText"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblError() As Label
        Dim __ctrl As New Label()
        Me.lblError = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblError"
        __ctrl.Text = ""
        __ctrl.Visible = False
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldrpDocumentNode() As DropDownList
        Dim __ctrl As New DropDownList()
        Me.drpDocumentNode = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "drpDocumentNode"
        __ctrl.CssClass = "gDropDownList"
        __ctrl.Width = New Unit(254.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldrpDocumentClass() As DropDownList
        Dim __ctrl As New DropDownList()
        Me.drpDocumentClass = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "drpDocumentClass"
        __ctrl.CssClass = "gDropDownList"
        __ctrl.Width = New Unit(254.0R, UnitType.Pixel)
        __ctrl.AutoPostBack = True
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "6"
        __ctrl.Text = "Access Database"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "18"
        __ctrl.Text = "Autocad Images"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "10"
        __ctrl.Text = "CSV/Text"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "17"
        __ctrl.Text = "Database Backups"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "2"
        __ctrl.Text = "Excel"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "4"
        __ctrl.Text = "Graphics"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "12"
        __ctrl.Text = "HTML"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "9"
        __ctrl.Text = "MindMaps"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "15"
        __ctrl.Text = "Movie Files"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "14"
        __ctrl.Text = "PDF"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "3"
        __ctrl.Text = "PowerPoint"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "5"
        __ctrl.Text = "Project Plans"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "7"
        __ctrl.Text = "Scripts"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "16"
        __ctrl.Text = "Sound Files"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "8"
        __ctrl.Text = "Visio Diagrams"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "1"
        __ctrl.Text = "Word Documents"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "11"
        __ctrl.Text = "XML"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "13"
        __ctrl.Text = "ZIP/Archive"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As ListItem
        Dim __ctrl As New ListItem()
        __ctrl.Value = "99"
        __ctrl.Text = "Other"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As ListItemCollection)
        Dim itemAccess As ListItem = Me.__BuildControl__control3()
        __ctrl.Add(itemAccess)
        Dim itemAutocad As ListItem = Me.__BuildControl__control4()
        __ctrl.Add(itemAutocad)
        Dim itemCsv As ListItem = Me.__BuildControl__control5()
        __ctrl.Add(itemCsv)
        Dim itemBackups As ListItem = Me.__BuildControl__control6()
        __ctrl.Add(itemBackups)
        Dim itemExcel As ListItem = Me.__BuildControl__control7()
        __ctrl.Add(itemExcel)
        Dim itemGraphics As ListItem = Me.__BuildControl__control8()
        __ctrl.Add(itemGraphics)
        Dim itemHtml As ListItem = Me.__BuildControl__control9()
        __ctrl.Add(itemHtml)
        Dim itemMindMaps As ListItem = Me.__BuildControl__control10()
        __ctrl.Add(itemMindMaps)
        Dim itemMovies As ListItem = Me.__BuildControl__control11()
        __ctrl.Add(itemMovies)
        Dim itemPdf As ListItem = Me.__BuildControl__control12()
        __ctrl.Add(itemPdf)
        Dim itemPowerPoint As ListItem = Me.__BuildControl__control13()
        __ctrl.Add(itemPowerPoint)
        Dim itemProjectPlans As ListItem = Me.__BuildControl__control14()
        __ctrl.Add(itemProjectPlans)
        Dim itemScripts As ListItem = Me.__BuildControl__control15()
        __ctrl.Add(itemScripts)
        Dim itemSounds As ListItem = Me.__BuildControl__control16()
        __ctrl.Add(itemSounds)
        Dim itemVisio As ListItem = Me.__BuildControl__control17()
        __ctrl.Add(itemVisio)
        Dim itemWord As ListItem = Me.__BuildControl__control18()
        __ctrl.Add(itemWord)
        Dim itemXml As ListItem = Me.__BuildControl__control19()
        __ctrl.Add(itemXml)
        Dim itemZip As ListItem = Me.__BuildControl__control20()
        __ctrl.Add(itemZip)
        Dim itemOther As ListItem = Me.__BuildControl__control21()
        __ctrl.Add(itemOther)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldrpDocumentType() As DropDownList
        Dim __ctrl As New DropDownList()
        Me.drpDocumentType = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "drpDocumentType"
        __ctrl.CssClass = "gDropDownList"
        __ctrl.Width = New Unit(254.0R, UnitType.Pixel)
        Me.__BuildControl__control2(__ctrl.Items)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtDocumentDescription() As TextBox
        Dim __ctrl As New TextBox()
        Me.txtDocumentDescription = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtDocumentDescription"
        __ctrl.CssClass = "gTextField"
        __ctrl.Width = New Unit(435.0R, UnitType.Pixel)
        __ctrl.MaxLength = 80
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtDocumentReference() As TextBox
        Dim __ctrl As New TextBox()
        Me.txtDocumentReference = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtDocumentReference"
        __ctrl.CssClass = "gTextField"
        __ctrl.Width = New Unit(145.0R, UnitType.Pixel)
        __ctrl.MaxLength = 20
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtVersion() As TextBox
        Dim __ctrl As New TextBox()
        Me.txtVersion = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtVersion"
        __ctrl.CssClass = "gTextField"
        __ctrl.Width = New Unit(145.0R, UnitType.Pixel)
        __ctrl.MaxLength = 20
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnMajor() As Button
        Dim __ctrl As New Button()
        Me.btnMajor = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnMajor"
        __ctrl.CssClass = "gButton"
        __ctrl.Text = "+ Major"
        __ctrl.Width = New Unit(61.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnMinor() As Button
        Dim __ctrl As New Button()
        Me.btnMinor = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnMinor"
        __ctrl.CssClass = "gButton"
        __ctrl.Text = "+ Minor"
        __ctrl.Width = New Unit(60.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnSub() As Button
        Dim __ctrl As New Button()
        Me.btnSub = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnSub"
        __ctrl.CssClass = "gButton"
        __ctrl.Text = "+ Sub"
        __ctrl.Width = New Unit(43.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtSynopsis() As TextBox
        Dim __ctrl As New TextBox()
        Me.txtSynopsis = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtSynopsis"
        __ctrl.TextMode = TextBoxMode.MultiLine
        __ctrl.CssClass = "gText"
        __ctrl.Height = New Unit(68.0R, UnitType.Pixel)
        __ctrl.Width = New Unit(300.0R, UnitType.Pixel)
        __ctrl.BackColor = System.Drawing.Color.White
        __ctrl.BorderColor = System.Drawing.Color.FromArgb(224, 224, 224)
        __ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlupdFile() As FileUpload
        Dim __ctrl As New FileUpload()
        Me.updFile = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "updFile"
        __ctrl.CssClass = "gTextField"
        __ctrl.Width = New Unit(435.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblSubmissionDetail() As Label
        Dim __ctrl As New Label()
        Me.lblSubmissionDetail = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblSubmissionDetail"
        __ctrl.CssClass = "gText"
        __ctrl.Width = New Unit(435.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnSaveDocumentProperties() As Button
        Dim __ctrl As New Button()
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

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnCancel() As Button
        Dim __ctrl As New Button()
        Me.btnCancel = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnCancel"
        __ctrl.Text = "Cancel"
        __ctrl.CssClass = "gButton"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContentID(ByVal __ctrl As Control)
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 3825, True))
        Dim headingLabel As Label = Me.__BuildControllblDocDataHeading()
        __parser.AddParsedSubObject(headingLabel)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3825, 376, True))
        Dim errorLabel As Label = Me.__BuildControllblError()
        __parser.AddParsedSubObject(errorLabel)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "         </td>" & vbCrLf & "     </tr>" & vbCrLf & "     <!--Document Node -->" & vbCrLf & "     <tr style=""height:10px"">" & vbCrLf & "        <td class=""gBoldBlackText"" style=""vertical-align:top;width:25%"">Document Node:</td>" & vbCrLf & "        <td style=""vertical-align:top;width:28%""> "))
        Dim nodeList As DropDownList = Me.__BuildControldrpDocumentNode()
        __parser.AddParsedSubObject(nodeList)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4201, 302, True))
        Dim classList As DropDownList = Me.__BuildControldrpDocumentClass()
        __parser.AddParsedSubObject(classList)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4503, 260, True))
        Dim typeList As DropDownList = Me.__BuildControldrpDocumentType()
        __parser.AddParsedSubObject(typeList)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4763, 256, True))
        Dim descriptionBox As TextBox = Me.__BuildControltxtDocumentDescription()
        __parser.AddParsedSubObject(descriptionBox)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5019, 438, True))
        Dim referenceBox As TextBox = Me.__BuildControltxtDocumentReference()
        __parser.AddParsedSubObject(referenceBox)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5457, 419, True))
        Dim versionBox As TextBox = Me.__BuildControltxtVersion()
        __parser.AddParsedSubObject(versionBox)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "             &nbsp;" & vbCrLf & "             "))
        Dim majorButton As Button = Me.__BuildControlbtnMajor()
        __parser.AddParsedSubObject(majorButton)
        Dim minorButton As Button = Me.__BuildControlbtnMinor()
        __parser.AddParsedSubObject(minorButton)
        Dim subButton As Button = Me.__BuildControlbtnSub()
        __parser.AddParsedSubObject(subButton)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5876, 426, True))
        Dim synopsisBox As TextBox = Me.__BuildControltxtSynopsis()
        __parser.AddParsedSubObject(synopsisBox)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6302, 283, True))
        Dim fileUpload As FileUpload = Me.__BuildControlupdFile()
        __parser.AddParsedSubObject(fileUpload)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6585, 504, True))
        Dim submissionLabel As Label = Me.__BuildControllblSubmissionDetail()
        __parser.AddParsedSubObject(submissionLabel)
        __parser.AddParsedSubObject(New LiteralControl("</td> " & vbCrLf & "      </tr>" & vbCrLf & "      <tr><td>&nbsp;</td></tr>" & vbCrLf & "      <tr>" & vbCrLf & "            <td align=""center"" colspan=""3"" valign=""top"">" & vbCrLf & "              "))
        Dim saveButton As Button = Me.__BuildControlbtnSaveDocumentProperties()
        __parser.AddParsedSubObject(saveButton)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                &nbsp;&nbsp;"))
        Dim cancelButton As Button = Me.__BuildControlbtnCancel()
        __parser.AddParsedSubObject(cancelButton)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            </td>" & vbCrLf & "       </tr>" & vbCrLf & "  </table>" & vbCrLf & "           " & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As document_definedatadocument_aspx)
        __ctrl.MasterPageFile = "../MasterPage/MasterPage.master"
        __ctrl.EnableEventValidation = False
        Me.InitializeCulture()
        Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContentID)))
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 236556354
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
