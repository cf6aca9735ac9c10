Imports System.Net
Imports System.Net.Sockets
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

' Module1's own Sub main against the SQL Server stand-in (stubs/sqlserver/server.py).
' The export writes k:\edoka\jsonoutput.text below the working folder; under MONO_IOMAP=all
' that is k:/edoka/jsonoutput.text, so the test makes that folder and looks for the file.
Public Class ExportTests
    ' Module1 and My.Settings are Friend: reach them through the exe's entry point (Sub main).
    Private Shared ReadOnly App As Reflection.Assembly = GetType(Tester.clsParams).Assembly

    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    ''' <summary>
    ''' Makes folder/k:/edoka so the relative k:\edoka path has a folder to land in, then points the
    ''' settings' connection string at the stub's port. It runs Sub main with the working folder set
    ''' to folder, and returns every *jsonoutput.text found anywhere below folder.
    ''' </summary>
    Private Shared Function Export(port As Integer, folder As String) As String()
        Directory.CreateDirectory(Path.Combine(folder, "k:", "edoka"))
        ' My.MySettings is Friend, so its Default instance is reached by reflection.
        Dim settings = CType(App.GetType("My.MySettings").GetProperty("Default").GetValue(Nothing), System.Configuration.ApplicationSettingsBase)
        settings("Connectionstring_EDOKA") =
            "data source=127.0.0.1," & port & ";initial catalog=edoka_dms;user id=sa;password=edoka;connect timeout=3"
        Dim before = Environment.CurrentDirectory
        Environment.CurrentDirectory = folder
        Try
            App.EntryPoint.Invoke(Nothing, Nothing)
        Finally
            Environment.CurrentDirectory = before
        End Try
        Return Directory.GetFiles(folder, "*jsonoutput.text", SearchOption.AllDirectories)
    End Function

    Private Shared Function NewFolder() As String
        Return Path.Combine(Path.GetTempPath(), "export-" & Path.GetRandomFileName())
    End Function

    <Fact>
    Public Sub ExportAppendsTheProcedureResultAsIndentedJson()
        Dim port = FreePort()
        Dim server = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/sqlserver/server.py"))
        Dim info As New ProcessStartInfo("python3", """" & server & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim stub = Process.Start(info)
        Dim folder = NewFolder()
        Try
            ' Blocks until the stub prints its first line, so the export never connects before the
            ' server listens.
            Assert.Contains("listening", stub.StandardOutput.ReadLine())
            ' The first run's result is ignored. The file read after the second run must hold both
            ' runs' output, which shows the export appends.
            Export(port, folder)
            Dim files = Export(port, folder)

            Dim text = File.ReadAllText(Assert.Single(files))
            Assert.StartsWith("{" & Environment.NewLine & "  ""Table"": [" & Environment.NewLine & "    {", text)
            ' SupportMultipleContent lets the reader read JSON objects written back to back; each
            ' JObject.Load takes one of them.
            Dim reader As New JsonTextReader(New StringReader(text)) With {.SupportMultipleContent = True}
            Dim documents As New List(Of JObject)
            While reader.Read()
                documents.Add(JObject.Load(reader))
            End While
            Assert.Equal(2, documents.Count)
            For Each document In documents
                Assert.Equal({"D0001", "D0002", "D0003"}, document("Table").Select(Function(r) CStr(r("dokumentid"))))
                Assert.Equal("Vertrag", CStr(document("Table")(0)("Dokumenttyp")))
                Assert.Equal("100234", CStr(document("Table")(0)("personnummer")))
                Assert.Equal({4, 2, 1, 3, 2024}, document("Table1").Select(Function(r) CInt(r("fieldvalue"))))
            Next
        Finally
            ' The stub is killed and awaited before the folder is deleted.
            stub.Kill()
            stub.WaitForExit()
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub UnreachableServerWritesNoFile()
        Dim folder = NewFolder()
        Try
            ' Nothing listens on a freshly freed port, so the connection fails within the 3-second
            ' connect timeout. Export has already made the folder, so the Delete in Finally still
            ' finds it.
            Assert.Empty(Export(FreePort(), folder))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub
End Class
