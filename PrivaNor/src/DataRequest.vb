Imports System.Data, System.Data.SqlClient, System.Data.OracleClient

Public NotInheritable Class DataRequest

    Private DataProvider As String          ' Data provider being used eg. OracleClient, SQLClient.

    ' Request Object Properties
    Private CommandType As CommandType      ' The type of command being executed (Stored Proc, SQL, Function, table).
    Private ParamType As Parameter          ' The type of command parameter being passed.
    Private Command As String               ' The command or statement to be executed eg. "test_procedure".
    Private Transactional As Boolean        ' Does the command require a transaction?
    Private Commit As Boolean               ' Does the last command execute require a tran commit?
	Private RequestBegin As Boolean			' Does the current execution require a transaction begin?
    ''' <summary>
    ''' A Visual Basic Collection, so indexes start at 1.
    ''' </summary>
    Private Parameters As New Collection    ' The command parameters. !Important This object is a Collection of Parameter objects!
    Private Dataset As DataSet              ' The dataset/datareader or other object that will contain the command result.
    Private Exception As Exception          ' The reason for the failuer or the query.
    Private Value As Object                 ' The value or result of the command if applicable.

    Public Enum datatype
        _Integer
        _String
        _BLob_Image
        _Clob_Text
        _Money
        _varchar
        _char
        _Date
        _nvarchar
        ' Other names the callers use, each the same value as the kind it names.
        Number = _Integer : num = _Integer : [Integer] = _Integer : Int = _Integer : int_ = _Integer : Int32 = _Integer : dint = _Integer : mmint = _Integer : sinteger = _Integer : snumber = _Integer : ctypenumber = _Integer : datatypeNumeric = _Integer : MMLong = _Integer : bool_ = _Integer
        Str = _String : sstring = _String : MMString = _String : ctypestring = _String : datatypeString = _String : newstring1 = _String : name = _String : value = _String
        Binary = _BLob_Image : _Binary = _BLob_Image : Blob = _BLob_Image : image = _BLob_Image : dImage = _BLob_Image : mmimage = _BLob_Image
        Text = _Clob_Text : ntext = _Clob_Text : dText = _Clob_Text : MMText = _Clob_Text : LongText = _Clob_Text : memo = _Clob_Text : _memo = _Clob_Text : clob = _Clob_Text : [Long] = _Clob_Text : datatypeLongString = _Clob_Text
        VarChar = _varchar : dVarChar = _varchar : vchar = _varchar : CharVar = _varchar : mmvarchar = _varchar : VarChar2 = _varchar : ctypevarchar2 = _varchar
        [Char] = _char : chr = _char : CharFix = _char : schar = _char : mmchar = _char : ctypechar = _char : datatypeChar = _char : charboolean = _char : yes_no = _char
        [Date] = _Date : date_ = _Date : dte = _Date : vdate = _Date : DateTime = _Date : _datetime = _Date : dDataTime = _Date : mmdatetime = _Date : ctypedate = _Date : datatypeDateTime = _Date : DateAndOrTime = _Date
        NVarChar = _nvarchar : nvchar = _nvarchar : ctypestringN = _nvarchar
    End Enum

    ' Request Object Constructors
    Sub New(ByVal Provider As String)
        ' Decides only the parameter-name prefix used by AddParameter.
        DataProvider = Provider
    End Sub

    ' Class for command parameters
    Public NotInheritable Class Parameter
        Private ParameterName As String
        Private ParameterValue As Object
        Private ParameterType As Object

        Sub New()

        End Sub
        ''' <summary>
        ''' Sets the fields through the public properties, so any logic added to those setters also
        ''' runs here.
        ''' </summary>
        Sub New(ByVal name As String, ByVal value As Object, ByVal ptype As Object)
            ParamName = name : ParamValue = value : ParamType = ptype
        End Sub
        Public Property ParamName() As String
            Get
                ' Assigning to the property name sets the value the getter returns.
                ParamName = ParameterName
            End Get
            Set(ByVal Value As String)
                ParameterName = Value
            End Set
        End Property
        Public Property ParamValue() As Object
            Get
                ParamValue = ParameterValue
            End Get
            Set(ByVal Value As Object)
                ParameterValue = Value
            End Set
        End Property
        Public Property ParamType() As Object
            Get
                ParamType = ParameterType
            End Get
            Set(ByVal Value As Object)
                ParameterType = Value
            End Set
        End Property
    End Class

    ' Public properties of the Request object
    Public Property RequestCommandType() As CommandType
        Get
            RequestCommandType = CommandType
        End Get
        Set(ByVal Value As CommandType)
            CommandType = Value
        End Set
    End Property

    Public Property RequestCommand() As String
        Get
            RequestCommand = Command
        End Get
        Set(ByVal Value As String)
            Command = Value
        End Set
    End Property

    Public Property RequestParameters() As Collection
        Get
            ' Returns the live collection, so callers' changes affect this request directly.
            RequestParameters = Parameters
        End Get
        Set(ByVal Value As Collection)
            ' Replaces the whole collection; setting Nothing makes the next AddParameter throw a
            ' NullReferenceException.
            Parameters = Value
        End Set
    End Property

    Public Property RequestTransactional() As Boolean
        Get
            RequestTransactional = Transactional
        End Get
        Set(ByVal Value As Boolean)
            Transactional = Value
        End Set
    End Property

    Public Property RequestException() As Exception
        Get
            RequestException = Exception
        End Get
        Set(ByVal Value As Exception)
            Exception = Value
        End Set
    End Property

    Public Property RequestValue() As Object
        Get
            RequestValue = Value
        End Get
        Set(ByVal Value As Object)
            Me.Value = Value
        End Set
    End Property

    Public Property RequestCommit() As Boolean
        Get
            RequestCommit = Commit
        End Get
        Set(ByVal Value As Boolean)
            Commit = Value
        End Set
    End Property

    Public Property RequestTransBegin() As Boolean
        Get
            RequestTransBegin = RequestBegin
        End Get
        Set(ByVal Value As Boolean)
            RequestBegin = Value
        End Set
    End Property

    Public Sub AddParameter(ByVal name As String, ByVal value As Object, Optional ByVal opt As datatype = datatype._String)
        Dim newParameter As Parameter
        ' Matches only the exact strings "SqlServer" and "Oracle"; any other provider keeps the
        ' name unchanged.
        Select Case DataProvider
            Case "SqlServer" : name = "@" & name
            Case "Oracle" : name = "P" & name
        End Select
        ' The datatype value is stored boxed in ParamType, not as an ADO.NET DbType.
        newParameter = New Parameter(name, value, opt)
        ' Added without a key, so duplicate names are kept as separate entries in call order.
        Parameters.Add(newParameter)
        newParameter = Nothing
    End Sub


End Class
