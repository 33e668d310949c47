Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class table_accessdsnform_aspx
        Inherits Global.Table_AccessDSNForm

        Private Shared __initialized As Boolean

        Private Shared __stringResource As Object

        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Table/AccessDSNForm.aspx"
            If Not table_accessdsnform_aspx.__initialized Then
                table_accessdsnform_aspx.__stringResource = Me.ReadStringResource()
                Dim dependencies(1) As String
                dependencies(0) = "~/Table/AccessDSNForm.aspx"
                dependencies(1) = "~/Table/AccessDSNForm.aspx.vb"
                table_accessdsnform_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                table_accessdsnform_aspx.__initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control3() As HtmlTitle
            Dim __ctrl As New HtmlTitle()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl("Create Access DSN"))
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control4() As HtmlLink
            Dim __ctrl As New HtmlLink()
            __ctrl.Href = "../includes/style.css"
            CType(__ctrl, IAttributeAccessor).SetAttribute("rel", "Stylesheet")
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control2() As HtmlHead
            Dim __ctrl As New HtmlHead("head")
            Dim title As HtmlTitle = Me.__BuildControl__control3()
            Dim link As HtmlLink
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(title)
            link = Me.__BuildControl__control4()
            __parser.AddParsedSubObject(link)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 1966, True))
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlImage1() As System.Web.UI.WebControls.Image
            Dim __ctrl As New System.Web.UI.WebControls.Image()
            Me.Image1 = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "Image1"
            __ctrl.ImageUrl = "~/images/Dsnimg.GIF"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control9() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            Dim image As System.Web.UI.WebControls.Image
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl("&nbsp;"))
            image = Me.__BuildControlImage1()
            __parser.AddParsedSubObject(image)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control14() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            __ctrl.ColSpan = 2
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width: 287px; height: 21px;")
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl("&nbsp;"))
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control13(ByVal __ctrl As HtmlTableCellCollection)
            Dim cell As HtmlTableCell = Me.__BuildControl__control14()
            __ctrl.Add(cell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control12() As HtmlTableRow
            Dim __ctrl As New HtmlTableRow()
            Me.__BuildControl__control13(__ctrl.Cells)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel1() As Label
            Dim __ctrl As New Label()
            Me.Label1 = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "Label1"
            __ctrl.Text = "DSN Name: "
            __ctrl.Font.Bold = True
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control17() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            __ctrl.Align = "right"
            __ctrl.VAlign = "top"
            CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gBoldBlackText")
            Dim label As Label = Me.__BuildControlLabel1()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(label)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxtDSNname() As TextBox
            Dim __ctrl As New TextBox()
            Me.txtDSNname = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtDSNname"
            __ctrl.CssClass = "gTextField"
            CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            __ctrl.Width = New Unit(185.0R, UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control18() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            __ctrl.Align = "left"
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width: 211px")
            Dim textBox As TextBox = Me.__BuildControltxtDSNname()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(textBox)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control16(ByVal __ctrl As HtmlTableCellCollection)
            Dim labelCell As HtmlTableCell = Me.__BuildControl__control17()
            __ctrl.Add(labelCell)
            Dim fieldCell As HtmlTableCell = Me.__BuildControl__control18()
            __ctrl.Add(fieldCell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control15() As HtmlTableRow
            Dim __ctrl As New HtmlTableRow()
            Me.__BuildControl__control16(__ctrl.Cells)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel3() As Label
            Dim __ctrl As New Label()
            Me.Label3 = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "Label3"
            __ctrl.Text = "Description:"
            __ctrl.Font.Bold = True
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control21() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            __ctrl.Align = "right"
            __ctrl.VAlign = "top"
            CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gBoldBlackText")
            Dim label As Label = Me.__BuildControlLabel3()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(label)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxtserver() As TextBox
            Dim __ctrl As New TextBox()
            Me.txtserver = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtserver"
            __ctrl.CssClass = "gTextField"
            __ctrl.Width = New Unit(185.0R, UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control22() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width: 211px")
            Dim textBox As TextBox = Me.__BuildControltxtserver()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(textBox)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control20(ByVal __ctrl As HtmlTableCellCollection)
            Dim labelCell As HtmlTableCell = Me.__BuildControl__control21()
            __ctrl.Add(labelCell)
            Dim fieldCell As HtmlTableCell = Me.__BuildControl__control22()
            __ctrl.Add(fieldCell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control19() As HtmlTableRow
            Dim __ctrl As New HtmlTableRow()
            Me.__BuildControl__control20(__ctrl.Cells)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlLabel2() As Label
            Dim __ctrl As New Label()
            Me.Label2 = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "Label2"
            __ctrl.Text = "Data Source: "
            __ctrl.Font.Bold = True
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control25() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            __ctrl.VAlign = "top"
            __ctrl.Align = "right"
            CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gBoldBlackText")
            Dim label As Label = Me.__BuildControlLabel2()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(label)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlFileUpd() As HtmlInputFile
            Dim __ctrl As New HtmlInputFile()
            Me.FileUpd = __ctrl
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "file")
            __ctrl.ID = "FileUpd"
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width: 208px")
            CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gText")
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control26() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            __ctrl.Align = "left"
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width: 211px")
            Dim fileInput As HtmlInputFile = Me.__BuildControlFileUpd()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(fileInput)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control24(ByVal __ctrl As HtmlTableCellCollection)
            Dim labelCell As HtmlTableCell = Me.__BuildControl__control25()
            __ctrl.Add(labelCell)
            Dim fieldCell As HtmlTableCell = Me.__BuildControl__control26()
            __ctrl.Add(fieldCell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control23() As HtmlTableRow
            Dim __ctrl As New HtmlTableRow()
            Me.__BuildControl__control24(__ctrl.Cells)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control29() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl("&nbsp;"))
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnok() As Button
            Dim __ctrl As New Button()
            Me.btnok = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnok"
            CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            __ctrl.Text = "OK"
            __ctrl.Width = New Unit(49.0R, UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtncancel() As HtmlInputButton
            Dim __ctrl As New HtmlInputButton()
            Me.btncancel = __ctrl
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
            __ctrl.ID = "btncancel"
            CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            CType(__ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:window.close();")
            __ctrl.Value = "Cancel"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control30() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            __ctrl.VAlign = "middle"
            __ctrl.Align = "left"
            CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gBoldBlackText")
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width: 211px")
            Dim okButton As Button
            Dim cancelButton As HtmlInputButton
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            okButton = Me.__BuildControlbtnok()
            __parser.AddParsedSubObject(okButton)
            __parser.AddParsedSubObject(New LiteralControl(" "))
            cancelButton = Me.__BuildControlbtncancel()
            __parser.AddParsedSubObject(cancelButton)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control28(ByVal __ctrl As HtmlTableCellCollection)
            Dim emptyCell As HtmlTableCell = Me.__BuildControl__control29()
            __ctrl.Add(emptyCell)
            Dim buttonCell As HtmlTableCell = Me.__BuildControl__control30()
            __ctrl.Add(buttonCell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control27() As HtmlTableRow
            Dim __ctrl As New HtmlTableRow()
            Me.__BuildControl__control28(__ctrl.Cells)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control11(ByVal __ctrl As HtmlTableRowCollection)
            Dim spacerRow As HtmlTableRow = Me.__BuildControl__control12()
            __ctrl.Add(spacerRow)
            Dim nameRow As HtmlTableRow = Me.__BuildControl__control15()
            __ctrl.Add(nameRow)
            Dim descriptionRow As HtmlTableRow = Me.__BuildControl__control19()
            __ctrl.Add(descriptionRow)
            Dim sourceRow As HtmlTableRow = Me.__BuildControl__control23()
            __ctrl.Add(sourceRow)
            Dim buttonRow As HtmlTableRow = Me.__BuildControl__control27()
            __ctrl.Add(buttonRow)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltabmain() As HtmlTable
            Dim __ctrl As New HtmlTable()
            Me.tabmain = __ctrl
            __ctrl.Border = 0
            __ctrl.ID = "tabmain"
            Me.__BuildControl__control11(__ctrl.Rows)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control34() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            __ctrl.ColSpan = 2
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width: 287px; height: 21px;")
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl("&nbsp;"))
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control33(ByVal __ctrl As HtmlTableCellCollection)
            Dim cell As HtmlTableCell = Me.__BuildControl__control34()
            __ctrl.Add(cell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control32() As HtmlTableRow
            Dim __ctrl As New HtmlTableRow()
            Me.__BuildControl__control33(__ctrl.Cells)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblmsg() As Label
            Dim __ctrl As New Label()
            Me.lblmsg = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblmsg"
            CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gBoldBlackText")
            __ctrl.Visible = False
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control37() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            __ctrl.ColSpan = 2
            __ctrl.Align = "center"
            Dim label As Label = Me.__BuildControllblmsg()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(label)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control36(ByVal __ctrl As HtmlTableCellCollection)
            Dim cell As HtmlTableCell = Me.__BuildControl__control37()
            __ctrl.Add(cell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control35() As HtmlTableRow
            Dim __ctrl As New HtmlTableRow()
            Me.__BuildControl__control36(__ctrl.Cells)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control40() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            __ctrl.ColSpan = 2
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control39(ByVal __ctrl As HtmlTableCellCollection)
            Dim cell As HtmlTableCell = Me.__BuildControl__control40()
            __ctrl.Add(cell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control38() As HtmlTableRow
            Dim __ctrl As New HtmlTableRow()
            Me.__BuildControl__control39(__ctrl.Cells)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control43() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl("&nbsp;"))
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlokbtn() As HtmlInputButton
            Dim __ctrl As New HtmlInputButton()
            Me.okbtn = __ctrl
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
            __ctrl.ID = "okbtn"
            CType(__ctrl, IAttributeAccessor).SetAttribute("size", "200px;")
            __ctrl.Value = "Close"
            __ctrl.Visible = False
            __ctrl.Name = "okbtn"
            CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            CType(__ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:window.close();")
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control44() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            __ctrl.Align = "center"
            Dim closeButton As HtmlInputButton = Me.__BuildControlokbtn()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(closeButton)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control42(ByVal __ctrl As HtmlTableCellCollection)
            Dim emptyCell As HtmlTableCell = Me.__BuildControl__control43()
            __ctrl.Add(emptyCell)
            Dim buttonCell As HtmlTableCell = Me.__BuildControl__control44()
            __ctrl.Add(buttonCell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control41() As HtmlTableRow
            Dim __ctrl As New HtmlTableRow()
            Me.__BuildControl__control42(__ctrl.Cells)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control31(ByVal __ctrl As HtmlTableRowCollection)
            Dim spacerRow As HtmlTableRow = Me.__BuildControl__control32()
            __ctrl.Add(spacerRow)
            Dim messageRow As HtmlTableRow = Me.__BuildControl__control35()
            __ctrl.Add(messageRow)
            Dim emptyRow As HtmlTableRow = Me.__BuildControl__control38()
            __ctrl.Add(emptyRow)
            Dim buttonRow As HtmlTableRow = Me.__BuildControl__control41()
            __ctrl.Add(buttonRow)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltabmsg() As HtmlTable
            Dim __ctrl As New HtmlTable()
            Me.tabmsg = __ctrl
            __ctrl.ID = "tabmsg"
            Me.__BuildControl__control31(__ctrl.Rows)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control10() As HtmlTableCell
            Dim __ctrl As New HtmlTableCell("td")
            __ctrl.VAlign = "middle"
            __ctrl.Align = "left"
            Dim mainTable As HtmlTable
            Dim messageTable As HtmlTable
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            mainTable = Me.__BuildControltabmain()
            __parser.AddParsedSubObject(mainTable)
            __parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "                 "))
            messageTable = Me.__BuildControltabmsg()
            __parser.AddParsedSubObject(messageTable)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "               "))
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control8(ByVal __ctrl As HtmlTableCellCollection)
            Dim imageCell As HtmlTableCell = Me.__BuildControl__control9()
            __ctrl.Add(imageCell)
            Dim contentCell As HtmlTableCell = Me.__BuildControl__control10()
            __ctrl.Add(contentCell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control7() As HtmlTableRow
            Dim __ctrl As New HtmlTableRow()
            Me.__BuildControl__control8(__ctrl.Cells)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control6(ByVal __ctrl As HtmlTableRowCollection)
            Dim row As HtmlTableRow = Me.__BuildControl__control7()
            __ctrl.Add(row)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control5() As HtmlTable
            Dim __ctrl As New HtmlTable()
            __ctrl.Border = 0
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "background-color:#F0F0F0; height:310px; width:550px; border-style:ridge; border-width:1px;border-color:Gray;")
            Me.__BuildControl__control6(__ctrl.Rows)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlform1() As HtmlForm
            Dim __ctrl As New HtmlForm()
            Me.form1 = __ctrl
            __ctrl.ID = "form1"
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "background-color:#F0F0F0; height:310px; width:550px; border-style:ridge; border-width:1px;border-color:Gray;")
            Dim outerTable As HtmlTable
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     "))
            outerTable = Me.__BuildControl__control5()
            __parser.AddParsedSubObject(outerTable)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "               "))
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As table_accessdsnform_aspx)
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            head = Me.__BuildControl__control2()
            __parser.AddParsedSubObject(head)
            __parser.AddParsedSubObject(New LiteralControl("<script type=""text/javascript"" src=""../JavaScripts/Lanmetec.js""></script>"))
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body style=""margin-top:0px; margin-left:10px"" id=""btnCatalogs"" topmargin=""5"" bottommargin=""5"" leftmargin=""5"" rightmargin=""5"">" & vbCrLf & "    "))
            form = Me.__BuildControlform1()
            __parser.AddParsedSubObject(form)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(table_accessdsnform_aspx.__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(table_accessdsnform_aspx.__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1454573671
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
