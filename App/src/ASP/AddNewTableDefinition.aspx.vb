Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    ''' <summary>
    ''' IRequiresSessionState is a marker interface. It makes ASP.NET load session state with read
    ''' and write access for every request to this page. The render methods below read
    ''' Session("UserType"), and they depend on that session being present.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class table_addnewtabledefinition_aspx
        Inherits Global.Table_AddNewTableDefinition
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Because the field is Shared, one flag serves every instance of this page type in the
        ''' application domain. It starts False. The first constructor sets it True after
        ''' __stringResource and __fileDependencies have been filled.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the object returned by ReadStringResource. FrameworkInitialize passes it to
        ''' SetStringResourcePointer on each instance. The WriteUTF8ResourceString calls in
        ''' __RenderContent1 then read their markup slices from it by offset and length.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Holds the wrapped dependency list that the first constructor builds. Each instance
        ''' passes it to AddWrappedFileDependencies in FrameworkInitialize, so the 36-path array is
        ''' not built again for later requests.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' ASP.NET creates a new page instance for each request it handles, so this constructor
        ''' runs once per request. Thanks to the shared fields, only the first construction in the
        ''' application domain reads the resource and builds the dependency list.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            ' The virtual path is assigned before ReadStringResource and
            ' GetWrappedFileDependencies run. It is the same path as dependencies(22), and
            ' dependencies(30) lists its .vb code file.
            Me.AppRelativeVirtualPath = "~/Table/AddNewTableDefinition.aspx"
            ' The first instance in the application domain reads the string resource and builds
            ' the dependency list. Later instances reuse the shared fields, and __initialized is
            ' set only after both are filled.
            If Not __initialized Then
                ' Read once per application domain. Later instances skip this block and use the
                ' stored object.
                __stringResource = Me.ReadStringResource()
                ' dependencies(35) declares an upper bound of 35, so the array holds 36 paths
                ' (indexes 0 to 35). Adding a path means raising the bound.
                Dim dependencies(35) As String
                ' The 36 entries form 18 pairs, each a markup file (.ascx, .aspx or .master)
                ' together with its .vb file. The pairs are spread through the array in no fixed
                ' pattern, and nothing in this class reads an entry by its index.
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
                dependencies(13) = "~/Nodal Display/Metrics.ascx.vb"
                dependencies(14) = "~/Nodal Display/Alerts.ascx"
                dependencies(15) = "~/Controls/favourites.ascx.vb"
                dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(17) = "~/MasterPage.master.vb"
                dependencies(18) = "~/Nodal Display/Metrics.ascx"
                dependencies(19) = "~/Controls/Alerts.ascx.vb"
                dependencies(20) = "~/Controls/favourites.ascx"
                dependencies(21) = "~/Controls/Alerts.ascx"
                dependencies(22) = "~/Table/AddNewTableDefinition.aspx"
                dependencies(23) = "~/Controls/MyData.ascx"
                dependencies(24) = "~/Main Controls/navigationbar.ascx"
                dependencies(25) = "~/Nodal Display/Nodes.ascx"
                dependencies(26) = "~/Main Controls/DocumentArea.ascx"
                dependencies(27) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(28) = "~/Main Controls/header.ascx"
                dependencies(29) = "~/Nodal Display/Nodes.ascx.vb"
                dependencies(30) = "~/Table/AddNewTableDefinition.aspx.vb"
                dependencies(31) = "~/Main Controls/footer.ascx.vb"
                dependencies(32) = "~/Controls/Nodes.ascx"
                dependencies(33) = "~/Controls/Metrics.ascx.vb"
                dependencies(34) = "~/Nodal Display/Documents.ascx"
                dependencies(35) = "~/MasterPage.master"
                ' Only the wrapped result is stored. The local array is not referenced again in
                ' this class.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is in seconds, so 30,000,000 s is about 347 days (30,000,000 / 86,400
            ' ≈ 347.2). It is set on every construction, not only the first.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means Page_Load and similar handlers are not wired by name. Handlers in
        ''' the base class need Handles clauses to run.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' DebuggerNonUserCode marks the method as non-user code, so a debugger running with Just
        ''' My Code steps over it. Most builders and the setup methods in this class carry the same
        ''' attribute.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdntblid() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            ' Assigning the new control to Me.hdntblid gives the base class its reference to this
            ' instance. Each builder below does the same for its own field.
            Me.hdntblid = __ctrl
            __ctrl.TemplateControl = Me
            ' Setting the attribute through IAttributeAccessor puts it in the control's attribute
            ' collection, and it is written out as given.
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ' Server code finds the control by this ID, and its value posts back under a name
            ' based on it. Because it sits inside the master page's content placeholder, the id
            ' sent to the browser carries the naming containers' IDs as a prefix by default.
            __ctrl.ID = "hdntblid"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblWindowTitle() As Label
            Dim __ctrl As Label = New Label()
            Me.lblWindowTitle = __ctrl
            __ctrl.TemplateControl = Me
            ' The stylesheet skin is applied before the explicit properties below, so Width, Text
            ' and ForeColor set here override any skin values. The same order holds in the other
            ' builders.
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblWindowTitle"
            ' 100.0R with UnitType.Percentage renders as a width of 100% of the containing
            ' element.
            __ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            ' This text is only the starting value. The base class can still change Text before
            ' the page renders.
            __ctrl.Text = "Add New Table Definition"
            __ctrl.ForeColor = System.Drawing.Color.Black
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtDescription() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            Me.txtDescription = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtDescription"
            ' Most inputs call change_Text() on change. drpDataTimePeriod, drpNode and drpType
            ' lack this attribute, so changing them does not call it.
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gTextField"
            ' The width renders as 400px in the inline style, and the gTextField class supplies
            ' the rest of the look.
            __ctrl.Width = New Unit(400.0R, UnitType.Pixel)
            ' MaxLength becomes the browser's maxlength attribute. Text posted back is not cut to
            ' 80 characters on the server.
            __ctrl.MaxLength = 80
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "Multi Record"
            ' drpRecordType.SelectedValue returns "Y" when Multi Record is chosen and "N" when
            ' Single Record is chosen.
            __ctrl.Value = "Y"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "Single Record"
            __ctrl.Value = "N"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(ByVal __ctrl As ListItemCollection)
            ' Items appear in the list in the order they are added. Index 0 is "Multi Record" and
            ' index 1 is "Single Record".
            Dim __item1 As ListItem = Me.__BuildControl__control3()
            __ctrl.Add(__item1)
            Dim __item2 As ListItem = Me.__BuildControl__control4()
            __ctrl.Add(__item2)
        End Sub

        ''' <summary>
        ''' No item is marked Selected, so "Multi Record" (Y) shows first by default.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpRecordType() As DropDownList
            Dim __ctrl As DropDownList = New DropDownList()
            Me.drpRecordType = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpRecordType"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gDropDownList"
            __ctrl.Width = New Unit(250.0R, UnitType.Pixel)
            ' The items are added before the control is returned and placed in the container. The
            ' full list therefore exists before view state or posted data are applied to it.
            Me.__BuildControl__control2(__ctrl.Items)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtSynopsis() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            Me.txtSynopsis = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtSynopsis"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gText"
            ' MultiLine makes the TextBox render as a textarea element instead of a single-line
            ' input.
            __ctrl.TextMode = TextBoxMode.MultiLine
            __ctrl.Width = New Unit(468.0R, UnitType.Pixel)
            __ctrl.Height = New Unit(120.0R, UnitType.Pixel)
            ' FromArgb(224, 224, 224) gives an opaque light grey, which is written into the style
            ' as the border colour.
            __ctrl.BorderColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "No editing allowed by anyone"
            ' The edit modes are the strings "0" to "3". Code that needs a number must convert
            ' drpDataEditMode.SelectedValue itself.
            __ctrl.Value = "0"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "Owner of Table only"
            __ctrl.Value = "1"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "All Nodes to add, but only edit own"
            __ctrl.Value = "2"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "Anybody can add, edit or delete"
            __ctrl.Value = "3"
            ' Edit mode values run from "0" to "3" as strings, and "3" is the default selection.
            __ctrl.Selected = True
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control5(ByVal __ctrl As ListItemCollection)
            ' The four items go in as "0", "1", "2" and "3". The last one is marked Selected, so
            ' on a first request SelectedIndex is 3 and SelectedValue is "3".
            Dim __item1 As ListItem = Me.__BuildControl__control6()
            __ctrl.Add(__item1)
            Dim __item2 As ListItem = Me.__BuildControl__control7()
            __ctrl.Add(__item2)
            Dim __item3 As ListItem = Me.__BuildControl__control8()
            __ctrl.Add(__item3)
            Dim __item4 As ListItem = Me.__BuildControl__control9()
            __ctrl.Add(__item4)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpDataEditMode() As DropDownList
            Dim __ctrl As DropDownList = New DropDownList()
            Me.drpDataEditMode = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpDataEditMode"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gDropDownList"
            __ctrl.Width = New Unit(250.0R, UnitType.Pixel)
            Me.__BuildControl__control5(__ctrl.Items)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "Yearly"
            ' The period codes are single letters: Y, Q, M, W and I. SelectedValue returns one of
            ' these, not the display text.
            __ctrl.Value = "Y"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "Quarterly"
            __ctrl.Value = "Q"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "Monthly"
            __ctrl.Value = "M"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "Weekly"
            __ctrl.Value = "W"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "Indefinite"
            __ctrl.Value = "I"
            ' "Indefinite" (I) is the default reporting period.
            __ctrl.Selected = True
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control10(ByVal __ctrl As ListItemCollection)
            ' Items are added in the order Yearly, Quarterly, Monthly, Weekly, Indefinite. Only
            ' the last is marked Selected, so on a first request SelectedIndex is 4 and
            ' SelectedValue is "I".
            Dim __item1 As ListItem = Me.__BuildControl__control11()
            __ctrl.Add(__item1)
            Dim __item2 As ListItem = Me.__BuildControl__control12()
            __ctrl.Add(__item2)
            Dim __item3 As ListItem = Me.__BuildControl__control13()
            __ctrl.Add(__item3)
            Dim __item4 As ListItem = Me.__BuildControl__control14()
            __ctrl.Add(__item4)
            Dim __item5 As ListItem = Me.__BuildControl__control15()
            __ctrl.Add(__item5)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpDataTimePeriod() As DropDownList
            Dim __ctrl As DropDownList = New DropDownList()
            Me.drpDataTimePeriod = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpDataTimePeriod"
            __ctrl.CssClass = "gDropDownList"
            __ctrl.Width = New Unit(250.0R, UnitType.Pixel)
            Me.__BuildControl__control10(__ctrl.Items)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "January"
            ' Each month item stores its month number as a string, from "1" for January to "12"
            ' for December.
            __ctrl.Value = "1"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "February"
            __ctrl.Value = "2"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "March"
            __ctrl.Value = "3"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "April"
            __ctrl.Value = "4"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "May"
            __ctrl.Value = "5"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "June"
            __ctrl.Value = "6"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "July"
            __ctrl.Value = "7"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "August"
            __ctrl.Value = "8"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "September"
            __ctrl.Value = "9"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "October"
            __ctrl.Value = "10"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "November"
            __ctrl.Value = "11"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "December"
            __ctrl.Value = "12"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control16(ByVal __ctrl As ListItemCollection)
            ' The twelve items go in calendar order, so index and value differ by one. Index 0 has
            ' value "1", and SelectedIndex 9 gives SelectedValue "10", which is October. No item
            ' is marked Selected, so January is shown until the user or server code picks another.
            Dim __item1 As ListItem = Me.__BuildControl__control17()
            __ctrl.Add(__item1)
            Dim __item2 As ListItem = Me.__BuildControl__control18()
            __ctrl.Add(__item2)
            Dim __item3 As ListItem = Me.__BuildControl__control19()
            __ctrl.Add(__item3)
            Dim __item4 As ListItem = Me.__BuildControl__control20()
            __ctrl.Add(__item4)
            Dim __item5 As ListItem = Me.__BuildControl__control21()
            __ctrl.Add(__item5)
            Dim __item6 As ListItem = Me.__BuildControl__control22()
            __ctrl.Add(__item6)
            Dim __item7 As ListItem = Me.__BuildControl__control23()
            __ctrl.Add(__item7)
            Dim __item8 As ListItem = Me.__BuildControl__control24()
            __ctrl.Add(__item8)
            Dim __item9 As ListItem = Me.__BuildControl__control25()
            __ctrl.Add(__item9)
            Dim __item10 As ListItem = Me.__BuildControl__control26()
            __ctrl.Add(__item10)
            Dim __item11 As ListItem = Me.__BuildControl__control27()
            __ctrl.Add(__item11)
            Dim __item12 As ListItem = Me.__BuildControl__control28()
            __ctrl.Add(__item12)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpStartYear() As DropDownList
            Dim __ctrl As DropDownList = New DropDownList()
            ' As built here, drpStartYear holds only the month items from
            ' __BuildControl__control16, and this builder adds no other values.
            Me.drpStartYear = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpStartYear"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gDropDownList"
            __ctrl.Width = New Unit(250.0R, UnitType.Pixel)
            Me.__BuildControl__control16(__ctrl.Items)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control30() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "Active"
            __ctrl.Value = "Y"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "Deactivated"
            __ctrl.Value = "N"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control29(ByVal __ctrl As ListItemCollection)
            ' Neither item is marked Selected, so Active ("Y") at index 0 is the default.
            Dim __item1 As ListItem = Me.__BuildControl__control30()
            __ctrl.Add(__item1)
            Dim __item2 As ListItem = Me.__BuildControl__control31()
            __ctrl.Add(__item2)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpActiveStatus() As DropDownList
            Dim __ctrl As DropDownList = New DropDownList()
            Me.drpActiveStatus = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpActiveStatus"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gDropDownList"
            __ctrl.Width = New Unit(250.0R, UnitType.Pixel)
            Me.__BuildControl__control29(__ctrl.Items)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control33() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "Fully shareable"
            __ctrl.Value = "Y"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "Node Tree Only"
            __ctrl.Value = "N"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control32(ByVal __ctrl As ListItemCollection)
            ' Neither item is marked Selected, so "Fully shareable" ("Y") at index 0 is the
            ' default.
            Dim __item1 As ListItem = Me.__BuildControl__control33()
            __ctrl.Add(__item1)
            Dim __item2 As ListItem = Me.__BuildControl__control34()
            __ctrl.Add(__item2)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpShareStatus() As DropDownList
            Dim __ctrl As DropDownList = New DropDownList()
            Me.drpShareStatus = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpShareStatus"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gDropDownList"
            __ctrl.Width = New Unit(250.0R, UnitType.Pixel)
            Me.__BuildControl__control32(__ctrl.Items)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtDefaultReviewPeriod() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            Me.txtDefaultReviewPeriod = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtDefaultReviewPeriod"
            ' ASP.NET does not load a posted value into the Text of a ReadOnly TextBox, so a value
            ' set by client script does not reach the server through Text. It stays at "0" unless
            ' server code changes it. hdnReviewPeriod is a separate hidden field that also starts
            ' at "0".
            __ctrl.ReadOnly = True
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gTextField"
            ' The width comes from a raw style attribute here, not the Width property as in the
            ' other inputs. It renders as written.
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width:34px")
            ' Like hdnReviewPeriod's Value, this Text starts as the string "0".
            __ctrl.Text = "0"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpNode() As DropDownList
            ' This builder adds no items and no onchange attribute. The list renders with no
            ' options unless items are added later in the request.
            Dim __ctrl As DropDownList = New DropDownList()
            Me.drpNode = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpNode"
            __ctrl.CssClass = "gDropDownList"
            __ctrl.Width = New Unit(250.0R, UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblCreationDesc() As Label
            Dim __ctrl As Label = New Label()
            ' This label is given a fixed caption and no TemplateControl. CreationPanel places it
            ' first, followed by two line breaks.
            Me.lblCreationDesc = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblCreationDesc"
            __ctrl.Text = "Created By:"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblTableOwner() As Label
            Dim __ctrl As Label = New Label()
            Me.lblTableOwner = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblTableOwner"
            __ctrl.Text = "Table Owner:"
            __ctrl.CssClass = "gBoldBlackText"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpOwner() As DropDownList
            Dim __ctrl As DropDownList = New DropDownList()
            ' No items are added here, so the owner list renders empty unless it is filled later.
            ' A change in the browser still calls change_Text().
            Me.drpOwner = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpOwner"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "javascript:change_Text()")
            __ctrl.CssClass = "gDropDownList"
            __ctrl.Width = New Unit(250.0R, UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlCreationPanel() As Panel
            Dim __ctrl As Panel = New Panel()
            Me.CreationPanel = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "CreationPanel"
            ' With GroupingText set, the panel renders as a fieldset with this text as its legend.
            __ctrl.GroupingText = "Creation Details:"
            __ctrl.CssClass = "gNormalText"
            ' Each AddParsedSubObject call appends to the panel's child controls. The order below
            ' is spacing, lblCreationDesc, breaks, lblTableOwner, spacing, drpOwner and trailing
            ' spacing.
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            ' CreationPanel has no render delegate, so its children, including these whitespace
            ' literals, render in the order they are added.
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            Dim __ctrl1 As Label = Me.__BuildControllblCreationDesc()
            __parser.AddParsedSubObject(__ctrl1)
            ' The two br elements put the owner label and list on their own line below the
            ' creation caption.
            __parser.AddParsedSubObject(New LiteralControl("<br /><br />" & vbCrLf & "                             "))
            Dim __ctrl2 As Label = Me.__BuildControllblTableOwner()
            __parser.AddParsedSubObject(__ctrl2)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            Dim __ctrl3 As DropDownList = Me.__BuildControldrpOwner()
            __parser.AddParsedSubObject(__ctrl3)
            __parser.AddParsedSubObject(New LiteralControl("                               " & vbCrLf & "                        "))
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldivDataConnection() As HtmlGenericControl
            ' Passing "div" to the constructor makes the control render as a div element. No
            ' children are added to it.
            Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.divDataConnection = __ctrl
            __ctrl.ID = "divDataConnection"
            ' The inline style makes a full-width block 10px high, which separates the panel's
            ' legend from the Type label rendered after it.
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "height:10px; width:100%;  position:relative; ")
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblTypes() As Label
            Dim __ctrl As Label = New Label()
            Me.lblTypes = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblTypes"
            __ctrl.Text = "Type:"
            __ctrl.CssClass = "gBoldBlackText"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control36() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "No connection"
            ' The value is the four-letter string "Null", not a database null, so code reading
            ' drpType.SelectedValue must compare against that string. It is the selected default.
            __ctrl.Value = "Null"
            __ctrl.Selected = True
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control37() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "ODBC connection"
            ' "O", "P" and "S" join "Null" as the possible values of drpType.SelectedValue.
            __ctrl.Value = "O"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control38() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "Project Plan"
            __ctrl.Value = "P"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control39() As ListItem
            Dim __ctrl As ListItem = New ListItem()
            __ctrl.Text = "Excel spread sheet"
            __ctrl.Value = "S"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control35(ByVal __ctrl As ListItemCollection)
            ' The items go in as "Null", "O", "P", "S". Only the first is marked Selected, so
            ' SelectedIndex starts at 0.
            Dim __item1 As ListItem = Me.__BuildControl__control36()
            __ctrl.Add(__item1)
            Dim __item2 As ListItem = Me.__BuildControl__control37()
            __ctrl.Add(__item2)
            Dim __item3 As ListItem = Me.__BuildControl__control38()
            __ctrl.Add(__item3)
            Dim __item4 As ListItem = Me.__BuildControl__control39()
            __ctrl.Add(__item4)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpType() As DropDownList
            Dim __ctrl As DropDownList = New DropDownList()
            ' Unlike most of the form's inputs, drpType gets no onchange attribute here.
            Me.drpType = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpType"
            __ctrl.CssClass = "gDropDownList"
            __ctrl.Width = New Unit(250.0R, UnitType.Pixel)
            Me.__BuildControl__control35(__ctrl.Items)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblExternalDesc() As Label
            Dim __ctrl As Label = New Label()
            Me.lblExternalDesc = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblExternalDesc"
            ' The caption repeats lblCreationDesc's "Created By:". __RenderDataConnectionPanel
            ' writes this label inside an HTML comment.
            __ctrl.Text = "Created By:"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnConType() As HtmlInputButton
            Dim __ctrl As HtmlInputButton = New HtmlInputButton()
            Me.btnConType = __ctrl
            ' Because its type is "button", the input does not submit the form. Its only action is
            ' the onclick script.
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ' Name is set as well as ID, so the name attribute is written as "btnConType".
            __ctrl.Name = "btnConType"
            __ctrl.ID = "btnConType"
            CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            ' The button starts with visibility:hidden, which keeps its layout space. The inline
            ' script at the end of the page shows or hides it according to the connection type.
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "visibility:hidden;")
            ' The click runs ShowConnectionWindows() in the browser. No server-side click handling
            ' is set up in this builder.
            CType(__ctrl, IAttributeAccessor).SetAttribute("onclick", "JavaScript:ShowConnectionWindows();")
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlDataConnectionPanel() As Panel
            Dim __ctrl As Panel = New Panel()
            Me.DataConnectionPanel = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "DataConnectionPanel"
            __ctrl.GroupingText = "External Data Connection:"
            __ctrl.CssClass = "gNormalText"
            ' The children are added in the order div, lblTypes, drpType, lblExternalDesc,
            ' btnConType. This order gives indexes 0 to 4, which __RenderDataConnectionPanel
            ' relies on.
            Dim __ctrl1 As HtmlGenericControl = Me.__BuildControldivDataConnection()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__ctrl1)
            Dim __ctrl2 As Label = Me.__BuildControllblTypes()
            __parser.AddParsedSubObject(__ctrl2)
            Dim __ctrl3 As DropDownList = Me.__BuildControldrpType()
            __parser.AddParsedSubObject(__ctrl3)
            Dim __ctrl4 As Label = Me.__BuildControllblExternalDesc()
            __parser.AddParsedSubObject(__ctrl4)
            Dim __ctrl5 As HtmlInputButton = Me.__BuildControlbtnConType()
            __parser.AddParsedSubObject(__ctrl5)
            ' The panel still writes its own fieldset and legend wrapper. Only its child content
            ' is handed to the delegate.
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderDataConnectionPanel))
            Return __ctrl
        End Function

        ''' <summary>
        ''' Once a render delegate is set, the panel outputs only what this method renders. A child
        ''' added in __BuildControlDataConnectionPanel but not rendered here is left out of the
        ''' HTML. Indexes follow the order the children were added: 0 div, 1 lblTypes, 2 drpType, 3
        ''' lblExternalDesc, 4 btnConType.
        ''' </summary>
        Private Sub __RenderDataConnectionPanel(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            ' The leading br puts a line break between the legend and the spacer div.
            __w.Write(vbCrLf & "                            <br />" & vbCrLf & "                            ")
            parameterContainer.Controls(0).RenderControl(__w)
            __w.Write(vbCrLf & "                            ")
            parameterContainer.Controls(1).RenderControl(__w)
            __w.Write(vbCrLf & "                           " & vbCrLf & "                                                       " & vbCrLf & "                             ")
            parameterContainer.Controls(2).RenderControl(__w)
            ' lblExternalDesc (index 3) is written between <!-- and -->, so the browser does not
            ' display it, but its text still appears in the page source.
            __w.Write(vbCrLf & "                                   " & vbCrLf & "                             <br />                               " & vbCrLf & "                            <!-- ")
            parameterContainer.Controls(3).RenderControl(__w)
            __w.Write("-->" & vbCrLf & "                             ")
            ' Only btnConType (index 4) depends on the user type here. The same "A" or "C" test
            ' appears in __RenderContentPanel, __RenderDocClassPanel and __RenderContent1, so
            ' changing which users see these controls means editing all four places.
            If Session("UserType") = "A" Or Session("UserType") = "C" Then
                ' Or evaluates both comparisons. Session("UserType") is an Object, so each = is a
                ' late-bound string comparison. A missing entry is Nothing, which compares like an
                ' empty string and matches neither "A" nor "C", so the button is left out.
                parameterContainer.Controls(4).RenderControl(__w)
                __w.Write(vbCrLf & "                             ")
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblCountContent() As Label
            Dim __ctrl As Label = New Label()
            ' No Text is set here, so the label renders empty unless the base class fills it.
            Me.lblCountContent = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblCountContent"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnContent() As Button
            ' A Button renders as a submit input. When the postback is not cancelled by
            ' OnClientClick, it raises Click on the server.
            Dim __ctrl As Button = New Button()
            Me.btnContent = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnContent"
            __ctrl.Text = "Define Content"
            __ctrl.CssClass = "gButton"
            ' The click posts back only if validateSave() returns true. A false result cancels the
            ' postback. btnTableDocClass and btnSave use the same check.
            __ctrl.OnClientClick = "return validateSave();"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlContentPanel() As Panel
            Dim __ctrl As Panel = New Panel()
            Me.ContentPanel = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "ContentPanel"
            __ctrl.GroupingText = "Defined Data Content:"
            __ctrl.CssClass = "gNormalText"
            Dim __ctrl1 As Label = Me.__BuildControllblCountContent()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__ctrl1)
            Dim __ctrl2 As Button = Me.__BuildControlbtnContent()
            __parser.AddParsedSubObject(__ctrl2)
            ' From here on, ContentPanel's children are written only through __RenderContentPanel,
            ' whose indexes follow the two AddParsedSubObject calls above.
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderContentPanel))
            Return __ctrl
        End Function

        ''' <summary>
        ''' lblCountContent (0) is always written. btnContent (1) is written only for user type "A"
        ''' or "C".
        ''' </summary>
        Private Sub __RenderContentPanel(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            __w.Write(vbCrLf & "                                            ")
            ' Child 0 is lblCountContent. It is written for every user, followed by two line
            ' breaks.
            parameterContainer.Controls(0).RenderControl(__w)
            __w.Write("<br /><br />" & vbCrLf & "                                            ")
            If Session("UserType") = "A" Or Session("UserType") = "C" Then
                parameterContainer.Controls(1).RenderControl(__w)
                __w.Write(vbCrLf & "                                            ")
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblCountDocClassForTable() As Label
            Dim __ctrl As Label = New Label()
            ' Like lblCountContent, this label gets no Text here and renders empty unless the base
            ' class sets it.
            Me.lblCountDocClassForTable = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblCountDocClassForTable"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnTableDocClass() As Button
            Dim __ctrl As Button = New Button()
            Me.btnTableDocClass = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnTableDocClass"
            __ctrl.Text = "Define Classes"
            __ctrl.CssClass = "gButton"
            ' The browser posts back only when validateSave() returns true.
            __ctrl.OnClientClick = "return validateSave();"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlDocClassPanel() As Panel
            Dim __ctrl As Panel = New Panel()
            Me.DocClassPanel = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "DocClassPanel"
            __ctrl.GroupingText = "Document Classes"
            __ctrl.CssClass = "gNormalText"
            Dim __ctrl1 As Label = Me.__BuildControllblCountDocClassForTable()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__ctrl1)
            Dim __ctrl2 As Button = Me.__BuildControlbtnTableDocClass()
            __parser.AddParsedSubObject(__ctrl2)
            ' From here on, DocClassPanel's children are written only through
            ' __RenderDocClassPanel.
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderDocClassPanel))
            Return __ctrl
        End Function

        ''' <summary>
        ''' lblCountDocClassForTable (0) is always written. btnTableDocClass (1) is written only for
        ''' user type "A" or "C".
        ''' </summary>
        Private Sub __RenderDocClassPanel(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            __w.Write(vbCrLf & "                                            ")
            ' Child 0 is lblCountDocClassForTable. It is written for every user, followed by two
            ' line breaks.
            parameterContainer.Controls(0).RenderControl(__w)
            __w.Write("<br /><br />" & vbCrLf & "                                            ")
            If Session("UserType") = "A" Or Session("UserType") = "C" Then
                parameterContainer.Controls(1).RenderControl(__w)
                __w.Write(vbCrLf & "                                            ")
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnSave() As Button
            Dim __ctrl As Button = New Button()
            ' btnSave is not inside any panel. __BuildControlContent1 adds it as child 16 of the
            ' content container, and __RenderContent1 writes it only for user type "A" or "C".
            Me.btnSave = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnSave"
            __ctrl.Text = "Save"
            __ctrl.CssClass = "gButton"
            __ctrl.ToolTip = "Click to save."
            __ctrl.OnClientClick = "return validateSave();"
            ' Save and Delete both have a width of 67px, which keeps the two buttons the same
            ' size.
            __ctrl.Width = New Unit(67.0R, UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnusertype() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnusertype = __ctrl
            __ctrl.TemplateControl = Me
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnusertype"
            ' The value is the fixed string "AC" and is not taken from Session("UserType").
            __ctrl.Value = "AC"
            ' Name is set as well as ID, so the posted field name is the plain string
            ' "hdnusertype".
            __ctrl.Name = "hdnusertype"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnCancel() As HtmlInputButton
            Dim __ctrl As HtmlInputButton = New HtmlInputButton()
            Me.btnCancel = __ctrl
            __ctrl.TemplateControl = Me
            ' With type="button", clicking it does not submit the form the way a submit button
            ' would.
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
            __ctrl.ID = "btnCancel"
            ' Value is the caption an input button shows. No onclick is attached in this builder.
            __ctrl.Value = "Cancel"
            CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlBtnDelete() As Button
            Dim __ctrl As Button = New Button()
            ' No OnClientClick is set, so unlike Save, Define Content and Define Classes, a click
            ' on Delete posts back without calling validateSave(). __RenderContent1 also writes
            ' this button outside the user-type test.
            Me.BtnDelete = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "BtnDelete"
            __ctrl.Text = "Delete"
            __ctrl.CssClass = "gButton"
            __ctrl.ToolTip = "Click to Delete."
            __ctrl.Width = New Unit(67.0R, UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnDATACONNECTSELECT() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            ' This field and the hidden fields built after it, except hdnReviewPeriod and
            ' hdnoffice, start with no Value. On postback each one carries whatever value the
            ' browser sends under its name.
            Me.hdnDATACONNECTSELECT = __ctrl
            __ctrl.TemplateControl = Me
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnDATACONNECTSELECT"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnDATACONNECTPARAM() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnDATACONNECTPARAM = __ctrl
            __ctrl.TemplateControl = Me
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnDATACONNECTPARAM"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnDATACONNECTREFRESHTIME() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnDATACONNECTREFRESHTIME = __ctrl
            __ctrl.TemplateControl = Me
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnDATACONNECTREFRESHTIME"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnDATACONNECTREFRESHTYPE() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnDATACONNECTREFRESHTYPE = __ctrl
            __ctrl.TemplateControl = Me
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnDATACONNECTREFRESHTYPE"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnLASTREFRESHTIME() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnLASTREFRESHTIME = __ctrl
            __ctrl.TemplateControl = Me
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnLASTREFRESHTIME"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnReviewPeriod() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnReviewPeriod = __ctrl
            __ctrl.TemplateControl = Me
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnReviewPeriod"
            ' "0" is a string here, like the Text of txtDefaultReviewPeriod.
            __ctrl.Value = "0"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnDsnName() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnDsnName = __ctrl
            __ctrl.TemplateControl = Me
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnDsnName"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnUid() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnUid = __ctrl
            __ctrl.TemplateControl = Me
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnUid"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnPwd() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnPwd = __ctrl
            __ctrl.TemplateControl = Me
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnPwd"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnDatabase() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnDatabase = __ctrl
            __ctrl.TemplateControl = Me
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnDatabase"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnTxtButton() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnTxtButton = __ctrl
            __ctrl.TemplateControl = Me
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnTxtButton"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnoffice() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hdnoffice = __ctrl
            __ctrl.TemplateControl = Me
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnoffice"
            ' hdnoffice starts at "Y". Its posted value replaces this on postback.
            __ctrl.Value = "Y"
            Return __ctrl
        End Function

        ''' <summary>
        ''' The order of these AddParsedSubObject calls fixes the Controls indexes used in
        ''' __RenderContent1, so the two must change together.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            ' Child 0 of the content container. Each following builder's result takes the next
            ' index.
            Dim __ctrl1 As HtmlInputHidden = Me.__BuildControlhdntblid()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            ' The container passed in is the ContentPlaceHolder1 template's container. The
            ' controls added here become its Controls collection.
            __parser.AddParsedSubObject(__ctrl1)
            Dim __ctrl2 As Label = Me.__BuildControllblWindowTitle()
            __parser.AddParsedSubObject(__ctrl2)
            Dim __ctrl3 As TextBox = Me.__BuildControltxtDescription()
            __parser.AddParsedSubObject(__ctrl3)
            Dim __ctrl4 As DropDownList = Me.__BuildControldrpRecordType()
            __parser.AddParsedSubObject(__ctrl4)
            Dim __ctrl5 As TextBox = Me.__BuildControltxtSynopsis()
            __parser.AddParsedSubObject(__ctrl5)
            Dim __ctrl6 As DropDownList = Me.__BuildControldrpDataEditMode()
            __parser.AddParsedSubObject(__ctrl6)
            Dim __ctrl7 As DropDownList = Me.__BuildControldrpDataTimePeriod()
            __parser.AddParsedSubObject(__ctrl7)
            Dim __ctrl8 As DropDownList = Me.__BuildControldrpStartYear()
            __parser.AddParsedSubObject(__ctrl8)
            Dim __ctrl9 As DropDownList = Me.__BuildControldrpActiveStatus()
            __parser.AddParsedSubObject(__ctrl9)
            Dim __ctrl10 As DropDownList = Me.__BuildControldrpShareStatus()
            __parser.AddParsedSubObject(__ctrl10)
            Dim __ctrl11 As TextBox = Me.__BuildControltxtDefaultReviewPeriod()
            __parser.AddParsedSubObject(__ctrl11)
            Dim __ctrl12 As DropDownList = Me.__BuildControldrpNode()
            __parser.AddParsedSubObject(__ctrl12)
            ' The four panels become children 12 to 15. Each one already holds its own children
            ' and render delegate.
            Dim __ctrl13 As Panel = Me.__BuildControlCreationPanel()
            __parser.AddParsedSubObject(__ctrl13)
            Dim __ctrl14 As Panel = Me.__BuildControlDataConnectionPanel()
            __parser.AddParsedSubObject(__ctrl14)
            Dim __ctrl15 As Panel = Me.__BuildControlContentPanel()
            __parser.AddParsedSubObject(__ctrl15)
            Dim __ctrl16 As Panel = Me.__BuildControlDocClassPanel()
            __parser.AddParsedSubObject(__ctrl16)
            ' btnSave, hdnusertype, btnCancel and BtnDelete become children 16 to 19, the group
            ' around the user-type test in __RenderContent1.
            Dim __ctrl17 As Button = Me.__BuildControlbtnSave()
            __parser.AddParsedSubObject(__ctrl17)
            Dim __ctrl18 As HtmlInputHidden = Me.__BuildControlhdnusertype()
            __parser.AddParsedSubObject(__ctrl18)
            Dim __ctrl19 As HtmlInputButton = Me.__BuildControlbtnCancel()
            __parser.AddParsedSubObject(__ctrl19)
            Dim __ctrl20 As Button = Me.__BuildControlBtnDelete()
            __parser.AddParsedSubObject(__ctrl20)
            ' The remaining hidden fields become children 20 to 31. __RenderContent1 writes them
            ' after the closing table tag.
            Dim __ctrl21 As HtmlInputHidden = Me.__BuildControlhdnDATACONNECTSELECT()
            __parser.AddParsedSubObject(__ctrl21)
            Dim __ctrl22 As HtmlInputHidden = Me.__BuildControlhdnDATACONNECTPARAM()
            __parser.AddParsedSubObject(__ctrl22)
            Dim __ctrl23 As HtmlInputHidden = Me.__BuildControlhdnDATACONNECTREFRESHTIME()
            __parser.AddParsedSubObject(__ctrl23)
            Dim __ctrl24 As HtmlInputHidden = Me.__BuildControlhdnDATACONNECTREFRESHTYPE()
            __parser.AddParsedSubObject(__ctrl24)
            Dim __ctrl25 As HtmlInputHidden = Me.__BuildControlhdnLASTREFRESHTIME()
            __parser.AddParsedSubObject(__ctrl25)
            Dim __ctrl26 As HtmlInputHidden = Me.__BuildControlhdnReviewPeriod()
            __parser.AddParsedSubObject(__ctrl26)
            Dim __ctrl27 As HtmlInputHidden = Me.__BuildControlhdnDsnName()
            __parser.AddParsedSubObject(__ctrl27)
            Dim __ctrl28 As HtmlInputHidden = Me.__BuildControlhdnUid()
            __parser.AddParsedSubObject(__ctrl28)
            Dim __ctrl29 As HtmlInputHidden = Me.__BuildControlhdnPwd()
            __parser.AddParsedSubObject(__ctrl29)
            Dim __ctrl30 As HtmlInputHidden = Me.__BuildControlhdnDatabase()
            __parser.AddParsedSubObject(__ctrl30)
            Dim __ctrl31 As HtmlInputHidden = Me.__BuildControlhdnTxtButton()
            __parser.AddParsedSubObject(__ctrl31)
            Dim __ctrl32 As HtmlInputHidden = Me.__BuildControlhdnoffice()
            __parser.AddParsedSubObject(__ctrl32)
            ' After this call the container's children are written only through __RenderContent1.
            ' A child added above but not rendered there is left out of the HTML.
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderContent1))
        End Sub

        ''' <summary>
        ''' Each WriteUTF8ResourceString call writes one slice of the shared UTF-8 resource, and
        ''' each slice starts where the previous one ended: 0+11798=11798, 11798+1852=13650,
        ''' 13650+923=14573, and so on up to 20046+580=20626. The static markup between controls
        ''' lives in these slices, so changing one offset or length shifts every later fragment.
        ''' </summary>
        Private Sub __RenderContent1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            ' The last argument, True, tells WriteUTF8ResourceString that the slice holds only
            ' ASCII characters.
            Me.WriteUTF8ResourceString(__w, 0, 11798, True)
            ' Controls(n) is positional. Index n is the nth object passed to AddParsedSubObject in
            ' __BuildControlContent1, from 0 (hdntblid) to 31 (hdnoffice), so inserting or
            ' removing a control there shifts every later index here.
            parameterContainer.Controls(0).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 11798, 1852, True)
            parameterContainer.Controls(1).RenderControl(__w)
            ' This opens the value attribute's quote, TableId follows it and the tag is closed after it.
            __w.Write(vbCrLf & "                                        <input type=""hidden"" id=""TableID"" style=""display:none"" value =""" & TableId & """ />")
            ' TableID is raw markup, not a server control, so its id is not prefixed by the naming
            ' containers. The value is whatever TableId holds at the moment this line runs during
            ' render.
            Me.WriteUTF8ResourceString(__w, 13650, 923, True)
            parameterContainer.Controls(2).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 14573, 624, True)
            parameterContainer.Controls(3).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 15197, 427, True)
            parameterContainer.Controls(4).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 15624, 794, True)
            parameterContainer.Controls(5).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 16418, 331, True)
            parameterContainer.Controls(6).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 16749, 400, True)
            parameterContainer.Controls(7).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 17149, 324, True)
            parameterContainer.Controls(8).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 17473, 308, True)
            parameterContainer.Controls(9).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 17781, 420, True)
            parameterContainer.Controls(10).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 18201, 850, True)
            parameterContainer.Controls(11).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 19051, 667, True)
            ' Child 12 is CreationPanel. After it, the literal write below closes the current cell
            ' and row.
            parameterContainer.Controls(12).RenderControl(__w)
            ' This closing and opening of table tags puts DataConnectionPanel (13) at the start of
            ' a new row.
            __w.Write(vbCrLf & "                        </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                        <tr><td>" & vbCrLf & "                         ")
            parameterContainer.Controls(13).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 19718, 328, True)
            parameterContainer.Controls(14).RenderControl(__w)
            ' The </td><td> pair closes one cell and opens the next in the same row, so
            ' ContentPanel (14) and DocClassPanel (15) sit side by side.
            __w.Write(vbCrLf & "                                    </td>" & vbCrLf & "                                    <td>" & vbCrLf & "                                     ")
            parameterContainer.Controls(15).RenderControl(__w)
            ' The final resource slice runs from 20046 to 20626. Everything written after it comes
            ' from literal strings in this method.
            Me.WriteUTF8ResourceString(__w, 20046, 580, True)
            ' The Save button (16) and hdnusertype (17) are written only when Session("UserType")
            ' is "A" or "C". For any other value they are missing from the markup but still exist
            ' in the control tree. Cancel (18) and Delete (19) come after the If, so they are
            ' always written.
            If Session("UserType") = "A" Or Session("UserType") = "C" Then
                parameterContainer.Controls(16).RenderControl(__w)
                __w.Write(vbCrLf & "                            ")
                parameterContainer.Controls(17).RenderControl(__w)
                __w.Write(vbCrLf & "                            ")
            End If
            ' The &nbsp; entities keep a visible gap before and between Cancel and Delete whether
            ' or not Save was written.
            __w.Write(vbCrLf & "                             &nbsp;                           " & vbCrLf & "                            ")
            ' Child 18 is btnCancel and child 19 is BtnDelete. They are written for every user
            ' type.
            parameterContainer.Controls(18).RenderControl(__w)
            __w.Write("&nbsp;" & vbCrLf & "                            ")
            parameterContainer.Controls(19).RenderControl(__w)
            ' This write closes the table. The hidden fields after it sit outside the table but
            ' inside the placeholder's content.
            __w.Write(vbCrLf & "                        </td>" & vbCrLf & "                    </tr> " & vbCrLf & "        " & vbCrLf & "    </table>" & vbCrLf & "    " & vbCrLf & "    ")
            ' Children 20 to 24 are hdnDATACONNECTSELECT, hdnDATACONNECTPARAM,
            ' hdnDATACONNECTREFRESHTIME, hdnDATACONNECTREFRESHTYPE and hdnLASTREFRESHTIME, in that
            ' order.
            parameterContainer.Controls(20).RenderControl(__w)
            __w.Write(vbCrLf & "    ")
            parameterContainer.Controls(21).RenderControl(__w)
            __w.Write(vbCrLf & "    ")
            parameterContainer.Controls(22).RenderControl(__w)
            __w.Write(vbCrLf & "    ")
            parameterContainer.Controls(23).RenderControl(__w)
            __w.Write(vbCrLf & "    ")
            parameterContainer.Controls(24).RenderControl(__w)
            __w.Write(vbCrLf & "     ")
            ' Children 25 to 29 are hdnReviewPeriod, hdnDsnName, hdnUid, hdnPwd and hdnDatabase.
            parameterContainer.Controls(25).RenderControl(__w)
            __w.Write(vbCrLf & "     ")
            parameterContainer.Controls(26).RenderControl(__w)
            __w.Write(vbCrLf & "     ")
            parameterContainer.Controls(27).RenderControl(__w)
            __w.Write(vbCrLf & "     ")
            parameterContainer.Controls(28).RenderControl(__w)
            __w.Write(vbCrLf & "     ")
            parameterContainer.Controls(29).RenderControl(__w)
            __w.Write(vbCrLf & "   ")
            ' Children 30 and 31 are hdnTxtButton and hdnoffice, the last two controls added in
            ' __BuildControlContent1.
            parameterContainer.Controls(30).RenderControl(__w)
            __w.Write(vbCrLf & "   ")
            parameterContainer.Controls(31).RenderControl(__w)
            ' This script is written after every control and hidden field above, so when the
            ' browser runs it inline, those elements already exist in the document.
            __w.Write(vbCrLf & "    " & vbCrLf & "    <script type=""text/javascript"" >" & vbCrLf & "    //show or hide button of external connection according to connection type on load. " & vbCrLf & "     ShowButtonsOnConnection()" & vbCrLf & "    </script>" & vbCrLf)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As table_addnewtabledefinition_aspx)
            ' This runs from FrameworkInitialize, which comes before PreInit. ASP.NET accepts a
            ' change to MasterPageFile only up to PreInit, so the base class can still replace
            ' this value in that event.
            __ctrl.MasterPageFile = "~/MasterPage.master"
            ' Title is applied to the page's head element during the request, and the base class
            ' can still change it before render.
            __ctrl.Title = "Lanmetec - Add New Table Definition...."
            ' With event validation off, posted values are not checked against what was rendered.
            ' Drop-down values or hidden fields changed by client script are therefore accepted on
            ' postback instead of raising an error.
            __ctrl.EnableEventValidation = False
            ' ASP.NET's default Page.InitializeCulture does nothing. An override in the base class
            ' would run here, before the content template is registered.
            Me.InitializeCulture()
            ' "ContentPlaceHolder1" must match a ContentPlaceHolder ID in ~/MasterPage.master.
            ' ASP.NET raises an error when a Content template has no matching placeholder.
            Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            ' Only a whitespace literal is added to the page directly. All visible content goes
            ' through the ContentPlaceHolder1 template.
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The resource pointer is set before the control tree is built, so the render
            ' delegates can read their markup slices from __stringResource.
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            ' Each instance registers the shared wrapped list, so every request's page carries the
            ' same 36 file dependencies.
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        ''' <summary>
        ''' Returns a fixed integer for this page type. ASP.NET mixes the type hash into view state
        ''' protection, so a different value makes view state from pages rendered with the old value
        ''' fail to validate.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1385923042
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
