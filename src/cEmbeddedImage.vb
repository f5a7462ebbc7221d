''' <summary>
''' An inline image keyed by its "cid:"-prefixed content ID, with MIME type and Base64 content.
''' </summary>
Public Class cEmbeddedImage

    Public cid As String
    Public mimeType As String
    Public content As String

End Class
