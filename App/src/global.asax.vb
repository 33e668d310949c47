' Handles application and session lifetime events for the web application. At startup it puts the
' value zero into application state under the key Users. When a session ends, it goes through a
' set of members on SharedValues, disposing or clearing each one that is not Nothing. It then sets
' two string members to empty strings and redirects to the login page if a request context is
' present. The Profile property gives typed access to the current request's profile.
Imports System.Web
Imports System.Web.Profile

Namespace ASP
Public Class global_asax
    Inherits System.Web.HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application is started
        Application("Users") = 0

    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application is ended

    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when an error occurs

    End Sub

    Protected ReadOnly Property Profile() As DefaultProfile
        Get
            ' CType throws an InvalidCastException if the context's profile is not a
            ' DefaultProfile, rather than returning Nothing.
            Return CType(Me.Context.Profile, DefaultProfile)
        End Get
    End Property

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the session is started

    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the session is ended
        If Not SharedValues.SharedDocRejectionApprovalDt Is Nothing Then
            SharedValues.SharedDocRejectionApprovalDt.Dispose()
        End If
        If Not SharedValues.TempNodesTable Is Nothing Then
            SharedValues.TempNodesTable.Dispose()
        End If
        If Not SharedValues.TempChildTable Is Nothing Then
            SharedValues.TempChildTable.Dispose()
        End If
        If Not SharedValues.TempParentTable Is Nothing Then
            SharedValues.TempParentTable.Dispose()
        End If
        If Not SharedValues.TempSiblingTable Is Nothing Then
            SharedValues.TempSiblingTable.Dispose()
        End If
        If Not SharedValues.TempAvailableSibling Is Nothing Then
            SharedValues.TempAvailableSibling.Dispose()
        End If
        If Not SharedValues.TempAvailableParent Is Nothing Then
            SharedValues.TempAvailableParent.Dispose()
        End If
        If Not SharedValues.TempAvailableChild Is Nothing Then
            SharedValues.TempAvailableChild.Dispose()
        End If
        If Not SharedValues.NewNodeTable Is Nothing Then
            SharedValues.NewNodeTable.Dispose()
        End If
        If Not SharedValues.TempMMGrant Is Nothing Then
            SharedValues.TempMMGrant.Dispose()
        End If
        If Not SharedValues.TempNewTblDef Is Nothing Then
            SharedValues.TempNewTblDef.Dispose()
        End If
        If Not SharedValues.SharedDocReviewApprovalDt Is Nothing Then
            SharedValues.SharedDocReviewApprovalDt.Dispose()
        End If
        If Not SharedValues.SharedDocRejectionApprovalDt Is Nothing Then
            SharedValues.SharedDocRejectionApprovalDt.Dispose()
        End If
        If Not SharedValues.SharedGroupNamedt Is Nothing Then
            SharedValues.SharedGroupNamedt.Dispose()
        End If
        If Not SharedValues.SharedTableLayoutdt Is Nothing Then
            SharedValues.SharedTableLayoutdt.Dispose()
        End If
        If Not SharedValues.SharedSearchNode Is Nothing Then
            ' This member and the other Clear calls below have their contents emptied instead of
            ' being disposed.
            SharedValues.SharedSearchNode.Clear()
        End If
        If Not SharedValues.SharedDataSummary Is Nothing Then
            SharedValues.SharedDataSummary.Dispose()
        End If
        If Not SharedValues.SharedDocClassTemp Is Nothing Then
            SharedValues.SharedDocClassTemp.Clear()
        End If
        If Not SharedValues.SharedDocNoCheckedChanged Is Nothing Then
            SharedValues.SharedDocNoCheckedChanged.Clear()
        End If
        If Not SharedValues.SharedDOcNoCheckedChangedNodal Is Nothing Then
            SharedValues.SharedDOcNoCheckedChangedNodal.Clear()
        End If
        If IsNothing(SharedValues.SharedDocCheckedDT) = False Then
            SharedValues.SharedDocCheckedDT.Dispose()
        End If
        If IsNothing(SharedValues.SharedDocCheckedNodalDT) = False Then
            SharedValues.SharedDocCheckedNodalDT.Dispose()
        End If
        ' The two lists are set to empty strings rather than Nothing, so later code reading them
        ' gets an empty value instead of a null reference.
        SharedValues.SharedDDColumnContentList = ""
        SharedValues.SharedDDColumnNameList = ""
        ' The redirect is attempted only when a current request context exists. Passing True ends
        ' the response once the redirect to login.aspx is issued.
        If HttpContext.Current IsNot Nothing Then
            Response.Redirect("login.aspx", True)
        End If

    End Sub


End Class
End Namespace
