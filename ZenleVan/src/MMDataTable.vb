' Renders a read-only HTML table that describes data columns. It writes a fixed header row with
' five captions, then one clickable row for each row of the bound DataTable, showing its
' COLUMN_DESC, COLUMN_NAME, COLUMN_LABEL, COLUMN_MAXLEN and VALID_FORMAT values in that order.
' Every size, alignment, style class and the click script comes from ViewState-backed properties
' that the page sets before rendering. Render writes all the markup by hand, so DataBind and
' CreateChildControls add nothing of their own. Long descriptions and labels are shortened to 15
' characters plus an ellipsis.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.Data

Public Class MMDataTable : Inherits CompositeControl

#Region "Declaration"
    ''' <summary>
    ''' Scratch fields for the description and label of the row being rendered, possibly shortened.
    ''' Each loop pass overwrites them, so they carry nothing from one row to the next.
    ''' </summary>
    Private Col_desc, Col_Label As String
#End Region

#Region "Properties"

    'Table Properties
#Region "TableWidth"
    ''' <summary>
    ''' Table width in pixels. For every Integer property here, an unset ViewState entry goes
    ''' through CInt(Nothing) and reads back as 0, so the style becomes Width:0px. The DefaultValue
    ''' attribute is designer metadata and never seeds ViewState.
    ''' </summary>
    <DefaultValue(0), Category("Behaviour"), Browsable(True), Description("Specify the Width style for the table")> _
  Public Property TableWidth() As Integer
        Get
            Return CInt(ViewState("TblWidth"))
        End Get
        Set(ByVal Value As Integer)
            ViewState("TblWidth") = Value
        End Set
    End Property
#End Region

#Region "TableHeight"
    ''' <summary>
    ''' Table height in pixels, written into the table's inline style.
    ''' </summary>
    <Browsable(True), Category("Behaviour"), DefaultValue(0), Description("Specify the Height style for the table")> _
   Public Property TableHeight() As Integer
        Get
            Return CInt(ViewState("TblHeight"))
        End Get
        Set(ByVal Value As Integer)
            ViewState("TblHeight") = Value
        End Set
    End Property
#End Region

#Region "TableBorderColor"
    ''' <summary>
    ''' CSS color for the table border. Render uses #000000 instead when this is Nothing or empty.
    ''' </summary>
    <Browsable(True), Category("Behaviour"), DefaultValue(""), Description("Specify the BorderColor style for the table")> _
 Public Property TableBorderColor() As String
        Get
            Return CStr(ViewState("TblBcolor"))
        End Get
        Set(ByVal Value As String)
            ViewState("TblBcolor") = Value
        End Set
    End Property
#End Region

#Region "TableRowHeight"
    ''' <summary>
    ''' Height in pixels for the header row only. Data rows get no row-level size.
    ''' </summary>
    <Category("Behaviour"), DefaultValue(0), Browsable(True), Description("Specify the height style for Row")> _
  Public Property TRHeight() As Integer
        Get
            Return CInt(ViewState("Rheight"))
        End Get
        Set(ByVal Value As Integer)
            ViewState("Rheight") = Value
        End Set
    End Property
#End Region

#Region "TableRowWidth"
    ''' <summary>
    ''' Width in pixels for the header row only, alongside TRHeight.
    ''' </summary>
    <Browsable(True), Category("Behaviour"), DefaultValue(0), Description("Specify the height style of Row")> _
 Public Property TRWidth() As Integer
        Get
            Return CInt(ViewState("RWidth"))
        End Get
        Set(ByVal Value As Integer)
            ViewState("RWidth") = Value
        End Set
    End Property
#End Region

#Region "TableTDHeight"
    ''' <summary>
    ''' Height in pixels given to every cell, header and data alike.
    ''' </summary>
    <Browsable(True), Category("Behaviour"), DefaultValue(0), Description("Specify the height style for Td")> _
 Public Property TDHeight() As Integer
        Get
            Return CInt(ViewState("TD_Height"))
        End Get
        Set(ByVal Value As Integer)
            ViewState("TD_Height") = Value
        End Set
    End Property
#End Region

