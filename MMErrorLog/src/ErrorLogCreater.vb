' Appends a timestamped record of an exception's message, stack trace and source, framed by
' asterisk lines, to Error/ErrorLog.txt under the application's base directory.
Imports System.IO
Imports system.text

''' <summary>
''' Class for Logging To File
''' </summary>
Public NotInheritable Class ErrorLogCreater
    ''' <summary>
    ''' Write  Exception Details To Log file
    ''' </summary>
    Public Shared Sub WriteErrorLog(ByVal Exp As System.Exception)
        ' Append mode keeps earlier entries; the Error folder must already exist, or this
        ' constructor throws.
        Dim sw As New StreamWriter(AppDomain.CurrentDomain.BaseDirectory & "Error/ErrorLog.txt", True)
        Try
            sw.WriteLine("***************************************")

            sw.WriteLine(DateTime.Now.ToShortDateString() & "    " & DateTime.Now.ToLongTimeString())

            sw.WriteLine("  Message   :    " & Exp.Message & "  ")

            sw.WriteLine("  Trace     :    " & Exp.StackTrace & "   ")

            sw.WriteLine("  Source    :    " & Exp.Source & "   ")

            sw.WriteLine("***************************************")

        Finally
            ' The nested Try makes Close run even if Flush throws, so the file handle is released.
            Try
                sw.Flush()
            Finally
                sw.Close()
            End Try
        End Try
    End Sub
End Class
