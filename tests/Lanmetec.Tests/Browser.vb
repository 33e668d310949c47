Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome

''' <summary>
''' The test site in a real browser: Debian's headless Chromium through its chromedriver (Selenium WebDriver), signed in
''' through the test-only sign-in module as the user named (its X-Test-User cookie). Each page records its script errors
''' and the texts of its alerts, confirms and prompts (a confirm answers OK unless window.__confirm is false, a prompt
''' answers window.__prompt), kept across the pages of a window in its sessionStorage.
''' </summary>
Public Class Browser
    Implements IDisposable
    Public ReadOnly Driver As ChromeDriver

    Private Const Recorder As String =
        "(function(){var k='__test',g=function(){return JSON.parse(sessionStorage.getItem(k)||'{""errors"":[],""dialogs"":[]}')}," &
        "put=function(f,m){var o=g();o[f].push(String(m));sessionStorage.setItem(k,JSON.stringify(o))};" &
        "window.addEventListener('error',function(e){put('errors',e.message)});" &
        "window.alert=function(m){put('dialogs',m)};" &
        "window.confirm=function(m){put('dialogs',m);return window.__confirm!==false};" &
        "window.prompt=function(m,d){put('dialogs',m);return window.__prompt!==undefined?window.__prompt:d}})();"

    Public Sub New(Optional ByVal userId As String = "1")
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--no-first-run", "--disable-background-networking",
                             "--disable-component-update", "--disable-sync", "--window-size=1280,900")
        Dim service = ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver")
        service.HideCommandPromptWindow = True : service.SuppressInitialDiagnosticInformation = True
        Driver = New ChromeDriver(service, options, TimeSpan.FromMinutes(5))
        Driver.ExecuteCdpCommand("Network.setCookie", New Dictionary(Of String, Object) From {
            {"name", "X-Test-User"}, {"value", userId}, {"url", Site.BaseUrl}})
        Record()
    End Sub

    ''' <summary>Opens a page of the site (a path under it, or a whole address) and waits until it has loaded.</summary>
    Public Sub Open(ByVal path As String)
        Driver.Navigate().GoToUrl(If(path.StartsWith("http"), path, Site.BaseUrl & path))
    End Sub

    ''' <summary>The element whose id is id or ends in _id (a server control inside its naming containers).</summary>
    Public Function Find(ByVal id As String) As IWebElement
        Return Driver.FindElement(By.CssSelector("[id='" & id & "'],[id$='_" & id & "']"))
    End Function

    Public Sub Type(ByVal id As String, ByVal text As String)
        Dim e = Find(id)
        e.Clear()
        e.SendKeys(text)
    End Sub

    ''' <summary>Clicks the element, then waits for the page that the click loads (a postback or a link).</summary>
    Public Sub ClickAndWait(ByVal element As IWebElement)
        Driver.ExecuteScript("window.__leaving = 1")
        element.Click()
        Dim until = Now.AddMinutes(3)
        Do
            Threading.Thread.Sleep(100)
            Try
                If CBool(Driver.ExecuteScript("return !window.__leaving && document.readyState == 'complete'")) Then Return
            Catch ex As WebDriverException   ' the old page is going
            End Try
        Loop While Now < until
        Throw New TimeoutException("No page loaded after the click on " & Driver.Url)
    End Sub

    Public Function Script(ByVal js As String, ParamArray args As Object()) As Object
        Return Driver.ExecuteScript(js, args)
    End Function

    ''' <summary>The page's text as a user sees it.</summary>
    Public ReadOnly Property Text As String
        Get
            Return Driver.FindElement(By.TagName("body")).Text
        End Get
    End Property

    ''' <summary>Script errors that pages of this tab (and the popups it opened) raised so far.</summary>
    Public ReadOnly Property Errors As String()
        Get
            Return Recorded("errors")
        End Get
    End Property

    ''' <summary>Texts of the alerts, confirms and prompts shown so far.</summary>
    Public ReadOnly Property Dialogs As String()
        Get
            Return Recorded("dialogs")
        End Get
    End Property

    Private Function Recorded(ByVal field As String) As String()
        Dim list = CType(Driver.ExecuteScript("var o = JSON.parse(sessionStorage.getItem('__test') || '{}'); return o['" & field & "'] || []"), IEnumerable)
        Return list.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
    End Function

    ''' <summary>Goes to the newest window (a popup the page opened), or back to the first with first = True.</summary>
    Public Sub SwitchWindow(Optional ByVal first As Boolean = False)
        Dim windows = Driver.WindowHandles
        Driver.SwitchTo().Window(If(first, windows(0), windows(windows.Count - 1)))
        If first Then Return
        Dim until = Now.AddMinutes(1)   ' a popup starts as about:blank
        While Not CBool(Driver.ExecuteScript("return location.href != 'about:blank' && document.readyState == 'complete'")) AndAlso Now < until
            Threading.Thread.Sleep(100)
        End While
        Driver.ExecuteScript(Recorder) : Record()
    End Sub

    ' The recorder on every page that this window loads from now on.
    Private Sub Record()
        Driver.ExecuteCdpCommand("Page.addScriptToEvaluateOnNewDocument", New Dictionary(Of String, Object) From {{"source", Recorder}})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Driver.Quit()
    End Sub
End Class
