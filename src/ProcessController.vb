' Turns an Outlook mail into a cAddProcess carrying the comment text, contact person, sender
' address, subject, token, attachments and embedded images. Values under the current user's
' SOFTWARE\SCORE registry key switch on a header line, recipient substitution and attaching the
' mail itself as a .msg file. Each attachment is written to the temp folder through TempFilePath
' and Base64-encoded by ToolsController. It is sorted into images or attachments by whether its
' content ID appears in the comment, and then deleted.
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook

Public Class ProcessController


    ''' <summary>
    ''' The comment must be complete before the attachment loop, because that loop searches it for
    ''' each attachment's content ID.
    ''' </summary>
    Public Shared Function ProcessAdd(objMail As MailItem,
                                      token As String) As cAddProcess

        Dim res As New cAddProcess
        Dim processAttachments As List(Of cAttachment)
        Dim processEmbeddedImages As List(Of cEmbeddedImage)
        Dim cidTemp As String = ""
        '***** Kopfzeile Mailtext einfügen *****
        If Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("EMHeaderVorgang").ToString.ToUpper = "TRUE" Then
            res.comment = "Mail von " + objMail.SenderName + " vom " + objMail.CreationTime + vbNewLine
            ' The upper bound is evaluated once, so the appended dashes don't extend the loop; a
            ' 40-character header including the newline runs i from 0 to 70, giving 71 dashes.
            For i As Integer = 0 To res.comment.Length + 30
                res.comment = res.comment + "-"
            Next
            res.comment = res.comment + vbNewLine
        End If

        '***** Text aus Mail in Ereignis übernehmen *****
        res.comment = res.comment + ToolsController.getText6(objMail.HTMLBody)

        'Kontaktperson aus dem Absender holen
        '####################################
        res.contactPerson = objMail.SenderName
        '####################################

        'Sender Adresse herausfinden
        '####################################
        If objMail.SenderEmailType.ToString.ToUpper = "EX" Then
            ' Exchange senders ("EX") carry an Exchange address instead of an SMTP one, so the
            ' lookup goes through ToolsController.
            res.address = ToolsController.findSenderInExchange(objMail)
        Else
            res.address = objMail.SenderEmailAddress
        End If




        '####################################
        Try
            ' If the sender equals the configured EMail value, ignoring case, the first recipient
            ' (Recipients is 1-based) replaces the address and contact. Any failure, such as a
            ' missing value or no recipients, is swallowed and the sender data stays.
            If Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("EMVorgang").ToString.ToUpper = "TRUE" And res.address.ToUpper = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("EMail").ToString.ToUpper Then
                res.address = objMail.Recipients.Item(1).Address
                res.contactPerson = objMail.Recipients.Item(1).Name
            End If
        Catch ex As Exception
        End Try

        '***** Anlagen übernehmen *****
        Dim MyTempDir As String = System.IO.Path.GetTempPath
        processAttachments = New List(Of cAttachment)
        processEmbeddedImages = New List(Of cEmbeddedImage)

        'Prüfen, ob die Mail selbst als Anlage angefügt werden soll
        Try
            ' Any exception in this block, from the registry, the save or the conversion, is
            ' swallowed, and the mail is then simply not attached.
            If Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey("SCORE").GetValue("EMAnfuegen").ToString.ToUpper = "TRUE" Then


                Dim attMail As New cAttachment
                Dim fileName As String = ""
                ' The file name is the current time with ':', '.', spaces and '/' removed.
                fileName = Replace(Replace(Replace(Replace(Now.ToString, ":", ""), ".", ""), " ", ""), "/", "")

                objMail.SaveAs(MyTempDir + fileName + ".msg", OlSaveAsType.olMSG)
                attMail.content = ToolsController.ConvertFileToBase64(MyTempDir + fileName + ".msg")
                attMail.mimeType = ToolsController.GetMimeType(MyTempDir + fileName + ".msg")
                ' The attachment is named after the mail subject, not after the time-based temp
                ' file.
                attMail.name = objMail.Subject & ".msg"
                processAttachments.Add(attMail)
                System.IO.File.Delete(MyTempDir + fileName + ".msg")


            End If
        Catch ex As Exception
        End Try

        ' ####################################################
        ' ####################################################
        ' ####################################################
        ' Durchlaufen der Anlagen.
        For Each mailAtt As Outlook.Attachment In objMail.Attachments
            ' Reset for each attachment so an ID from the previous one can't carry over when the
            ' property read below fails.
            cidTemp = ""
            Dim att As New cAttachment
            Dim img As New cEmbeddedImage
            'Prüfen, ob Ein Bild in der Mail ist und versuchen die contentID zu setzen
            Try
                ' Attachments without this property throw here and keep an empty ID, which makes
                ' them ordinary attachments.
                cidTemp = mailAtt.PropertyAccessor.GetProperty("http://schemas.microsoft.com/mapi/proptag/0x3712001F")
            Catch ex As Exception
            End Try
            ' An ArgumentException from TempFilePath isn't caught here, so it ends ProcessAdd.
            Dim tempFile As String = TempFilePath(MyTempDir, mailAtt.FileName)
            mailAtt.SaveAsFile(tempFile)
            ' Contains("") is always true, so the empty check is what excludes attachments without
            ' an ID. With cidTemp "logo1" and a comment containing "cid:logo1", the file becomes
            ' an image with cid "cid:logo1".
            If res.comment.Contains(cidTemp) = True And cidTemp <> "" Then
                img.cid = "cid:" + cidTemp
                img.content = ToolsController.ConvertFileToBase64(tempFile) 'für neues Add 1.3
                img.mimeType = ToolsController.GetMimeType(mailAtt.FileName)
                processEmbeddedImages.Add(img)
            Else
                att.content = ToolsController.ConvertFileToBase64(tempFile) 'für neues Add 1.3
                att.mimeType = ToolsController.GetMimeType(mailAtt.FileName)
                att.name = mailAtt.FileName
                processAttachments.Add(att)
            End If
            Try
                ' A failed delete is ignored so that one leftover temp file doesn't stop the
                ' remaining attachments.
                System.IO.File.Delete(tempFile)
            Catch ex As Exception

            End Try
        Next
        ' Both lists are created before the loop, so they are empty rather than Nothing when there
        ' are no attachments.
        res.attachments = processAttachments
        res.embeddedImages = processEmbeddedImages
        res.subject = objMail.Subject
        res.token = token
        Return res


    End Function

    ''' <summary>
    ''' GetFileName drops any directory parts, so "..\x\a.txt" becomes "a.txt" inside the temp
    ''' folder. An empty name, or a result whose parent isn't the temp folder, throws
    ''' ArgumentException.
    ''' </summary>
    Private Shared Function TempFilePath(baseDir As String, fileName As String) As String
        Dim name As String = System.IO.Path.GetFileName(fileName)
        ' GetTempPath ends in a separator and GetDirectoryName does not, so both sides are
        ' trimmed; otherwise "C:\Temp\" would never equal "C:\Temp".
        Dim fullBase As String = System.IO.Path.GetFullPath(baseDir).TrimEnd(System.IO.Path.DirectorySeparatorChar)
        Dim full As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(fullBase, name))
        If String.IsNullOrEmpty(name) OrElse Not String.Equals(System.IO.Path.GetDirectoryName(full).TrimEnd(System.IO.Path.DirectorySeparatorChar), fullBase, StringComparison.OrdinalIgnoreCase) Then
            Throw New ArgumentException("Ungültiger Dateiname: " & fileName)
        End If
        Return full
    End Function


End Class
