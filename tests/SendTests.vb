Imports System.Text
Imports Microsoft.Office.Interop.Outlook

Public Class SendTests

    <Fact>
    Public Sub TicketButtonSendsTheSelectedMail()
        ' With EMAnfuegen True the mail itself is attached, which is why the first ticket's
        ' attachments begin with "Fehlermeldung beim Start.msg" ahead of the file attachment.
        StoreLoggedIn("EMAnfuegen", "True")
        ' Records is shared by every test on the one server, so only the entries added after this
        ' count belong to this test.
        Dim before As Integer = Server.Records.Count
        Using New Dialogs()
            ' One mail per click: under Mono Process.Start(url) throws, which ends the add-in's loop after one mail.
            SelectMails(Mail("screenshot.eml"))
            Ribbon.AddTicketAction(Nothing)
            SelectMails(Mail("anfrage.eml"))
            Ribbon.AddTicketAction(Nothing)
        End Using
        Dim tickets As List(Of ReceivedRecord) = Server.Records.Skip(before).ToList()
        Assert.Equal(2, tickets.Count)
        With tickets(0)
            Assert.Equal({"Ticket", "Fehlermeldung beim Start", "a.schulz@kunde.example.com", "Anna Schulz", Stored("Token")},
                         { .Kind, .subject, .customer, .contactPerson, .token})
            Assert.StartsWith("Beim Start erscheint diese Meldung:" & vbCrLf, .comment)
            Assert.Equal({"Fehlermeldung beim Start.msg", "protokoll.txt"}, .attachments.Select(Function(a) a.name))
            ' Attachment content arrives as Base64; decoded, it gives the file's bytes, here UTF-8
            ' text ending in a line feed.
            Assert.Equal("Start fehlgeschlagen: Code 17" & vbLf, Encoding.UTF8.GetString(Convert.FromBase64String(.attachments(1).content)))
            ' The inline image of screenshot.eml does not appear among the attachments; it is
            ' listed under embeddedImages by its cid.
            Assert.Equal("cid:fehler.png@01DB0000", .embeddedImages.Single().cid)
            Assert.Equal(78, Convert.FromBase64String(.embeddedImages.Single().content).Length)
        End With
        With tickets(1)
            Assert.Equal({"k.meier@kunde.example.com", "Karl Meier"}, { .customer, .contactPerson})
            Assert.Contains("unser Drucker im 2. OG druckt nicht mehr." & vbCrLf & "Bitte um R&uuml;ckruf.", .comment)
            Assert.Empty(.embeddedImages)
        End With
    End Sub

    ''' <summary>
    ''' With EMVorgang on, a reply written by support becomes a process whose address and contact
    ''' are its recipient, while a mail from a customer keeps its sender as the address.
    ''' </summary>
    <Fact>
    Public Sub ProcessButtonTakesRecipientForOwnAddressAndWritesHeader()
        ' EMHeaderVorgang True makes the process comment start with a header line and an underline
        ' before the mail text.
        StoreLoggedIn("EMVorgang", "True", "EMHeaderVorgang", "True", "EMail", "SUPPORT@firma.example.org")
        Dim answer As MailItem = Mail("antwort.eml")
        Using New Dialogs()
            SelectMails(answer)
            Ribbon.AddProcessAction(Nothing)
            SelectMails(Mail("screenshot.eml"))
            Ribbon.AddProcessAction(Nothing)
        End Using
        With Server.Records.Last()
            Assert.Equal({"Vorgang", "a.schulz@kunde.example.com", "protokoll.txt", "cid:fehler.png@01DB0000"},
                         { .Kind, .address, .attachments.Single().name, .embeddedImages.Single().cid})
        End With
        ' Count - 2 is the reply, which was sent first, and Last() above is the screenshot mail.
        With Server.Records(Server.Records.Count - 2)
            Assert.Equal({"Vorgang", "AW: Drucker druckt nicht", "k.meier@kunde.example.com", "Karl Meier", Nothing},
                         { .Kind, .subject, .address, .contactPerson, .customer})
            ' The header is "Mail von Support vom ", then CreationTime as CStr formats it in the
            ' current culture, then CRLF. Its length includes the CRLF, so a 40-character text
            ' plus CRLF gives 42 and an underline of 73 dashes. The record has no customer because
            ' processes carry an address instead.
            Dim header As String = "Mail von Support vom " & CStr(answer.CreationTime) & vbCrLf
            Assert.Equal(header & New String("-"c, header.Length + 31) & vbCrLf & "Hallo Herr Meier," & vbCrLf & "wir melden uns heute Nachmittag.", .comment)
        End With
    End Sub

    ''' <summary>
    ''' From empty settings the add-in reports an expired token and opens the settings dialog
    ''' modally, where OnSettings enters the URL and saves. It then opens the login dialog, which
    ''' Dialogs answers as anna/geheim, stores the new token and expiry, and sends with that token.
    ''' </summary>
    <Fact>
    Public Sub FirstStartAsksForUrlAndLoginThenSends()
        ' With no token or expiry stored, the add-in treats the token as expired.
        StoreSettings()
        Dim before As Integer = Server.Records.Count
        Using dialogs As New Dialogs With {.OnSettings = Sub(form)
                                                             Dialogs.Find(form, "tfURL").Text = Url
                                                             Dialogs.Click(form, "btnSave")
                                                         End Sub}
            SelectMails(Mail("anfrage.eml"))
            Ribbon.AddTicketAction(Nothing)
            Assert.Equal("Der Token ist abgelaufen, bitte neu anmelden.", dialogs.Messages.First())
        End Using
        ' The expiry is stored as the server returned it: today plus TokenDays, in yyyy-MM-dd.
        Assert.Equal(Date.Today.AddDays(TicketServer.TokenDays).ToString("yyyy-MM-dd"), Stored("Ablaufdatum"))
        Assert.Equal(Stored("Token"), Server.Records.Skip(before).Single().token)
    End Sub

    <Fact>
    Public Sub WrongPasswordSendsNothingAndClearsExpiry()
        ' The token expired on 2020-01-01, which forces a login; Dialogs answers it with the wrong
        ' password, and the server refuses that with 401.
        StoreLoggedIn("Token", "alt", "Ablaufdatum", "2020-01-01")
        Dim before As Integer = Server.Records.Count
        Using dialogs As New Dialogs With {.Password = "falsch"}
            SelectMails(Mail("anfrage.eml"))
            Ribbon.AddTicketAction(Nothing)
            Assert.Equal("Fehlerhafte eingabe - Login muss erneut erfolgen.", dialogs.Messages.Last())
        End Using
        Assert.Equal(before, Server.Records.Count)
        ' A failed login empties Ablaufdatum rather than deleting it, so Stored gives "" and not
        ' Nothing.
        Assert.Equal("", Stored("Ablaufdatum"))
    End Sub

    <Fact>
    Public Sub EnterInPasswordBoxConfirmsLogin()
        ' The form is shown non-modally and no Dialogs instance is alive, so the test drives the
        ' form directly.
        Dim form As New Login()
        form.Show()
        Dialogs.Find(form, "tfUser").Text = "bert"
        Dim password As Control = Dialogs.Find(form, "tfPasswort")
        password.Text = "enter"
        ' OnKeyDown is protected, so it is invoked by reflection to raise KeyDown as a key press
        ' would; A leaves the form open, and Enter confirms and hides it.
        Dim keyDown = GetType(Control).GetMethod("OnKeyDown", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
        keyDown.Invoke(password, {New KeyEventArgs(Keys.A)})
        Assert.True(form.Visible)
        keyDown.Invoke(password, {New KeyEventArgs(Keys.Enter)})
        Assert.False(form.Visible)
        ' user and passwort are read through the type name, so they are shared and keep the
        ' entered values after the form closes.
        Assert.Equal({"bert", "enter"}, {Login.user, Login.passwort})
    End Sub
End Class

Public Class RuleTests

    <Fact>
    Public Sub GetText6KeepsBodyTextAndImages()
        Dim html As String = "<html><head><title>Titel</title></head><body><style>p { color: red; }</style>" &
            "<p>Erste&nbsp;&nbsp;Zeile</p><br><br><p>A &amp; B <b>fett</b> <img src=""cid:x""></p></body></html>"
        Assert.Equal("Erste Zeile" & vbCrLf & "A & B fett <img src=""cid:x"">", ToolsController.getText6(html))
    End Sub

    <Fact>
    Public Sub AttachmentNameNotInTempFolderIsRefused()
        ' Settings start from an empty key with only the process header switched off.
        StoreSettings("EMHeaderVorgang", "False")
        Dim message As MailItem = Mail("screenshot.eml")
        ' Index 1 is the second entry of the stub's zero-based list. Its name "." does not give a
        ' file name inside the temp folder, so ProcessAdd throws ArgumentException.
        message.Attachments(1).FileName = "."
        Assert.Throws(Of ArgumentException)(Sub() ProcessController.ProcessAdd(message, "t"))
    End Sub

    <Fact>
    Public Sub ExchangeSenderBecomesItsSmtpAddress()
        StoreSettings("EMHeaderTicket", "False")
        Dim message As MailItem = Mail("anfrage.eml")
        message.SenderEmailType = "EX"
        message.Sender = New AddressEntry With {.AddressEntryUserType = OlAddressEntryUserType.olExchangeUserAddressEntry,
                                             .ExchangeUser = New ExchangeUser With {.PrimarySmtpAddress = "k.meier@firma.example.org"}}
        Assert.Equal("k.meier@firma.example.org", TicketController.TicketAdd(message, "t").customer)
        message.Sender.AddressEntryUserType = OlAddressEntryUserType.olSmtpAddressEntry
        Assert.Equal("", TicketController.TicketAdd(message, "t").customer)
    End Sub
End Class
