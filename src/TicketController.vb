Imports Microsoft.Office.Interop
Imports System.IO
Imports Microsoft.Win32

Public Class TicketController

    Public Shared Function TicketAdd(ByVal objMail As Outlook.MailItem, ByVal token As String) As cAddTicket
        'SCORE Ticket erstellen (Outlook Mail -> SCORE Ticket)
        Dim newTicket As New cAddTicket
        'Registry Einstellungen lesen und E-Mail Informationen/Werte eintragen

        'Eintrag "Kommentar"
        If Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("EMHeaderTicket").ToString().ToUpper = "TRUE" Then
            newTicket.comment = "Mail von " + objMail.SenderName + " vom " + CStr(objMail.CreationTime) + vbNewLine
            'füge Kommentar hinzu
            For i = 0 To newTicket.comment.Length + 30
                newTicket.comment = newTicket.comment + "-"
            Next
            newTicket.comment = newTicket.comment + vbNewLine
        End If
        'HTML Body in SCORE Format konvertieren
        newTicket.comment = newTicket.comment + ToolsController.getText6(objMail.HTMLBody)

        'Name Kontakperson = Name Absender
        newTicket.contactPerson = (objMail.SenderName)
        'derzeitges Konto muss aktuell immer SMTP sein
        If objMail.SenderEmailType.ToString.ToUpper = "EX" Then
            newTicket.customer = ToolsController.findSenderInExchange(objMail)
        Else
            newTicket.customer = objMail.SenderEmailAddress
        End If

        Try
            If Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("EMTicket").ToString().ToUpper = "TRUE" And newTicket.customer.ToUpper = (Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("EMail").ToString().ToUpper) Then
                newTicket.customer = objMail.Recipients(1).Address
                newTicket.contactPerson = objMail.Recipients(1).Name
            End If
        Catch ex As Exception
        End Try

        'Pfad zur mail
        Dim tempPath As String = System.IO.Path.GetTempPath
        'create a new attachment object & Embedded Image object
        Dim ticketAttachments As New List(Of cAttachment)
        Dim ticketembeddedImages As New List(Of cEmbeddedImage)
        'Angehängte E-Mail als E-Mail Anhang?
        Dim mailAttachmentID As String = ""
        'save the main email as attachment

        Try
            If Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("EMAnfuegen").ToString.ToUpper = "TRUE" Then
                Dim ticketAttachment As New cAttachment
                Dim fileName = Replace(Replace(Replace(Replace(Now().ToString(), ":", ""), ".", ""), " ", ""), "/", "")
                objMail.SaveAs(tempPath & fileName & ".msg", Outlook.OlSaveAsType.olMSG)
                ticketAttachment.content = ToolsController.ConvertFileToBase64(tempPath & fileName & ".msg")
                ticketAttachment.mimeType = ToolsController.GetMimeType(tempPath & fileName & ".msg")
                ticketAttachment.name = objMail.Subject + ".msg"
                ticketAttachments.Add(ticketAttachment)
                File.Delete(tempPath & fileName & ".msg")
            End If
        Catch ex As Exception
        End Try
        'add attachments
        For Each objAttachement As Outlook.Attachment In objMail.Attachments
            mailAttachmentID = ""
            Dim ticketAttachment As New cAttachment
            Dim ticketEmbeddedImage As New cEmbeddedImage
            With objAttachement
                'Prüfen ob Anhang inline ist
                Try
                    mailAttachmentID = objAttachement.PropertyAccessor.GetProperty("http://schemas.microsoft.com/mapi/proptag/0x3712001F")
                Catch ex As Exception
                End Try
                .SaveAsFile(tempPath & .FileName)
                'Wenn Inline Grafik auch im Kommentar enthalten und MailID wenn vorhanden
                If newTicket.comment.Contains(mailAttachmentID) And Not mailAttachmentID = "" Then
                    ticketEmbeddedImage.cid = "cid:" & mailAttachmentID
                    ticketEmbeddedImage.content = ToolsController.ConvertFileToBase64(tempPath & .FileName)
                    ticketEmbeddedImage.mimeType = ToolsController.GetMimeType(.FileName)
                    ticketembeddedImages.Add(ticketEmbeddedImage)
                Else
                    ticketAttachment.content = ToolsController.ConvertFileToBase64(tempPath & .FileName)
                    ticketAttachment.mimeType = ToolsController.GetMimeType(.FileName)
                    ticketAttachment.name = .FileName
                    ticketAttachments.Add(ticketAttachment)
                End If
                'lösche die gespeicherten Anhänge wieder auf der Festplatte
                Try
                    File.Delete(tempPath + .FileName)
                Catch ex As Exception
                End Try
            End With
        Next
        'Add the Attachments List to the ticket
        newTicket.attachments = ticketAttachments
        newTicket.embeddedImages = ticketembeddedImages

        'Eintrag Betreff
        newTicket.subject = (objMail.Subject)

        'set token in ticket
        newTicket.token = token

        Return newTicket

    End Function

End Class
