' Exposes a COM-visible class whose public methods forward connection tests, column listing and
' file checks to helper modules, returning results mostly as strings for a COM client. MMOdbc
' holds no state, so each call is independent and passes its arguments straight on, trimming query
' text where SQL is involved. MMProject opens Microsoft Project through COM automation to test
' that a project file opens, and to list the column titles of its first task table as a
' comma-prefixed string.
Option Explicit On 

Imports System
Imports System.Data.Common
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Data.OleDb


''' <summary>
''' COM MAPPING
''' </summary>
<ComClass(MMOdbc.ClassId, MMOdbc.InterfaceId, MMOdbc.EventsId)> _
Public Class MMOdbc
#Region "COM Interface"
    ''' <summary>
    ''' These GUIDs fix the COM class, interface and event identities passed to ComClass; changing
    ''' any of them breaks clients registered against the old ones.
    ''' </summary>
    Public Const ClassId As String = "bc8589be-32c1-44ca-8db8-69c5942445d6"
    Public Const InterfaceId As String = "262c63b0-fbef-4acc-b6fe-d6125aa69c25"
    Public Const EventsId As String = "97102925-1066-4d7a-949b-65341b37ae61"

    ''' <summary>
    ''' COM activation needs a public parameterless constructor, so this empty one must stay.
    ''' </summary>
    Sub New()
    End Sub

#End Region


#Region "Custom code Section"

    Public Function MM_NewDSN(ByVal driver As String, ByVal dsnname As String, ByVal servername As String, ByVal databasename As String) As Boolean

        Return OdbcMMHelper.CreateSystemDSN(driver, dsnname, servername, databasename)

    End Function

    Public Function MM_GetDSNList() As String

        Return OdbcMMHelper.GetDSNLists()

    End Function


    Public Function TestOdbcConnection(ByVal ConnectionString As String, ByVal QueryString As String) As String

        ' Trim removes surrounding whitespace from the query before it reaches the helper; the
        ' connection string is passed as is.
        Return (OdbcMMHelper.TestConnection(ConnectionString, Trim(QueryString)))

    End Function

    Public Function TestExcelConnection(ByVal FilePath As String, ByVal RangeName As String) As String

        Return MMExcel.TestConnectionExcel(FilePath, RangeName)

    End Function

    Public Function TestProjectConnection(ByVal FilePath As String) As String

        ' The Boolean from the Project test becomes the string "True" or "False" for the COM
        ' caller.
        Return MMProject.TestConnectionProject(FilePath).ToString

    End Function

    Public Function ShowBuildGetConn() As String

        Return OdbcMMHelper.DriverConnect("", 1)

    End Function

    Public Function MM_CheckFileExtensions(ByVal FileSrc As String, ByVal FileExt As String) As String


        Return MMFile.CheckFileExtensions(FileSrc, FileExt)

    End Function

    Public Function MM_CheckFileExistance(ByVal FileSrc As String) As String

        Return MMFile.CheckFileExistance(FileSrc)

    End Function

    Public Function MM_MapDrive(ByVal FileSrc As String) As String

        Return MMFile.MapDriveProject(FileSrc)

    End Function
    Public Function MM_MapDriveExcel(ByVal FileSrc As String) As String

        Return MMFile.MapDriveExcel(FileSrc)

    End Function

    Public Function MM_OdbcConnectionInfo(ByVal Connstring As String, ByVal SelectStatement As String)

        Return OdbcMMHelper.TestConnectionInfo(Connstring, SelectStatement)

    End Function


    Public Function MM_GetServers()


    End Function

    Public Function MM_GetColumns(ByVal ConnectionString As String, ByVal QueryString As String) As String

        Return OdbcMMHelper.RetrivesColumnsName(ConnectionString, Trim(QueryString))

    End Function

    Public Function MM_GetSQlCatalogs(ByVal ConnectionString As String)

        Return OdbcMMHelper.GetCatalogs(ConnectionString)

    End Function

    Public Function MM_GetExcelColumns(ByVal FilePath As String, ByVal RangeName As String) As String

        Return MMExcel.TestConnectionInfoExcel(FilePath, RangeName)

    End Function

    Public Function MM_GetProjectColumns(ByVal FilePath As String) As String

        Return MMProject.TestConnectionInfoProject(FilePath)

    End Function

    Public Function MM_GetSheetName(ByVal FileName As String) As String

        Return MMExcel.Return_All_ExcelSheetName(FileName)

    End Function

    Public Function MM_DeleteFile(ByVal FileName As String) As String

        Return MMFile.DeleteFile(FileName)

    End Function


#End Region


End Class

Friend Module MMProject

    Dim ExcelWorkBook As Object
    Dim ExcelSheet As Object
    Dim ExcelWorkSheet As Object
    Dim ExcelRange As Object

