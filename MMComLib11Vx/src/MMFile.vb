' Checks files for the COM wrapper class, using FileInfo or File, and answers with the strings
' "True" or "False" (or "Deleted") rather than a Boolean. Each negative outcome and each warning
' also shows a message box to the user. The two MapDrive functions differ only in their warning
' text, and both fail only when the file is missing.
Imports System
Imports System.IO

Friend Module MMFile

#Region "Custom Code"


    Friend Function CheckFileExtensions(ByVal FileSrc As String, ByVal FileExtension As String) As String

        Dim objFile As New FileInfo((FileSrc))

        If objFile.Exists Then
            ' UCase on both sides makes the match case-insensitive; FileInfo.Extension includes
            ' the leading dot, so FileExtension must too, e.g. ".txt" matches "NOTES.TXT" but
            ' "txt" does not.
            If UCase(objFile.Extension) = UCase(FileExtension) Then
                Return "True"
            Else
                MsgBox("File extension don't matched!!!", MsgBoxStyle.Information, "Lanmetec")
                Return "False"
            End If
        Else
            MsgBox("File don't exists on the selected location. It may be moved, deleted or renamed!!!", MsgBoxStyle.Information, "Lanmetec")
            Return "False"
        End If

    End Function


    ''' <summary>
    ''' Declared without As, so the "True"/"False" string comes back as Object; the same holds for
    ''' both MapDrive functions.
    ''' </summary>
    Friend Function CheckFileExistance(ByVal FileSrc As String)

        Dim objFile As New FileInfo((FileSrc))

        If objFile.Exists Then
            Return "True"
        Else
            MsgBox("File don't exists on the selected location. It may be moved, deleted or renamed!!!", MsgBoxStyle.Information, "Lanmetec")
            Return "False"
        End If

    End Function

    Friend Function MapDriveProject(ByVal FileSrc As String)

        Dim objFile As New FileInfo((FileSrc))

        If objFile.Exists Then
            ' A path containing a double backslash only adds the warning; both branches return
            ' "True".
            If FileSrc.IndexOf("\\") = -1 Then
                Return "True"
            Else
                MsgBox("WARNING: Lanmetec will not be able to refresh from local project plan!!!", MsgBoxStyle.Information, "Lanmetec")
                Return "True"
            End If
        Else
            MsgBox("File don't exists on the selected location. It may be moved, deleted or renamed!!!", MsgBoxStyle.Information, "Lanmetec")
            Return "False"
        End If

    End Function

    Friend Function MapDriveExcel(ByVal FileSrc As String)

        Dim objFile As New FileInfo((FileSrc))
        If objFile.Exists Then
            ' Looks for two backslashes (UNC paths). A match only adds a warning and still returns "True".
            If FileSrc.IndexOf("\\") = -1 Then
                Return "True"
            Else
                MsgBox("WARNING: Lanmetec will not be able to refresh from local Excel sheet!!!", MsgBoxStyle.Information, "Lanmetec")
                Return "True"
            End If
        Else
            MsgBox("File don't exists on the selected location. It may be moved, deleted or renamed!!!", MsgBoxStyle.Information, "Lanmetec")
            Return "False"
        End If

    End Function

    Friend Function DeleteFile(ByVal FilePath As String) As String
        ' The existence check keeps File.Delete away from a missing path, and "Deleted" is
        ' returned either way; a delete that fails, such as on a locked file, throws to the caller
        ' instead.
        If File.Exists(FilePath) Then
            File.Delete(FilePath)
        End If

        Return "Deleted"
    End Function

#End Region


End Module
