Friend Module MMExcel

#Region "Excel Manipulation"

    '################################################################################
    'Section:   Excel Manipulation
    '################################################################################

    ''' <summary>
    ''' Names of the workbook's named ranges joined with ",", e.g. "Costs,Dates"; "" when the
    ''' workbook has none or does not open.
    ''' </summary>
    Friend Function GetExcelRange(ByVal FilePath As String) As String
        Return JoinNames(FilePath, "Names")
    End Function

    ''' <summary>
    ''' The same list for a copy of a stored document in the server's temp folder.
    ''' </summary>
    Friend Function GetExcelRangeForInternalData(ByVal FilePath As String) As String
        Return GetExcelRange(FilePath)
    End Function

    ''' <summary>
    ''' Checks that the workbook opens and that RangeName names a range with columns. Returns
    ''' "Test Connection Succeeded!!!", an "Error: ..." text, "Connection Failed, ..." when the
    ''' workbook does not open, or "" when no name matches.
    ''' </summary>
    Friend Function TestConnectionExcel(ByVal FilePath As String, ByVal RangeName As String) As String
        Dim myApp As Object = Nothing
        Try
            myApp = CreateObject("Excel.Application")
            Dim myBook As Object = myApp.Workbooks.Open(FilePath)
            If myBook.Names.Count = 0 Then Return "Error: No name ranges in this excel file!!!!"
            Dim myRange As Object = FindRange(myBook, RangeName)
            If myRange Is Nothing Then Return ""
            If myRange.Columns.Count = 0 Then Return "Error: No Columns has been defined in this range!!!"
            Return "Test Connection Succeeded!!!"
        Catch ex As Exception
            Return "Connection Failed, " & ex.Message
        Finally
            QuitExcel(myApp)
        End Try
    End Function

    ''' <summary>
    ''' The sheet columns of the named range as letters with a leading comma, e.g. ",B,C,D" for
    ''' B2:D9, the way the service names the columns it imports; "" when the name is not found
    ''' or the workbook does not open.
    ''' </summary>
    Friend Function TestConnectionInfoExcel(ByVal FilePath As String, ByVal RangeName As String) As String
        Dim myApp As Object = Nothing
        Dim str As String = ""
        Try
            myApp = CreateObject("Excel.Application")
            Dim myRange As Object = FindRange(myApp.Workbooks.Open(FilePath), RangeName)
            If myRange Is Nothing Then Return ""
            For i As Integer = myRange.Column To myRange.Column + myRange.Columns.Count - 1
                Dim Letters As String = ""
                Dim n As Integer = i
                Do While n > 0
                    Letters = Chr(65 + (n - 1) Mod 26) & Letters
                    n = (n - 1) \ 26
                Loop
                str = str & "," & Letters
            Next
        Catch ex As Exception
            Return ""
        Finally
            QuitExcel(myApp)
        End Try
        Return str
    End Function

    ''' <summary>
    ''' The same columns for a copy of a stored document in the server's temp folder.
    ''' </summary>
    Friend Function MM_GetExcelColumnsForInternal(ByVal FilePath As String, ByVal RangeName As String) As String
        Return TestConnectionInfoExcel(FilePath, RangeName)
    End Function

    ''' <summary>
    ''' Names of the workbook's sheets joined with ","; "" when the workbook does not open.
    ''' </summary>
    Friend Function Return_All_ExcelSheetName(ByVal FilePath As String) As String
        Return JoinNames(FilePath, "Worksheets")
    End Function

    ' The names of the workbook's collection Collection ("Names" or "Worksheets") joined with ",";
    ' "" when the workbook does not open.
    Private Function JoinNames(ByVal FilePath As String, ByVal Collection As String) As String
        Dim myApp As Object = Nothing
        Dim str As String = ""
        Try
            myApp = CreateObject("Excel.Application")
            Dim Items As Object = CallByName(myApp.Workbooks.Open(FilePath), Collection, CallType.Get)
            For i As Integer = 1 To Items.Count
                str = str & IIf(i = 1, "", ",") & Items.Item(i).Name
            Next
        Catch ex As Exception
            Return ""
        Finally
            QuitExcel(myApp)
        End Try
        Return str
    End Function

    ' The range of the first name that matches RangeName exactly, or Nothing. Names is 1-based.
    Private Function FindRange(ByVal myBook As Object, ByVal RangeName As String) As Object
        For i As Integer = 1 To myBook.Names.Count
            If myBook.Names.Item(i).Name = RangeName Then Return myBook.Names.Item(i).RefersToRange
        Next
        Return Nothing
    End Function

    ' Closes the open workbook and quits Excel, so that no hidden instance stays alive.
    Private Sub QuitExcel(ByVal myApp As Object)
        If myApp Is Nothing Then Return
        If myApp.ActiveWorkbook IsNot Nothing Then myApp.ActiveWorkbook.Close()
        myApp.Quit()
    End Sub

#End Region

End Module
