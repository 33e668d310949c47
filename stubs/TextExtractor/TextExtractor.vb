' Stands in for the TextExtractor component (TextExtractor.TextExtractorObj) that the service (126) hands each
' document to for its synopsis and full-text search. ExtractText2(file) returns the text of a plain-text file
' (.txt .csv .log .xml, and .htm/.html without their tags), of a Word .docx document and of an Excel .xls/.xlsx
' workbook (both read with NPOI). Any other format throws, which the caller stores as "No Text in File Found".
Imports System.IO
Imports NPOI.SS.UserModel

Namespace TextExtractor

    Public Class TextExtractorObj
        Public Function ExtractText2(ByVal FileName As String) As String
            Select Case Path.GetExtension(FileName).ToLowerInvariant()
                Case ".txt", ".csv", ".log", ".xml"
                    Return File.ReadAllText(FileName)
                Case ".htm", ".html"
                    Return Text.RegularExpressions.Regex.Replace(File.ReadAllText(FileName), "<[^>]*>", " ")
                Case ".docx"
                    Using S As New FileStream(FileName, FileMode.Open, FileAccess.Read)
                        Return New NPOI.XWPF.Extractor.XWPFWordExtractor(New NPOI.XWPF.UserModel.XWPFDocument(S)).Text
                    End Using
                Case ".xls", ".xlsx"
                    Dim Result As New Text.StringBuilder, Formatter As New DataFormatter
                    Using S As New FileStream(FileName, FileMode.Open, FileAccess.Read)
                        Dim Book As IWorkbook = WorkbookFactory.Create(S)
                        For i As Integer = 0 To Book.NumberOfSheets - 1
                            For Each Row As IRow In Book.GetSheetAt(i)
                                For Each Cell As ICell In Row
                                    Result.Append(Formatter.FormatCellValue(Cell)).Append(" ")
                                Next
                                Result.AppendLine()
                            Next
                        Next
                    End Using
                    Return Result.ToString()
                Case Else
                    Throw New NotSupportedException("No text can be read here from " & FileName)
            End Select
        End Function
    End Class

End Namespace
