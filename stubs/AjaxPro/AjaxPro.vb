' Stand-in for the AjaxPro library (browser calls to server methods), which no registry serves.
' It holds what the web pages use: Utility.RegisterTypeForAjax, the AjaxMethod attribute with its
' HttpSessionStateRequirement, JavaScriptArray, and the handler (path ajaxpro/*.ashx in web.config) that serves
' the client scripts and runs a method with JSON.
' Client side: ajaxpro/core.ashx holds AjaxPro.invoke; ajaxpro/<Type>,<Assembly>.ashx defines an object named
' after the type with one function per AjaxMethod: Type.Method(arg1, ..., callback[, context]) calls back with
' {value, error, context}; without a callback the call is synchronous and returns {value, error}.
Imports System.Reflection
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Web.SessionState
Imports System.Web.UI

''' <summary>
''' The real AjaxPro enum also has a Read value for read-only session access; this stub offers only
''' None and ReadWrite.
''' </summary>
Public Enum HttpSessionStateRequirement
    None
    ReadWrite
End Enum

<AttributeUsage(AttributeTargets.Method)> _
Public Class AjaxMethodAttribute
    Inherits Attribute
    Public ReadOnly SessionState As HttpSessionStateRequirement
    Sub New()
    End Sub
    Sub New(ByVal requirement As HttpSessionStateRequirement)
        SessionState = requirement
    End Sub
End Class

''' <summary>A script array: arrays sent by the browser arrive as one (nested arrays too), and one returned goes back as an array.</summary>
Public Class JavaScriptArray
    Inherits List(Of Object)
End Class

Public Class Utility
    Public Shared Sub RegisterTypeForAjax(ByVal type As Type)
        RegisterTypeForAjax(type, CType(HttpContext.Current.Handler, Page))
    End Sub

    Public Shared Sub RegisterTypeForAjax(ByVal type As Type, ByVal page As Page)
        Dim cs As ClientScriptManager = page.ClientScript
        cs.RegisterClientScriptInclude(GetType(Utility), "core", VirtualPathUtility.ToAbsolute("~/ajaxpro/core.ashx"))
        cs.RegisterClientScriptInclude(GetType(Utility), type.FullName, VirtualPathUtility.ToAbsolute("~/ajaxpro/" & type.FullName & "," & type.Assembly.GetName().Name & ".ashx"))
    End Sub
End Class

''' <summary>Serves ajaxpro/core.ashx, the proxy script of a type (GET) and the calls of its AjaxMethods (POST, method name in header X-AjaxPro-Method).</summary>
Public Class AjaxHandlerFactory
    Implements IHttpHandlerFactory

    Public Function GetHandler(ByVal context As HttpContext, ByVal requestType As String, ByVal url As String, ByVal pathTranslated As String) As IHttpHandler Implements IHttpHandlerFactory.GetHandler
        Dim name As String = IO.Path.GetFileNameWithoutExtension(context.Request.FilePath)
        If name.ToLower() = "core" Then Return New ScriptHandler(Nothing)
        Dim type As Type = System.Type.GetType(name, False, True)
        If type Is Nothing Then Throw New HttpException(404, "Unknown type " & name)
        If requestType <> "POST" Then Return New ScriptHandler(type)
        Dim method As MethodInfo = type.GetMethod(context.Request.Headers("X-AjaxPro-Method"))
        If method Is Nothing OrElse Not method.IsDefined(GetType(AjaxMethodAttribute), True) Then Throw New HttpException(404, "No AjaxMethod " & context.Request.Headers("X-AjaxPro-Method"))
        Dim attr As AjaxMethodAttribute = CType(method.GetCustomAttributes(GetType(AjaxMethodAttribute), True)(0), AjaxMethodAttribute)
        If attr.SessionState = HttpSessionStateRequirement.ReadWrite OrElse GetType(IRequiresSessionState).IsAssignableFrom(type) Then Return New SessionMethodHandler(type, method)
        Return New MethodHandler(type, method)
    End Function

    Public Sub ReleaseHandler(ByVal handler As IHttpHandler) Implements IHttpHandlerFactory.ReleaseHandler
    End Sub
End Class

