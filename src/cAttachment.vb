''' <summary>
''' One file attachment: a display name, a MIME type and Base64-encoded content.
''' </summary>
Public Class cAttachment

    Public name As String
    Public mimeType As String
    Public content As String

End Class
