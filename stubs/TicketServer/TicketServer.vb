' Stand-in for the ticket server (SCORE) that the add-in posts to: a small working replacement on HttpListener,
' written from the add-in's requests. Start: TicketServer.exe PREFIX USER:PASSWORD...
' Tokens are random and expire; tickets and processes are kept in memory and printed as they arrive.
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports System.Web.Script.Serialization

''' <summary>A file or inline image of a received record; content is Base64 text.</summary>
Public Class ReceivedPart
    Public name As String
    Public cid As String
    Public mimeType As String
    Public content As String
End Class

''' <summary>A received ticket (customer) or process (address).</summary>
Public Class ReceivedRecord
    Public Kind As String
    Public Number As Integer
    Public token As String
    Public customer As String
    Public address As String
    Public contactPerson As String
    Public comment As String
    Public subject As String
    Public attachments As List(Of ReceivedPart)
    Public embeddedImages As List(Of ReceivedPart)
End Class

Public Class TicketServer
    Public Const TokenDays As Integer = 30
    Public ReadOnly Records As New List(Of ReceivedRecord)
    Private ReadOnly prefix As String
    Private ReadOnly passwords As New Dictionary(Of String, String)
    Private ReadOnly tokens As New Dictionary(Of String, Date)
    Private ReadOnly listener As New HttpListener()
    Private ReadOnly serializer As New JavaScriptSerializer() With {.MaxJsonLength = Integer.MaxValue}

    ''' <param name="users">Each as name:password.</param>
    Public Sub New(ByVal prefix As String, ByVal users As IEnumerable(Of String))
        Me.prefix = prefix
        For Each user As String In users
            Dim split As Integer = user.IndexOf(":"c)
            passwords(user.Substring(0, split)) = user.Substring(split + 1)
        Next
        listener.Prefixes.Add(prefix)
    End Sub

    Public Sub Start()
        listener.Start()
        Dim worker As New Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub Serve()
        While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is ObjectDisposedException
                Return
            End Try
            Try
                Handle(context)
            Catch ex As Exception
                Console.Error.WriteLine(ex)
                Answer(context, 400, Nothing)
            End Try
        End While
    End Sub

    Private Sub Handle(ByVal context As HttpListenerContext)
        Dim body As String
        Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
            body = reader.ReadToEnd()
        End Using
        Select Case context.Request.Url.AbsolutePath.TrimStart("/"c)
            Case "users/get_token.json"
                Dim login As Dictionary(Of String, Object) = serializer.Deserialize(Of Dictionary(Of String, Object))(body)
                Dim user As String = CStr(login("username")), password As String = CStr(login("password"))
                If user Is Nothing OrElse Not passwords.ContainsKey(user) OrElse passwords(user) <> password Then
                    Answer(context, 401, Nothing)
                    Return
                End If
                Dim token As String = NewToken()
                Dim expiry As Date = Date.Today.AddDays(TokenDays)
                SyncLock tokens
                    tokens(token) = expiry
                End SyncLock
                Answer(context, 200, New Dictionary(Of String, Object) From {
                    {"token", token}, {"expirationDate", expiry.ToString("yyyy-MM-dd")}})
            Case "tickets/add.json", "processes/add.json"
                Dim record As ReceivedRecord = serializer.Deserialize(Of ReceivedRecord)(body)
                If Not IsValid(record.token) Then
                    Answer(context, 401, Nothing)
                    Return
                End If
                record.Kind = If(context.Request.Url.AbsolutePath.Contains("tickets"), "Ticket", "Vorgang")
                SyncLock Records
                    Records.Add(record)
                    record.Number = Records.Count
                End SyncLock
                Print(record)
                Answer(context, 200, New Dictionary(Of String, Object) From {
                    {"URL", prefix & If(record.Kind = "Ticket", "tickets/", "processes/") & record.Number}})
            Case Else
                Answer(context, 404, Nothing)
        End Select
    End Sub

    Private Function IsValid(ByVal token As String) As Boolean
        SyncLock tokens
            Return token IsNot Nothing AndAlso tokens.ContainsKey(token) AndAlso tokens(token) >= Date.Today
        End SyncLock
    End Function

    Private Shared Function NewToken() As String
        Dim bytes(15) As Byte
        Using random As RandomNumberGenerator = RandomNumberGenerator.Create()
            random.GetBytes(bytes)
        End Using
        Return String.Concat(bytes.Select(Function(b) b.ToString("x2")))
    End Function

    Private Sub Answer(ByVal context As HttpListenerContext, ByVal status As Integer, ByVal json As Object)
        context.Response.StatusCode = status
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(If(json Is Nothing, "", serializer.Serialize(json)))
        context.Response.ContentType = "application/json"
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    Private Shared Sub Print(ByVal record As ReceivedRecord)
        Dim text As New StringBuilder()
        text.AppendLine($"== {record.Kind} {record.Number}: {record.subject}")
        text.AppendLine(If(record.Kind = "Ticket", "Kunde: " & record.customer, "Adresse: " & record.address))
        text.AppendLine("Kontakt: " & record.contactPerson)
        text.AppendLine("Kommentar:" & Environment.NewLine & record.comment)
        For Each part As ReceivedPart In If(record.attachments, New List(Of ReceivedPart))
            text.AppendLine($"Anhang: {part.name} ({part.mimeType}, {Convert.FromBase64String(part.content).Length} Bytes)")
        Next
        For Each part As ReceivedPart In If(record.embeddedImages, New List(Of ReceivedPart))
            text.AppendLine($"Bild: {part.cid} ({part.mimeType}, {Convert.FromBase64String(part.content).Length} Bytes)")
        Next
        Console.Write(text.ToString())
    End Sub
End Class

Public Module TicketServerProgram
    Public Sub Main(ByVal args As String())
        Console.OutputEncoding = New UTF8Encoding(False)
        Dim server As New TicketServer(args(0), args.Skip(1))
        server.Start()
        Console.WriteLine("Ticket-Server hört auf " & args(0))
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
