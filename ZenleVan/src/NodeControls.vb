' Builds an ASP.NET composite control that renders, inside one Panel, a text box, a hidden field
' and a "Del" button for each row of ChildDataSource, followed by a single drop-down list set up
' from ParentDataSource. Both tables, the CSS classes, the script snippets, the width and the
' auto-postback flag live in ViewState, so they survive postbacks and CreateChildControls can
' rebuild the same tree on every request. Rows are read through the Node_Desc and Node_Num
' columns. A selection change in the drop-down reaches the page as
' ControlDropDownSelectIndexChange.
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.Security
Imports System.Web.UI.Design
Imports ValtaNix
Imports System.Drawing


Public Class NodeControls
    Inherits CompositeControl

#Region "Private Varible"
    ''' <summary>
    ''' Working references to the controls being built. The three row-level ones are reassigned on
    ''' each loop pass, so after CreateChildControls they point at the last row's controls, or stay
    ''' Nothing when ChildDataSource has no rows.
    ''' </summary>
    Private NodePanel As Panel
    Private NodeText As TextBox
    Private NodeButton As HtmlInputButton
    Private NodeHidden As HiddenField
    Private NodeDropDown As DropDownList
#End Region

#Region "Public Properties"

    ''' <summary>
    ''' The whole table, with all its rows, is stored in ViewState and so is serialized into the
    ''' page's view state; the getter returns Nothing until a table has been set.
    ''' </summary>
    <Bindable(True)> _
    <Category("Behavior")> _
    <DefaultValue("")> _
    <Description("DataSoruce")> _
    Public Property ChildDataSource() As DataTable
        Get
            Dim o As Object = ViewState("ChildDataSource")
            If (o Is Nothing) Then
                Return Nothing
            End If
            Return CType(o, DataTable)
        End Get

        Set(ByVal value As DataTable)
            ViewState("ChildDataSource") = value
        End Set
    End Property

    ''' <summary>
    ''' Only assigned as the drop-down's DataSource, so the list's items come from this table when
    ''' DataBind runs over the control tree.
    ''' </summary>
    <Bindable(True)> _
    <Category("Behavior")> _
    <DefaultValue("")> _
    <Description("DataSoruce")> _
    Public Property ParentDataSource() As DataTable
        Get
            Dim o As Object = ViewState("ParentDataSource")
            If (o Is Nothing) Then
                Return Nothing
            End If
            Return CType(o, DataTable)
        End Get

        Set(ByVal value As DataTable)
            ViewState("ParentDataSource") = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Color.Empty when no value has been stored in ViewState.
    ''' </summary>
    <Bindable(True)> _
    <Category("Behavior")> _
    <DefaultValue("")> _
    <Description("BackGround Color")> _
    Public Property BackGroundColor() As Color
        Get
            Dim o As Object = ViewState("BackGroundColor")
            If (o Is Nothing) Then
                Return Color.Empty
            End If
            Return CType(o, Color)
        End Get

        Set(ByVal value As Color)
            ViewState("BackGroundColor") = value
        End Set
    End Property

    ''' <summary>
    ''' Written verbatim as the drop-down's OnChange attribute in CreateChildControls; Nothing when
    ''' unset.
    ''' </summary>
    <Bindable(True)> _
    <Category("Behavior")> _
    <DefaultValue("")> _
    <Description("JavaScript Code Need To Call OnChange Event.")> _
    Public Property DropDownScriptAttributes() As String
        Get
            Dim s As String = CStr(ViewState("DropDownScriptAttributes"))
            If (s Is Nothing) Then
                Return Nothing
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("DropDownScriptAttributes") = Value
        End Set
    End Property

    ''' <summary>
    ''' Written verbatim as the onclick attribute of every row's Del button.
    ''' </summary>
    <Bindable(True)> _
    <Category("Behavior")> _
    <DefaultValue("")> _
    <Description("JavaScript Code Need To Call OnClick Event.")> _
    Public Property ButtonScriptAttributes() As String
        Get
            Dim s As String = CStr(ViewState("ButtonScriptAttributes"))
            If (s Is Nothing) Then
                Return Nothing
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("ButtonScriptAttributes") = Value
        End Set
    End Property

    ''' <summary>
    ''' Becomes the class attribute of every row's Del button.
    ''' </summary>
    <Bindable(True)> _
    <Category("Behavior")> _
    <DefaultValue("")> _
    <Description("CSS for button")> _
    Public Property ButtonCSS() As String
        Get
            Dim s As String = CStr(ViewState("ButtonCSS"))
            If (s Is Nothing) Then
                Return Nothing
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("ButtonCSS") = Value
        End Set
    End Property

    ''' <summary>
    ''' Becomes the CssClass of every row's text box.
    ''' </summary>
    <Bindable(True)> _
    <Category("Behavior")> _
    <DefaultValue("")> _
    <Description("CSS for textbox")> _
    Public Property TextboxCSS() As String
        Get
            Dim s As String = CStr(ViewState("TextboxCSS"))
            If (s Is Nothing) Then
                Return Nothing
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("TextboxCSS") = Value
        End Set
    End Property

    ''' <summary>
    ''' Becomes the CssClass of the drop-down list.
    ''' </summary>
    <Bindable(True)> _
    <Category("Behavior")> _
    <DefaultValue("")> _
    <Description("CSS for DropDown")> _
    Public Property DropDownCSS() As String
        Get
            Dim s As String = CStr(ViewState("DropDownCSS"))
            If (s Is Nothing) Then
                Return Nothing
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("DropDownCSS") = Value
        End Set
    End Property


    <Bindable(True)> _
    <Category("Behavior")> _
    <DefaultValue("")> _
    <Description("Drop Down Width")> _
    Public Property DropDownWidth() As Integer
        Get
            ' CInt of a missing ViewState entry gives 0. CreateChildControls treats 0 or any
            ' negative value as unset and uses 180 pixels, so setting 250 gives 250px while
            ' setting -5 still gives 180px.
            Return CInt(ViewState("DropDownWidth"))
        End Get
        Set(ByVal Value As Integer)
            ViewState("DropDownWidth") = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied to the list's AutoPostBack, so by default a selection change submits the form and
    ''' SelectedIndexChanged can then fire on the server.
    ''' </summary>
    <Bindable(True)> _
    <Category("Behavior")> _
    <DefaultValue(True)> _
    <Description("Drop Down Auto Post Back")> _
    Public Property DropDownAutoPostBack() As Boolean
        Get
            ' Returns True until a value is set, matching DefaultValue.
            Dim o As Object = ViewState("DropDownAutoPostBack")
            If (o Is Nothing) Then
                Return True
            End If
            Return CBool(o)
        End Get
        Set(ByVal Value As Boolean)
            ViewState("DropDownAutoPostBack") = Value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Child controls are built only when the control has an ID. Any exception while building
    ''' is passed on to the caller.
    ''' </summary>
    Protected Overrides Sub CreateChildControls()
        ' Without an ID nothing is added, so an instance with no ID renders no panel and can never
        ' raise its drop-down event.
        If Not Me.ID Is Nothing Then
            Try
                NodePanel = New Panel
                ' An absent or empty child table skips straight to the drop-down, which is built
                ' whenever the ID check passes.
                If Not ChildDataSource Is Nothing AndAlso ChildDataSource.Rows.Count > 0 Then
                    For intCounter As Integer = 0 To ChildDataSource.Rows.Count - 1
                        ' One suffix is shared by the text box, hidden field and button of a
                        ' row so the three can be matched as a set. It is the row index, so
                        ' the IDs stay the same between requests.
                        Dim RowSuffix As String = intCounter.ToString()

                        NodeText = New TextBox
                        NodeText.ID = "NodeText" & RowSuffix
                        ' Item returns Object and is converted implicitly to String; a DBNull in
                        ' Node_Desc or Node_Num cannot be converted and throws, and the Catch
                        ' below passes that on.
                        NodeText.Text = ChildDataSource.Rows(intCounter).Item("Node_Desc")
                        NodeText.CssClass = TextboxCSS
                        NodeText.DataBind()
                        NodePanel.Controls.Add(NodeText)

                        NodeHidden = New HiddenField
                        NodeHidden.ID = "NodeHidden" & RowSuffix
                        ' Keeping Node_Num in a hidden field makes it post back with the form next
                        ' to the row's text.
                        NodeHidden.Value = ChildDataSource.Rows(intCounter).Item("Node_Num")
                        NodePanel.Controls.Add(NodeHidden)

                        NodeButton = New HtmlInputButton
                        NodeButton.ID = "NodeButton" & RowSuffix
                        NodeButton.Value = "Del"
                        NodeButton.Attributes.Add("class", ButtonCSS)
                        ' The button's behaviour in the browser comes from this onclick script.
                        NodeButton.Attributes.Add("onclick", ButtonScriptAttributes)
                        NodePanel.Controls.Add(NodeButton)
                    Next
                End If

                NodeDropDown = New DropDownList
                ' Wired on every rebuild because child controls are recreated each request, and
                ' the handler has to be attached before ASP.NET raises change events from the
                ' posted data.
                AddHandler NodeDropDown.SelectedIndexChanged, AddressOf DropDown_SelectIndexChange
                NodeDropDown.DataSource = ParentDataSource
                ' For example, DropDownWidth 0 (never set) fails the test and gives 180px, while
                ' 220 gives 220px.
                If DropDownWidth > 0 Then
                    NodeDropDown.Width = System.Web.UI.WebControls.Unit.Pixel(DropDownWidth)
                Else
                    NodeDropDown.Width = System.Web.UI.WebControls.Unit.Pixel(180)
                End If
                NodeDropDown.CssClass = DropDownCSS
                NodeDropDown.AutoPostBack = DropDownAutoPostBack
                ' The drop-down shows Node_Desc and posts Node_Num, the same two columns the row
                ' controls read from ChildDataSource.
                NodeDropDown.DataTextField = "Node_Desc"
                NodeDropDown.DataValueField = "Node_Num"
                NodeDropDown.Attributes.Add("OnChange", DropDownScriptAttributes)
                NodePanel.Controls.Add(NodeDropDown)
                ' The panel joins the control tree only after all its children are in it.
                Me.Controls.Add(NodePanel)
            Catch ex As Exception
                Throw
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Handlers receive the inner control as sender, not this composite, because the forwarding
    ''' methods below pass sender on unchanged.
    ''' </summary>
    Public Event ControlButtonClick As EventHandler
    Public Event ControlDropDownSelectIndexChange As EventHandler


    ''' <summary>
    ''' Re-raises ControlButtonClick with the original sender and arguments.
    ''' </summary>
    Protected Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent ControlButtonClick(sender, e)
    End Sub

    ''' <summary>
    ''' Handles the inner list's SelectedIndexChanged and re-raises it to the page, so sender is the
    ''' DropDownList.
    ''' </summary>
    Protected Sub DropDown_SelectIndexChange(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent ControlDropDownSelectIndexChange(sender, e)
    End Sub

End Class
