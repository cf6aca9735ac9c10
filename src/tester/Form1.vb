' Sends the chosen method, URL and body through HTTP.Request and shows the response as indented
' JSON in a browser control. URLs are kept most-recent-first and saved to url.ini beside the
' executable after each send. Start Server runs run.bat and keeps that process in Server, so Kill
' Server ends only that batch and its direct children. The load step and a timer show Online
' whenever any node process exists.
Imports System.IO
Namespace Tester
Public Class Form1
	Public UrlList As New List(Of String)
	' The run.bat that Start Server started; Kill Server ends only it and what it started.
	Private Server As Process

	''' <summary>
	''' Joins the items with line breaks but no trailing one, so File.ReadAllLines in Form1_Load
	''' reads back exactly the same items.
	''' </summary>
	Public Sub UrlList_Save()
		Dim text As New System.Text.StringBuilder
		For Each item As String In url_tb.Items
			If text.Length > 0 Then
				text.AppendLine()
			End If
			text.Append(item)
		Next
		File.WriteAllText(GetAssemblyPath("url.ini"), text.ToString())
	End Sub

	Public Shared Function GetAssemblyPath(path As String) As String
		Dim source = System.Reflection.Assembly.GetExecutingAssembly().CodeBase
		source = New Uri(source).LocalPath.Replace("\"c, "/"c)

		Dim slt = source.Split("/"c)
		Dim rlt = ""
		For a = 0 To slt.Length - 2
			rlt &= slt(a) & "\"
		Next

		Return rlt & path
	End Function

	Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Without run.bat next to the executable, the server buttons and the status timer are
		' turned off and the status text is blanked.
		If (Not File.Exists(GetAssemblyPath("run.bat"))) Then
			Button2.Enabled = False
			Button3.Enabled = False
			Timer1.Stop()
			lb1.Text = ""
		End If

		If File.Exists(GetAssemblyPath("url.ini")) Then
			url_tb.Items.Clear()
			For Each item In File.ReadAllLines(GetAssemblyPath("url.ini"))
				url_tb.Items.Add(item)
			Next
		Else
			' With no url.ini yet, the designer's items are written out to create it.
			UrlList_Save()
		End If

		' Assumes both lists hold at least one item at this point.
		url_tb.SelectedIndex = 0
		method_cb.SelectedIndex = 0

		For Each pr As System.Diagnostics.Process In System.Diagnostics.Process.GetProcesses()
			If pr.ProcessName = "node" Then
				lb1.Text = "Online"
			End If
		Next
	End Sub

	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		Me.Enabled = False
		Me.Cursor = Cursors.WaitCursor

		' A localhost URL while the status reads Offline starts the server first.
		If lb1.Text = "Offline" And url_tb.Text.StartsWith("http://localhost") Then
			Button3_Click(sender, e)
		End If


		If url_tb.Items.Contains(url_tb.Text) = False Then
			If url_tb.Text <> "" Then
				url_tb.Items.Insert(0, url_tb.Text)
			End If

		End If

		Dim request = New HTTP.Request()

		Dim response = request.Send(method_cb.Text, url_tb.Text, data_tb.Text)
		Dim text = New System.Text.StringBuilder()
		text.Append("<html><head><meta http-equiv=""X-UA-Compatible"" content=""IE=edge,chrome=1"" /></head>")
		text.Append("<body>")
		' The response is HTML-encoded so it shows as text inside the pre; the script then reads
		' it back as plain text and rewrites it as JSON indented by two spaces.
		text.AppendFormat("<pre id=""myJSON"" class=""prettyprint"">{0}</pre>", System.Net.WebUtility.HtmlEncode(response.HTML))
		text.Append("<script>document.getElementById('myJSON').innerText = JSON.stringify(JSON.parse(document.getElementById('myJSON').innerText), null, 2); </script>")
		text.Append("</body></html>")

		wb1.DocumentText = text.ToString()

		UrlList_Save()

		Me.Cursor = Cursors.Default

		Me.Enabled = True
	End Sub

	Private Sub url_tb_KeyDown(sender As Object, e As KeyEventArgs) Handles url_tb.KeyDown, method_cb.KeyDown, data_tb.KeyDown
		If e.KeyCode = Keys.Enter Then
			Button1_Click(sender, e)
		End If
	End Sub

	Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
		Dim p As New Process
		p.StartInfo.UseShellExecute = False
		p.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
		p.StartInfo.FileName = "run.bat"
		p.Start()
		Server = p
		lb1.Text = "Online"
	End Sub

	''' <summary>
	''' True for the run.bat that Start Server started and for the processes it started (node);
	''' their parent id comes from /proc under Mono on Linux and from WMI on Windows.
	''' </summary>
	Private Function StartedHere(pr As Process) As Boolean
		If Server Is Nothing Then Return False
		If pr.Id = Server.Id Then Return True
		Dim parent As Integer
		If Environment.OSVersion.Platform = PlatformID.Unix Then
			Dim stat = File.ReadAllText("/proc/" & pr.Id & "/stat")
			' A stat line reads "pid (comm) state ppid ..."; cutting after the last ")" leaves "S
			' 1200 ...", whose second field is the parent id.
			parent = CInt(stat.Substring(stat.LastIndexOf(")") + 2).Split(" "c)(1))
		Else
			parent = CInt(New System.Management.ManagementObject("win32_process.handle='" & pr.Id & "'").GetPropertyValue("ParentProcessId"))
		End If
		Return parent = Server.Id
	End Function

	Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
		For Each pr As System.Diagnostics.Process In System.Diagnostics.Process.GetProcesses()
			If pr.ProcessName = "node" AndAlso StartedHere(pr) Then
				pr.Kill()
			End If
			If pr.ProcessName = "cmd" AndAlso StartedHere(pr) Then
				pr.Kill()
			End If
		Next
		lb1.Text = "Offline"
	End Sub

	Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
		Dim nodeRunning = False
		For Each pr As System.Diagnostics.Process In System.Diagnostics.Process.GetProcesses()
			If pr.ProcessName = "node" Then
				nodeRunning = True
			End If
		Next

		If nodeRunning Then
			lb1.Text = "Online"
		Else
			lb1.Text = "Offline"
		End If
	End Sub

	Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
		Dim text As New System.Text.StringBuilder
		Dim _clipTxt As String = My.Computer.Clipboard.GetText
		' Each CR-separated line is trimmed, which also drops the following LF, and is prefixed
		' with a double quote.
		Dim lines As String() = _clipTxt.Split(vbCr(0))
		For Each line In lines
			text.AppendLine("""" & line.Trim)
		Next
		My.Computer.Clipboard.SetText(text.ToString())
	End Sub
End Class
End Namespace
