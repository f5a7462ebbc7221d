' Loads, edits and stores the add-in's connection settings under the current user's SOFTWARE\SCORE
' registry key. On open, the form fills its text boxes and check boxes from that key. Saving
' writes the URL, e-mail and flag values back and closes the form. The check button logs in and
' requests a token, then stores the token and its expiry date. The delete button blanks both.
Imports System.Web.Script.Serialization
Imports Microsoft.Win32

Public Class Einstellungen
    Private Sub Einstellungen_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Each read chains OpenSubKey and GetValue; if the key or a value is missing, ToString
            ' on Nothing throws. Loading then stops at that point, so fields after the first
            ' missing value keep their designer defaults.
            Dim URL As String = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("URL").ToString()
            tfURL.Text = URL
            Dim token As String = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("Token").ToString()
            tfToken.Text = token
            Dim ablaufdatum As String = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("Ablaufdatum").ToString()
            tfDate.Text = ablaufdatum
            Dim mail As String = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("EMail").ToString()
            tbMail.Text = mail
            Dim ssl As String = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("SSL").ToString()
            ' Flags are stored as Boolean.ToString text ("True"/"False"). Comparing upper case
            ' accepts any casing, and any other text, such as an empty value, leaves the box
            ' unchecked.
            If ssl.ToUpper = "TRUE" Then
                cbSSL.Checked = True
            Else
                cbSSL.Checked = False
            End If
            Dim vertrieb As String = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("ModVertrieb").ToString()
            If vertrieb.ToUpper = "TRUE" Then
                cbModVertrieb.Checked = True
            Else
                cbModVertrieb.Checked = False
            End If
            Dim vorgangsmailadresse As String = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("EMVorgang").ToString()
            If vorgangsmailadresse.ToUpper = "TRUE" Then
                cbVorgangsMailadresse.Checked = True
            Else
                cbVorgangsMailadresse.Checked = False
            End If
            Dim ticketmailadresse As String = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("EMTicket").ToString()
            If ticketmailadresse.ToUpper = "TRUE" Then
                cbTicketMailadresse.Checked = True
            Else
                cbTicketMailadresse.Checked = False
            End If
            Dim anfuegen As String = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("EMAnfuegen").ToString()
            If anfuegen.ToUpper = "TRUE" Then
                cbMailAnfuegen.Checked = True
            Else
                cbMailAnfuegen.Checked = False
            End If
            Dim headerTicket As String = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("EMHeaderTicket").ToString()
            If headerTicket.ToUpper = "TRUE" Then
                cbHeaderTickets.Checked = True
            Else
                cbHeaderTickets.Checked = False
            End If
            Dim headerVorgang As String = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("EMHeaderVorgang").ToString()
            If headerVorgang.ToUpper = "TRUE" Then
                cbHeaderVorgang.Checked = True
            Else
                cbHeaderVorgang.Checked = False
            End If
        Catch ex As Exception
            ' Both branches are empty, so any exception, including the missing-value case, ends
            ' loading without a message.
            If Not ex.Message = "Der Objektverweis wurde nicht auf eine Objektinstanz festgelegt." Then

            End If
        End Try
    End Sub

    ''' <summary>
    ''' Token and Ablaufdatum are not written here; only the check and delete buttons change them.
    ''' SetValue creates the SCORE key when it is absent.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "URL", tfURL.Text)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "SSL", cbSSL.Checked.ToString)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "ModVertrieb", cbModVertrieb.Checked.ToString)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "EMail", tbMail.Text)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "EMTicket", cbTicketMailadresse.Checked.ToString)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "EMVorgang", cbVorgangsMailadresse.Checked.ToString)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "EMAnfuegen", cbMailAnfuegen.Checked.ToString)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "EMHeaderTicket", cbHeaderTickets.Checked.ToString)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "EMHeaderVorgang", cbHeaderVorgang.Checked.ToString)

            ' The form closes only after every write has succeeded; on an exception the message is
            ' shown and the form stays open with its edits.
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub btnPruefen_Click(sender As Object, e As EventArgs) Handles btnPruefen.Click
        ' The URL is stored before the trailing slash below is added, so the registry copy keeps
        ' the typed form until Save runs.
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "URL", tfURL.Text)
        Dim loginForm As New Login()
        loginForm.ShowDialog()
        loginForm.Dispose()
        Dim API As New cAPI()
        ' The credentials are read from the Login class itself, not from the disposed loginForm
        ' instance.
        API.password = Login.passwort
        API.username = Login.user
        If Not tfURL.Text.EndsWith("/") Then
            tfURL.Text += "/"
        End If
        Dim result = Ribbon1.sendWebRequest(tfURL.Text + "users/get_token.json", API, cbSSL.Checked)
        ' The literal "ERROR" marks a failed request; any other response text goes on to the JSON
        ' parse.
        If result <> "ERROR" Then
            MsgBox("Verbindung erfolgreich.")
            Dim javaScriptSerializer As New Web.Script.Serialization.JavaScriptSerializer()
            Dim data As cToken = javaScriptSerializer.Deserialize(Of cToken)(result)
            ' An empty token in the response leaves the fields and the stored values unchanged,
            ' even though success was already reported.
            If data.token <> "" Then
                tfDate.Text = data.expirationDate
                tfToken.Text = data.token
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "Token", tfToken.Text)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "Ablaufdatum", tfDate.Text)
            End If
        End If
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' The values are overwritten with empty strings rather than removed, so a later Load still
        ' finds them and shows blank fields.
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "Token", "")
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SCORE", "Ablaufdatum", "")
        tfDate.Text = ""
        tfToken.Text = ""
    End Sub
End Class
