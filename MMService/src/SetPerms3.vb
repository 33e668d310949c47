' Grants a named trustee a chosen set of rights on a file or directory through the Win32 security
' API. SetPermissions turns a permission name into an access mask and reads the path's current
' DACL. It then merges one inheritable SET_ACCESS entry for the trustee into that DACL and writes
' the result back. The Declare statements and the two structures give the native signatures and
' layouts these calls need. The native buffers the calls return are released with LocalFree, and
' each Win32 failure is rethrown as a plain Exception carrying the system message.
Option Strict On

Imports System.IO
Imports System.Runtime.InteropServices

Module SetPerms3
    ''' <summary>
    ''' These are the Win32 values for a file object, for DACL-only security information and for the
    ''' SET_ACCESS mode.
    ''' </summary>
    Private Const SE_FILE_OBJECT As Long = 1
    Private Const DACL_SECURITY_INFORMATION As Long = &H4
    Private Const SET_ACCESS As Long = 2
    Private Const SYNCHRONIZE As Int32 = &H100000
    Private Const READ_CONTROL As Int32 = &H20000
    Private Const WRITE_DAC As Int32 = &H40000
    Private Const WRITE_OWNER As Int32 = &H80000
    Private Const STANDARD_RIGHTS_READ As Int32 = &H20000
    Private Const STANDARD_RIGHTS_WRITE As Int32 = &H20000
    Private Const DELETE As Int32 = &H10000
    Private Const DELETE_CHILD As Int32 = &H40

    ''' <summary>
    ''' Works out to &amp;H1F01FF: the five standard rights above plus the nine low specific-right
    ''' bits in &amp;H1FF.
    ''' </summary>
    Private Const ALL_ACCESS As Int32 = SYNCHRONIZE Or WRITE_OWNER Or WRITE_DAC _
    Or READ_CONTROL Or DELETE Or (&H1FF)

    Private Const GENERIC_ALL As Int32 = &H10000000
    Private Const GENERIC_EXECUTE As Int32 = &H20000000
    ''' <summary>
    ''' &amp;H80000000 sets only the sign bit of an Int32, so this constant is negative as an
    ''' Integer but has the intended bit pattern.
    ''' </summary>
    Private Const GENERIC_READ As Int32 = &H80000000
    Private Const GENERIC_WRITE As Int32 = &H40000000

    ''' <summary>
    ''' When the path is a directory, these two flags are combined below so that the new entry is
    ''' inherited by subfolders and by files.
    ''' </summary>
    Private Const CONTAINER_INHERIT_ACE As Int32 = &H2
    Private Const OBJECT_INHERIT_ACE As Int32 = &H1

    ''' <summary>
    ''' Auto picks the ANSI or Unicode entry point, which matches the CharSet.Auto marshaling of the
    ''' structures below.
    ''' </summary>
    Public Declare Auto Sub BuildExplicitAccessWithName Lib "AdvAPI32.DLL" _
    (ByRef pExplicitAccess As EXPLICIT_ACCESS, ByVal pTrusteeName As String, _
    ByVal AccessPermissions As Int32, ByVal AccessMode As Int16, ByVal Inheritance As Int32)

    ''' <summary>
    ''' OldAcl is only read. The merged copy comes back in NewAcl and has to be released with
    ''' LocalFree.
    ''' </summary>
    Public Declare Auto Function SetEntriesInAcl Lib "AdvAPI32.DLL" _
    (ByVal cCountOfExplicitEntries As Integer, _
    ByRef pListOfExplicitEntries As EXPLICIT_ACCESS, _
    ByVal OldAcl As IntPtr, _
    ByRef NewAcl As IntPtr) As Integer

    ''' <summary>
    ''' ppDacl points into the descriptor returned in ppSecurityDescriptor, so that descriptor must
    ''' stay allocated until the DACL has been used.
    ''' </summary>
    Public Declare Auto Function GetNamedSecurityInfo Lib "AdvAPI32.DLL" _
    (ByVal pObjectName As String, ByVal ObjectType As Int32, _
    ByVal SecurityInfo As Int32, ByRef ppsidOwner As IntPtr, _
    ByRef ppsidGroup As IntPtr, ByRef ppDacl As IntPtr, _
    ByRef ppSacl As IntPtr, ByRef ppSecurityDescriptor As IntPtr) As Integer

    Public Declare Auto Function SetNamedSecurityInfo Lib "AdvAPI32.DLL" _
    (ByVal pObjectName As String, ByVal ObjectType As Int32, _
    ByVal SecurityInfo As Int32, ByVal psidOwner As IntPtr, _
    ByVal psidGroup As IntPtr, ByVal pDacl As IntPtr, _
    ByVal pSacl As IntPtr) As Integer

    Public Declare Function LocalFree Lib "kernel32" (ByVal hMem As IntPtr) As Integer

    ''' <summary>
    ''' Sequential layout with 4-byte packing keeps the field order and offsets that the native
    ''' structure expects, so the fields must not be reordered.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto, Pack:=4)> _
    Public Structure EXPLICIT_ACCESS
        Dim grfAccessPermissions As Int32
        Dim grfAccessMode As Int32
        Dim grfInheritance As Int32
        Dim Trustee As TRUSTEE
    End Structure

    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Auto, Pack:=4)> _
    Public Structure TRUSTEE

        Public pMultipleTrustee As Integer
        Public MultipleTrusteeOperation As Integer
        Public TrusteeForm As Integer
        Public TrusteeType As Integer
        Public ptstrName As String

    End Structure


    ''' <summary>
    ''' strPath must name an existing file or directory. strUserName goes unchanged to the native
    ''' builder as the trustee name.
    ''' </summary>
    Public Sub SetPermissions(ByRef strPath As String, ByVal strUserName As String, _
    ByVal strPerm As String)


        'Set strPerm to set the permissions, It can be "Full Control","Modify",
        'Read & Execute","List Folder Contents","Read","Read & Delete","Write"

        'Set strPath to the path of any file

        Dim blnIsFile As Boolean = True
        Dim ea As EXPLICIT_ACCESS
        Dim intAccessPermissions As Integer
        Dim pDacl, pNewAcl, pOldAcl As IntPtr
        Dim lgReturn As Integer
        Dim ex As ComponentModel.Win32Exception

        ' A path that is neither a file nor a directory is rejected before any native call. For a
        ' directory blnIsFile becomes False, which matters only for List Folder Contents.
        If File.Exists(strPath) = False Then

            If Directory.Exists(strPath) = False Then

                Throw New Exception("File or Directory not found")

            Else

                blnIsFile = False

            End If

        End If

        Select Case strPerm

            Case "Full Control"
                intAccessPermissions = ALL_ACCESS

            Case "Modify"
                ' Evaluates to &H1301BF. Both standard-rights constants are the same bit, and
                ' &H1BF is &H1FF without &H40, the DELETE_CHILD bit. Compared with Full Control,
                ' this mask therefore also leaves out WRITE_DAC and WRITE_OWNER.
                intAccessPermissions = SYNCHRONIZE Or DELETE Or _
                STANDARD_RIGHTS_READ Or STANDARD_RIGHTS_WRITE _
                Or (&H1BF)

            Case "Read & Execute"
                intAccessPermissions = GENERIC_READ Or GENERIC_EXECUTE

            Case "List Folder Contents"

                ' Only a directory accepts this name; for a file the method throws.
                If blnIsFile Then

                    Throw New Exception("Permission argument not applicable to files")

                Else

                    intAccessPermissions = GENERIC_EXECUTE

                End If

            Case "Read"

                intAccessPermissions = GENERIC_READ

            Case "Read & Delete"

                ' Reading, and renaming or deleting the file, but not writing to it.
                intAccessPermissions = GENERIC_READ Or DELETE

            Case "Write"

                intAccessPermissions = GENERIC_WRITE

            ' Names must match exactly, including case and spacing. Any other string throws before
            ' the security information is read.
            Case Else

                Throw New Exception("Invalid permission argument")

        End Select

        'Gets the security descriptor for that particular path  
        lgReturn = GetNamedSecurityInfo(strPath, SE_FILE_OBJECT, DACL_SECURITY_INFORMATION, _
        IntPtr.Zero, IntPtr.Zero, pDacl, IntPtr.Zero, pOldAcl)

        'Checks whether security descriptor retrieval passed
        If lgReturn <> 0 Then

            ' The Win32 error code is turned into its system message, and only that message is
            ' carried in the thrown exception.
            ex = New ComponentModel.Win32Exception(lgReturn)
            Throw New Exception(ex.Message)

        End If

        ' SET_ACCESS replaces any explicit rights the trustee already had with this mask, and the
        ' two flags make the entry inheritable by child containers and objects.
        BuildExplicitAccessWithName(ea, strUserName, intAccessPermissions, SET_ACCESS, _
        CONTAINER_INHERIT_ACE Or OBJECT_INHERIT_ACE)


        ' Create a new ACL that merges the new ACE
        ' into the existing DACL.
        lgReturn = SetEntriesInAcl(1, ea, pDacl, pNewAcl)


        'Check whether acl retrieval was successful
        If lgReturn <> 0 Then

            ' The merge failed, so only the descriptor returned by GetNamedSecurityInfo is
            ' released here.
            LocalFree(pOldAcl)

            ex = New ComponentModel.Win32Exception(lgReturn)
            Throw New Exception(ex.Message)

        End If

        ' Attach the new ACL as the object's DACL.
        lgReturn = SetNamedSecurityInfo(strPath, SE_FILE_OBJECT, _
        DACL_SECURITY_INFORMATION, IntPtr.Zero, IntPtr.Zero, pNewAcl, IntPtr.Zero)


        'Check whether acl change was successful
        If lgReturn <> 0 Then

            ' Both native buffers are released before throwing, so a failed write does not leave
            ' them allocated.
            LocalFree(pNewAcl)
            LocalFree(pOldAcl)

            ex = New ComponentModel.Win32Exception(lgReturn)
            Throw New Exception(ex.Message)

        End If


        'free alocated memory
        LocalFree(pNewAcl)
        ' The descriptor is freed last, because pDacl pointed inside it and SetEntriesInAcl needed
        ' pDacl.
        LocalFree(pOldAcl)

    End Sub

End Module
