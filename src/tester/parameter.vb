' Name-value pair; the value is an Integer, not a string.
Namespace Tester
Public Class parameter
    Public Property fieldname As String
    Public Property fieldvalue As Integer
End Class
End Namespace
