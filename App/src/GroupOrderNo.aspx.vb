Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.SessionState
Imports System.Web.Security
Imports System.Web.Profile
Imports System.Math
Imports System.Net.Mime
Imports System.ComponentModel
Imports System.Text.Encoding
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb


''' <summary>
''' A page that keeps a column's Item value in hdnItem and exposes an AjaxPro method that assigns
''' that column to a named group with an order number in the shared layout tables.
''' </summary>
Public Class Table_GroupOrderNo
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' A single shared lock for all instances, so calls to Ajax_UpdateSharedTable change the shared
    ''' DataTables one at a time.
    ''' </summary>
    Private Shared ReadOnly SharedTableLock As New Object()
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registers this type with AjaxPro on every load, postback or not, so the page emits the
        ' client proxy for its Ajax methods.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Table_GroupOrderNo))

        ' Item is copied into hdnItem only on the first request; on a postback the hidden field
        ' keeps the value that was posted.
        If Not IsPostBack() Then
            hdnItem.Value = Request.QueryString.Item("Item")
        End If
    End Sub
    ''' <summary>
    ''' Returns 1 once saved and 0 when another group already holds Grouporder. Example: with rows
    ''' (A,1) and (B,2), group A with order 2 finds B holding 2 and returns 0, while A with order 1
    ''' passes because the only match is A's own row.
    ''' </summary>
    <AjaxPro.AjaxMethod()> Public Function Ajax_UpdateSharedTable(ByVal ColumnName As String, ByVal Groupname As String, ByVal Grouporder As String) As String
        Dim count As Integer
        Dim row As Integer

        Dim dr As DataRow
        Dim isdefined As Boolean
        isdefined = False
        SyncLock SharedTableLock
        ' Rows with a null GROUP_NAME are skipped, and the loop scans the whole table without
        ' stopping at the first conflict.
        For count = 0 To SharedValues.SharedTableLayoutdt.Rows.Count - 1
            If Not IsDBNull(SharedValues.SharedTableLayoutdt.Rows(count).Item("GROUP_NAME")) Then
                If SharedValues.SharedTableLayoutdt.Rows(count).Item("GROUP_NAME").ToString() <> Groupname And SharedValues.SharedTableLayoutdt.Rows(count).Item("GROUP_ORDER") = Grouporder Then
                    isdefined = True
                    '既に使用されている番号をしようしようとした
                End If
            End If
        Next
        If isdefined = False Then
            ' Only the first row whose COLUMN_NAME matches is updated; if no row matches, the
            ' layout table stays as it was but the group table is still updated.
            For row = 0 To SharedValues.SharedTableLayoutdt.Rows.Count - 1
                If SharedValues.SharedTableLayoutdt.Rows(row).Item("COLUMN_NAME").ToString() = ColumnName Then
                    SharedValues.SharedTableLayoutdt.Rows(row).Item("GROUP_NAME") = Groupname
                    SharedValues.SharedTableLayoutdt.Rows(row).Item("GROUP_ORDER") = Grouporder
                    Exit For
                End If
            Next
            ' AcceptChanges commits the edits, so the changed values become the rows' current
            ' unmodified state.
            SharedValues.SharedTableLayoutdt.AcceptChanges()
            Dim groupExists As Boolean = False
            ' If a group with this name exists, its order is overwritten; otherwise a new group
            ' row is added.
            For Each gr As DataRow In SharedValues.SharedGroupNamedt.Rows
                If gr.Item("GROUP_NAME").ToString() = Groupname Then
                    gr.Item("GROUP_ORDER") = Grouporder
                    groupExists = True
                    Exit For
                End If
            Next
            If Not groupExists Then
                dr = SharedValues.SharedGroupNamedt.NewRow
                dr("GROUP_NAME") = Groupname
                dr("GROUP_ORDER") = Grouporder
                SharedValues.SharedGroupNamedt.Rows.Add(dr)
            End If
            SharedValues.SharedGroupNamedt.AcceptChanges()
            '正常
            Return 1
        Else
            '既に使われている番号を使用しようとした
            Return 0
        End If
        End SyncLock
    End Function
End Class
