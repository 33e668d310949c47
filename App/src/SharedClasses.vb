' Loads the graph rows for the session's current node into typed SelectGraph objects, and holds
' small helpers that other code shares. The Item_Graph constructor reads the provider and
' connection settings, passes the session's Node_No to MM_Matrix.Matrix.FindData, and turns each
' returned row into a SelectGraph in a private list that Get_Graph_Item hands back. Connection
' reads configuration keys, GenRequest requests a URL and discards the body, and Multilingual
' supplies date and time patterns. SharedValues keeps Shared fields, which hold one copy per
' application domain that all requests see.
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Net
Imports System.Web.HttpContext


'Added class item_graph & selectgraph
Public Class Item_Graph
    Inherits List(Of SelectGraph)

    ''' <summary>
    ''' Get_Graph_Item returns this same list object, so a caller that changes it changes the stored
    ''' items.
    ''' </summary>
    Private m_ListGraph As List(Of SelectGraph) = New List(Of SelectGraph)
    Private Connection, Provider As String
    Public Sub New()
        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        Dim Matrix As New MM_Matrix.Matrix(Provider, Connection)
        Dim DocList As New DataTable
        Dim Param As New System.Collections.ArrayList

        ' This needs a live HTTP request with session state, because HttpContext.Current is
        ' Nothing outside one.
        Dim SelectedNode As String = System.Convert.ToString(System.Web.HttpContext.Current.Session("Node_No"))

        Param.Add(SelectedNode)

        ' Each returned row must have at least seven columns, because the loop reads indexes 0 to
        ' 6.
        DocList = Matrix.FindData(Param)
        ' With no rows the list stays empty and no SelectGraph is built.
        If DocList.Rows.Count > 0 Then
            For i As Integer = 0 To DocList.Rows.Count - 1
                ' Columns 1 to 6 become Val1 to Val6 and column 0 becomes MetaName. A DBNull in
                ' columns 1 to 6 is passed as Nothing, so that value is left unset and reads as 0.
                m_ListGraph.Add(New SelectGraph(CellText(DocList.Rows(i)(1)), CellText(DocList.Rows(i)(2)), CellText(DocList.Rows(i)(3)), CellText(DocList.Rows(i)(4)), CellText(DocList.Rows(i)(5)), CellText(DocList.Rows(i)(6)), DocList.Rows(i)(0).ToString))
            Next
        End If


    End Sub
    Public Function Get_Graph_Item() As List(Of SelectGraph)
        Return m_ListGraph
    End Function

    ''' <summary>
    ''' Turns a cell into text or Nothing. For example, 42 becomes "42", which SelectGraph turns
    ''' back into an integer with CInt.
    ''' </summary>
    Private Shared Function CellText(ByVal Value As Object) As Object
        If Value Is DBNull.Value Then Return Nothing
        Return Value.ToString
    End Function
End Class


''' <summary>
''' Holds one graph entry: a name and six integer values, set only through the constructor or the
''' setters.
''' </summary>
Public Class SelectGraph

    ''' <summary>
    ''' The backing fields are Object, so a value that was never set stays Nothing and its getter
    ''' returns CInt(Nothing), which is 0.
    ''' </summary>
    Private _Val1, _Val2, _Val3, _Val4, _Val5, _Val6, _Val7, _Val8, _Val9, _Val10, _Val11, _Val12, _Val13, _Val14, _Val15, _Val16, _Val17, _Val18, _Val19, _Val20 As Object
    Private _MetaName As String
    Public Sub New(ByVal val1 As Object, ByVal val2 As Object, ByVal val3 As Object, ByVal val4 As Object, ByVal val5 As Object, ByVal val6 As Object, ByVal MetaName1 As String)

        ' CInt rounds numeric text to the nearest even integer: "12.5" gives 12 and "13.5" gives
        ' 14. Text that is not numeric throws InvalidCastException, which stops the whole
        ' Item_Graph constructor.
        If val1 IsNot Nothing Then Me.Val1 = CInt(val1)
        If val2 IsNot Nothing Then Me.Val2 = CInt(val2)
        If val3 IsNot Nothing Then Me.Val3 = CInt(val3)
        If val4 IsNot Nothing Then Me.Val4 = CInt(val4)
        If val5 IsNot Nothing Then Me.Val5 = CInt(val5)
        If val6 IsNot Nothing Then Me.Val6 = CInt(val6)
        MetaName = MetaName1
    End Sub

    Public Property MetaName() As String
        Get
            Return _MetaName
        End Get
        Set(ByVal value As String)
            _MetaName = value
        End Set
    End Property

    Public Property Val1() As Integer
        Get
            ' Returns 0 when the constructor was given Nothing for this value.
            Return CInt(_Val1)
        End Get
        Set(ByVal value As Integer)
            _Val1 = value
        End Set
    End Property
    Public Property Val2() As Integer
        Get
            Return CInt(_Val2)
        End Get
        Set(ByVal value As Integer)
            _Val2 = value
        End Set
    End Property

    Public Property Val3() As Integer
        Get
            Return CInt(_Val3)
        End Get
        Set(ByVal value As Integer)
            _Val3 = value
        End Set
    End Property
    Public Property Val4() As Integer
        Get
            Return CInt(_Val4)
        End Get
        Set(ByVal value As Integer)
            _Val4 = value
        End Set
    End Property
    Public Property Val5() As Integer
        Get
            Return CInt(_Val5)
        End Get
        Set(ByVal value As Integer)
            _Val5 = value
        End Set
    End Property

    Public Property Val6() As Integer
        Get
            Return CInt(_Val6)
        End Get
        Set(ByVal value As Integer)
            _Val6 = value
        End Set
    End Property

