''' <summary>
''' Tests the settings dialog that the ribbon's showSettings opens and returns at once, by setting
''' its controls and clicking its buttons by name. Stored registry values must fill the fields and
''' check boxes, with "TRUE" reading as checked, and Save must write the edited values back and hide
''' the form. The connection check must add a trailing slash to the URL. On a wrong password it must
''' keep the old token and empty the expiry, and on the right one it must store a fresh token and
''' its expiry. Delete must empty both the token and the expiry.
''' </summary>
Public Class SettingsTests

    Private Shared Function OpenSettings() As Einstellungen
        Ribbon.showSettings(Nothing)
        Return System.Windows.Forms.Application.OpenForms.OfType(Of Einstellungen)().Single()
    End Function

    Private Shared Function Box(ByVal form As Form, ByVal name As String) As CheckBox
        Return CType(Dialogs.Find(form, name), CheckBox)
    End Function

    <Fact>
    Public Sub DialogShowsStoredValuesAndSavesChangedOnes()
        StoreLoggedIn("EMTicket", "True", "EMHeaderVorgang", "TRUE")
        Dim form As Einstellungen = OpenSettings()
        Assert.Equal({Url, Stored("Token"), Stored("Ablaufdatum"), "support@firma.example.org"},
                     {"tfURL", "tfToken", "tfDate", "tbMail"}.Select(Function(name) Dialogs.Find(form, name).Text))
        Assert.Equal({False, True, True, False, False, True, False},
                     {"cbSSL", "cbModVertrieb", "cbTicketMailadresse", "cbVorgangsMailadresse", "cbMailAnfuegen",
                      "cbHeaderVorgang", "cbHeaderTickets"}.Select(Function(name) Box(form, name).Checked))
        Dialogs.Find(form, "tbMail").Text = "neu@firma.example.org"
        Box(form, "cbModVertrieb").Checked = False
        Box(form, "cbMailAnfuegen").Checked = True
        Dialogs.Click(form, "btnSave")
        Assert.False(form.Visible)
        Assert.Equal({"neu@firma.example.org", "False", "True", "True", "True"},
                     {"EMail", "ModVertrieb", "EMAnfuegen", "EMTicket", "EMHeaderVorgang"}.Select(AddressOf Stored))
        Assert.False(Ribbon.IsModVertriebActiv(Nothing))
    End Sub

    <Fact>
    Public Sub CheckConnectionStoresTokenOnlyForRightPassword()
        StoreSettings("Token", "alt", "Ablaufdatum", "2020-01-01")
        Dim form As Einstellungen = OpenSettings()
        Dialogs.Find(form, "tfURL").Text = Url.TrimEnd("/"c)
        Using dialogs As New Dialogs With {.Password = "falsch"}
            Dialogs.Click(form, "btnPruefen")
            Assert.DoesNotContain("Verbindung erfolgreich.", dialogs.Messages)
        End Using
        Assert.Equal({Url, "alt", ""}, {Dialogs.Find(form, "tfURL").Text, Stored("Token"), Stored("Ablaufdatum")})
        Using dialogs As New Dialogs()
            Dialogs.Click(form, "btnPruefen")
            Assert.Equal("Verbindung erfolgreich.", dialogs.Messages.Single())
        End Using
        Assert.Equal({Dialogs.Find(form, "tfToken").Text, Date.Today.AddDays(TicketServer.TokenDays).ToString("yyyy-MM-dd")},
                     {Stored("Token"), Stored("Ablaufdatum")})
        Assert.NotEqual("alt", Stored("Token"))
        form.Close()
    End Sub

    <Fact>
    Public Sub DeleteTokenClearsTokenAndExpiry()
        StoreLoggedIn()
        Dim form As Einstellungen = OpenSettings()
        Dialogs.Click(form, "btnDelete")
        Assert.Equal({"", "", "", ""}, {Stored("Token"), Stored("Ablaufdatum"), Dialogs.Find(form, "tfToken").Text, Dialogs.Find(form, "tfDate").Text})
        form.Close()
    End Sub
End Class
