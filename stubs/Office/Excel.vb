' Stands in for Microsoft Excel's COM server (ProgId Excel.Application) and the interop names that the code uses
' early-bound (Microsoft.Office.Interop.Excel Application/ApplicationClass, Workbook, Worksheet, Range): it opens
' real workbooks (.xls and .xlsx) with NPOI and answers the members the callers use: the workbook's names, the
' range each name refers to, a sheet's range by name or address, and the range's address and columns.
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Namespace Microsoft.Office.Interop.Excel

    <Global.System.Runtime.InteropServices.ProgId("Excel.Application")>
    Public Class Application
        ''' <summary>
        ''' Setting Visible shows no window here; in Excel it shows or hides the application.
        ''' </summary>
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks(Me)
        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.Active
            End Get
        End Property
        ''' <summary>
        ''' Quit only empties the list of open workbooks, without closing their NPOI workbooks,
        ''' whereas Excel closes the application itself.
        ''' </summary>
        Public Sub Quit()
            Workbooks.Opened.Clear()
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Friend ReadOnly Opened As New List(Of Workbook)
        Friend Sub New(ByVal App As Application)
        End Sub
        Friend ReadOnly Property Active As Workbook
            Get
                Return If(Opened.Count = 0, Nothing, Opened(Opened.Count - 1))
            End Get
        End Property
        ''' <summary>
        ''' Only the file name is taken, and the file is opened for reading only, while Excel's Open
        ''' takes further optional arguments and opens the workbook for editing by default.
        ''' </summary>
        Public Function Open(ByVal FileName As String) As Workbook
            Dim Book As IWorkbook
            Using Stream As New Global.System.IO.FileStream(FileName, Global.System.IO.FileMode.Open, Global.System.IO.FileAccess.Read, Global.System.IO.FileShare.ReadWrite)
                Book = WorkbookFactory.Create(Stream)
            End Using
            Dim Result As New Workbook(Me, Book)
            Opened.Add(Result)
            Return Result
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly _Owner As Workbooks
        Friend ReadOnly Book As IWorkbook
        Friend Sub New(ByVal Owner As Workbooks, ByVal Book As IWorkbook)
            _Owner = Owner : Me.Book = Book
        End Sub
        Public ReadOnly Property Names As Names
            Get
                Return New Names(Me)
            End Get
        End Property
        Public ReadOnly Property Worksheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property
        Public Sub Close()
            _Owner.Opened.Remove(Me)
            Book.Close()
        End Sub
        ' The range that a formula like Sheet1!$A$1:$C$4 refers to.
        Friend Function RangeOf(ByVal Reference As String, ByVal DefaultSheet As String) As Range
            Dim Area As New AreaReference(Reference, NPOI.SS.SpreadsheetVersion.EXCEL2007)
            Dim SheetName As String = If(Area.FirstCell.SheetName, DefaultSheet)
            If SheetName Is Nothing OrElse Book.GetSheet(SheetName) Is Nothing Then Throw New ArgumentException("Reference isn't valid: " & Reference)
            Return New Range(Area.FirstCell.Row, Area.FirstCell.Col, Area.LastCell.Row, Area.LastCell.Col, False)
        End Function
    End Class

    Public Class Names
        Private ReadOnly _Book As Workbook
        Friend Sub New(ByVal Book As Workbook)
            _Book = Book
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _Book.Book.NumberOfNames
            End Get
        End Property
        ' One-based, as in Excel.
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Name
            Get
                Return New Name(_Book, _Book.Book.GetNameAt(Index - 1))
            End Get
        End Property
    End Class

    Public Class Name
        Private ReadOnly _Book As Workbook
        Private ReadOnly _Name As IName
        Friend Sub New(ByVal Book As Workbook, ByVal Name As IName)
            _Book = Book : _Name = Name
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return _Name.NameName
            End Get
        End Property
        Public ReadOnly Property RefersToRange As Range
            Get
                Return _Book.RangeOf(_Name.RefersToFormula, Nothing)
            End Get
        End Property
    End Class

    Public Class Sheets
        Private ReadOnly _Book As Workbook
        Friend Sub New(ByVal Book As Workbook)
            _Book = Book
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _Book.Book.NumberOfSheets
            End Get
        End Property
        ' By sheet name, or by one-based position.
        Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
            Get
                Dim Sheet As ISheet = If(TypeOf Index Is String, _Book.Book.GetSheet(CStr(Index)), _Book.Book.GetSheetAt(CInt(Index) - 1))
                If Sheet Is Nothing Then Throw New ArgumentException("No sheet " & CStr(Index))
                Return New Worksheet(_Book, Sheet.SheetName)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Private ReadOnly _Book As Workbook
        Public ReadOnly Property Name As String
        Friend Sub New(ByVal Book As Workbook, ByVal Name As String)
            _Book = Book : Me.Name = Name
        End Sub
        ' A defined name of the workbook, or an address such as A1:C4 on this sheet.
        Public ReadOnly Property Range(ByVal Cell1 As String) As Range
            Get
                Dim Defined As IName = _Book.Book.GetName(Cell1)
                Return _Book.RangeOf(If(Defined Is Nothing, Cell1, Defined.RefersToFormula), Name)
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly _Row1, _Col1, _Row2, _Col2 As Integer
        Private ReadOnly _ByColumns As Boolean
        Friend Sub New(ByVal Row1 As Integer, ByVal Col1 As Integer, ByVal Row2 As Integer, ByVal Col2 As Integer, ByVal ByColumns As Boolean)
            _Row1 = Row1 : _Col1 = Col1 : _Row2 = Row2 : _Col2 = Col2 : _ByColumns = ByColumns
        End Sub
        ' Absolute A1 address without the sheet, e.g. $B$2:$C$5.
        Public ReadOnly Property Address As String
            Get
                Dim First As String = New CellReference(_Row1, _Col1, True, True).FormatAsString()
                If _Row1 = _Row2 AndAlso _Col1 = _Col2 Then Return First
                Return First & ":" & New CellReference(_Row2, _Col2, True, True).FormatAsString()
            End Get
        End Property
        ' One-based number of the first column.
        Public ReadOnly Property Column As Integer
            Get
                Return _Col1 + 1
            End Get
        End Property
        Public ReadOnly Property Columns As Range
            Get
                Return New Range(_Row1, _Col1, _Row2, _Col2, True)
            End Get
        End Property
        ' Cells, or columns when taken through Columns.
        Public ReadOnly Property Count As Integer
            Get
                Return If(_ByColumns, 1, _Row2 - _Row1 + 1) * (_Col2 - _Col1 + 1)
            End Get
        End Property
    End Class

End Namespace
