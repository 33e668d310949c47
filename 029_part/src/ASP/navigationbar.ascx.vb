' Generated class of ~/Main Controls/navigationbar.ascx, which the pages and the master build directly. Its markup
' is not in the repository, so it builds no controls of its own.
Namespace ASP
    Public Class main_controls_navigationbar_ascx
        Inherits Global.navigationbar
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Main Controls/navigationbar.ascx"
        End Sub
    End Class
End Namespace
