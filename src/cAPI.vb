''' <summary>
''' Holds a username and password pair as two public string fields.
''' </summary>
Public Class cAPI
    Public username As String
    Public password As String

End Class
