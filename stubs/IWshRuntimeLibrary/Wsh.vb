' Stands in for the Windows Script Host object model (COM, interop names IWshRuntimeLibrary.WshShell, WshShellClass,
' IWshShortcut) that the installer (113) uses to put a shortcut to the program on the desktop. A Windows .lnk file is
' a host thing: Save writes a small text file at the shortcut's path instead, a desktop launcher's lines naming the
' target and its working folder.
Public Interface WshShell
End Interface

Public Class WshShellClass
    Implements WshShell

    Public Function CreateShortcut(ByVal PathLink As String) As Object
        Return New IWshShortcut With {.FullName = PathLink}
    End Function
End Class

Public Class IWshShortcut
    Public FullName, TargetPath, WorkingDirectory As String

    Public Sub Save()
        IO.File.WriteAllText(FullName, "[Desktop Entry]" & vbLf & "Type=Application" & vbLf & "Exec=" & TargetPath & vbLf & "Path=" & WorkingDirectory & vbLf)
    End Sub
End Class