Friend Class ScriptHandler
    Implements IHttpHandler
    Private ReadOnly _type As Type

    Private Const Core As String = "var AjaxPro = { invoke: function (url, method, names, args) {" & vbLf & _
        "  var data = {}, i, x = new XMLHttpRequest(), cb = args[names.length], ctx = args[names.length + 1];" & vbLf & _
        "  for (i = 0; i < names.length && i < args.length; i++) data[names[i]] = args[i];" & vbLf & _
        "  var result = function () { var r; try { r = JSON.parse(x.responseText); } catch (e) { r = { value: null, error: { Message: x.status + ' ' + x.statusText } }; } r.context = ctx; r.request = x; return r; };" & vbLf & _
        "  x.open('POST', url, typeof cb == 'function');" & vbLf & _
        "  x.setRequestHeader('Content-Type', 'application/json; charset=utf-8');" & vbLf & _
        "  x.setRequestHeader('X-AjaxPro-Method', method);" & vbLf & _
        "  if (typeof cb != 'function') { x.send(JSON.stringify(data)); return result(); }" & vbLf & _
        "  x.onreadystatechange = function () { if (x.readyState == 4) cb(result()); };" & vbLf & _
        "  x.send(JSON.stringify(data));" & vbLf & _
        "} };" & vbLf

    Sub New(ByVal type As Type)
        _type = type
    End Sub

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        context.Response.ContentType = "application/x-javascript"
        If _type Is Nothing Then
            context.Response.Write(Core)
            Return
        End If
        Dim json As New JavaScriptSerializer()
        Dim sb As New Text.StringBuilder()
        sb.Append("window[" & json.Serialize(_type.FullName) & "] = { url: " & json.Serialize(context.Request.FilePath))
        For Each m As MethodInfo In _type.GetMethods()
            If m.IsDefined(GetType(AjaxMethodAttribute), True) Then
                Dim names As New List(Of String)
                For Each p As ParameterInfo In m.GetParameters()
                    names.Add(p.Name)
                Next
                sb.Append("," & vbLf & "  " & m.Name & ": function () { return AjaxPro.invoke(this.url, " & json.Serialize(m.Name) & ", " & json.Serialize(names) & ", arguments); }")
            End If
        Next
        sb.Append(vbLf & "};" & vbLf)
        context.Response.Write(sb.ToString())
    End Sub
End Class

Friend Class MethodHandler
    Implements IHttpHandler
    Private ReadOnly _type As Type
    Private ReadOnly _method As MethodInfo

    Sub New(ByVal type As Type, ByVal method As MethodInfo)
        _type = type
        _method = method
    End Sub

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim json As New JavaScriptSerializer()
        Dim answer As New Dictionary(Of String, Object)
        Try
            Dim body As String = New IO.StreamReader(context.Request.InputStream, context.Request.ContentEncoding).ReadToEnd()
            Dim data As Dictionary(Of String, Object) = Nothing
            If body.Trim() <> "" Then data = CType(json.DeserializeObject(body), Dictionary(Of String, Object))
            Dim pars As ParameterInfo() = _method.GetParameters()
            Dim args(pars.Length - 1) As Object
            For i As Integer = 0 To pars.Length - 1
                If data IsNot Nothing AndAlso data.ContainsKey(pars(i).Name) Then
                    args(i) = ToParameter(data(pars(i).Name), pars(i).ParameterType)
                ElseIf pars(i).IsOptional Then
                    args(i) = pars(i).DefaultValue
                Else
                    Throw New ArgumentException("Missing argument " & pars(i).Name)
                End If
            Next
            Dim target As Object = Nothing
            If Not _method.IsStatic Then target = Activator.CreateInstance(_type)
            answer("value") = _method.Invoke(target, args)
            answer("error") = Nothing
        Catch ex As Exception
            If TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing Then ex = ex.InnerException
            answer("value") = Nothing
            answer("error") = New Dictionary(Of String, Object) From {{"Message", ex.Message}, {"Type", ex.GetType().FullName}}
        End Try
        context.Response.ContentType = "application/json"
        context.Response.Write(json.Serialize(answer))
    End Sub

    Private Shared Function ToParameter(ByVal value As Object, ByVal type As Type) As Object
        If type.IsByRef Then type = type.GetElementType()
        If TypeOf value Is IList AndAlso Not TypeOf value Is String Then
            Dim arr As New JavaScriptArray()
            For Each item As Object In CType(value, IList)
                arr.Add(ToParameter(item, GetType(Object)))
            Next
            Return arr
        End If
        If value Is Nothing Then Return If(type.IsValueType, Activator.CreateInstance(type), Nothing)
        If type Is GetType(Object) Then Return value
        Return Convert.ChangeType(value, type, System.Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

Friend Class SessionMethodHandler
    Inherits MethodHandler
    Implements IRequiresSessionState

    Sub New(ByVal type As Type, ByVal method As MethodInfo)
        MyBase.New(type, method)
    End Sub
End Class
