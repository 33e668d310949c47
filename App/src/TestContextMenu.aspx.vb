''' <summary>
''' Base page that needs read-write access to session state.
''' </summary>
Public Class Nodes_TestContextMenu
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
End Class
