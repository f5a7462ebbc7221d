''' <summary>
''' Ticket request data shaped like cAddProcess, with a customer field in place of address.
''' </summary>
Public Class cAddTicket
    Public token As String
    Public customer As String
    Public contactPerson As String
    Public comment As String
    Public subject As String
    Public embeddedImages As List(Of cEmbeddedImage)
    Public attachments As List(Of cAttachment)
End Class
