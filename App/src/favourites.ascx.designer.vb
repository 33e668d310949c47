Option Strict On
Option Explicit On


Partial Public Class favourites

    '''<summary>
    '''FavouriteTree control.
    '''</summary>
    Protected WithEvents FavouriteTree As Global.System.Web.UI.WebControls.TreeView
End Class

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class controls_favourites_ascx
        Inherits Global.favourites

        Private Shared initialized As Boolean

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Controls/favourites.ascx"
            If Not initialized Then
                initialized = True
            End If
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub BuildLeafNodeStyle(ByVal style As Global.System.Web.UI.WebControls.TreeNodeStyle)
            style.ForeColor = Global.System.Drawing.Color.Green
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub BuildHoverNodeStyle(ByVal style As Global.System.Web.UI.WebControls.Style)
            style.Font.Underline = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function BuildControlFavouriteTree() As Global.System.Web.UI.WebControls.TreeView
            Dim tree As New Global.System.Web.UI.WebControls.TreeView()
            Me.FavouriteTree = tree
            tree.ApplyStyleSheetSkin(Me.Page)
            tree.ID = "FavouriteTree"
            Dim fontNames As String() = New String(0) {}
            fontNames(0) = "Verdana"
            tree.Font.Names = fontNames
            tree.Font.Size = Global.System.Web.UI.WebControls.FontUnit.XXSmall
            tree.ForeColor = Global.System.Drawing.Color.FromArgb(0, 0, 192)
            tree.CssClass = "gNormalText"
            tree.HoverNodeStyle.Font.Underline = True
            BuildLeafNodeStyle(tree.LeafNodeStyle)
            BuildHoverNodeStyle(tree.HoverNodeStyle)
            Return tree
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub BuildControlTree(ByVal control As controls_favourites_ascx)
            Dim parser As Global.System.Web.UI.IParserAccessor = control
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & " <table style=""height:100%; width:100%""  cellpadding=""0"" cellspacing=""0"">" & vbCrLf & "<tr>" & vbCrLf & "    <td align=""left"" style="" width:100%; vertical-align:top  "">" & vbCrLf & "        "))
            Dim tree As Global.System.Web.UI.WebControls.TreeView = BuildControlFavouriteTree()
            parser.AddParsedSubObject(tree)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "       " & vbCrLf & "    </td>" & vbCrLf & "</tr>" & vbCrLf & "</table>"))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
        End Sub
    End Class
End Namespace
