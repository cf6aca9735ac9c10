Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports System.Threading

' Answers every request on a free loopback port with a given status and JSON of what came in.
' The URL is 127.0.0.1, not localhost, so Form1 never starts run.bat for it.
Friend Class Listener : Implements IDisposable
    Public ReadOnly Url As String
    Public Method As String, Body As String, Reply As String
    Private ReadOnly Http As New HttpListener

    Sub New(Optional status As Integer = 200)
        Url = "http://127.0.0.1:" & FreePort() & "/"
        Http.Prefixes.Add(Url)
        Http.Start()
        Dim serve As New Thread(
            Sub()
                Try
                    Do
                        Dim ctx = Http.GetContext()
                        Body = New StreamReader(ctx.Request.InputStream).ReadToEnd()
                        Method = ctx.Request.HttpMethod
                        Reply = "{""method"":""" & Method & """,""path"":""" & ctx.Request.RawUrl & """}"
                        Dim bytes = Text.Encoding.UTF8.GetBytes(Reply)
                        ctx.Response.StatusCode = status
                        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
                        ctx.Response.Close()
                    Loop
                Catch ex As Exception ' stopped
                End Try
            End Sub) With {.IsBackground = True}
        serve.Start()
    End Sub

    Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Http.Close()
    End Sub
End Class

' Mono's WebBrowser has no engine: DocumentText goes to its engine's document element, which is
' missing, so the text is dropped. This proxy, put in as wb1's engine, answers every call and
' keeps what is set as that element's OuterHTML: the page Form1 built.
Friend Class PageRecorder : Inherits RealProxy
    Public Shared Page As String

    Sub New(t As Type)
        MyBase.New(t)
    End Sub

    Shared Sub Attach(wb As WebBrowser)
        Dim host = GetType(WebBrowserBase).GetField("webHost", BindingFlags.NonPublic Or BindingFlags.Instance)
        host.SetValue(wb, New PageRecorder(host.FieldType).GetTransparentProxy())
    End Sub

    Public Overrides Function Invoke(msg As IMessage) As IMessage
        Dim c = CType(msg, IMethodCallMessage)
        Dim t = CType(c.MethodBase, MethodInfo).ReturnType
        If c.MethodName = "set_OuterHTML" Then Page = CStr(c.InArgs(0))
        Dim result As Object = Nothing
        If t.IsInterface Then result = New PageRecorder(t).GetTransparentProxy()
        If t.IsValueType AndAlso t IsNot GetType(Void) Then result = Activator.CreateInstance(t)
        Return New ReturnMessage(result, Nothing, 0, c.LogicalCallContext, c)
    End Function
End Class

' Sending, URL history, the server buttons and Button4 through Form1 as the program joins them
' (needs DISPLAY), and HTTP.Request's branches.
' One class: the form tests share url.ini and run.bat beside Window.exe and must not overlap.
Public Class WindowTests
    ' CodeBase, as Form1 uses: the runner loads a shadow copy of Window.exe.
    Private Shared ReadOnly ExeDir As String = Path.GetDirectoryName(New Uri(GetType(Tester.Form1).Assembly.CodeBase).LocalPath)
    Private Shared ReadOnly Ini As String = Path.Combine(ExeDir, "url.ini")

    Shared Sub New()
        ' Form1_Load reads the name of every process on the machine (the test is in no PID
        ' namespace of its own); under Mono one that ends meanwhile throws, and the unhandled
        ' error would close every form. Only that error is let pass.
        AddHandler Application.ThreadException,
            Sub(o, e)
                If TypeOf e.Exception IsNot InvalidOperationException Then Throw e.Exception
            End Sub
    End Sub

    Private Shared Function Shown() As Tester.Form1
        Shown = New Tester.Form1()
        Shown.Show() ' runs Form1_Load
    End Function

    Private Shared Function Ctl(f As Form, name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    <Fact>
    Public Sub EnterInUrlBoxSendsMethodAndBodyAndPutsTheReplyInThePage()
        Using srv As New Listener, f = Shown()
            PageRecorder.Attach(CType(Ctl(f, "wb1"), WebBrowser))
            Ctl(f, "url_tb").Text = srv.Url & "send"
            Ctl(f, "method_cb").Text = "POST"
            Ctl(f, "data_tb").Text = "{""n"":1}"
            GetType(Tester.Form1).GetMethod("url_tb_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).
                Invoke(f, {Ctl(f, "url_tb"), New KeyEventArgs(Keys.Enter)})

            Assert.Equal({"POST", "{""n"":1}"}, {srv.Method, srv.Body})
            Assert.Contains("<pre id=""myJSON"" class=""prettyprint"">" & WebUtility.HtmlEncode(srv.Reply) & "</pre>", PageRecorder.Page)
            Assert.True(f.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub NewUrlGoesFirstIntoUrlIniAndIsBackAfterRestart()
        File.Delete(Ini)
        Try
            Using srv As New Listener
                Using f = Shown()
                    Assert.True(File.Exists(Ini)) ' first start writes the designer's list
                    Ctl(f, "url_tb").Text = srv.Url & "history"
                    CType(Ctl(f, "Button1"), Button).PerformClick()
                End Using
                Dim lines = File.ReadAllLines(Ini)
                Assert.Equal({srv.Url & "history", "http://localhost:3000"}, {lines(0), lines(1)})
                Assert.Equal(5, lines.Length)
                Using g = Shown()
                    Assert.Equal(srv.Url & "history", Ctl(g, "url_tb").Text)
                End Using
            End Using
        Finally
            File.Delete(Ini)
        End Try
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub ServerButtonsAreOnOnlyWithRunBatBesideTheExe(withRunBat As Boolean)
        Dim runBat = Path.Combine(ExeDir, "run.bat")
        If Not withRunBat Then File.Move(runBat, runBat & ".off")
        Try
            Using f = Shown()
                Assert.Equal({withRunBat, withRunBat}, {Ctl(f, "Button2").Enabled, Ctl(f, "Button3").Enabled})
            End Using
        Finally
            If Not withRunBat Then File.Move(runBat & ".off", runBat)
        End Try
    End Sub

    ' The node of this build's server.js, started by Start Server through run.bat.
    Private Shared Function ServerNodes() As Process()
        Return Process.GetProcessesByName("node").Where(
            Function(p) File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains(Path.Combine(ExeDir, "server.js"))).ToArray()
    End Function

    <Fact>
    Public Sub KillServerEndsOnlyTheServerItStarted()
        Environment.SetEnvironmentVariable("PATH", ExeDir & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Dim other = Process.Start(New ProcessStartInfo("node", "-e ""setTimeout(() => 0, 60000)""") With {.UseShellExecute = False})
        Try
            Using f = Shown()
                CType(Ctl(f, "Button3"), Button).PerformClick()
                For i = 1 To 50 ' its ports may be taken by another server on the machine, and then it ends
                    If ServerNodes().Length > 0 Then Exit For
                    Thread.Sleep(100)
                Next
                CType(Ctl(f, "Button2"), Button).PerformClick()
                For i = 1 To 50
                    If ServerNodes().Length = 0 Then Exit For
                    Thread.Sleep(100)
                Next
                Assert.Empty(ServerNodes())
                Assert.False(other.WaitForExit(500))
            End Using
        Finally
            If Not other.HasExited Then other.Kill()
            For Each p In ServerNodes()
                p.Kill()
            Next
        End Try
    End Sub

    <Fact>
    Public Sub Button4QuotesEachClipboardLine()
        Using f = Shown()
            Clipboard.SetText("a" & vbCrLf & " b ")
            CType(Ctl(f, "Button4"), Button).PerformClick()
            Assert.Equal("""a" & Environment.NewLine & """b" & Environment.NewLine, Clipboard.GetText())
        End Using
    End Sub

    <Fact>
    Public Sub SendGetReturnsTheReplyText()
        Using srv As New Listener
            Dim html = New HTTP.Request().Send("GET", srv.Url & "g?x=1", "").HTML
            Assert.Equal({"GET", "", "{""method"":""GET"",""path"":""/g?x=1""}"}, {srv.Method, srv.Body, html})
        End Using
    End Sub

    <Fact>
    Public Sub SendReturnsTheServerTextForAnErrorStatus()
        Using srv As New Listener(404)
            Dim html = New HTTP.Request().Send("PUT", srv.Url & "e", "[1]").HTML
            Assert.Equal({"PUT", "[1]", srv.Reply}, {srv.Method, srv.Body, html})
        End Using
    End Sub

    <Fact>
    Public Sub SendWithNoServerReturnsTheMessageInsteadOfThrowing()
        Dim html = New HTTP.Request().Send("POST", "http://127.0.0.1:" & Listener.FreePort() & "/", "{}").HTML
        Assert.Contains("refused", html)
    End Sub
End Class
