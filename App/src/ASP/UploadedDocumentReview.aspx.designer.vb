Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class document_uploadeddocumentreview_aspx
        Inherits Global.Document_UploadedDocumentReview

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Document/UploadedDocumentReview.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies As String() = New String(1) {}
                dependencies(0) = "~/Document/UploadedDocumentReview.aspx"
                dependencies(1) = "~/Document/UploadedDocumentReview.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As HtmlTitle
            Dim titleControl As New HtmlTitle()
            Return titleControl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlLink
            Dim styleLink As New HtmlLink()
            CType(styleLink, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            styleLink.Href = "../includes/style.css"
            Return styleLink
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlHead1() As HtmlHead
            Dim headControl As New HtmlHead("head")
            Head1 = headControl
            headControl.ID = "Head1"
            Dim titleControl As HtmlTitle = __BuildControl__control2()
            Dim parser As IParserAccessor = headControl
            parser.AddParsedSubObject(titleControl)
            Dim styleLink As HtmlLink = __BuildControl__control3()
            parser.AddParsedSubObject(styleLink)
            Return headControl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblWindowTitle() As Label
            Dim titleLabel As New Label()
            lblWindowTitle = titleLabel
            titleLabel.ApplyStyleSheetSkin(Me)
            titleLabel.ID = "lblWindowTitle"
            titleLabel.Width = New Unit(370.0, UnitType.Pixel)
            titleLabel.Font.Bold = True
            titleLabel.ForeColor = System.Drawing.Color.Black
            titleLabel.Text = "Uploaded Documents Available"
            Return titleLabel
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control4(ByVal gridItemStyle As TableItemStyle)
            gridItemStyle.CssClass = "gGridText"
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As BoundColumn
            Dim column As New BoundColumn()
            column.DataField = "DOC_NO"
            column.Visible = False
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As BoundColumn
            Dim column As New BoundColumn()
            column.DataField = "VERSION"
            column.Visible = False
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As BoundColumn
            Dim column As New BoundColumn()
            column.DataField = "USER_ID"
            column.Visible = False
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As DataBoundLiteralControl
            Dim detailLiteral As New DataBoundLiteralControl(1, 1)
            AddHandler detailLiteral.DataBinding, AddressOf __DataBind__control12
            Return detailLiteral
        End Function

        Public Sub __DataBind__control12(ByVal sender As Object, ByVal e As EventArgs)
            Dim detailLiteral As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As DataGridItem = CType(detailLiteral.BindingContainer, DataGridItem)
            detailLiteral.SetDataBoundString(0, HttpUtility.HtmlEncode(Convert.ToString(DataBinder.Eval(container.DataItem, "UPLOAD_DOC_DETAIL"), CultureInfo.CurrentCulture)))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As HyperLink
            Dim nodeLink As New HyperLink()
            nodeLink.TemplateControl = Me
            nodeLink.ApplyStyleSheetSkin(Me)
            nodeLink.CssClass = "gGridText"
            nodeLink.ID = "hlnkNode"
            Dim detailLiteral As DataBoundLiteralControl = __BuildControl__control12()
            Dim parser As IParserAccessor = nodeLink
            parser.AddParsedSubObject(detailLiteral)
            AddHandler nodeLink.DataBinding, AddressOf __DataBinding__control11
            Return nodeLink
        End Function

        Public Sub __DataBinding__control11(ByVal sender As Object, ByVal e As EventArgs)
            Dim nodeLink As HyperLink = CType(sender, HyperLink)
            Dim container As DataGridItem = CType(nodeLink.BindingContainer, DataGridItem)
            nodeLink.NavigateUrl = Convert.ToString("DocumentTempalteDownload.aspx?DOC_NO=" & CStr(DataBinder.Eval(container.DataItem, "DOC_NO")) & "&VERSION=" & DataBinder.Eval(container.DataItem, "VERSION") & "&USER_ID=" & DataBinder.Eval(container.DataItem, "USER_ID") & "&DownloadFor=DocReview", CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control10(ByVal container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                      "))
            Dim nodeLink As HyperLink = __BuildControl__control11()
            parser.AddParsedSubObject(nodeLink)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                  "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As TemplateColumn
            Dim column As New TemplateColumn()
            column.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control10))
            column.HeaderText = ""
            column.ItemStyle.BorderColor = System.Drawing.Color.Black
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control5(ByVal gridColumns As DataGridColumnCollection)
            Dim docNoColumn As BoundColumn = __BuildControl__control6()
            gridColumns.Add(docNoColumn)
            Dim versionColumn As BoundColumn = __BuildControl__control7()
            gridColumns.Add(versionColumn)
            Dim userIdColumn As BoundColumn = __BuildControl__control8()
            gridColumns.Add(userIdColumn)
            Dim linkColumn As TemplateColumn = __BuildControl__control9()
            gridColumns.Add(linkColumn)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlGrdDocReviewBlob() As DataGrid
            Dim reviewGrid As New DataGrid()
            GrdDocReviewBlob = reviewGrid
            reviewGrid.ApplyStyleSheetSkin(Me)
            reviewGrid.ID = "GrdDocReviewBlob"
            reviewGrid.AutoGenerateColumns = False
            reviewGrid.Width = New Unit(100.0, UnitType.Percentage)
            reviewGrid.BorderColor = System.Drawing.Color.Black
            reviewGrid.BorderStyle = BorderStyle.Solid
            __BuildControl__control4(reviewGrid.ItemStyle)
            __BuildControl__control5(reviewGrid.Columns)
            Return reviewGrid
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnCancle() As HtmlInputButton
            Dim cancelButton As New HtmlInputButton()
            btnCancle = cancelButton
            CType(cancelButton, IAttributeAccessor).SetAttribute("type", "Button")
            cancelButton.ID = "btnCancle"
            cancelButton.Value = "Cancel"
            CType(cancelButton, IAttributeAccessor).SetAttribute("class", "gButton")
            CType(cancelButton, IAttributeAccessor).SetAttribute("onclick", "javascript:window.close();")
            Return cancelButton
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim pageForm As New HtmlForm()
            form1 = pageForm
            pageForm.ID = "form1"
            Dim parser As IParserAccessor = pageForm
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 859, True))
            Dim titleLabel As Label = __BuildControllblWindowTitle()
            parser.AddParsedSubObject(titleLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(859, 525, True))
            Dim reviewGrid As DataGrid = __BuildControlGrdDocReviewBlob()
            parser.AddParsedSubObject(reviewGrid)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                      </div>    " & vbCrLf & "                    </td>" & vbCrLf & "                  </tr>" & vbCrLf & "                  <tr>" & vbCrLf & "                    <td align=""center"">" & vbCrLf & "                        "))
            Dim cancelButton As HtmlInputButton = __BuildControlbtnCancle()
            parser.AddParsedSubObject(cancelButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                  </tr>" & vbCrLf & "          </table>" & vbCrLf & "    "))
            Return pageForm
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal pageControl As document_uploadeddocumentreview_aspx)
            pageControl.EnableEventValidation = False
            InitializeCulture()
            Dim parser As IParserAccessor = pageControl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            Dim headControl As HtmlHead = __BuildControlHead1()
            parser.AddParsedSubObject(headControl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            Dim pageForm As HtmlForm = __BuildControlform1()
            parser.AddParsedSubObject(pageForm)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1970575759
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
