' Supplies each grid row's delete cell: one checkbox whose click runs the client-side
' DeleteUserCode function. There is no server-side data binding. A new checkbox is made on every
' call, so one template object serves every row.
Imports System.web
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports system.drawing

Imports MM_CommonFunctions

Public Class MMDocReviewApprovalGridTemplate_For_DeleteCol
    Implements ITemplate

#Region "Public Field"

    Private chkDelete As CheckBox

#End Region

#Region "Constructor"
    Public Sub New()
        '/////////////////////////////////////////////////////
        '//Handling constructor with no parameter.
        '/////////////////////////////////////////////////////
    End Sub


#End Region


#Region "Functions"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Method Name:	Public Sub InstantiateIn(ByVal container As Control) 
    ''' </summary>
    ''' <param name="container"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn

        ' Every row gets the same ID. The enclosing DataGridItem is a naming container, so the
        ' rendered IDs still differ from row to row.
        chkDelete = New CheckBox
        chkDelete.ID = "chkDelete"
        chkDelete.Attributes.Add("onClick", "javascript:DeleteUserCode(this);")
        chkDelete.CssClass = "gBoldText"

        container.Controls.Add(chkDelete)

    End Sub


#End Region

End Class
