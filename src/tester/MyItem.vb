' Pairs display text with a value; ToString returns the text, so list controls show it.
Namespace Tester
Public Class MyItem
    Public text As String
    Public value As String
    Sub New(ByVal text As String,
                ByVal value As String)
        Me.text = text
        Me.value = value
    End Sub
    Public Overrides Function ToString() As String
        Return text
    End Function
End Class
End Namespace
