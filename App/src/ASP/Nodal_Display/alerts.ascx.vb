' Generated class of ~/Nodal Display/Alerts.ascx, which NodalDisplayArea builds directly: the controls of its
' code-behind, as in its sibling ~/Controls/Alerts.ascx.
Namespace ASP
    ''' <summary>
    ''' Builds this control's children in code once the base class has initialized: a heading, an
    ''' alert-type list, a hidden empty-state label and a panel, added in a fixed order.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class nodal_display_alerts_ascx
        Inherits Global.Nodal_Display_Alerts

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Nodal Display/Alerts.ascx"
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' AutoPostBack posts the page back on each selection change, and no handler is
            ' attached here.
            drpAlertType = New DropDownList With {.ID = "drpAlertType", .CssClass = "gDropDownList", .AutoPostBack = True, .Width = Unit.Pixel(282)}
            lblNoAlert = New Label With {.ID = "lblNoAlert", .CssClass = "gNormalText", .Text = "There are no action items to display", .Visible = False}
            MMPanel = New Panel With {.ID = "MMPanel"}
            MMPanel.Style("width") = "97%"
            ' The two literals open and close a div around the heading, list and label, so MMPanel
            ' renders after that div.
            For Each c As Control In New Control() {New LiteralControl("<div class=""gNormalText""><b>Alert/Tasks</b> "), drpAlertType, lblNoAlert, New LiteralControl("</div>"), MMPanel}
                CType(Me, IParserAccessor).AddParsedSubObject(c)
            Next
        End Sub
    End Class
End Namespace
