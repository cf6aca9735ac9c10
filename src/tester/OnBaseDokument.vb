' Plain data holder for a document record: string fields plus a list of parameter name-value
' entries.
Namespace Tester
Public Class OnBaseDokument
    Public Property Dokumenttyp As String
    Public Property DokumentDatei As String
    Public Property Dokumentdateu As String
    Public Property dateoty As String
    Public Property bpnummer As String
    Public Property personnummer As String
    Public Property parameters As List(Of parameter)
End Class
End Namespace
