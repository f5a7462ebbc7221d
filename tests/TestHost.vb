Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Microsoft.Office.Interop.Outlook

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One Outlook stand-in, add-in and ticket-server stand-in for all tests: Globals takes one ThisAddIn
''' and one Factory per process.
''' </summary>
Friend Module TestHost
    ''' <summary>
    ''' Holds the add-in's settings; the tests reset it and read it through the registry directly.
    ''' </summary>
    Friend Const ScoreKey As String = "HKEY_CURRENT_USER\SOFTWARE\SCORE"
    Friend ReadOnly App As New Microsoft.Office.Interop.Outlook.Application()
    ''' <summary>
    ''' Built through the host's CreateAddIn, which sets Globals. Module fields initialise once, on
    ''' first access, so every test shares this add-in and its ribbon.
    ''' </summary>
    Friend ReadOnly AddIn As ThisAddIn = CType(OutlookHost.CreateAddIn(GetType(ThisAddIn).Assembly, App), ThisAddIn)
    ''' <summary>
    ''' CreateRibbonExtensibilityObject is not public on ThisAddIn, so it is invoked by reflection
    ''' with NonPublic.
    ''' </summary>
    Friend ReadOnly Ribbon As Ribbon1 = CType(GetType(ThisAddIn).GetMethod("CreateRibbonExtensibilityObject",
        BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(AddIn, Nothing), Ribbon1)
    Friend ReadOnly Url As String = "http://127.0.0.1:" & FreePort() & "/"
    ''' <summary>
    ''' This field must stay after Url: the fields initialise in declaration order, and StartServer
    ''' reads Url.
    ''' </summary>
    Friend ReadOnly Server As TicketServer = StartServer()

    Private Function FreePort() As Integer
        ' Port 0 lets the system pick a free loopback port; the port is read and then released for
        ' the ticket server.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    Private Function StartServer() As TicketServer
        ' This is the only account. Dialogs and StoreLoggedIn both log in as anna with geheim by
        ' default.
        Dim result As New TicketServer(Url, {"anna:geheim"})
        result.Start()
        Return result
    End Function

    Friend Function Mail(ByVal name As String) As MailItem
        ' Mail files are read from a mails folder next to the test assembly.
        Return OutlookHost.ReadMail(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mails", name))
    End Function

    Friend Sub SelectMails(ParamArray mails As MailItem())
        ' Replaces the explorer's selection outright, as the host's list box handler does.
        App.ActiveExplorer().Selection = New Selection(mails)
    End Sub

    ''' <summary>Starts from an empty settings key, then stores the given name/value pairs.</summary>
    Friend Sub StoreSettings(ParamArray pairs As String())
        ' False means no error when the key does not exist yet. The pairs are then read two at a
        ' time, so an odd count makes pairs(i + 1) run past the end and throw.
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\SCORE", False)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            Registry.SetValue(ScoreKey, pairs(i), pairs(i + 1))
        Next
    End Sub

    Friend Function Stored(ByVal name As String) As String
        ' Gives Nothing both when the value is missing and when the key itself is missing.
        Return CStr(Registry.GetValue(ScoreKey, name, Nothing))
    End Function

    ''' <summary>All settings a user saves, a valid token included.</summary>
    Friend Sub StoreLoggedIn(ParamArray more As String())
        Dim login As String = CStr(Ribbon1.sendWebRequest(Url & "users/get_token.json", New cAPI With {.username = "anna", .password = "geheim"}, False))
        Dim token As cToken = New Web.Script.Serialization.JavaScriptSerializer().Deserialize(Of cToken)(login)
        ' Values are written in order, so a pair in more overrides the default with the same name;
        ' StoreLoggedIn("EMVorgang", "True") ends with EMVorgang True.
        StoreSettings({"URL", Url, "Token", token.token, "Ablaufdatum", token.expirationDate, "SSL", "False", "ModVertrieb", "True",
                       "EMail", "support@firma.example.org", "EMTicket", "False", "EMVorgang", "False", "EMAnfuegen", "False",
                       "EMHeaderTicket", "False", "EMHeaderVorgang", "False"}.Concat(more).ToArray())
    End Sub
End Module

''' <summary>
''' While alive, answers every dialog that opens: message boxes are read and closed, the Login dialog is
''' filled and confirmed, the settings dialog is handed to OnSettings.
''' </summary>
Friend Class Dialogs
    Implements IDisposable
    ''' <summary>
    ''' Holds the texts of the message boxes, in the order they were closed.
    ''' </summary>
    Friend ReadOnly Messages As New List(Of String)
    Friend User As String = "anna"
    Friend Password As String = "geheim"
    Friend OnSettings As Action(Of Form)
    ''' <summary>
    ''' A WinForms Timer ticks through the UI thread's message loop, so it still fires while the
    ''' add-in waits inside a modal dialog. Every 50 ms it answers the dialogs that are visible.
    ''' </summary>
    Private WithEvents Ticker As New Timer With {.Interval = 50, .Enabled = True}

    Friend Shared Sub Click(ByVal form As Form, ByVal name As String)
        CType(Find(form, name), Button).PerformClick()
    End Sub

    Friend Shared Function Find(ByVal form As Form, ByVal name As String) As Control
        ' Searches nested controls as well; Single throws unless exactly one control has the name.
        Return form.Controls.Find(name, True).Single()
    End Function

    Private Sub Ticker_Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
        ' ToList copies the visible forms first, because closing one changes OpenForms during the
        ' loop.
        For Each form As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
            If TypeOf form Is Login Then
                Find(form, "tfUser").Text = User
                Find(form, "tfPasswort").Text = Password
                Click(form, "btnOK")
            ElseIf TypeOf form Is Einstellungen Then
                ' Only a modal settings dialog goes to OnSettings; the dialog that SettingsTests
                ' opens is not modal and is left alone.
                If form.Modal Then OnSettings(form)
            ElseIf form.Modal Then
                ' Any other modal form is taken for a message box: its text is read from the
                ' private field msgbox_text, and then the form is closed.
                Messages.Add(CStr(form.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form)))
                form.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stops the answering, so dialogs that open after this stay open until closed.
        Ticker.Dispose()
    End Sub
End Class
