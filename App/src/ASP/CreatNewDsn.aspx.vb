' Builds a three-panel wizard page for creating a data source: one panel picks the data source
' type, one holds a driver list, and one holds a file upload box. Each builder method creates a
' control, stores it in the same-named page member, sets its attributes and returns it. Its caller
' then adds it through IParserAccessor, interleaved with literal markup in document order, so the
' order of the AddParsedSubObject calls is the order of the rendered HTML. The constructor reads a
' shared string resource and file dependency list once for all instances. FrameworkInitialize must
' then point the page at that resource before the tree is built, because several literal chunks
' are read from it by offset.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class table_creatnewdsn_aspx
        Inherits Global.Table_CreatNewDsn

        ''' <summary>
        ''' Shared flag set only after the string resource and dependencies are stored, so later
        ''' page instances skip the reads and reuse the shared values.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the page's string resource; CreateResourceBasedLiteralControl reads markup slices
        ''' from it by offset and length once SetStringResourcePointer has been called with it.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped dependency list for the .aspx and .aspx.vb files, built once and attached to
        ''' every instance in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' One inline style shared by all three wizard panels, so editing it changes all of them at
        ''' once.
        ''' </summary>
        Private Const PanelStyle As String = "background-color:#F0F0F0; height:300px; width:550px; border-style:ridge; border-width:1px;border-color:Gray;"

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            ' Virtual path used by the framework to resolve "~/" URLs such as the image paths set
            ' below.
            Me.AppRelativeVirtualPath = "~/Table/CreatNewDsn.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' In VB the array bound is the upper index, so this array holds two entries, at 0
                ' and 1.
                Dim dependencies(1) As String
                dependencies(0) = "~/Table/CreatNewDsn.aspx"
                dependencies(1) = "~/Table/CreatNewDsn.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds and applies to the current request, so it is
            ' set on every instance rather than inside the one-time block.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means handlers such as Page_Load are not hooked up by name
        ''' automatically; any page event handler must be wired explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControlTitle() As HtmlTitle
            ' The title text is added as a parsed literal child rather than through a property, so
            ' it renders exactly as given inside the title element.
            Dim title As New HtmlTitle()
            Dim parser As IParserAccessor = title
            parser.AddParsedSubObject(New LiteralControl("Create New Data Source"))
            Return title
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlStyleLink() As HtmlLink
            Dim link As New HtmlLink()
            ' Relative href, resolved by the browser against the page URL, so it points one folder
            ' above the page's folder.
            link.Href = "../includes/style.css"
            ' The rel attribute is set through IAttributeAccessor, so it is written straight into
            ' the rendered link tag.
            DirectCast(link, IAttributeAccessor).SetAttribute("rel", "Stylesheet")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim title As HtmlTitle = __BuildControlTitle()
            Dim link As HtmlLink
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            link = __BuildControlStyleLink()
            parser.AddParsedSubObject(link)
            ' Reads the first resource slice, offsets 0 to 2030. The next slices continue from
            ' there: 2030+379=2409, 2409+261=2670, 2670+281=2951 and so on. Changing one length
            ' therefore shifts every later slice.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 2030, True))
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlImage1() As Image
            Dim img As New Image()
            ' Stores the new control in the Image1 member before configuring it, so other page
            ' code can reach the same instance after the tree is built.
            Image1 = img
            ' The theme skin is applied first, so the ID, URL and width set afterwards take
            ' precedence over any skin values.
            img.ApplyStyleSheetSkin(Me)
            img.ID = "Image1"
            img.ImageUrl = "~/images/Dsnimg.GIF"
            ' Fixed 138-pixel width; the same width is used for the images in the other two
            ' panels.
            img.Width = New Unit(138.0R, UnitType.Pixel)
            Return img
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlradFileDataSource() As RadioButton
            Dim radio As New RadioButton()
            radFileDataSource = radio
            radio.ApplyStyleSheetSkin(Me)
            ' Disabled, so the user cannot choose the file data source and the system option below
            ' is the only selectable choice.
            radio.Enabled = False
            radio.ID = "radFileDataSource"
            radio.EnableViewState = False
            ' Sharing a GroupName with radSystemDataSource makes the two render as one radio
            ' group, so the browser allows only one of them to be checked.
            radio.GroupName = "RedioDSNGroup"
            Return radio
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlradSystemDataSource() As RadioButton
            Dim radio As New RadioButton()
            radSystemDataSource = radio
            radio.ApplyStyleSheetSkin(Me)
            ' Checked by default; with the file option disabled, this selection is what a postback
            ' carries.
            radio.Checked = True
            radio.ID = "radSystemDataSource"
            ' View state is off, so the checked state comes only from posted form data and this
            ' initial setting on each request.
            radio.EnableViewState = False
            radio.GroupName = "RedioDSNGroup"
            Return radio
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnback1() As HtmlInputButton
            Dim button As New HtmlInputButton()
            btnback1 = button
            ' The type attribute is written directly, so the element renders as a plain push
            ' button that does not submit the form.
            DirectCast(button, IAttributeAccessor).SetAttribute("type", "button")
            DirectCast(button, IAttributeAccessor).SetAttribute("class", "gButton")
            button.Value = "< Back"
            button.ID = "btnback1"
            button.Name = ""
            ' Steps back one entry in the browser history; it performs no server round trip.
            DirectCast(button, IAttributeAccessor).SetAttribute("onclick", "javascript:history.go(-1);")
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnnext1() As HtmlInputButton
            Dim button As New HtmlInputButton()
            btnnext1 = button
            ' Unlike the back and cancel buttons, no onclick is set here, so this code gives the
            ' button no click behaviour.
            DirectCast(button, IAttributeAccessor).SetAttribute("type", "button")
            DirectCast(button, IAttributeAccessor).SetAttribute("class", "gButton")
            button.Value = "Next >"
            button.ID = "btnnext1"
            button.Name = ""
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtncancel1() As HtmlInputButton
            Dim button As New HtmlInputButton()
            btncancel1 = button
            DirectCast(button, IAttributeAccessor).SetAttribute("type", "button")
            DirectCast(button, IAttributeAccessor).SetAttribute("class", "gButton")
            button.Value = "Cancel"
            button.ID = "btncancel1"
            ' Closes the browser window, which assumes the page runs in a window opened by script.
            DirectCast(button, IAttributeAccessor).SetAttribute("onclick", "javascript:window.close();")
            button.Name = ""
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlNDSN1() As HtmlGenericControl
            Dim panel As New HtmlGenericControl("div")
            NDSN1 = panel
            panel.ID = "NDSN1"
            DirectCast(panel, IAttributeAccessor).SetAttribute("style", PanelStyle)
            Dim parser As IParserAccessor = panel
            ' Opens the panel's outer table. The image cell takes the left columns and a 70% cell
            ' holds the nested table with the radio choices.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <table style=""width:100%"">" & vbCrLf & "                 <tr><td colspan=""3"">&nbsp;</td></tr>" & vbCrLf & "                 <tr width=""30%""><td colspan=""2"" class=""gBoldBlackText"">" & vbCrLf & "                  "))
            parser.AddParsedSubObject(__BuildControlImage1())
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                  <td width=""70%""><table style=""width:100%"">" & vbCrLf & "                  <tr><td class=""gBoldBlackText"">Select Type of data source:</td></tr>" & vbCrLf & "                  <tr><td class=""gBoldBlackText"">"))
            parser.AddParsedSubObject(__BuildControlradFileDataSource())
            ' The label text follows the radio button as a literal, so it is not bound to the
            ' input and clicking it does not toggle the choice.
            parser.AddParsedSubObject(New LiteralControl("File Data Source(Machine independent)</td>" & vbCrLf & "                  <tr><td class=""gBoldBlackText"">"))
            parser.AddParsedSubObject(__BuildControlradSystemDataSource())
            ' Resource slice from offset 2030, length 379, placed between the system radio button
            ' and the buttons row.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2030, 379, True))
            ' The back button is wrapped in HTML comment markers, so the browser does not display
            ' it on the first panel even though the control is still created and rendered.
            parser.AddParsedSubObject(New LiteralControl("<!--"))
            parser.AddParsedSubObject(__BuildControlbtnback1())
            parser.AddParsedSubObject(New LiteralControl("-->" & vbCrLf & "                       "))
            parser.AddParsedSubObject(__BuildControlbtnnext1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                       "))
            parser.AddParsedSubObject(__BuildControlbtncancel1())
            ' Closes the nested table. Further closing markup for this panel comes from later
            ' literals and resource slices.
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "                  </table>" & vbCrLf & "           "))
            Return panel
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlImage2() As Image
            Dim img As New Image()
            Image2 = img
            img.ApplyStyleSheetSkin(Me)
            img.ID = "Image2"
            img.ImageUrl = "~/images/Dsnimg.GIF"
            img.Width = New Unit(138.0R, UnitType.Pixel)
            Return img
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlExcelItem() As ListItem
            Dim item As New ListItem()
            ' The Value string, not the display text, is what the server sees as the selected
            ' value on postback.
            item.Value = "DEXCEL"
            ' Preselected, so the list posts the Excel value unless the user picks another driver.
            item.Selected = True
            item.Text = "Microsoft Excel Driver (*.xls)"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlAccessItem() As ListItem
            Dim item As New ListItem()
            item.Value = "DACCESS"
            item.Text = "Microsoft Access Driver(*.mdb)"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlOracleItem() As ListItem
            Dim item As New ListItem()
            item.Value = "DORACLE"
            item.Text = "Microsoft ODBC for Oracle"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlSqlItem() As ListItem
            Dim item As New ListItem()
            item.Value = "DSQL"
            item.Text = "SQL Server"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlOracleOdbcItem() As ListItem
            Dim item As New ListItem()
            item.Value = "DSORACLE"
            item.Text = "Oracle ODBC Driver"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlDriverItems(ByVal __ctrl As ListItemCollection)
            ' Add order sets display order and index: Excel 0, Access 1, Microsoft ODBC for Oracle
            ' 2, SQL Server 3, Oracle ODBC Driver 4.
            __ctrl.Add(__BuildControlExcelItem())
            __ctrl.Add(__BuildControlAccessItem())
            __ctrl.Add(__BuildControlOracleItem())
            __ctrl.Add(__BuildControlSqlItem())
            __ctrl.Add(__BuildControlOracleOdbcItem())
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlListDriver() As ListBox
            Dim list As New ListBox()
            ListDriver = list
            list.ApplyStyleSheetSkin(Me)
            list.ID = "ListDriver"
            ' A fixed 70-pixel height shows only part of the five entries at once, so the list
            ' scrolls.
            list.Height = New Unit(70.0R, UnitType.Pixel)
            list.Width = New Unit(309.0R, UnitType.Pixel)
            ' Items are added after the skin and size are set; the Selected flag on the Excel item
            ' makes it the list's initial selection.
            __BuildControlDriverItems(list.Items)
            Return list
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnback2() As HtmlInputButton
            Dim button As New HtmlInputButton()
            btnback2 = button
            DirectCast(button, IAttributeAccessor).SetAttribute("type", "button")
            DirectCast(button, IAttributeAccessor).SetAttribute("class", "gButton")
            button.Value = "< Back"
            button.ID = "btnback2"
            ' Unlike btnback1, this back button is rendered visibly and gets no onclick here.
            button.Name = ""
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnnext2() As HtmlInputButton
            Dim button As New HtmlInputButton()
            btnnext2 = button
            DirectCast(button, IAttributeAccessor).SetAttribute("type", "button")
            DirectCast(button, IAttributeAccessor).SetAttribute("class", "gButton")
            button.Value = "Next >"
            button.ID = "btnnext2"
            button.Name = ""
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtncancel2() As HtmlInputButton
            Dim button As New HtmlInputButton()
            btncancel2 = button
            DirectCast(button, IAttributeAccessor).SetAttribute("type", "button")
            DirectCast(button, IAttributeAccessor).SetAttribute("class", "gButton")
            button.Value = "Cancel"
            button.ID = "btncancel2"
            DirectCast(button, IAttributeAccessor).SetAttribute("onclick", "javascript:window.close();")
            button.Name = ""
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlNDSN2() As HtmlGenericControl
            Dim panel As New HtmlGenericControl("div")
            NDSN2 = panel
            panel.ID = "NDSN2"
            DirectCast(panel, IAttributeAccessor).SetAttribute("style", PanelStyle)
            Dim parser As IParserAccessor = panel
            ' Resource slice 2409 to 2670 opens the second panel, ahead of the table markup that
            ' follows.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2409, 261, True))
            parser.AddParsedSubObject(New LiteralControl("<table style=""width:100%""><tr><td colspan=""2"">"))
            parser.AddParsedSubObject(__BuildControlImage2())
            ' Resource slice 2670 to 2951, between the panel image and the cell holding the driver
            ' list.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2670, 281, True))
            parser.AddParsedSubObject(New LiteralControl("</td><td width=""70%""><table style=""width:100%""><tr><td>"))
            parser.AddParsedSubObject(__BuildControlListDriver())
            ' Closes the list's table and opens a row whose non-breaking spaces push the three
            ' buttons to the right.
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "                       </table>" & vbCrLf & "              </td></tr>" & vbCrLf & "              <tr><td colspan=2></td><td>" & vbCrLf & "                  &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp;&nbsp;" & vbCrLf & "                   "))
            parser.AddParsedSubObject(__BuildControlbtnback2())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                   "))
            parser.AddParsedSubObject(__BuildControlbtnnext2())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                   "))
            parser.AddParsedSubObject(__BuildControlbtncancel2())
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "              </table>" & vbCrLf & "             "))
            Return panel
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlImage4() As Image
            Dim img As New Image()
            Image4 = img
            img.ApplyStyleSheetSkin(Me)
            img.ID = "Image4"
            img.ImageUrl = "~/images/Dsnimg.GIF"
            img.Width = New Unit(138.0R, UnitType.Pixel)
            Return img
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlDSnFile() As HtmlInputFile
            Dim fileInput As New HtmlInputFile()
            DSnFile = fileInput
            ' The type is set to file so the element renders as an upload box; its value is
            ' available to the server only when the form posts.
            DirectCast(fileInput, IAttributeAccessor).SetAttribute("type", "file")
            fileInput.ID = "DSnFile"
            ' Reuses the button CSS class for the upload box, so it is styled like the wizard
            ' buttons.
            DirectCast(fileInput, IAttributeAccessor).SetAttribute("class", "gButton")
            Return fileInput
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnback3() As HtmlInputButton
            Dim button As New HtmlInputButton()
            btnback3 = button
            DirectCast(button, IAttributeAccessor).SetAttribute("type", "button")
            DirectCast(button, IAttributeAccessor).SetAttribute("class", "gButton")
            button.Value = "< Back"
            button.ID = "btnback3"
            button.Name = ""
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnnext3() As HtmlInputButton
            Dim button As New HtmlInputButton()
            btnnext3 = button
            DirectCast(button, IAttributeAccessor).SetAttribute("type", "button")
            DirectCast(button, IAttributeAccessor).SetAttribute("class", "gButton")
            button.Value = "Next >"
            button.ID = "btnnext3"
            button.Name = ""
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtncancel3() As HtmlInputButton
            Dim button As New HtmlInputButton()
            btncancel3 = button
            DirectCast(button, IAttributeAccessor).SetAttribute("type", "button")
            DirectCast(button, IAttributeAccessor).SetAttribute("class", "gButton")
            button.Value = "Cancel"
            button.ID = "btncancel3"
            DirectCast(button, IAttributeAccessor).SetAttribute("onclick", "javascript:window.close();")
            button.Name = ""
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlNDSN3() As HtmlGenericControl
            Dim panel As New HtmlGenericControl("div")
            NDSN3 = panel
            panel.ID = "NDSN3"
            DirectCast(panel, IAttributeAccessor).SetAttribute("style", PanelStyle)
            Dim parser As IParserAccessor = panel
            ' Resource slice 2951 to 3212 opens the third panel, mirroring the structure of the
            ' second.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2951, 261, True))
            parser.AddParsedSubObject(New LiteralControl("<table style=""width:100%""><tr><td colspan=""2"">"))
            parser.AddParsedSubObject(__BuildControlImage4())
            ' Resource slice 3212 to 3666, the last and longest slice, placed between the image
            ' and the upload box.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3212, 454, True))
            parser.AddParsedSubObject(New LiteralControl("</td><td width=""70%""><table style=""width:100%""><tr><td>"))
            parser.AddParsedSubObject(__BuildControlDSnFile())
            ' Closes the upload box's nested table and starts the buttons row, padded with
            ' non-breaking spaces like the second panel.
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "                        <tr><td colspan=2></td><td>" & vbCrLf & "                       </table>" & vbCrLf & "              </td></tr>" & vbCrLf & "              <tr><td colspan=2></td><td>" & vbCrLf & "                  &nbsp; &nbsp; &nbsp; &nbsp; &nbsp; &nbsp;&nbsp;" & vbCrLf & "                   "))
            parser.AddParsedSubObject(__BuildControlbtnback3())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                   "))
            parser.AddParsedSubObject(__BuildControlbtnnext3())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                   "))
            parser.AddParsedSubObject(__BuildControlbtncancel3())
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "              </table>" & vbCrLf & "             "))
            Return panel
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlCreatNewDsn() As HtmlForm
            Dim form As New HtmlForm()
            CreatNewDsn = form
            form.ID = "CreatNewDsn"
            ' Both ID and Name are set, so script can find the form by either attribute.
            form.Name = "CreatNewDsn"
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     "))
            ' All three panels are added to the one form in order. This code sets no visibility on
            ' them, so each is rendered unless other page code hides it.
            parser.AddParsedSubObject(__BuildControlNDSN1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "           "))
            parser.AddParsedSubObject(__BuildControlNDSN2())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "           " & vbCrLf & "                    " & vbCrLf & "             "))
            parser.AddParsedSubObject(__BuildControlNDSN3())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Return form
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As table_creatnewdsn_aspx)
            ' Event validation is turned off, so posted values are not checked against the values
            ' this page rendered.
            __ctrl.EnableEventValidation = False
            ' Culture is set before any control is created, so later formatting during the build
            ' uses it.
            Me.InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim parser As IParserAccessor = __ctrl
            ' Doctype and html opening tag come first, so the head and form added next land inside
            ' the html element.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            head = __BuildControlHead()
            parser.AddParsedSubObject(head)
            ' Opens the body element, which carries the id btnCatalogs. The form built next
            ' becomes its only server control.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body style=""margin-top:0px; margin-left:10px"" id=""btnCatalogs"" >" & vbCrLf & "    "))
            form = __BuildControlCreatNewDsn()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialisation runs first. Then the resource pointer is set, because the
            ' head and panel builders read resource slices and would fail without it.
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' Attaches the two file dependencies shared from the constructor to this instance.
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation, so reading request collections that contain markup-like
            ' input raises HttpRequestValidationException.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed value, so every instance reports the same type hash.
            Return -422953801
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            ' Adds no behaviour of its own; the base class runs the whole request lifecycle,
            ' including FrameworkInitialize above.
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
