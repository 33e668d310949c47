' Supplies the grant grid's delete column. Each row gets a checkbox whose click calls the
' client-side DeleteUserCode function, with no server-side data binding.
Imports System.web
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports system.drawing

Imports MM_CommonFunctions

Public Class MMGrantGridTemplate_For_Col5
    Implements ITemplate

#Region "VariableDeclaration"
    Dim ChkDelete As CheckBox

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


        ' A new checkbox is made for each row, and the field keeps only the latest one. The grid
        ' item's naming container keeps the shared ID unique on the page.
        ChkDelete = New CheckBox
        ChkDelete.ID = "ChkDelete"
        ChkDelete.Attributes.Add("onClick", "javascript:DeleteUserCode(this);")
        ChkDelete.CssClass = "gBoldText"
        container.Controls.Add(ChkDelete)

    End Sub

#End Region

End Class
