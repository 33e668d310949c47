''' <summary>
''' Groups ODBC, Excel, Project and file operations behind instance methods, most of which pass
''' their arguments straight to a helper (OdbcMMHelper, MMExcel, MMProject or MMFile) and return its
''' result. The class declares no fields, so these calls share no state here and need no particular
''' order. Several ODBC methods trim the query text before the helper sees it, while
''' MM_OdbcConnectionInfo passes it as given.
''' </summary>
Public Class CommanClass_MMData

#Region "Odbc"
    Public Function MM_NewDSN(ByVal driver As String, ByVal dsnname As String, ByVal servername As String, ByVal databasename As String) As Boolean
        Return OdbcMMHelper.CreateSystemDSN(driver, dsnname, servername, databasename)

    End Function
    Public Function MM_GetDSNList() As String
        Return OdbcMMHelper.GetDSNLists()
    End Function
    Public Function TestOdbcConnection(ByVal ConnectionString As String, ByVal QueryString As String) As String
        ' Assigning to the function name sets the return value; Trim strips leading and trailing
        ' spaces, so "  SELECT 1 " reaches the helper as "SELECT 1".
        TestOdbcConnection = OdbcMMHelper.TestConnection(ConnectionString, Trim(QueryString))

    End Function
    Public Function RetrivesDataOnSelectStatement(ByVal ConnectionString As String, ByVal QueryString As String) As DataTable
        ' The helper's DataTable is returned directly, after the same trimming of the query as in
        ' TestOdbcConnection.
        Return OdbcMMHelper.RetrivesDataOnSelectStatement(ConnectionString, Trim(QueryString))
    End Function


#End Region
#Region "Excel"



    Public Function GetExcelRangeForInternalData(ByVal FilePath As String) As String

        Return MMExcel.GetExcelRangeForInternalData(FilePath)



    End Function
    Public Function GetExcelRange(ByVal FilePath As String) As String

        Return MMExcel.GetExcelRange(FilePath)

    End Function

    Public Function TestExcelConnection(ByVal FilePath As String, ByVal RangeName As String) As String
        Return MMExcel.TestConnectionExcel(FilePath, RangeName)
    End Function

#End Region
#Region "Project"

    Public Function TestProjectConnection(ByVal FilePath As String) As String
        ' ToString turns the helper's result into text so that it fits the declared String return
        ' type.
        Return MMProject.TestConnectionProject(FilePath).ToString()

    End Function
#End Region


    Public Function ShowBuildGetConn() As String
        ' An empty string and 1 go straight to DriverConnect, and their meaning rests in that
        ' helper.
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


    ''' <summary>
    ''' With no As clause the return type is Object, and the select statement is not trimmed, unlike
    ''' the other ODBC query methods.
    ''' </summary>
    Public Function MM_OdbcConnectionInfo(ByVal Connstring As String, ByVal SelectStatement As String)
        Return OdbcMMHelper.TestConnectionInfo(Connstring, SelectStatement)
    End Function
    Public Function MM_GetServers()

    End Function


    Public Function MM_GetColumns(ByVal ConnectionString As String, ByVal QueryString As String) As String
        ' The query is trimmed here too, so column names come from the same text
        ' TestOdbcConnection would run.
        MM_GetColumns = OdbcMMHelper.RetrivesColumnsName(ConnectionString, Trim(QueryString))
    End Function

    ''' <summary>
    ''' This also has no As clause, so it returns whatever GetCatalogs yields as Object.
    ''' </summary>
    Public Function MM_GetSQlCatalogs(ByVal ConnectionString As String)

        Return OdbcMMHelper.GetCatalogs(ConnectionString)
    End Function
    Public Function AccessCatalogs(ByVal ConnectionString As String)

        Return OdbcMMHelper.AccessCatalogs(ConnectionString)
    End Function

    Public Function MM_GetExcelColumnsForInternal(ByVal FilePath As String, ByVal RangeName As String) As String
        Return MMExcel.MM_GetExcelColumnsForInternal(FilePath, RangeName)
    End Function


    Public Function MM_GetExcelColumns(ByVal FilePath As String, ByVal RangeName As String) As String
        ' Columns come from TestConnectionInfoExcel, whereas MM_GetExcelColumnsForInternal calls a
        ' separate helper for the same file and range.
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


End Class
