''' <summary>
''' Holds a token string and its expiration date, both kept as text.
''' </summary>
Public Class cToken

    Public token As String
    Public expirationDate As String

End Class