#Region "TableWidthStyle"
    ''' <summary>
    ''' Width in pixels given to every cell, header and data alike.
    ''' </summary>
    <Browsable(True), Category("Behaviour"), DefaultValue(0), Description("Specify the width style for Row")> _
 Public Property TDWidth() As Integer
        Get
            Return CInt(ViewState("TD_Width"))
        End Get
        Set(ByVal Value As Integer)
            ViewState("TD_Width") = Value
        End Set
    End Property
#End Region

#Region "TableBorder"
    ''' <summary>
    ''' Border thickness in pixels, used twice: in the CSS border shorthand and as the HTML Border
    ''' attribute.
    ''' </summary>
    <Browsable(True), DefaultValue(0), Category("Behaviour"), Description("Specify the Border style for Table")> _
 Public Property TableBorder() As Integer
        Get
            Return CInt(ViewState("tblBorder"))
        End Get
        Set(ByVal Value As Integer)
            ViewState("tblBorder") = Value
        End Set
    End Property
#End Region

#Region "TableAlign"
    ''' <summary>
    ''' Stored in ViewState. When unset, the getter returns Nothing rather than "left", because
    ''' DefaultValue only informs the designer.
    ''' </summary>
    <Browsable(True), Description("Specify the Alignment Style of Table"), Category("Behaviour"), DefaultValue("left")> _
    Public Property TableAlign() As String
        Get
            Return CStr(ViewState("tblAlign"))
        End Get
        Set(ByVal Value As String)
            ViewState("tblAlign") = Value
        End Set
    End Property
#End Region

#Region "HeaderAlign"
    ''' <summary>
    ''' Value of the Align attribute on each of the five header cells. When unset, it concatenates
    ''' to an empty Align attribute.
    ''' </summary>
    <Browsable(True), Description("Specify the Alignment Style For Header"), Category("Behaviour"), DefaultValue("left")> _
    Public Property HeaderAlign() As String
        Get
            Return CStr(ViewState("HAlign"))
        End Get
        Set(ByVal Value As String)
            ViewState("HAlign") = Value
        End Set
    End Property
#End Region

#Region "ItemAlign"
    ''' <summary>
    ''' Value of the Align attribute on every data cell.
    ''' </summary>
    <Browsable(True), Description("Specify the Alignment Style For Items"), Category("Behaviour"), DefaultValue("")> _
    Public Property ItemAlign() As String
        Get
            Return CStr(ViewState("IAlign"))
        End Get
        Set(ByVal Value As String)
            ViewState("IAlign") = Value
        End Set
    End Property
#End Region

    'Common Properties
#Region "ClientScript"
    ''' <summary>
    ''' Script text placed unchanged in the onclick attribute of every data row.
    ''' </summary>
    <Browsable(True), Category("Behaviour"), DefaultValue(""), Description("Specify javascript code for the control")> _
    Public Property ClientScript() As String
        Get
            Return CStr(ViewState("CScript"))
        End Get
        Set(ByVal Value As String)
            ViewState("CScript") = Value
        End Set
    End Property
#End Region

#Region "StyleClassForTD"
    ''' <summary>
    ''' CSS class written on each data row element, not on its cells.
    ''' </summary>
    <Description("Specify the Style Class for TD"), Category("Behaviour"), DefaultValue(""), Browsable(True)> _
Public Property StyleClassForRows() As String
        Get
            Return CStr(ViewState("TD_Class"))
        End Get
        Set(ByVal Value As String)
            ViewState("TD_Class") = Value
        End Set
    End Property
#End Region

