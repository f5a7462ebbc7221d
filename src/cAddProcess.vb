''' <summary>
''' Request data for adding a process; ProcessController.ProcessAdd fills every field from a mail.
''' </summary>
Public Class cAddProcess

    Public token As String
    Public address As String
    Public contactPerson As String
    Public comment As String
    Public subject As String
    Public embeddedImages As List(Of cEmbeddedImage)
    Public attachments As List(Of cAttachment)

End Class
