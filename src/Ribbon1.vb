Imports Microsoft.Office.Core
Imports System.Drawing
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Xml
Imports System.Web.Script.Serialization
Imports System.Net
Imports System.Text
Imports System.Collections.Generic
Imports System.Dynamic
Imports System.Security.Cryptography
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.InteropServices

''' <summary>
''' ComVisible so Office can reach the IRibbonExtensibility implementation and the public callback
''' methods of this class through COM.
''' </summary>
<ComVisible(True)>
Public Class Ribbon1
    Implements Microsoft.Office.Core.IRibbonExtensibility

    Private ribbon As Microsoft.Office.Core.IRibbonUI

    'Ribbon1 laden
    Public Function GetCustomUI(ByVal ribbonID As String) As String Implements Microsoft.Office.Core.IRibbonExtensibility.GetCustomUI
        ' The ribbonID is ignored: every request gets the same embedded XML, or Nothing if no
        ' resource name matches.
        Return GetResourceText("ValviBex.Ribbon1.xml")
    End Function

    'Funktion zum Ausführen des SCORE Tickets (forwarding)
    Public Sub AddTicketAction(ByVal control As IRibbonControl)
        AddActions("Ticket")
    End Sub

    ''' <summary>
    ''' Art selects the endpoint in sendMailToSCORE, and the shown callers pass only "Ticket" or
    ''' "Process". The steps run in this order: read the cached settings from the user's registry
    ''' key, drop an expired token, ask for the URL if it is missing, log in if no token is left,
    ''' then send the selected mails.
    ''' </summary>
    Sub AddActions(ByVal Art As String)
        Dim url As String = ""
        Dim token As String = ""
        Dim ablaufdatum As DateTime
        Dim senden As String = ""
        Dim ssl As Boolean
        Dim eigenschaft_SSL As String
        'Get Regeditir Settings
        Try
            url = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("URL").ToString()
            token = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("Token").ToString()
            ablaufdatum = CDate(Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("Ablaufdatum").ToString())
            eigenschaft_SSL = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("SSL").ToString()
            ' Case-insensitive: "true" in any casing enables SSL, and any other text leaves it
            ' False.
            If eigenschaft_SSL.ToUpper = "TRUE" Then
                ssl = True
            Else
                ssl = False
            End If

        Catch
            token = ""
        End Try
        'check token expired
        If ablaufdatum < Today Then
            MsgBox("Der Token ist abgelaufen, bitte neu anmelden.")
            token = ""
        End If
        'get url if settings are missing
        If url = "" Then
            ' The dialog is modal; the URL is read back from the registry after it closes, so the
            ' value must exist by then or the read throws.
            Dim settings As New Einstellungen
            settings.ShowDialog()
            settings.Dispose()
            url = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("URL").ToString()
        End If
        'check token
        If token = "" Or token Is Nothing Then
            'login needed
            Dim myLogin As Login = New Login
            ' The credentials are taken from Login's user and passwort members after the dialog
            ' has been closed and disposed.
            myLogin.ShowDialog()
            myLogin.Dispose()
            Dim newLogin As New cAPI
            newLogin.password = Login.passwort
            newLogin.username = Login.user
            'send login request, Callback is Token JSON and Ablaufdatum
            senden = sendWebRequest(url + "users/get_token.json", newLogin, ssl)
            If Not senden = "ERROR" Then
                Dim ser As New System.Web.Script.Serialization.JavaScriptSerializer()
                Dim loginresponse As cToken = ser.Deserialize(Of cToken)(senden)
                'get token and save in registry
                token = loginresponse.token
                ' Token and expiry are cached only when a non-empty token came back; the mails are
                ' sent either way, with whatever token was returned.
                If Not token = "" Then
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "Token", token)
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "Ablaufdatum", loginresponse.expirationDate)
                End If
                'starte die Funktion die Mail zu versenden
                sendMailToSCORE(token, url, ssl, Art)
            Else
                MsgBox("Fehlerhafte eingabe - Login muss erneut erfolgen.")
            End If

        Else
            'starte die Funktion die Mail zu versenden
            sendMailToSCORE(token, url, ssl, Art)
        End If

    End Sub

    Sub AddProcessAction(ByVal control As IRibbonControl)
        AddActions("Process")
    End Sub


    ''' <summary>
    ''' Runs once per selected item in the active explorer, posting each one as a ticket or a
    ''' process and opening the returned link. A selected item that is not a MailItem makes the
    ''' conversion throw, which ends the loop and is reported by the Catch below; items handled
    ''' earlier have already been sent.
    ''' </summary>
    Private Sub sendMailToSCORE(ByVal token As String, ByVal url As String, ByVal ssl As Boolean, ByVal Art As String)
        Dim senden As String
        Try


            Dim app As Outlook.Application = Globals.ThisAddIn.Application
            Dim exp As Outlook.Explorer = app.ActiveExplorer
            For Each ausgewaehlteMail In exp.Selection
                Dim objMail As Outlook.MailItem = ausgewaehlteMail
                'Create the new ticket and serialize the values in Json
                senden = ""
                If Art = "Ticket" Then
                    Dim ticket As cAddTicket = TicketController.TicketAdd(objMail, token)
                    'send the request in SCORE online
                    senden = sendWebRequest(url + "tickets/add.json", ticket, ssl)
                ElseIf Art = "Process" Then
                    Dim newProcess As cAddProcess = ProcessController.ProcessAdd(objMail, token)
                    senden = sendWebRequest(url + "processes/add.json", newProcess, ssl)

                End If
                'redirect in the web browser
                If Not senden = "ERROR" Then
                    ' The response is deserialized into cURL, and its URL is passed to
                    ' Process.Start, which opens it with the system's default handler for that
                    ' link.
                    Dim ser As New System.Web.Script.Serialization.JavaScriptSerializer()
                    Dim createdTicket As cURL = ser.Deserialize(Of cURL)(senden)
                    'Starte Ticket Link
                    Dim ticketURL As String = createdTicket.URL
                    System.Diagnostics.Process.Start(ticketURL)
                Else
                    MsgBox("Fehlerhafte Eingabe")
                End If
            Next

        Catch ex As Exception
            ' This also receives exceptions thrown while the request body is written, because
            ' sendWebRequest does not turn those into "ERROR".
            MsgBox(ex.Message)
            MsgBox("Die Einstellungen konnten nicht geladen werden oder die URL ist fehlerhaft.")
        End Try
    End Sub

    ''' <summary>
    ''' Serializes jsonObjekt to JSON, POSTs it to url and returns the response body as a String. It
    ''' returns the text "ERROR" when GetResponse raises a WebException, and callers compare against
    ''' that exact text.
    ''' </summary>
    Public Shared Function sendWebRequest(ByVal url As String, jsonObjekt As Object, ByVal ssl As Boolean) As Object

        Dim ser As New System.Web.Script.Serialization.JavaScriptSerializer()
        Dim jsonString As String
        'Create Webrequest
        Dim http As HttpWebRequest = WebRequest.Create(url)

        ' Both ServicePointManager settings are process-wide: every later request in the add-in
        ' uses TLS 1.2, and once SSL has been on, every later request also uses this validation
        ' callback.
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        If ssl = True Then
            System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf AcceptCert)
        End If

        'Serialize the objekt to jsonString
        ser.MaxJsonLength = Int32.MaxValue
        jsonString = ser.Serialize(jsonObjekt)
        'Set Properties of the Webrequest
        http.Method = "POST"
        http.KeepAlive = False
        Dim requestBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(jsonString)
        http.ContentType = "application/json"
        http.ContentLength = requestBytes.Length
        'for slow networks
        http.ReadWriteTimeout = requestBytes.Length + 1000 * 10
        ' ContentLength must be set before the request stream is opened. The body is written
        ' outside the Try, so failures here reach the caller as exceptions rather than as "ERROR".
        Dim rStream As Stream = http.GetRequestStream()
        rStream.Write(requestBytes, 0, requestBytes.Length)
        rStream.Close()
        Try
            If ssl = True Then
                ' The certificate the server presented for the configured base URL is attached as
                ' a client certificate; GetSSLCertificate makes its own extra request to obtain
                ' it.
                Dim SSLCert As X509Certificate = GetSSLCertificate(url)
                http.ClientCertificates.Add(SSLCert)
            End If

            'for slow networks
            http.Timeout = 1000000000
            'Wait and read Response
            Dim myHttpWebResponse As WebResponse = http.GetResponse()
            Console.WriteLine(DirectCast(myHttpWebResponse, HttpWebResponse).StatusDescription)
            ' Next we need to get access to the stream that has been sent back to us by the
            ' server after the form data has been sent.

            rStream = myHttpWebResponse.GetResponseStream()

            Dim tmpStreamReader As StreamReader = New StreamReader(rStream)
            Dim responseAsString = tmpStreamReader.ReadToEnd()
            ' dump response to console ..
            Console.WriteLine(responseAsString)
            ' close out the streams ...
            tmpStreamReader.Close()
            rStream.Close()
            myHttpWebResponse.Close()
            'Return Json String
            Return responseAsString
        Catch ex As WebException
            MsgBox(ex.Message)

            ' A 401 is detected from the exception text. Clearing Ablaufdatum makes the next
            ' AddActions fail to parse the date and fall through to a fresh login.
            If ex.Message.Contains("401") Then
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "Ablaufdatum", "")
            End If
            'Login failure - delete datas in Registry
            rStream.Close()
            Return "ERROR"

        End Try

    End Function


    ''' <summary>
    ''' Ignores its url argument and reads the base URL from the registry instead. A unique
    ''' connection group forces a fresh connection; that connection's certificate stays on the
    ''' ServicePoint after the group is closed and is then returned.
    ''' </summary>
    Public Shared Function GetSSLCertificate(ByVal url As String) As X509Certificate


        Dim servicePoint As ServicePoint
        Dim connectionGroupName As String
        Dim oRequest As HttpWebRequest

        url = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("URL").ToString()
        Dim uri As New Uri(url)

        servicePoint = ServicePointManager.FindServicePoint(uri)
        connectionGroupName = Guid.NewGuid().ToString()
        oRequest = DirectCast(WebRequest.Create(uri), HttpWebRequest)
        oRequest.ConnectionGroupName = connectionGroupName

        Dim oResponse As WebResponse
        ' GetResponse sits outside the Try, so a failing request throws to the caller without
        ' reaching the Finally.
        oResponse = oRequest.GetResponse()

        Try
            servicePoint.CloseConnectionGroup(connectionGroupName)

            Return servicePoint.Certificate

        Finally
            If oResponse IsNot Nothing Then oResponse.Dispose()
        End Try

    End Function

    Public Shared Function AcceptCert(sender As Object, cert As System.Security.Cryptography.X509Certificates.X509Certificate, chain As System.Security.Cryptography.X509Certificates.X509Chain, errors As System.Net.Security.SslPolicyErrors) As Boolean
        ' Accepts a certificate only when there are no policy errors, the same outcome as default
        ' validation.
        Return errors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Deserializes the same JSON twice; only the DeserializeObject result is returned, and that
    ''' conversion succeeds only when the JSON root is an object.
    ''' </summary>
    Public Function getToken(ByVal json As String) As Dictionary(Of String, Object)
        'JavaScript Serializer for deserialize
        'Basic Solution
        Dim ser As New System.Web.Script.Serialization.JavaScriptSerializer()
        Dim values As Dictionary(Of String, Object) = ser.Deserialize(Of Dictionary(Of String, Object))(json)

        'Advanced Solution (Object Convert)
        Dim values2 As Dictionary(Of String, Object) = ser.DeserializeObject(json)
        Return values2
    End Function

    Public Function GetImageQuametec(ByVal control As Microsoft.Office.Core.IRibbonControl) As Image
        Return My.Resources.favicon.ToBitmap
    End Function

    Public Function GetImageTicket(ByVal control As Microsoft.Office.Core.IRibbonControl) As Image
        Return My.Resources.ap_icon_tag_blue_add
    End Function

    Public Function GetImageProcess(ByVal control As Microsoft.Office.Core.IRibbonControl) As Image
        Return My.Resources.ap_icon_database_add
    End Function

    Public Sub showSettings(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Dim formular As New Einstellungen
        formular.Show()
    End Sub

    ''' <summary>
    ''' A missing registry key or value throws; "true" in any casing gives True, and every other
    ''' text gives False.
    ''' </summary>
    Public Function IsModVertriebActiv(ByVal control As Microsoft.Office.Core.IRibbonControl) As Boolean
        Dim eigenschaft_ModVertrieb As String
        Dim ModVertrieb As Boolean = False
        eigenschaft_ModVertrieb = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("ModVertrieb").ToString()
        If eigenschaft_ModVertrieb.ToUpper = "TRUE" Then
            ModVertrieb = True
        Else
            ModVertrieb = False
        End If
        Return ModVertrieb
    End Function

    Public Sub Ribbon_Load(ByVal ribbonUI As Microsoft.Office.Core.IRibbonUI)
        ' Keeps the ribbon interface handed over when the ribbon loads.
        Me.ribbon = ribbonUI
    End Sub

#Region "Hilfsfunktionen"

    ''' <summary>
    ''' Looks up the manifest resource by case-insensitive ordinal match, reads the first match as
    ''' text, and returns Nothing when no name matches.
    ''' </summary>
    Private Shared Function GetResourceText(ByVal resourceName As String) As String
        Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim resourceNames() As String = asm.GetManifestResourceNames()
        For i As Integer = 0 To resourceNames.Length - 1
            If String.Compare(resourceName, resourceNames(i), StringComparison.OrdinalIgnoreCase) = 0 Then
                Using resourceReader As IO.StreamReader = New IO.StreamReader(asm.GetManifestResourceStream(resourceNames(i)))
                    If resourceReader IsNot Nothing Then
                        Return resourceReader.ReadToEnd()
                    End If
                End Using
            End If
        Next
        Return Nothing
    End Function
#End Region

End Class