#Region "Project Manipulation"

    '################################################################################
    'Section:   Project Manipulation
    '################################################################################


    Friend Function TestConnectionProject(ByVal FilePath As String) As Boolean

        'Call function to open project file and create application object
        Dim myApp As Object
        Dim myPrj As Object
        'Declare application object

        'Try to open application
        Try
            ' Fixed pauses of 3 and 4 seconds surround the late-bound CreateObject, so each call
            ' takes at least seven seconds even on success.
            System.Threading.Thread.Sleep(3000)
            myApp = CreateObject("MsProject.Application")
            System.Threading.Thread.Sleep(4000)

            myApp.FileOpen(FilePath)

            myPrj = myApp.ActiveProject

            ' Success only means FileOpen and reading ActiveProject raised no error; any
            ' exception, including a failed CreateObject, yields False.
            Return True

        Catch ex As Exception
            Return False
        Finally
            myApp = Nothing
            myPrj = Nothing

        End Try

    End Function


    ''' <summary>
    ''' Late-bound variant of TestConnectionInfoProject that also shows the column count and partial
    ''' results in message boxes, and reports errors to the user instead of returning Nothing.
    ''' </summary>
    Friend Function TestConnectionInfoProject1(ByVal FilePath As String) As String

        Dim str As String = ""

        Dim MyColCount As Integer
        'Call function to open project file and create application object
        Dim myApp As Object
        Dim myPrj As Object
        'Declare  objects
        'Try to open application
        Try
            System.Threading.Thread.Sleep(2000)
            myApp = CreateObject("MsProject.Application")
            System.Threading.Thread.Sleep(4000)
            myApp.FileOpen(FilePath)

            myApp.Visible = False
            myPrj = myApp.ActiveProject

            MyColCount = myPrj.TaskTables.Item(1).TableFields.Count
            MsgBox(MyColCount)
            ' Nothing converts to 0 for an Integer, so this tests for a first task table with no
            ' fields and returns the empty string.
            If MyColCount = Nothing Then '0
                MsgBox("Unable to reterive column(s) information!!!", MsgBoxStyle.Critical, "Lanmetec")
                Return str
            End If

            For i As Integer = 1 To MyColCount

                ' Len(...) <> Nothing is a nonzero-length test: a titled field contributes its
                ' title, otherwise the field identifier's text from its seventh character on. Each
                ' item is prefixed by a comma, so titles A and B give ",A,B".
                If Len(myPrj.TaskTables.Item(1).TableFields.Item(i).Title) <> Nothing Then   '0
                    str = str & "," & myPrj.TaskTables.Item(1).TableFields.Item(i).Title
                Else
                    str = str & "," & Mid(myPrj.TaskTables.Item(1).TableFields.Item(i).Field.ToString, 7)
                    MsgBox(str)
                End If

            Next

        Catch ex As Exception

            MsgBox("Connection failed, Unable to reterive column(s) information." + ex.Message, MsgBoxStyle.Critical, "Lanmetec")

        Finally

            ' Quit runs only if CreateObject succeeded; on error the partly built string is still
            ' returned.
            If myApp IsNot Nothing Then
                myApp.Quit()
            End If

            myApp = Nothing
            myPrj = Nothing

        End Try


        Return str

    End Function


    Friend Function TestConnectionInfoProject(ByVal FilePath As String) As String

        'Call function to open project file and create application objects
        Dim myApp As MSProject.ApplicationClass
        Dim myPrj As MSProject.Project

        Dim str As String = ""
        Dim MyColCount As Integer = 0

        Try
            'Declare application
            myApp = New MSProject.ApplicationClass

            ' The second argument opens the file read-only; if FileOpen returns False the loop is
            ' skipped and an empty string comes back.
            If myApp.FileOpen(FilePath, True) Then

                myPrj = myApp.ActiveProject
                myApp.Visible = False

                MyColCount = myPrj.TaskTables.Item(1).TableFields.Count

                If MyColCount = Nothing Then '0
                    MsgBox("Unable to reterive column(s) information!!!", MsgBoxStyle.Critical, "Lanmetec")
                    ' Exit Try jumps to Finally, so Project still quits and the empty string is
                    ' returned.
                    Exit Try
                End If

                For i As Integer = 1 To MyColCount

                    If Len(myPrj.TaskTables.Item(1).TableFields.Item(i).Title) <> Nothing Then   '0
                        str = str + "," + myPrj.TaskTables.Item(1).TableFields.Item(i).Title
                    Else
                        str = str & "," & Mid(myPrj.TaskTables.Item(1).TableFields.Item(i).Field.ToString, 7)
                    End If


                Next

            End If

        Catch ex As Exception
            ' An exception returns Nothing rather than the empty string, so a caller can tell
            ' failure apart from a table without columns; Finally still runs first.
            Return Nothing
        Finally
            ' Closes the Project instance opened above, with pjPromptSave governing unsaved
            ' changes, before the references are cleared.
            myApp.Quit(MSProject.PjSaveType.pjPromptSave)
            myApp = Nothing
            myPrj = Nothing
        End Try

        Return str

    End Function


#End Region

End Module
