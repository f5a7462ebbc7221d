''' <summary>
''' Holds a single URL as one public string field.
''' </summary>
Public Class cURL

    Public URL As String

End Class
