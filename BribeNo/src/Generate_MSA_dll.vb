' Picks a database helper by provider name and compiles Visual Basic source text into a class
' library, Security\MSA.dll, under the application base directory. ComPile does not use the helper
' and reports success as a Boolean.
Imports VB = Microsoft.VisualBasic
Imports System.CodeDom.Compiler
Public Class Generate_MSA_dll
#Region "Init"
    Private _Helper As Object
    Private _Provider As String
    Private disposedValue As Boolean = False

    Public Sub New(ByVal Provider As String, ByVal connection As String)
        ' Only the exact strings "Oracle" and "SqlServer" match; any other value leaves _Helper
        ' and _Provider as Nothing.
        Select Case Provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New MM_Oracle_DBConnection.OracleDataHelper
                _Helper.ConnectionString = connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New ValtaNix.SQLDataHelper
                _Helper.ConnectionString = connection
        End Select
    End Sub
#End Region

#Region "Function"
    Public Function ComPile(ByVal strCode As String) As Boolean
        Try
            ' Empty or whitespace-only source skips compiling, and the function falls through to
            ' its default result, False.
            If (strCode.Trim <> "") Then
                'Khai bao bien
                Dim obj_VBCodeProviderISs As New VBCodeProvider()
                Dim obj_ICodeComplierISs As ICodeCompiler = obj_VBCodeProviderISs.CreateCompiler()
                Dim obj_CompilerParameters As New CompilerParameters()
                'Khai bao du
                obj_CompilerParameters.OutputAssembly = AppDomain.CurrentDomain.BaseDirectory & "Security\MSA.dll"
                obj_CompilerParameters.MainClass = "Cls_MSA"
                obj_CompilerParameters.GenerateExecutable = False
                obj_CompilerParameters.GenerateInMemory = False
                obj_CompilerParameters.IncludeDebugInformation = False
                obj_CompilerParameters.ReferencedAssemblies.Add("system.dll")
                'Call
                Dim CompileError As CompilerError
                Dim obj_CompilerResults As CompilerResults = obj_ICodeComplierISs.CompileAssemblyFromSource(obj_CompilerParameters, strCode)
                ' Any entry in Errors, including a warning, gives False; only an empty collection
                ' reaches True.
                For Each CompileError In obj_CompilerResults.Errors
                    'compile error
                    Return False
                Next
                Return True
            End If
        Catch ex As Exception
            ' An exception, such as Trim on a Nothing strCode, also gives False.
            Return False
        End Try
    End Function
#End Region
End Class
