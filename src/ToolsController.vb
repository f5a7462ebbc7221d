Imports System.CodeDom
Imports System.IO
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Win32
Imports Microsoft.Office.Core
Imports System
Imports System.Text.RegularExpressions
Public Class ToolsController

    Private Function getCIdFromHTML(ByVal html As String, ByVal filename As String, ByVal index As Integer) As String

        Dim result As String = ""
        'indexmatches für bilder die "2*.jpg" o.ä. heißen.
        Dim coll As MatchCollection
        Dim indexcoll As MatchCollection

        Dim exekt As String = "cid:" + filename + "(.*?)@([^""]*)"
        Dim idx As String = "cid:(.*?)([^""]*)"

        coll = Regex.Matches(html, exekt)
        indexcoll = Regex.Matches(html, idx)

        For Each m As Object In coll
            ' Only the last match is kept, and group 2 stops at the next double quote. With
            ' filename "logo.png", cid:logo.png@01AB" gives "logo.png@01AB".
            result = filename + "@" + m.Groups(2).Value
        Next
        If result = "" And indexcoll.Count > 0 Then
            Try
                ' index is 1-based over every cid: reference in the body. An index past the count
                ' throws and yields "".
                result = indexcoll(index - 1).Groups(2).Value
            Catch ex As System.Exception
                result = ""
            End Try
        End If

        Return result
    End Function

    Public Shared Function GetMimeType(ByVal fileName As String) As String
        Dim mimeType As String = "application/unknown"

        Try

            ' A Nothing file name throws here and also ends in the default.
            Dim ext As String = System.IO.Path.GetExtension(fileName).ToLower
            Dim regKey As Microsoft.Win32.RegistryKey =
                Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(ext)

            ' And evaluates both operands, so a missing extension key makes the GetValue call
            ' throw; the Catch then keeps "application/unknown", and the Try must stay.
            If Not IsNothing(regKey) And Not IsNothing(regKey.GetValue("Content Type")) Then _
                mimeType = regKey.GetValue("Content Type").ToString

        Catch ex As System.Exception
        End Try

        Return mimeType
    End Function

    Public Shared Function ConvertFileToBase64(ByVal fileName As String) As String
        Dim result As String = ""
        ' A missing file yields "". Read errors on an existing file are not caught.
        If My.Computer.FileSystem.FileExists(fileName) = True Then
            Using stream As New FileStream(fileName, FileMode.Open)
                Dim binaryReader As New BinaryReader(stream)
                ' The whole file is held in memory, and Base64 adds a third: 3000 bytes become
                ' 4000 characters.
                Dim content As Byte() = binaryReader.ReadBytes(stream.Length)
                result = Convert.ToBase64String(content)
                stream.Close()
            End Using
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns "" for senders that are not Exchange users, such as plain SMTP entries, and when no
    ''' sender or Exchange user is found. No return type is declared, so the result is typed Object.
    ''' </summary>
    Public Shared Function findSenderInExchange(ByVal Mail As MailItem)
        Dim oAddressEntry As AddressEntry = Mail.Sender
        If Not oAddressEntry Is Nothing Then
            ' Use the AddressEntry object


            If oAddressEntry.AddressEntryUserType = OlAddressEntryUserType.olExchangeUserAddressEntry OrElse oAddressEntry.AddressEntryUserType = OlAddressEntryUserType.olExchangeRemoteUserAddressEntry Then
                ' The Sender property of the MailItem object returns 
                ' an AddressEntry object for an Exchange User.

                Dim oExchUser As ExchangeUser = oAddressEntry.GetExchangeUser()
                If Not oExchUser Is Nothing Then
                    Return oExchUser.PrimarySmtpAddress
                End If
                Return ""
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Without RegexOptions.Singleline, "." stops at line breaks, so comments spanning several
    ''' lines remain.
    ''' </summary>
    Public Shared Function RemoveHTMLComments(ByVal Text As String) As String
        'html kommentare entfernen
        Return Regex.Replace(Text, "<!--.*?-->", "")
    End Function

    Public Shared Function RemoveHTML(ByVal Text As String) As String
        'Methode : Such mit Regex nach HTML Tagdefinitionen, entferne komplette Treffer
        '<\\br> ist kein br tag! also nicht durch htmldecode übrsetzen!
        Text = Text.Replace("<\br>", ControlChars.CrLf)
        ' Line breaks are inserted before tag removal, which would otherwise delete these tags
        ' without a trace.
        Text = Text.Replace("<br>", ControlChars.CrLf)
        Text = Text.Replace("&nbsp;", ControlChars.CrLf)
        'nbsp; was die hölle ist..
        Text = Text.Replace("</p>", ControlChars.CrLf)
        Text = Text.Replace("<\br>", ControlChars.CrLf)
        ' The greedy <.*> removes everything from the first "<" to the last ">" on a line, text
        ' between tags included. "." does not cross line breaks. Decoding runs only after this, so
        ' an encoded &lt;tag&gt; survives as text.
        Text = Regex.Replace(Text, "(?!^<img.*$)(<.*>)", "")

        'HTML-Fragmente kodieren > &gt; und alle z.b. &amp; wieder zurückübersetzen
        Text = System.Net.WebUtility.HtmlDecode(Text)
        Return Text
    End Function

    Public Shared Function getText2(html As String) As String
        'html kommentare entfernen
        Dim temp As String
        ' The greedy pattern removes everything from the first "<!--" to the last "-->", including
        ' text between separate comments.
        temp = Regex.Replace(html, "<!--(\n|.)*-->", "")

        'style in Wordokumenten bereinigen
        temp = Regex.Replace(temp, "<style>(.|\n)*?</style>", "")
        ' Drops a BLOCKQUOTE CSS rule up to its first closing brace.
        temp = Regex.Replace(temp, "BLOCKQUOTE(.|\n)*?}", "")
        'html tags rauskegeln und den rumpf als text zurückliefern
        Dim pattern As String = "(?!<img.*?>)<.*?>"
        Dim rgx As Regex = New Regex(pattern)
        Dim result As String = rgx.Replace(temp, "")

        result = result.Replace("&nbsp;", " ")
        result = result.Replace("&amp;", "&")
        ' The loop is needed because one Replace pass only halves a run: four spaces become two,
        ' then one.
        While result.Contains("  ")
            result = result.Replace("  ", " ")
        End While
        While result.Contains(" " + ControlChars.NewLine)
            result = result.Replace(" " + ControlChars.NewLine, ControlChars.NewLine)
        End While
        ' Each pass turns three line breaks into one, so a run of four ends as two and a run of
        ' five as one.
        While result.Contains(ControlChars.NewLine + ControlChars.NewLine + ControlChars.NewLine)
            result = result.Replace(ControlChars.NewLine + ControlChars.NewLine + ControlChars.NewLine, ControlChars.NewLine)
        End While
        Return result.Trim
    End Function

    Public Shared Function getText4(html As String) As String

        'tag br gegen Zeilenumbruch tauschen
        html = html.Replace("</p>", ControlChars.CrLf)
        html = html.Replace("<br>", ControlChars.CrLf)
        html = html.Replace("</br>", ControlChars.CrLf)
        'Alles bis hinter </head> löschen
        Dim temp As String = Regex.Replace(html, "<html(.*\n)*</head>", "")
        'CssStyles löschen
        'Unerwünschte Steuerungszeichen löschen

        temp = Regex.Replace(temp, "<style(.|\n)*?</style>", "")
        temp = Regex.Replace(temp, "BLOCKQUOTE(.|\n)*?}", "")
        'html tags rauskegeln und den rumpf als text zurückliefern
        Dim pattern As String = "(?!<img.*?>)<.*?>"
        Dim rgx As Regex = New Regex(pattern)
        Dim result As String = rgx.Replace(temp, "")

        result = result.Replace("&nbsp;", " ")
        result = result.Replace("&amp;", "&")
        While result.Contains("  ")
            result = result.Replace("  ", " ")
        End While
        While result.Contains(" " + ControlChars.NewLine)
            result = result.Replace(" " + ControlChars.NewLine, ControlChars.NewLine)
        End While
        While result.Contains(ControlChars.NewLine + ControlChars.NewLine + ControlChars.NewLine)
            result = result.Replace(ControlChars.NewLine + ControlChars.NewLine + ControlChars.NewLine, ControlChars.NewLine)
        End While
        Return result.Trim
    End Function

    Public Shared Function StripTags(html As String) As String
        'tag br gegen Zeilenumbruch tauschen
        html = html.Replace("</p>", ControlChars.CrLf)
        html = html.Replace("<br>", ControlChars.CrLf)
        html = html.Replace("</br>", ControlChars.CrLf)
        ' Each table row ends in a line break, so every row comes out on its own line.
        html = html.Replace("</tr>", ControlChars.CrLf)
        'Alles bis hinter </body> löschen
        html = Regex.Replace(html, "<html. body>", "")
        html = Regex.Replace(html, "<style.*?style>", "")
        ' Removes the head only when a bare "<body>" without attributes starts a line. Otherwise
        ' the head text is left to tag removal.
        html = Regex.Replace(html, "<html(.*\n)*<body>", "")

        'html tags rauskegeln und den rumpf als text zurückliefern
        Dim temp As String = Regex.Replace(html, "(?!<img.*?>)<.*?>", "")


        temp = temp.Replace("&nbsp;", " ")
        temp = temp.Replace("&amp;", "&")
        While temp.Contains("  ")
            temp = temp.Replace("  ", " ")
        End While
        While temp.Contains(" " + ControlChars.NewLine)
            temp = temp.Replace(" " + ControlChars.NewLine, ControlChars.NewLine)
        End While
        While temp.Contains(ControlChars.NewLine + ControlChars.NewLine + ControlChars.NewLine)
            temp = temp.Replace(ControlChars.NewLine + ControlChars.NewLine + ControlChars.NewLine, ControlChars.NewLine)
        End While
        Return temp.Trim
    End Function

    Public Shared Function getText5(html As String) As String

        'tag br gegen Zeilenumbruch tauschen
        html = html.Replace("</p>", ControlChars.CrLf)
        html = html.Replace("<br>", ControlChars.CrLf)
        html = html.Replace("</br>", ControlChars.CrLf)
        'Alles bis hinter </head> löschen
        Dim temp As String = Regex.Replace(html, "(?s).+</head>", "")
        'CssStyles löschen
        'Unerwünschte Steuerungszeichen löschen

        ' temp starts after the last "</head>" because (?s).+ is greedy and crosses lines.
        ' Without "</head>" the input stays whole.
        temp = Regex.Replace(temp, "<style(.|\n)*?</style>", "")
        temp = Regex.Replace(temp, "BLOCKQUOTE(.|\n)*?}", "")
        'html tags rauskegeln und den rumpf als text zurückliefern
        Dim pattern As String = "(?!<img.*?>)<.*?>"
        Dim rgx As Regex = New Regex(pattern)
        Dim result As String = rgx.Replace(temp, "")

        result = result.Replace("&nbsp;", " ")
        result = result.Replace("&amp;", "&")
        While result.Contains("  ")
            result = result.Replace("  ", " ")
        End While
        While result.Contains(" " + ControlChars.NewLine)
            result = result.Replace(" " + ControlChars.NewLine, ControlChars.NewLine)
        End While
        While result.Contains(ControlChars.NewLine + ControlChars.NewLine + ControlChars.NewLine)
            result = result.Replace(ControlChars.NewLine + ControlChars.NewLine + ControlChars.NewLine, ControlChars.NewLine)
        End While
        Return result.Trim
    End Function

    Public Shared Function getText6(html As String) As String

        'tag br gegen Zeilenumbruch tauschen
        html = html.Replace("</p>", ControlChars.CrLf)
        html = html.Replace("<br>", ControlChars.CrLf)
        html = html.Replace("</br>", ControlChars.CrLf)
        'Alles bis hinter </head> löschen
        Dim headEnd As Integer = html.IndexOf("</head>")
        ' 7 is the length of "</head>", so only text after the tag is kept: "<head></head>Hi"
        ' gives headEnd 6 and "Hi". The search is case-sensitive, so "</HEAD>" keeps the whole
        ' input.
        Dim temp As String = If(headEnd >= 0, html.Substring(headEnd + 7), html)
        'CssStyles löschen
        'Unerwünschte Steuerungszeichen löschen

        temp = Regex.Replace(temp, "<style(.|\n)*?</style>", "")
        temp = Regex.Replace(temp, "BLOCKQUOTE(.|\n)*?}", "")
        'html tags rauskegeln und den rumpf als text zurückliefern
        Dim pattern As String = "(?!<img.*?>)<.*?>"
        Dim rgx As Regex = New Regex(pattern)
        Dim result As String = rgx.Replace(temp, "")

        result = result.Replace("&nbsp;", " ")
        result = result.Replace("&amp;", "&")
        While result.Contains("  ")
            result = result.Replace("  ", " ")
        End While
        While result.Contains(" " + ControlChars.NewLine)
            result = result.Replace(" " + ControlChars.NewLine, ControlChars.NewLine)
        End While
        While result.Contains(ControlChars.NewLine + ControlChars.NewLine + ControlChars.NewLine)
            result = result.Replace(ControlChars.NewLine + ControlChars.NewLine + ControlChars.NewLine, ControlChars.NewLine)
        End While
        Return result.Trim
    End Function

End Class
