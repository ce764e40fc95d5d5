''' <summary>
''' One name/value pair of a form-encoded POST body.
''' </summary>
Public Class Parameter
    Public Property Name As String
    Public Property Value As String

    Public Overrides Function ToString() As String
        Return Uri.EscapeDataString(Name) & "=" & Uri.EscapeDataString(If(Value, String.Empty))
    End Function
End Class
