''' <summary>
''' Reads and writes values in one INI file, whose path is fixed at construction, through the
''' Windows ANSI profile functions. Reads go straight to the file, and every write is followed by a
''' flush so the cached profile data is written to disk.
''' </summary>
Public Class MM_INI
    Private INIFileName As String

    Private Declare Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
    Private Declare Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32
    Private Declare Function GetPrivateProfileInt Lib "kernel32.dll" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' A second binding of WritePrivateProfileStringA with integer parameters, so zeros can be
    ''' passed as null pointers; a null section, key and value ask Windows to flush its cached copy
    ''' of the file.
    ''' </summary>
    Private Declare Function FlushPrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As Int32, ByVal lpKeyName As Int32, ByVal lpString As Int32, ByVal lpFileName As String) As Int32

    Public Sub New(ByVal Filename As String)
        INIFileName = Filename
    End Sub
    Public Function GetString(ByVal Section As String, ByVal Key As String, ByVal [Default] As String) As String
        Dim ResultString As String
        Dim Chars As Int32

        ' The buffer holds 256 characters, so longer values come back cut to 255, because the
        ' returned count excludes the terminating null.
        Dim SB As New System.Text.StringBuilder(256)
        Chars = GetPrivateProfileString(Section, Key, [Default], SB, SB.Capacity, INIFileName)

        ' A zero count, such as a missing key with an empty default or a key whose value is empty,
        ' yields an empty string.
        If Chars > 0 Then
            ResultString = Left(SB.ToString, Chars)
        Else
            Return ""
        End If

        Return ResultString
    End Function
    Public Function GetInteger(ByVal Section As String, ByVal Key As String, ByVal [Default] As Integer) As Integer
        Return GetPrivateProfileInt(Section, Key, [Default], INIFileName)
    End Function
    Public Sub WriteString(ByVal Section As String, ByVal Key As String, ByVal Value As String)
        WritePrivateProfileString(Section, Key, Value, INIFileName)
        Me.Flush()
    End Sub
    Public Sub WriteInteger(ByVal Section As String, ByVal Key As String, ByVal Value As Integer)
        WriteString(Section, Key, CStr(Value))
        Me.Flush()
    End Sub

    Private Sub Flush()
        FlushPrivateProfileString(0, 0, 0, INIFileName)
    End Sub

End Class
