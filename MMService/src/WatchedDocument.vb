' Holds shared mail, document and event-log objects, plus alert and mail fields, for
' watched-document work. WriteToDB records an event through the document object's Insert_Emp and
' returns its result.
Imports System.Data.OleDb
Imports MM_Document
Imports MM_CommonFunctions
Imports MM_Mail
Public Module WatchedDocument
    Private objMail As New Mail
    Private ObjDocument As New Document(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
    Private ObjCommonFunc As CommonFunctions
    Private ObjEventLog As New EventLog
    Private DocumentDT As DataTable

    Private WatchDT As DataTable
    Private UserDT As DataTable
    Private ALERT_TYPE As String
    Private ALERT_REF As Integer
    Private ALERT_DESC As String
    Private ALERT_VERSION As String
    Private ExternailMail As String
    Private MailMessage As String
    Private MailSubject As String

    Private TransForWatchDoc As ArrayList
    Private retCode As Integer
    Public Sub WatchDocuments()
    End Sub
    Public Function WriteToDB(ByVal EventName As String) As Integer
        ' Rnd() adds a fraction in the range 0 to 1 to the event name, and Now.ToString follows
        ' the current culture's date format.
        Return ObjDocument.Insert_Emp(EventName & Rnd().ToString, Now.ToString)
    End Function

End Module
