Option Explicit On

Imports System.Drawing
Imports System.Globalization
Imports System.Web
Imports System.Web.Caching
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class controls_editsheetdatadoctab_ascx
        Inherits Global.Controls_EditSheetDataDocTab

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Controls/EditSheetDataDocTab.ascx"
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

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnAddDoc() As Button
            Dim ctrl As New Button()
            btnAddDoc = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "btnAddDoc"
            ctrl.CssClass = "gButton"
            ctrl.Text = "Add Document"
            ctrl.OnClientClick = "javascript:return CheckDataChangeInEditDataSheet();"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlpnlTabStrip() As Panel
            Dim ctrl As New Panel()
            pnlTabStrip = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "pnlTabStrip"
            ctrl.Direction = ContentDirection.LeftToRight
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(__ctrl As TableItemStyle)
            __ctrl.CssClass = "gText"
            __ctrl.BorderStyle = BorderStyle.Solid
            __ctrl.BorderColor = Color.Black
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control3(__ctrl As TableItemStyle)
            __ctrl.CssClass = "gGridColorHeader"
            __ctrl.BorderStyle = BorderStyle.Solid
            __ctrl.BorderColor = Color.Black
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control6(__ctrl As TableItemStyle)
            __ctrl.BorderColor = Color.Black
            __ctrl.BorderStyle = BorderStyle.Solid
            __ctrl.Width = New Unit(0.0, UnitType.Pixel)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As BoundColumn
            Dim column As New BoundColumn()
            column.HeaderText = ""
            column.DataField = "Doc_No"
            column.Visible = True
            __BuildControl__control6(column.ItemStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LinkButton
            Dim ctrl As New LinkButton()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lnkImg"
            ctrl.Font.Underline = False
            ctrl.ForeColor = Color.Blue
            ctrl.CommandName = "Select"
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control9
            Return ctrl
        End Function

        Public Sub __DataBinding__control9(sender As Object, e As EventArgs)
            Dim container As DataGridItem
            Dim target As LinkButton = CType(sender, LinkButton)
            container = CType(target.BindingContainer, DataGridItem)
            target.Text = HttpUtility.HtmlEncode(Convert.ToString(container.DataItem("DOC_DESC"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control8(__ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControl__control9())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control10(__ctrl As TableItemStyle)
            __ctrl.BorderColor = Color.Black
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As TemplateColumn
            Dim column As New TemplateColumn()
            column.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control8))
            column.HeaderText = "Document Description"
            __BuildControl__control10(column.ItemStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control12(__ctrl As TableItemStyle)
            __ctrl.BorderColor = Color.Black
            __ctrl.BorderStyle = BorderStyle.Solid
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As BoundColumn
            Dim column As New BoundColumn()
            column.HeaderText = "Version"
            column.DataField = "VERSION"
            __BuildControl__control12(column.ItemStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control14(__ctrl As TableItemStyle)
            __ctrl.BorderColor = Color.Black
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As BoundColumn
            Dim column As New BoundColumn()
            column.HeaderText = "Submit Date"
            column.DataField = "Submission_Date"
            column.DataFormatString = "  {0:dd-MMM-yyy HH:mm:ss tt}"
            __BuildControl__control14(column.ItemStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As HtmlImage
            Dim ctrl As New HtmlImage()
            ctrl.TemplateControl = Me
            ctrl.ID = "ImgDocProperty"
            ctrl.Alt = "Click here to see document property"
            ctrl.Src = "~/images/Note_2.gif"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control16(__ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControl__control17())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control18(__ctrl As TableItemStyle)
            __ctrl.BorderColor = Color.Red
            __ctrl.Width = New Unit(4.0, UnitType.Pixel)
            __ctrl.BorderStyle = BorderStyle.Outset
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As TemplateColumn
            Dim column As New TemplateColumn()
            column.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control16))
            column.HeaderText = ""
            __BuildControl__control18(column.ItemStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As HtmlImage
            Dim ctrl As New HtmlImage()
            ctrl.TemplateControl = Me
            ctrl.ID = "ImgDocReadButton"
            ctrl.Alt = "Click here to download Document"
            ctrl.Src = "~/images/book_Icon.gif"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control20(__ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControl__control21())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control22(__ctrl As TableItemStyle)
            __ctrl.BorderColor = Color.Black
            __ctrl.Width = New Unit(3.0, UnitType.Pixel)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As TemplateColumn
            Dim column As New TemplateColumn()
            column.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control20))
            column.HeaderText = ""
            __BuildControl__control22(column.ItemStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control4(__ctrl As DataGridColumnCollection)
            __ctrl.Add(__BuildControl__control5())
            __ctrl.Add(__BuildControl__control7())
            __ctrl.Add(__BuildControl__control11())
            __ctrl.Add(__BuildControl__control13())
            __ctrl.Add(__BuildControl__control15())
            __ctrl.Add(__BuildControl__control19())
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlGridTab() As DataGrid
            Dim ctrl As New DataGrid()
            GridTab = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "GridTab"
            ctrl.AutoGenerateColumns = False
            ctrl.CellPadding = 4
            ctrl.DataKeyField = "Doc_No"
            ctrl.Height = New Unit(50.0, UnitType.Pixel)
            ctrl.BorderColor = Color.Black
            ctrl.BorderStyle = BorderStyle.Solid
            __BuildControl__control2(ctrl.ItemStyle)
            __BuildControl__control3(ctrl.HeaderStyle)
            __BuildControl__control4(ctrl.Columns)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlDocDivData() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            DocDivData = ctrl
            ctrl.ID = "DocDivData"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "position:relative;height:150px;overflow:auto;border:solid 1px #cccccc;")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControlpnlTabStrip())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        " & vbCrLf & "                        "))
            parser.AddParsedSubObject(__BuildControlGridTab())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        " & vbCrLf & "                        " & vbCrLf & "                          "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlImageFromDB() As ImageMap
            Dim ctrl As New ImageMap()
            ImageFromDB = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "ImageFromDB"
            ctrl.ImageAlign = ImageAlign.Middle
            ctrl.Height = New Unit(140.0, UnitType.Pixel)
            ctrl.Width = New Unit(200.0, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblMsg() As LinkButton
            Dim ctrl As New LinkButton()
            lblMsg = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lblMsg"
            ctrl.Text = "Click here to download"
            ctrl.Font.Underline = False
            ctrl.ToolTip = "Click here to download the image"
            ctrl.ForeColor = Color.Blue
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlImgDownload() As ImageButton
            Dim ctrl As New ImageButton()
            ImgDownload = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "ImgDownload"
            ctrl.AlternateText = "Click here to download the image"
            ctrl.ImageUrl = "~/images/book_Icon.gif"
            AddHandler ctrl.Click, AddressOf ImageFromDB_Click
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlPnlImage() As Panel
            Dim ctrl As New Panel()
            PnlImage = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "PnlImage"
            ctrl.Visible = False
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                         "))
            parser.AddParsedSubObject(__BuildControlImageFromDB())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                         "))
            parser.AddParsedSubObject(__BuildControllblMsg())
            parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "                           "))
            parser.AddParsedSubObject(__BuildControlImgDownload())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblNoDocClass() As Label
            Dim ctrl As New Label()
            lblNoDocClass = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lblNoDocClass"
            ctrl.Visible = False
            ctrl.Text = "No document tagged with this table document class."
            ctrl.ForeColor = Color.Red
            ctrl.Font.Size = FontUnit.Small
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(__ctrl As controls_editsheetdatadoctab_ascx)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(__BuildControlbtnAddDoc())
            parser.AddParsedSubObject(__BuildControlDocDivData())
            parser.AddParsedSubObject(__BuildControlPnlImage())
            parser.AddParsedSubObject(__BuildControllblNoDocClass())
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __Render__control1))
        End Sub

        Private Sub __Render__control1(__w As HtmlTextWriter, parameterContainer As Control)
            __w.Write(vbCrLf & "<script language=""javascript"" type=""text/javascript"">" & vbCrLf & vbCrLf & "    var gridViewCtlId  = '")
            __w.Write(GridTab.ClientID)
            ' The resource slice below held the rest of the script and its end; it is blank here, so the script
            ' ends after the grid ID, else the page after it would be read as script.
            __w.Write("';" & vbCrLf & "</script>")
            Me.WriteUTF8ResourceString(__w, 0, 47954, True)
            parameterContainer.Controls(0).RenderControl(__w)
            __w.Write("</td></tr>" & vbCrLf & "                <tr valign=""top"">" & vbCrLf & "                      <td style=""height: 155px;""  valign=""top"">" & vbCrLf & "                       ")
            parameterContainer.Controls(1).RenderControl(__w)
            __w.Write(" " & vbCrLf & "                       </td>" & vbCrLf & "                     " & vbCrLf & "                       <td>" & vbCrLf & "                         ")
            parameterContainer.Controls(2).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 47954, 261, True)
            parameterContainer.Controls(3).RenderControl(__w)
            __w.Write(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            " & vbCrLf & " </table>" & vbCrLf)
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
        End Sub

    End Class
End Namespace
