' Stand-in for Outlook itself: "Outlook.exe ADDIN.dll MAIL.eml..." reads the mails, lists them for selection
' (the explorer's Selection), creates the add-in's ThisAddIn, reads its ribbon XML and shows one button per
' ribbon button, calling the add-in's callbacks by name as Office does. It does Outlook's part and no more.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Tools.Outlook

Public Module OutlookHost

    Private Class RibbonControl
        Implements IRibbonControl
    End Class

    Private Class RibbonUI
        Implements IRibbonUI
    End Class

    Public Sub Main(ByVal args As String())
        Dim app As New Microsoft.Office.Interop.Outlook.Application()
        Dim mails As List(Of MailItem) = args.Skip(1).Select(AddressOf ReadMail).ToList()
        Dim addIn As OutlookAddInBase = CreateAddIn(Assembly.LoadFrom(args(0)), app)
        Dim ribbon As IRibbonExtensibility = addIn.CreateRibbonExtensibilityObject()

        Dim window As New Form With {.Text = "Outlook", .Size = New Size(700, 400)}
        Dim list As New ListBox With {.Dock = DockStyle.Fill, .SelectionMode = SelectionMode.MultiExtended, .DisplayMember = "Subject"}
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        list.Items.AddRange(mails.ToArray())
        AddHandler list.SelectedIndexChanged, Sub() app.ActiveExplorer().Selection = New Selection(list.SelectedItems)
        window.Controls.Add(list)
        window.Controls.Add(bar)

        Dim ui As New XmlDocument()
        ' Only the explorer ribbon is requested here, whereas Outlook also calls GetCustomUI with
        ' the ribbon IDs of its inspector windows.
        ui.LoadXml(ribbon.GetCustomUI("Microsoft.Outlook.Explorer"))
        Dim onLoad As String = ui.DocumentElement.GetAttribute("onLoad")
        If onLoad <> "" Then Callback(ribbon, onLoad, New RibbonUI())
        ' Buttons are laid out flat in one bar, and only their label, getImage, getVisible and
        ' onAction attributes are used; Outlook places them in their tabs and groups and also
        ' honours callbacks such as getLabel or getEnabled.
        For Each element As XmlElement In ui.GetElementsByTagName("button", ui.DocumentElement.NamespaceURI)
            bar.Controls.Add(CreateButton(ribbon, element))
        Next
        If list.Items.Count > 0 Then list.SelectedIndex = 0
        System.Windows.Forms.Application.Run(window)
    End Sub

    ''' <summary>Creates the add-in's class derived from OutlookAddInBase, which takes the factory and Outlook.</summary>
    Public Function CreateAddIn(ByVal addInAssembly As Assembly, ByVal app As Microsoft.Office.Interop.Outlook.Application) As OutlookAddInBase
        Dim addInType As Type = addInAssembly.GetTypes().First(Function(t) GetType(OutlookAddInBase).IsAssignableFrom(t))
        Return CType(Activator.CreateInstance(addInType, New Factory(), app), OutlookAddInBase)
    End Function

    Private Function CreateButton(ByVal ribbon As IRibbonExtensibility, ByVal element As XmlElement) As Button
        Dim button As New Button With {.Text = element.GetAttribute("label"), .AutoSize = True,
                                       .TextImageRelation = TextImageRelation.ImageAboveText}
        If element.HasAttribute("getImage") Then
            button.Image = CType(Callback(ribbon, element.GetAttribute("getImage"), New RibbonControl()), Image)
        End If
        If element.HasAttribute("getVisible") Then
            button.Visible = CBool(If(Callback(ribbon, element.GetAttribute("getVisible"), New RibbonControl()), False))
        End If
        Dim onAction As String = element.GetAttribute("onAction")
        AddHandler button.Click, Sub() Callback(ribbon, onAction, New RibbonControl())
        Return button
    End Function

    ''' <summary>Calls a ribbon callback by name. A failing callback is reported, as Office reports add-in errors.</summary>
    Private Function Callback(ByVal ribbon As Object, ByVal name As String, ByVal argument As Object) As Object
        Try
            Return ribbon.GetType().GetMethod(name).Invoke(ribbon, New Object() {argument})
        Catch ex As System.Exception
            Console.Error.WriteLine("Fehler im Add-In bei " & name & ": " & If(ex.InnerException, ex).ToString())
            Return Nothing
        End Try
    End Function

    ''' <summary>Reads an .eml file into a MailItem, as Outlook shows it.</summary>
    Public Function ReadMail(ByVal path As String) As MailItem
        Dim message As MimeKit.MimeMessage = MimeKit.MimeMessage.Load(path)
        Dim from As MimeKit.MailboxAddress = message.From.Mailboxes.FirstOrDefault()
        ' The sender is always an SMTP sender, where Outlook gives SenderEmailType "EX" and an
        ' Exchange AddressEntry for senders inside an Exchange organisation.
        Dim mail As New MailItem With {
            .Subject = message.Subject,
            .SenderName = If(String.IsNullOrEmpty(from?.Name), from?.Address, from.Name),
            .SenderEmailAddress = from?.Address,
            .SenderEmailType = "SMTP",
            .Sender = New AddressEntry With {.AddressEntryUserType = OlAddressEntryUserType.olSmtpAddressEntry},
            .CreationTime = message.Date.LocalDateTime,
            .HTMLBody = If(message.HtmlBody, message.TextBody),
            .RawMessage = File.ReadAllBytes(path)}
        For Each address As MimeKit.MailboxAddress In message.To.Mailboxes.Concat(message.Cc.Mailboxes)
            mail.Recipients.List.Add(New Recipient With {.Address = address.Address, .Name = address.Name})
        Next
        For Each part As MimeKit.MimePart In message.BodyParts.OfType(Of MimeKit.MimePart)()
            If part.IsAttachment OrElse part.ContentId IsNot Nothing Then
                Using data As New MemoryStream()
                    part.Content.DecodeTo(data)
                    Dim attachment As New Attachment With {.FileName = If(part.FileName, part.ContentId), .Data = data.ToArray()}
                    attachment.PropertyAccessor.ContentId = part.ContentId
                    mail.Attachments.Add(attachment)
                End Using
            End If
        Next
        Return mail
    End Function

End Module