End Class

''' <summary>
''' Each property reads configuration again on every access. A missing key yields Nothing rather
''' than an error.
''' </summary>
Public Module Connection
    Public ReadOnly Property Strings() As Object
        Get
            'return connection string from web.config
            Return (System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
        End Get
    End Property

    Public ReadOnly Property Provider() As Object
        Get
            'return provider from web.config
            Return (System.Configuration.ConfigurationManager.AppSettings("Provider"))
        End Get
    End Property

    'Added Superadmin password to enable actions like Checking in of documents04
    Public ReadOnly Property SuperAdminPassword() As Object
        Get
            Return (System.Configuration.ConfigurationManager.AppSettings("SuperAdminPassword"))
        End Get
    End Property
End Module


Public Module GenRequest
    ''' <summary>
    ''' Requests the given URI and reads the whole response body, but the text is thrown away, so
    ''' the request itself is the only effect.
    ''' </summary>
    Public Sub GeneratePageRequest(ByVal Uri As String)

        Dim NewRequest As WebRequest = WebRequest.Create(Uri)
        ' GetResponse throws WebException for a failed or error-status request. Because this
        ' happens before the Try, there is nothing to close in that case.
        Dim NewResponse As WebResponse = NewRequest.GetResponse()

        Dim SR As StreamReader = Nothing
        Try
            SR = New StreamReader(NewResponse.GetResponseStream())

            Dim NewPageText As String
            NewPageText = SR.ReadToEnd()
        Finally
            ' The reader is closed first, then the response, so the connection is released
            ' whether or not the body is read in full.
            If SR IsNot Nothing Then SR.Close()
            NewResponse.Close()
        End Try

    End Sub
End Module


Public Module Multilingual
    ''' <summary>
    ''' Reads CurrentCulture on each access, so the pattern follows the culture of the thread that
    ''' asks for it.
    ''' </summary>
    Public ReadOnly Property GetShortTimePattern
        Get
            Return (System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern)
        End Get
    End Property
    Public ReadOnly Property GetShortDatePattern
        Get
            Return (System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)
        End Get
    End Property

    Public ReadOnly Property GetFullDateTimePattern
        Get
            Return (System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FullDateTimePattern)
        End Get
    End Property

    Public ReadOnly Property InsertDatePattern
        Get
            ' This pattern is fixed and does not follow the culture: a two-digit month, a
            ' two-digit day, then a four-digit year.
            Return ("MM/dd/yyyy")
        End Get
    End Property
End Module

''' <summary>
''' Every field is Shared and no locking is shown, so concurrent requests read and write the same
''' objects.
''' </summary>
Public Class SharedValues
    Public Shared SharedDocReviewMaxCommentNo As Integer = 0
    Public Shared SharedSessionAbandonedReqd As Boolean = False
    ''' <summary>
    ''' Only this ArrayList and the two at 202 and 211 start out created. The other fields are
    ''' Nothing until some code assigns them.
    ''' </summary>
    Public Shared SharedDocNoCheckedChanged As New ArrayList

    '20090422: data about documents being checked in/checked out
    Public Shared SharedDOcNoCheckedChangedNodal As New ArrayList
    Public Shared SharedDocReviewApprovalDt As DataTable
    Public Shared SharedDocRejectionApprovalDt As DataTable
    Public Shared SharedGroupNamedt, SharedTableLayoutdt As DataTable
    Public Shared Content As String
    Public Shared ImageData As Byte()
    Public Shared NodeNum As Integer
    Public Shared SharedSearchNode As ArrayList
    Public Shared SharedSearchTab As ArrayList
    Public Shared SharedSearchDoc As New ArrayList
    Public Shared SharedSearchUser As ArrayList
    Public Shared SharedDocClass As ArrayList
    '20090619: to store the classification selected for an MM table
    Public Shared SharedTableDocClass As ArrayList
    Public Shared SharedDocClassTemp As ArrayList
    Public Shared SharedChildDoc As DataTable
    Public Shared TempNodesTable, TempChildTable, TempParentTable, TempSiblingTable, TempAvailableSibling, TempAvailableParent, TempAvailableChild, NewNodeTable As DataTable
    Public Shared CurrentNode As Integer
    Public Shared SharedNodeIAcess As DataTable
    Public Shared SharedDgDe As DataTable
    Public Shared SharedDataSummary As DataTable
    Public Shared SharedNodeIAccessDT As DataTable
    Public Shared SharedDDColumnNameList As String
    Public Shared SharedDDColumnContentList As String
    Public Shared SharedDDTableName As String
    Public Shared SharedDFieldColumn As ArrayList
    Public Shared ShMMColumnDefData As DataTable
    Public Shared ShTblListGroupByMeta As DataTable
    Public Shared ShIDList As String
    Public Shared SharedDocCheckedDT As DataTable
    '20090504: DT for checked documents, collated nodewise
    Public Shared SharedDocCheckedNodalDT As DataTable
    Public Shared SharedAllColsForTableArrList As ArrayList


    'To store the newDatatable definition of a table
    Public Shared TempMMGrant As DataTable
    Public Shared TempNewTblDef As DataTable
End Class
