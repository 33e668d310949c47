' Builds the control tree for the ForcheckColumn page on top of the Table_ForcheckColumn
' code-behind. The constructor records the page path and, on the first instance only, the file
' dependency list in shared fields. FrameworkInitialize then builds the tree, attaches those
' dependencies and turns on request validation. The tree is built in document order: a doctype and
' html literal, a head with stylesheet, title and a GetRowId script, then a body whose form1 holds
' MMDataTable1. The builders also fill the form1 and MMDataTable1 fields, which the base class's
' load handler needs before it can bind data.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class table_forcheckcolumn_aspx
        Inherits Global.Table_ForcheckColumn

        ''' <summary>
        ''' Shared, so the dependency list is computed once for the application domain and reused by
        ''' every later page instance.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()> _
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Table/ForcheckColumn.aspx"
            If Not __initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/Table/ForcheckColumn.aspx"
                dependencies(1) = "~/Table/ForcheckColumn.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' This runs on every construction, not only the first; the value is in seconds.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off name-based event wiring, so base-class handlers run only
        ''' through their Handles clauses.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control3() As HtmlLink
            Dim link As New HtmlLink()
            ' HtmlLink has no rel property, so the attribute is written directly.
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            link.Href = "../includes/style.css"
            Return link
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control4() As HtmlTitle
            Dim title As New HtmlTitle()
            Dim parser As IParserAccessor = title
            parser.AddParsedSubObject(New LiteralControl("Untitled Page"))
            Return title
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control2() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim link As HtmlLink = __BuildControl__control3()
            Dim title As HtmlTitle
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(link)
            title = __BuildControl__control4()
            parser.AddParsedSubObject(title)
            ' The script literal follows the title inside head. GetRowId shows the id of the
            ' element passed in and returns false.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<script language =""javascript"" type =""text/javascript"">" & vbCrLf & vbCrLf & "function GetRowId(obj)" & vbCrLf & "{" & vbCrLf & "alert(""TR Id:: ""+obj.id);" & vbCrLf & "return false;" & vbCrLf & vbCrLf & "}" & vbCrLf & vbCrLf & vbCrLf & "</script>" & vbCrLf))
            Return head
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlMMDataTable1() As Global.ZenleVan.MMDataTable
            Dim dataTable As New Global.ZenleVan.MMDataTable()
            ' The field is set before configuration so the code-behind's form1_Load can bind to
            ' this same instance.
            MMDataTable1 = dataTable
            ' The skin is applied before the explicit settings below, so those values override any
            ' theme values.
            dataTable.ApplyStyleSheetSkin(Me)
            dataTable.ID = "MMDataTable1"
            dataTable.TableAlign = "Center"
            dataTable.HeaderAlign = "Center"
            dataTable.ItemAlign = "left"
            dataTable.TDWidth = 200
            dataTable.TableHeight = 300
            dataTable.TableWidth = 500
            dataTable.TableBorderColor = "Black"
            dataTable.TableBorder = 1
            dataTable.StyleClassForHeader = "gGridColorHeader"
            dataTable.StyleClassForRows = "gText"
            Return dataTable
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            ' Assigning the field attaches the base class's Handles form1.Load handler to this
            ' form.
            form1 = form
            form.ID = "form1"
            Dim dataTable As Global.ZenleVan.MMDataTable
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div>" & vbCrLf & "        "))
            dataTable = __BuildControlMMDataTable1()
            parser.AddParsedSubObject(dataTable)
            parser.AddParsedSubObject(New LiteralControl("       " & vbCrLf & "    </div>" & vbCrLf & "    "))
            Return form
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As table_forcheckcolumn_aspx)
            ' Postbacks from this page skip event validation.
            __ctrl.EnableEventValidation = False
            ' The culture is set before any child control is created.
            Me.InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim parser As IParserAccessor = __ctrl
            ' Children render in the order they are added, so these calls must keep the html,
            ' head, body and form sequence.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            head = __BuildControl__control2()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            form = __BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialization runs first, and then the tree is built.
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Request collections are checked for unsafe input when they are later read.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            ' A fixed value, returned unchanged for every instance.
            Return -1127553804
        End Function

        <DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class

End Namespace
