' Shows a document list the same way as the alert grid: an inner DataGrid inside nested panels
' with an optional HTML title bar, built once per DataBind from columns added beforehand. Its
' title bar adds a search icon that opens a popup keyed by ChildNo. Its render script sets
' docitemvisibility and registers the sub panel through AddMetaArray and AddTempArray.
' AddCustomTemplateColumn adds a column whose MMDocForCheckBox template stores each row's DOC_NO
' in a hidden field during binding. Row creation is relayed to subscribers through ICommand.
Imports System
Imports System.Web
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Public Class DocGrid
    Inherits MMGrid
    ''' <summary>
    ''' Inner grid that receives every added column; columns accumulate for the life of the control.
    ''' </summary>
    Private TempGrdView As New System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds just the grid; its generated ID lets the minimise and restore script target these
    ''' rows.
    ''' </summary>
    Private SubPanel As New Panel
    Private lbl As New Label
    Private CreateTable As String
    Private Panel As New Panel
    ''' <summary>
    ''' True means CreateChildControls builds nothing. The constructor sets it, so the tree waits
    ''' for DataBind.
    ''' </summary>
    Private _Binded As Boolean
    Private Bound_Column As BoundColumn
    Private Template_Column As TemplateColumn
    Private Hyperlink_Column As HyperLinkColumn
    Sub New()
        Binded = True
    End Sub
    ''' <summary>
    ''' Must run before DataBind, since only added columns are rendered. ItemWidth is a percentage
    ''' (the default 0 gives 0%), and items are left-aligned regardless of ItemStyleAlignment.
    ''' </summary>
    Public Overrides Sub AddBoundColumn(ByVal HeaderText As String, ByVal ValueField As String, Optional ByVal ItemWidth As Integer = 0, Optional ByVal Visible As Boolean = True)
        Bound_Column = New BoundColumn
        Bound_Column.DataField = ValueField
        Bound_Column.HeaderText = HeaderText
        Bound_Column.ItemStyle.BackColor = Me.ItemBackColor
        Bound_Column.ItemStyle.ForeColor = Me.ItemForeColor
        Bound_Column.ItemStyle.BorderColor = Me.ItemBorderColor
        Bound_Column.HeaderStyle.ForeColor = Me.HeaderForeColor
        Bound_Column.HeaderStyle.BackColor = Me.HeaderBackColor
        Bound_Column.HeaderStyle.BorderColor = Me.HeaderBorderColor
        Bound_Column.ItemStyle.BorderWidth = Me.ItemBorderWidth
        Bound_Column.ItemStyle.Width = Unit.Percentage(ItemWidth)
        Bound_Column.HeaderStyle.Width = Me.HeaderWidth
        Bound_Column.ItemStyle.HorizontalAlign = HorizontalAlign.Left
        Bound_Column.HeaderStyle.HorizontalAlign = Me.HeaderStyleAlignment
        Bound_Column.ItemStyle.CssClass = Me.ItemStyle
        Bound_Column.HeaderStyle.CssClass = Me.HeaderStyle
        Bound_Column.Visible = Visible
        TempGrdView.Columns.Add(Bound_Column)
    End Sub
    ''' <summary>
    ''' Styled like the bound column, except that items use ItemStyleAlignment, links target _parent
    ''' and the CSS classes are the fixed gGridText and gGridHeader. The one field named by
    ''' DataNavigateURLFields fills {0} in DataNavigateURLFormatString.
    ''' </summary>
    Public Overrides Sub AddHyperlinkColumn(ByVal HeaderText As String, ByVal ValueField As String, ByVal NavigateURL As String, ByVal DataTextFormatString As String, ByVal DataNavigateURLFields As String, ByVal DataNavigateURLFormatString As String, Optional ByVal ItemWidth As Integer = 0)
        Hyperlink_Column = New HyperLinkColumn
        Hyperlink_Column.HeaderText = HeaderText
        Hyperlink_Column.DataTextField = ValueField
        Hyperlink_Column.NavigateUrl = NavigateURL
        Hyperlink_Column.DataTextFormatString = DataTextFormatString
        Hyperlink_Column.DataNavigateUrlField = DataNavigateURLFields
        Hyperlink_Column.DataNavigateUrlFormatString = DataNavigateURLFormatString
        Hyperlink_Column.ItemStyle.BackColor = Me.ItemBackColor
        Hyperlink_Column.ItemStyle.ForeColor = Me.ItemForeColor
        Hyperlink_Column.ItemStyle.BorderColor = Me.ItemBorderColor
        Hyperlink_Column.HeaderStyle.ForeColor = Me.HeaderForeColor
        Hyperlink_Column.HeaderStyle.BackColor = Me.HeaderBackColor
        Hyperlink_Column.HeaderStyle.BorderColor = Me.HeaderBorderColor
        Hyperlink_Column.ItemStyle.BorderWidth = Me.ItemBorderWidth
        Hyperlink_Column.ItemStyle.Width = Unit.Percentage(ItemWidth)
        Hyperlink_Column.HeaderStyle.Width = Me.HeaderWidth
        Hyperlink_Column.ItemStyle.HorizontalAlign = Me.ItemStyleAlignment
        Hyperlink_Column.HeaderStyle.HorizontalAlign = Me.HeaderStyleAlignment
        Hyperlink_Column.Target = "_parent"
        Hyperlink_Column.ItemStyle.CssClass = "gGridText"
        Hyperlink_Column.HeaderStyle.CssClass = "gGridHeader"

        TempGrdView.Columns.Add(Hyperlink_Column)
    End Sub
    ''' <summary>
    ''' Declared Overloads rather than Overrides, so it hides the MMGrid method with the same
    ''' signature, and a call made through an MMGrid-typed reference runs the base version instead.
    ''' Item width comes from the inherited ItemWidth.
    ''' </summary>
    Public Overloads Sub AddTemplateColumn(ByVal HeaderText As String, ByVal CrlCollection As Control)
        Template_Column = New TemplateColumn
        Template_Column.ItemTemplate = New DataGridTemplate(CrlCollection)
        Template_Column.HeaderText = HeaderText
        Template_Column.ItemStyle.BackColor = Me.ItemBackColor
        Template_Column.ItemStyle.ForeColor = Me.ItemForeColor
        Template_Column.ItemStyle.BorderColor = Me.ItemBorderColor
        Template_Column.HeaderStyle.ForeColor = Me.HeaderForeColor
        Template_Column.HeaderStyle.BackColor = Me.HeaderBackColor
        Template_Column.HeaderStyle.BorderColor = Me.HeaderBorderColor
        Template_Column.ItemStyle.BorderWidth = Me.ItemBorderWidth
        Template_Column.ItemStyle.Width = Me.ItemWidth
        Template_Column.HeaderStyle.Width = Me.HeaderWidth
        Template_Column.ItemStyle.HorizontalAlign = Me.ItemStyleAlignment
        Template_Column.HeaderStyle.HorizontalAlign = Me.HeaderStyleAlignment
        Template_Column.ItemStyle.CssClass = Me.ItemStyle
        Template_Column.HeaderStyle.CssClass = Me.HeaderStyle
        TempGrdView.Columns.Add(Template_Column)
    End Sub

    ''' <summary>
    ''' Adds a column with no header text or styling whose cells hold only a hidden DOC_NO field.
    ''' The local Template_Column shadows the field, so the class's Template_Column keeps the last
    ''' column created by AddTemplateColumn.
    ''' </summary>
    Public Overloads Sub AddCustomTemplateColumn()
        Dim Template_Column As New TemplateColumn
        Template_Column.ItemTemplate = New MMDocForCheckBox()

        TempGrdView.Columns.Add(Template_Column)
    End Sub

    ''' <summary>
    ''' Clears the guard so CreateChildControls builds once; the build sets the guard back, so a
    ''' second call from the base DataBind does nothing.
    ''' </summary>
    Public Overrides Sub DataBind()
        Binded = False
        CreateChildControls()
        MyBase.DataBind()
    End Sub
    Public Overrides Property Binded() As Boolean
        Get
            Return _Binded
        End Get
        Set(ByVal Value As Boolean)
            _Binded = Value
        End Set
    End Property
    ''' <summary>
    ''' SubPanel.ID is set only in CreateChildControls, so both registrations carry real IDs only
    ''' after DataBind.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        writer.Write("<Script Language=""JavaScript"">")
        If Me.HideAllOnMinimize Then
            writer.Write("docitemvisibility =true;")
        Else
            writer.Write("docitemvisibility=false;")
        End If
        writer.Write("JavaScript:AddMetaArray('" & SubPanel.ClientID & "');")
        writer.Write("JavaScript:AddTempArray('" & SubPanel.ID & "');")
        writer.Write("</Script>")
        MyBase.Render(writer)
    End Sub
    Protected Overrides Sub CreateChildControls()
        Try
            If _Binded = False Then
                _Binded = True
                ' Removing and then adding leaves a single ItemCreated subscription, however many
                ' times DataBind runs.
                RemoveHandler TempGrdView.ItemCreated, AddressOf ItemCreated
                AddHandler TempGrdView.ItemCreated, AddressOf ItemCreated
                TempGrdView.AutoGenerateColumns = False
                TempGrdView.ShowHeader = VisibleGridHeader
                TempGrdView.Style("width") = "100%"
                ' The grid binds to MMGrid's DataSource immediately, so it must be set before
                ' DataBind.
                TempGrdView.DataSource = DataSource
                TempGrdView.GridLines = GridLines.None
                ' Binding raises DataBinding on each MMDocForCheckBox hidden field, which is when
                ' its DOC_NO value is read.
                TempGrdView.DataBind()
                ' The dashes, space and colons are stripped from the formatted time, leaving
                ' digits, and the text of a random Single is appended. The ID must exist before
                ' the header markup is built, because its onclick handlers embed it.
                SubPanel.ID = Replace(Replace(Replace(Format(Now, "M-d-yyyy H:mm:ss"), "-", ""), " ", ""), ":", "") & Convert.ToString(Rnd())
                If Me.VisibleHeader Then
                    CreateTable = "<Table valign=""top"" Width=" & Me.HeaderSectionWidth & "% Cellspacing=""0"" Cellpadding=""0""><tr><td style=""BACKGROUND-IMAGE: url(images/IPmTopBg.gif); "" height=""22""  class=""gNormalText"" nowrap>"
                    CreateTable = CreateTable & "<b>" & HeaderText & "</b>"
                    ' The search popup receives ChildNo as the Type query value, while minimise
                    ' and restore pass SubPanel.ID to the page's HideDocWindow and ShowDocWindow
                    ' functions.
                    CreateTable = CreateTable & "</td><td Width=2% style=""BACKGROUND-IMAGE: url(images/IPmTopBg.gif);"" height=""22""><a href=""#""><img src=""images/Search.ico"" width=""16"" height=""13"" style=""border:0;"" alt=""Click to search"" onclick=""javascript:window.open('searches/SearchText.aspx?Type=" & ChildNo & "','','height=130,width=450,resizable=no');""/></a></td>" & _
                                                 "<td Width=2% style=""BACKGROUND-IMAGE: url(images/IPmTopBg.gif);"" height=""22""><a href=""#""><img src=""images/Minimise_Icon.gif"" width=""16"" height=""13"" style=""border:0;"" alt=""Click to minimize"" onclick=""JavaScript:HideDocWindow('" & SubPanel.ID & "');""/></a></td>" & _
                                                 "<td Width=2% style=""BACKGROUND-IMAGE: url(images/IPmTopBg.gif);"" height=""22""><a href=""#""><img src=""images/Close_Icon.gif"" width=""16"" height=""13"" style=""border:0;""  alt=""Click to restore"" onclick=""JavaScript:ShowDocWindow('" & SubPanel.ID & "');"" /></a></td>" & _
                                                 "<td Width=""16%"" align=""center"" style=""font-family: verdana;font-size: 11px;font-style: normal;line-height: normal;font-weight: bold;font-variant: normal;text-transform: none; color: gray; text-decoration: none"">" & ActionText & "</td></tr></table>"
                    lbl.Text = CreateTable
                    ' Always True here, since this branch runs only when VisibleHeader is set.
                    lbl.Visible = Me.VisibleHeader
                    lbl.DataBind()
                    Panel.Controls.Add(lbl)
                End If
                ' Resulting tree: Panel holds the optional title label, then SubPanel, which holds
                ' the grid.
                SubPanel.Controls.Add(TempGrdView)
                Panel.Controls.Add(SubPanel)
                Me.Controls.Add(Panel)
            End If
        Catch ex As Exception
            ' Rethrows unchanged, keeping the original stack trace for the caller.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Forwards each ItemCreated of the private grid, header and footer rows included, so pages can
    ''' adjust rows.
    ''' </summary>
    Public Event ICommand As System.Web.UI.WebControls.DataGridItemEventHandler
    Protected Sub ItemCreated(ByVal sender As Object, ByVal e As DataGridItemEventArgs)
        RaiseEvent ICommand(sender, e)
    End Sub
End Class

''' <summary>
''' Item template that puts one hidden field in each data row and fills it with that row's DOC_NO
''' value during binding.
''' </summary>
Public Class MMDocForCheckBox
    Implements ITemplate
    ''' <summary>
    ''' Overwritten on every InstantiateIn call, so it refers only to the most recently created
    ''' field; BindColumnData therefore works from the sender instead.
    ''' </summary>
    Private txtDocNoForCheckBox As HiddenField
    Public Sub InstantiateIn(ByVal container As System.Web.UI.Control) Implements System.Web.UI.ITemplate.InstantiateIn
        ' Create a bound hidden field and add it to the parent control.
        txtDocNoForCheckBox = New HiddenField()
        ' The fixed ID does not collide, because each DataGridItem is its own naming container and
        ' gives every row a distinct ClientID.
        txtDocNoForCheckBox.ID = "txtDocNoForCheckBox"
        AddHandler txtDocNoForCheckBox.DataBinding, AddressOf BindColumnData
        container.Controls.Add(txtDocNoForCheckBox)
    End Sub
    Public Sub BindColumnData(ByVal sender As Object, ByVal e As EventArgs)
        ' Get the hidden field in which to store the value and
        ' its naming container. It is assumed that the
        ' naming container is the DataGrid-generated DataGridItem.
        Dim txtDocNoForCheckBox As HiddenField = CType(sender, HiddenField)
        ' DataItem is available only while DataBind runs, and DataBinder.Eval throws if the row
        ' has no DOC_NO column. The Object result is converted to String when it is assigned to
        ' Value.
        Dim container As DataGridItem = CType(txtDocNoForCheckBox.NamingContainer, DataGridItem)
        ' Get the ID from the underlying data source by evaluating 
        ' the column in the DataRowView object.
        txtDocNoForCheckBox.Value = DataBinder.Eval(container.DataItem, "DOC_NO")
    End Sub
End Class