#Region "StyleClassForHeader"
    ''' <summary>
    ''' CSS class written on the header row element.
    ''' </summary>
    <Description("Specify the Style Class for Header"), Category("Behaviour"), Browsable(True), DefaultValue("")> _
    Public Property StyleClassForHeader() As String
        Get
            Return CStr(ViewState("HeaderClass"))
        End Get
        Set(ByVal Value As String)
            ViewState("HeaderClass") = Value
        End Set
    End Property
#End Region

#Region "Bounds"
    ''' <summary>
    ''' The DataTable is kept in ViewState, so it is serialized into the page and survives
    ''' postbacks. Render reads its Rows directly, so it must be set before rendering.
    ''' </summary>
    <Bindable(True), Description("DataSource To Bound"), Category("Behavior"), DefaultValue("NULL")> _
    Public Property DataSource() As DataTable
        Get
            Return CType(ViewState("DataSource"), DataTable)
        End Get
        Set(ByVal Value As DataTable)
            ViewState("DataSource") = Value
        End Set
    End Property
#End Region

#End Region

#Region "Code For Render"
    'Render Function
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)

        'Declare the control attributes 
        'and then render the control
        writer.AddAttribute("ID", "MainTable")
        ' HtmlTextWriter queues each AddAttribute call and applies the queued set to the next
        ' RenderBeginTag, so attributes always come before their tag. Example: TableHeight 0,
        ' TableWidth 300, TableBorder 1 and no border color give Height: 0px;
        ' Width:300px;border:1px solid #000000;.
        writer.AddAttribute("style", "Height: " & TableHeight.ToString() & "px; Width:" & TableWidth.ToString() & "px;border:" & CStr(TableBorder) & "px solid " & If(String.IsNullOrEmpty(TableBorderColor), "#000000", TableBorderColor) & ";")
        ' Padding and spacing are zeroed so cell sizes come only from each cell's own style.
        writer.AddAttribute("cellpadding", "0")
        writer.AddAttribute("cellspacing", "0")
        writer.AddAttribute("Border", "" & CStr(TableBorder) & "")
        ' Opens the table. It stays open until the last RenderEndTag, after the data loop.
        writer.RenderBeginTag(HtmlTextWriterTag.Table)

        'Render Table With Header
        writer.AddAttribute("style", "Height: " & TRHeight.ToString() & "px; Width:" & TRWidth.ToString() & "px;")
        writer.AddAttribute("Class", "" & StyleClassForHeader & "")
        ' Header row, sized by TRHeight and TRWidth and classed by StyleClassForHeader. Its five
        ' cells hold fixed captions, whatever columns the DataTable has.
        writer.RenderBeginTag(HtmlTextWriterTag.Tr)

        ' The writer clears its attribute queue on every RenderBeginTag, so each cell must add its
        ' style and alignment again.
        writer.AddAttribute("style", "Height: " & TDHeight.ToString() & "px; Width:" & TDWidth.ToString() & "px;")
        writer.AddAttribute("Align", "" & HeaderAlign & "")
        writer.RenderBeginTag(HtmlTextWriterTag.Td)
        writer.Write("Column Name")
        ' RenderEndTag always closes the most recently opened tag, here the cell.
        writer.RenderEndTag()

        writer.AddAttribute("style", "Height: " & TDHeight.ToString() & "px; Width:" & TDWidth.ToString() & "px;")
        writer.AddAttribute("Align", "" & HeaderAlign & "")
        writer.RenderBeginTag(HtmlTextWriterTag.Td)
        writer.Write("Data Field")
        writer.RenderEndTag()

        writer.AddAttribute("style", "Height: " & TDHeight.ToString() & "px; Width:" & TDWidth.ToString() & "px;")
        writer.AddAttribute("Align", "" & HeaderAlign & "")
        writer.RenderBeginTag(HtmlTextWriterTag.Td)
        writer.Write("Data Label")
        writer.RenderEndTag()

        writer.AddAttribute("style", "Height: " & TDHeight.ToString() & "px; Width:" & TDWidth.ToString() & "px;")
        writer.AddAttribute("Align", "" & HeaderAlign & "")
        writer.RenderBeginTag(HtmlTextWriterTag.Td)
        writer.Write("Len")
        writer.RenderEndTag()

        writer.AddAttribute("style", "Height: " & TDHeight.ToString() & "px; Width:" & TDWidth.ToString() & "px;")
        writer.AddAttribute("Align", "" & HeaderAlign & "")
        writer.RenderBeginTag(HtmlTextWriterTag.Td)
        writer.Write("Format")
        writer.RenderEndTag()
        ' Closes the header row opened above.
        writer.RenderEndTag()


        'Render Table With Items
        If DataSource.Rows.Count > 0 Then
            Dim intCounter As Integer
            ' One table row per DataRow, so an empty table leaves only the header row. The table
            ' must contain columns named COLUMN_NAME, COLUMN_DESC, COLUMN_LABEL, COLUMN_MAXLEN and
            ' VALID_FORMAT, otherwise the lookups by name throw.
            For intCounter = 0 To DataSource.Rows.Count - 1
                ' Each row's id is its COLUMN_NAME value, not encoded or shortened.
                writer.AddAttribute("ID", "" & DataSource.Rows(intCounter)("COLUMN_NAME").ToString() & "")
                ' Hover highlight: the background turns #eae9e1 while the pointer moves over the
                ' row and returns to white when it leaves. These inline styles override any
                ' background set by StyleClassForRows.
                writer.AddAttribute("onmousemove", "this.style.background='#eae9e1';this.style.cursor='hand'")
                writer.AddAttribute("onmouseout", "this.style.background='white';")
                writer.AddAttribute("Class", "" & StyleClassForRows & "")
                ' The same ClientScript runs for a click on any data row.
                writer.AddAttribute("onclick", ClientScript)
                writer.RenderBeginTag(HtmlTextWriterTag.Tr)


                writer.AddAttribute("style", "Height: " & TDHeight.ToString() & "px; Width:" & TDWidth.ToString() & "px;")
                writer.AddAttribute("Align", "" & ItemAlign & "")
                writer.RenderBeginTag(HtmlTextWriterTag.Td)
                ' Values shorter than 15 characters are kept as they are; anything longer becomes
                ' its first 15 characters plus an ellipsis. Example: the 21-character Customer
                ' Billing Code becomes Customer Billin.... A value of exactly 15 characters also
                ' gets the ellipsis, though nothing is removed.
                If DataSource.Rows(intCounter)("COLUMN_DESC").ToString().Length < 15 Then
                    Col_desc = DataSource.Rows(intCounter)("COLUMN_DESC").ToString()
                Else
                    Col_desc = DataSource.Rows(intCounter)("COLUMN_DESC").ToString().Substring(0, 15) & "..."
                End If
                ' The text is cut before it is encoded, so no HTML entity is split. The trailing
                ' &nbsp; gives an empty value some content in the cell.
                writer.Write(HttpUtility.HtmlEncode(Col_desc) & "&nbsp;")
                writer.RenderEndTag()

                writer.AddAttribute("style", "Height: " & TDHeight.ToString() & "px; Width:" & TDWidth.ToString() & "px;")
                writer.AddAttribute("Align", "" & ItemAlign & "")
                writer.RenderBeginTag(HtmlTextWriterTag.Td)
                ' The column name is shown in full, HTML-encoded, without shortening.
                writer.Write(HttpUtility.HtmlEncode(DataSource.Rows(intCounter)("COLUMN_NAME").ToString()) & "&nbsp;")
                writer.RenderEndTag()

                writer.AddAttribute("style", "Height: " & TDHeight.ToString() & "px; Width:" & TDWidth.ToString() & "px;")
                writer.AddAttribute("Align", "" & ItemAlign & "")
                writer.RenderBeginTag(HtmlTextWriterTag.Td)
                ' Labels follow the same 15-character rule as descriptions.
                If DataSource.Rows(intCounter)("COLUMN_LABEL").ToString().Length < 15 Then
                    Col_Label = DataSource.Rows(intCounter)("COLUMN_LABEL").ToString()
                Else
                    Col_Label = DataSource.Rows(intCounter)("COLUMN_LABEL").ToString().Substring(0, 15) & "..."
                End If
                writer.Write(HttpUtility.HtmlEncode(Col_Label) & "&nbsp;")
                writer.RenderEndTag()

                writer.AddAttribute("style", "Height: " & TDHeight.ToString() & "px; Width:" & TDWidth.ToString() & "px;")
                writer.AddAttribute("Align", "" & ItemAlign & "")
                writer.RenderBeginTag(HtmlTextWriterTag.Td)
                ' The value is converted with ToString, so a DBNull shows as an empty cell holding
                ' only the &nbsp;.
                writer.Write(HttpUtility.HtmlEncode(DataSource.Rows(intCounter)("COLUMN_MAXLEN").ToString()) & "&nbsp;")
                writer.RenderEndTag()

                writer.AddAttribute("style", "Height: " & TDHeight.ToString() & "px; Width:" & TDWidth.ToString() & "px;")
                writer.AddAttribute("Align", "" & ItemAlign & "")
                writer.RenderBeginTag(HtmlTextWriterTag.Td)
                ' VALID_FORMAT is written the same way, in full.
                writer.Write(HttpUtility.HtmlEncode(DataSource.Rows(intCounter)("VALID_FORMAT").ToString()) & "&nbsp;")
                writer.RenderEndTag()

                ' Closes the data row.
                writer.RenderEndTag()
            Next
        End If
        ' Closes the table opened at the start.
        writer.RenderEndTag()
        ' The base class then renders its own markup and child controls after the table. This
        ' class creates no children itself.
        MyBase.Render(writer)

    End Sub
#End Region

#Region "All DataBind Function Begins Here"

    ''' <summary>
    ''' Builds child controls explicitly before the base binding runs. Since no children are added,
    ''' this amounts to the base behavior.
    ''' </summary>
    Public Overrides Sub DataBind()
        Me.CreateChildControls()
        MyBase.DataBind()
    End Sub

    ''' <summary>
    ''' Adds nothing beyond the base behavior, because all output comes from Render.
    ''' </summary>
    Protected Overrides Sub CreateChildControls()
        MyBase.CreateChildControls()
    End Sub
#End Region


End Class
