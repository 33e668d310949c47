' Builds and renders a pop-up page for writing a calculation formula. It has a text area, a table
' of clickable data columns plus operator and function rows, and Parse, Cancel and Save buttons.
' Clicking a row runs client script that inserts its column name or token at the cursor in the
' text area, and none of the buttons submits the form. FrameworkInitialize builds the control tree
' through BuildControlTree, BuildHead and BuildForm1. At render time RenderForm1 writes static
' markup from a shared string resource between the form's five children, which it picks by
' position. The first constructed instance loads the resource and file dependencies into shared
' fields, and every later request reuses them.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports BrateZo
Namespace ASP
''' <summary>
''' The Build methods store their controls in the inherited fields CalcArea, rpt_DataFeilds,
''' btn_Parse, btn_Cancel, btn_Save and form1, so Table_Calculation code can reach them after
''' FrameworkInitialize.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class table_calculation_aspx
    Inherits Global.Table_Calculation

    ''' <summary>
    ''' Opening tag for every data cell, used by both the data-bound item rows and the fixed
    ''' operator rows, so a style change here reaches both.
    ''' </summary>
    Private Const RowCell As String = "<td class=""gNormalText"" style=""border: solid 1pt Gray;"">"
    ''' <summary>
    ''' Hover highlight handlers plus the start of an onmousedown attribute, left open after its
    ''' quote; whatever follows must write the script and then a closing quote.
    ''' </summary>
    Private Const RowHandlers As String = vbCrLf & "onmouseover =""this.style.background='#E6E6FA';this.style.cursor='hand'"" " & vbCrLf & "onmouseout =""this.style.background='';"" " & vbCrLf & "onmousedown="""

    ''' <summary>
    ''' Shared by all instances of the page: set by the first constructor and read by
    ''' FrameworkInitialize on every request.
    ''' </summary>
    Private Shared initialized As Boolean
    Private Shared stringResource As Object
    Private Shared fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Table/Calculation.aspx"
        ' Only the first instance loads the string resource and wraps the two dependency paths;
        ' later instances reuse the shared copies, which must exist before FrameworkInitialize
        ' runs.
        If Not initialized Then
            stringResource = Me.ReadStringResource()
            Dim dependencies(1) As String
            dependencies(0) = "~/Table/Calculation.aspx"
            dependencies(1) = "~/Table/Calculation.aspx.vb"
            fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            initialized = True
        End If
        ' Set on each construction, outside the one-time block; the value is in seconds, about 347
        ' days.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            ' Returning False means handlers such as Page_Load are not hooked up by name
            ' automatically.
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildTitle() As HtmlTitle
        Dim title As New HtmlTitle()
        Dim parser As IParserAccessor = title
        parser.AddParsedSubObject(New LiteralControl("Calculation Definition"))
        Return title
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildStyleLink() As HtmlLink
        Dim styleLink As New HtmlLink()
        styleLink.Href = "../includes/style.css"
        CType(styleLink, IAttributeAccessor).SetAttribute("rel", "Stylesheet")
        Return styleLink
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildHead() As HtmlHead
        Dim head As New HtmlHead("head")
        Dim title As HtmlTitle = BuildTitle()
        Dim styleLink As HtmlLink
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(title)
        styleLink = BuildStyleLink()
        parser.AddParsedSubObject(styleLink)
        ' First resource span: offset 0, length 4020; RenderForm1 starts at offset 4020, right
        ' where this one ends.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 4020, False))
        ' Added after the resource literal, so the script tag follows whatever that span writes
        ' into the head.
        parser.AddParsedSubObject(New LiteralControl("<script type=""text/javascript"" src=""../JavaScripts/Lanmetec.js""></script>"))
        Return head
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildCalcArea() As HtmlTextArea
        Dim area As New HtmlTextArea()
        CalcArea = area
        area.Rows = 5
        area.Cols = 5
        ' The same id is used by the body onload, every insertAtCursor call and the item rows'
        ' focus call, so renaming it breaks all of them.
        area.ID = "CalcArea"
        area.Name = "CalcArea"
        CType(area, IAttributeAccessor).SetAttribute("style", "width:100%; height:100px;")
        CType(area, IAttributeAccessor).SetAttribute("class", "gBoldText")
        Return area
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildHeaderTemplate(ByVal container As Control)
        Dim parser As IParserAccessor = container
        ' Emits only the header row; RenderForm1 writes the enclosing table tag before the
        ' repeater renders.
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "<tr style=""background-image: url(../images/IPmTopBg.gif); height:18px;"">  " & vbCrLf & "<td class=""gBoldText"" style=""border: solid 1pt Gray;""> " & vbCrLf & "Column" & vbCrLf & "</td> " & vbCrLf & "<td class=""gBoldText"" style=""border: solid 1pt Gray;"">" & vbCrLf & "Description" & vbCrLf & "</td>" & vbCrLf & "</tr> " & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildItemRow() As DataBoundLiteralControl
        ' Three static and two data-bound strings render alternately: static 0, bound 0, static 1,
        ' bound 1, static 2. For a column named Price this gives <tr id="Ctrl_Price", then
        ' RowHandlers, then the insertAtCursor script for Price, then the closing quote and an
        ' open first cell.
        Dim row As New DataBoundLiteralControl(3, 2)
        row.TemplateControl = Me
        row.SetStaticString(0, " " & vbCrLf & "<tr id=""")
        row.SetStaticString(1, """" & RowHandlers)
        ' Static 2 closes the onmousedown quote and the tr tag, then opens the first cell that
        ' BuildItemTemplate fills with the column label.
        row.SetStaticString(2, """ >  " & vbCrLf & RowCell & "  " & vbCrLf)
        ' The bound strings are filled only when DataBinding fires, so a row gets its id and
        ' script only after the repeater is data bound.
        AddHandler row.DataBinding, AddressOf DataBindItemRow
        Return row
    End Function

    ''' <summary>
    ''' Reads the item's "column" field twice: once for the row id with a Ctrl_ prefix, and once as
    ''' the text the mousedown script inserts into CalcArea before refocusing it.
    ''' </summary>
    Public Sub DataBindItemRow(ByVal sender As Object, ByVal e As EventArgs)
        Dim row As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim container As RepeaterItem = CType(row.BindingContainer, RepeaterItem)
        row.SetDataBoundString(0, Convert.ToString("Ctrl_" & DataBinder.Eval(container.DataItem, "column"), CultureInfo.CurrentCulture))
        ' The char literal supplies the closing single quote of the insertAtCursor argument.
        row.SetDataBoundString(1, Convert.ToString("javascript:insertAtCursor('CalcArea','" & DataBinder.Eval(container.DataItem, "column") & "'"c & ");document.getElementById('CalcArea').focus();", CultureInfo.CurrentCulture))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildColumnLabel() As Label
        Dim columnLabel As New Label()
        columnLabel.TemplateControl = Me
        columnLabel.ApplyStyleSheetSkin(Me)
        columnLabel.ID = "lbl_Column"
        AddHandler columnLabel.DataBinding, AddressOf DataBindColumnLabel
        Return columnLabel
    End Function

    ''' <summary>
    ''' Each data item must expose a "column" field for DataBinder.Eval; Convert.ToString turns a
    ''' Nothing value into an empty label.
    ''' </summary>
    Public Sub DataBindColumnLabel(ByVal sender As Object, ByVal e As EventArgs)
        Dim columnLabel As Label = CType(sender, Label)
        Dim container As RepeaterItem = CType(columnLabel.BindingContainer, RepeaterItem)
        columnLabel.Text = Convert.ToString(DataBinder.Eval(container.DataItem, "column"), CultureInfo.CurrentCulture)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildDescriptionLabel() As Label
        Dim descriptionLabel As New Label()
        descriptionLabel.TemplateControl = Me
        descriptionLabel.ApplyStyleSheetSkin(Me)
        descriptionLabel.ID = "lbl_Description"
        AddHandler descriptionLabel.DataBinding, AddressOf DataBindDescriptionLabel
        Return descriptionLabel
    End Function

    ''' <summary>
    ''' Same pattern as DataBindColumnLabel, but reading the "description" field.
    ''' </summary>
    Public Sub DataBindDescriptionLabel(ByVal sender As Object, ByVal e As EventArgs)
        Dim descriptionLabel As Label = CType(sender, Label)
        Dim container As RepeaterItem = CType(descriptionLabel.BindingContainer, RepeaterItem)
        descriptionLabel.Text = Convert.ToString(DataBinder.Eval(container.DataItem, "description"), CultureInfo.CurrentCulture)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildItemTemplate(ByVal container As Control)
        Dim row As DataBoundLiteralControl = BuildItemRow()
        Dim columnLabel As Label
        Dim descriptionLabel As Label
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(row)
        columnLabel = BuildColumnLabel()
        parser.AddParsedSubObject(columnLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</td> " & vbCrLf & RowCell & "  " & vbCrLf))
        descriptionLabel = BuildDescriptionLabel()
        parser.AddParsedSubObject(descriptionLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</td>" & vbCrLf & "</tr> " & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildDataFields() As Repeater
        Dim dataFields As New Repeater()
        rpt_DataFeilds = dataFields
        ' CompiledTemplateBuilder calls BuildHeaderTemplate once for the header and
        ' BuildItemTemplate once for each data item when the repeater binds.
        dataFields.HeaderTemplate = New CompiledTemplateBuilder(AddressOf BuildHeaderTemplate)
        dataFields.ItemTemplate = New CompiledTemplateBuilder(AddressOf BuildItemTemplate)
        dataFields.ID = "rpt_DataFeilds"
        Return dataFields
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildParseButton() As HtmlInputButton
        Dim button As New HtmlInputButton()
        btn_Parse = button
        ' type=button keeps the click in the browser: it runs CalculationDef() and does not submit
        ' form1.
        CType(button, IAttributeAccessor).SetAttribute("type", "button")
        button.ID = "btn_Parse"
        button.Value = "Parse"
        CType(button, IAttributeAccessor).SetAttribute("class", "gButton")
        CType(button, IAttributeAccessor).SetAttribute("onclick", "javascript:CalculationDef();")
        CType(button, IAttributeAccessor).SetAttribute("style", "width:75px; height:20px;")
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildCancelButton() As HtmlInputButton
        Dim button As New HtmlInputButton()
        btn_Cancel = button
        CType(button, IAttributeAccessor).SetAttribute("type", "button")
        button.ID = "btn_Cancel"
        button.Value = "Cancel"
        CType(button, IAttributeAccessor).SetAttribute("class", "gButton")
        ' Closes the browser window without sending anything to the server.
        CType(button, IAttributeAccessor).SetAttribute("onclick", "javascript:window.close();")
        CType(button, IAttributeAccessor).SetAttribute("style", "width:75px; height:20px;")
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildSaveButton() As HtmlInputButton
        Dim button As New HtmlInputButton()
        btn_Save = button
        CType(button, IAttributeAccessor).SetAttribute("type", "button")
        button.ID = "btn_Save"
        button.Value = "Save"
        CType(button, IAttributeAccessor).SetAttribute("class", "gButton")
        ' Save also stays in the browser, calling TrasferObjects(); no server handler is attached
        ' here.
        CType(button, IAttributeAccessor).SetAttribute("onclick", "javascript:TrasferObjects();")
        CType(button, IAttributeAccessor).SetAttribute("style", "width:75px; height:20px;")
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildForm1() As HtmlForm
        Dim pageForm As New HtmlForm()
        form1 = pageForm
        pageForm.ID = "form1"
        Dim area As HtmlTextArea = BuildCalcArea()
        Dim dataFields As Repeater
        Dim parseButton As HtmlInputButton
        Dim cancelButton As HtmlInputButton
        Dim saveButton As HtmlInputButton
        ' The order of children fixes the indexes RenderForm1 uses: 0 text area, 1 repeater, 2
        ' Parse, 3 Cancel, 4 Save. Inserting or reordering a child shifts those indexes.
        Dim parser As IParserAccessor = pageForm
        parser.AddParsedSubObject(area)
        dataFields = BuildDataFields()
        parser.AddParsedSubObject(dataFields)
        parseButton = BuildParseButton()
        parser.AddParsedSubObject(parseButton)
        cancelButton = BuildCancelButton()
        parser.AddParsedSubObject(cancelButton)
        saveButton = BuildSaveButton()
        parser.AddParsedSubObject(saveButton)
        ' The form renders through RenderForm1 instead of rendering its children in sequence, so
        ' children appear only where RenderForm1 places them.
        pageForm.SetRenderMethodDelegate(AddressOf RenderForm1)
        Return pageForm
    End Function

    ''' <summary>
    ''' Interleaves resource spans, literal rows and the five children. The spans run back to back:
    ''' 4020+258=4278, 4278+651=4929, 4929+847=5776, 5776+479=6255, so each offset depends on the
    ''' previous span's length.
    ''' </summary>
    Private Sub RenderForm1(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
        Me.WriteUTF8ResourceString(writer, 4020, 258, True)
        parameterContainer.Controls(0).RenderControl(writer)
        Me.WriteUTF8ResourceString(writer, 4278, 651, True)
        ' Opens the table that holds the repeater's header and item rows and, after them, the
        ' fixed operator and function rows.
        writer.Write("<table>")
        parameterContainer.Controls(1).RenderControl(writer)
        Me.WriteUTF8ResourceString(writer, 4929, 847, True)
        ' Each pair of writes finishes the onmousedown attribute that the previous chunk opened,
        ' then opens the next row, ending again with RowHandlers' open quote. The item rows and
        ' these rows sit in the table opened before the repeater. Any insert or edit must keep the
        ' quotes balanced across these pairs.
        writer.Write("<tr id=""+""" & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','+');")
        writer.Write(""" >  " & vbCrLf & RowCell & vbCrLf & "+" & vbCrLf & "</td></tr> " & vbCrLf & "<tr id=""-""" & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','-');")
        writer.Write(""" >" & vbCrLf & RowCell & vbCrLf & "-" & vbCrLf & "</td></tr> " & vbCrLf & "<tr id=""*""" & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','*');")
        writer.Write(""">" & RowCell & vbCrLf & "*" & vbCrLf & "</td></tr> " & vbCrLf & "<tr id=""/""" & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','/');")
        writer.Write(""">" & RowCell & vbCrLf & "/" & vbCrLf & "</td></tr> " & vbCrLf & "<tr id="">""" & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','>');")
        writer.Write(""">" & RowCell & vbCrLf & ">" & vbCrLf & "</td></tr> " & vbCrLf & "<tr id=""<""" & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','<');")
        writer.Write(""">" & RowCell & vbCrLf & "<" & vbCrLf & "</td></tr> " & vbCrLf & "<tr id=""<=""" & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','<=');")
        ' The row for => has id "=", so a row's id does not always match the text it inserts.
        writer.Write(""">" & RowCell & vbCrLf & "<=" & vbCrLf & "</td></tr> " & vbCrLf & vbCrLf & "<tr id=""="" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','=>');")
        writer.Write(""">" & RowCell & vbCrLf & "=>" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""if"" " & RowHandlers)
        ' Function rows insert a template with argument slots: clicking IF puts IF(, , ) at the
        ' cursor while the cell shows only IF.
        writer.Write("javascript:insertAtCursor('CalcArea','IF(, , )');")
        writer.Write(""">" & RowCell & vbCrLf & "IF" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""Abs"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','ABS( )');")
        writer.Write(""">" & RowCell & vbCrLf & "ABS" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""And"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','AND');")
        writer.Write(""">" & RowCell & vbCrLf & "AND" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""Or"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','OR');")
        writer.Write(""">" & RowCell & vbCrLf & "OR" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""NOW"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','NOW');")
        writer.Write(""">" & RowCell & vbCrLf & "NOW" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""Today"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','TODAY');")
        writer.Write(""">" & RowCell & vbCrLf & "TODAY" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""DATETIME"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','DATETIME');")
        writer.Write(""">" & RowCell & vbCrLf & "DATETIME" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""DateDiff"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','DATEDIFF( , , )');")
        writer.Write(""">" & RowCell & vbCrLf & "DATEDIFF" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""Day"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','DAY( )');")
        writer.Write(""">" & RowCell & vbCrLf & "DAY" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""Month"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','MONTH( )');")
        writer.Write(""">" & RowCell & vbCrLf & "MONTH" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""Year"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','YEAR( )');")
        writer.Write(""">" & RowCell & vbCrLf & "YEAR" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""Int"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','INT( )');")
        writer.Write(""">" & RowCell & vbCrLf & "INT" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""Hour"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','HOUR( )');")
        writer.Write(""">" & RowCell & vbCrLf & "HOUR" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""Minute"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','MINUTE( )');")
        writer.Write(""">" & RowCell & vbCrLf & "MINUTE" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""SECONDS"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','SECONDS( )');")
        writer.Write(""">" & RowCell & vbCrLf & "SECONDS" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""ISBLANK"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','ISBLANK( )');")
        writer.Write(""">" & RowCell & vbCrLf & "ISBLANK" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""Not"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','NOT( )');")
        writer.Write(""">" & RowCell & vbCrLf & "NOT" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""Trim"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','TRIM( )');")
        writer.Write(""">" & RowCell & vbCrLf & "TRIM" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""ISNUMBER"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','ISNUMBER( )');")
        writer.Write(""">" & RowCell & vbCrLf & "ISNUMBER" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""ISTEXT"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','ISTEXT( )');")
        writer.Write(""">" & RowCell & vbCrLf & "ISTEXT" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""MID"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','MID( , , )');")
        writer.Write(""">" & RowCell & vbCrLf & "MID" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""LEN"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','LEN( )');")
        writer.Write(""">" & RowCell & vbCrLf & "LEN" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""LeftBrace"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea','(');")
        writer.Write(""">" & RowCell & vbCrLf & "(" & vbCrLf & "</td></tr>" & vbCrLf & vbCrLf & "<tr id=""RightBrace"" " & RowHandlers)
        writer.Write("javascript:insertAtCursor('CalcArea',')');")
        ' Closes the last operator row and opens the row and cell where the Parse button follows
        ' the next resource span.
        writer.Write(""">" & RowCell & ")</td></tr><tr><td>")
        Me.WriteUTF8ResourceString(writer, 5776, 479, True)
        parameterContainer.Controls(2).RenderControl(writer)
        writer.Write(vbCrLf & "</td></tr><tr><td>" & vbCrLf & "    ")
        ' Cancel and Save each get their own row and cell after Parse.
        parameterContainer.Controls(3).RenderControl(writer)
        writer.Write(vbCrLf & "</td></tr><tr><td>" & vbCrLf & "    ")
        parameterContainer.Controls(4).RenderControl(writer)
        ' Closes the button table and the layout tags around it; these must stay in step with the
        ' tags opened in the earlier resource spans.
        writer.Write("</td></tr>" & vbCrLf & "</table>" & vbCrLf & "   </div>" & vbCrLf & "   " & vbCrLf & "    </td></tr>" & vbCrLf & "    </table>" & vbCrLf & "    </div>" & vbCrLf & "    </td>" & vbCrLf & "    </tr>" & vbCrLf & "    </table>" & vbCrLf & "    </td></tr>" & vbCrLf & "    </table>" & vbCrLf & "    </div>" & vbCrLf & "    ")
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildControlTree(ByVal page As table_calculation_aspx)
        ' Event validation is turned off for this page, and InitializeCulture runs before any
        ' control is created.
        page.EnableEventValidation = False
        Me.InitializeCulture()
        Dim head As HtmlHead
        Dim pageForm As HtmlForm
        Dim parser As IParserAccessor = page
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
        head = BuildHead()
        parser.AddParsedSubObject(head)
        ' The onload handler focuses CalcArea, so the text area must keep that client id.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body onload=""document.getElementById('CalcArea').focus();"">" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "    "))
        pageForm = BuildForm1()
        parser.AddParsedSubObject(pageForm)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        ' Order matters: the resource pointer must be set before BuildControlTree, because
        ' BuildHead creates a literal from a resource span. The shared values used here come from
        ' the constructor.
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(stringResource, 0)
        BuildControlTree(Me)
        Me.AddWrappedFileDependencies(fileDependencies)
        ' Turns on request validation, so form, query string and cookie values are checked for
        ' markup when they are first read.
        Me.Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return 827584109
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
