Imports System.IO
Imports System.Net
Namespace HTTP
''' <summary>
''' Sends one request with the framework's HttpWebRequest; Form1 reads the reply's text from HTML.
''' </summary>
Public Class Request
	Public Function Send(method As String, url As String, data As String) As Response
		Dim reply As WebResponse
		Try
			Dim req = CType(WebRequest.Create(url), HttpWebRequest)
			req.Method = method
			If Not String.IsNullOrEmpty(data) Then
				Dim body = System.Text.Encoding.UTF8.GetBytes(data)
				req.ContentType = "application/json"
				req.ContentLength = body.Length
				Using stream = req.GetRequestStream()
					stream.Write(body, 0, body.Length)
				End Using
			End If
			reply = req.GetResponse()
		Catch ex As WebException When ex.Response IsNot Nothing
			' An error status still carries the server's text.
			reply = ex.Response
		Catch ex As Exception
			' No reply at all (server not up yet, bad URL, a body on GET): Form1 has no Try around
			' Send and is disabled while it runs, so the message becomes the page.
			Return New Response With {.HTML = ex.Message}
		End Try
		Using reader As New StreamReader(reply.GetResponseStream())
			Return New Response With {.HTML = reader.ReadToEnd()}
		End Using
	End Function
End Class

Public Class Response
	Public Property HTML As String
End Class
End Namespace
