Imports System.Globalization
Imports System.IO
Imports System.Net.Mail
Imports System.Text
Imports System.Text.RegularExpressions
Imports TTexter.DataBase

Namespace Global.Pop3

    ''' <summary>
    ''' Parses the raw text of a mail message (RFC 5322 headers and MIME parts) into a
    ''' DalberexMailMessage: folded headers, encoded words, base64 and quoted-printable bodies,
    ''' nested multiparts; parts with a file name also become Attachments of the message.
    ''' </summary>
    Public Class Pop3MimeParse

        ''' <summary>
        ''' Returns Nothing for Nothing. Otherwise the result is the top-level entity, and it also
        ''' carries the attachments found in every nested part.
        ''' </summary>
        Public Function ParseEmail(ByVal raw As String) As DalberexMailMessage
            If raw Is Nothing Then Return Nothing
            ' First turning CRLF into LF and then every LF into CRLF makes bare-LF and CRLF input
            ' alike. From here on, all parsing splits on CRLF.
            raw = raw.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
            ' Text queued for SMTP is dot-stuffed and ends with the line holding a single dot.
            If raw.EndsWith(vbCrLf & "." & vbCrLf) Then raw = raw.Substring(0, raw.Length - 3).Replace(vbCrLf & "..", vbCrLf & ".")
            ' Passing Nothing makes the new top entity its own root.
            Return ParseEntity(raw, Nothing)
        End Function

        ''' <summary>
        ''' The root is passed down through the recursion, so attachments from any depth land on the
        ''' single top-level message.
        ''' </summary>
        Private Function ParseEntity(ByVal text As String, ByVal root As DalberexMailMessage) As DalberexMailMessage
            Dim m As New DalberexMailMessage
            If root Is Nothing Then root = m
            Dim body As String = ""
            ' Headers end at the first blank line. For "Subject: hi" CRLF CRLF "Hello", split is
            ' 11, the header text is "Subject: hi" and the body starts at 11 + 4, giving "Hello".
            ' With no blank line, the whole text is headers and the body is empty.
            Dim split As Integer = text.IndexOf(vbCrLf & vbCrLf)
            Dim headerText As String = text
            ' A leading CRLF means the entity has no headers, so all of it after that CRLF is
            ' body.
            If text.StartsWith(vbCrLf) Then
                headerText = ""
                body = text.Substring(2)
            ElseIf split >= 0 Then
                headerText = text.Substring(0, split)
                body = text.Substring(split + 4)
            End If
            Dim headers As Dictionary(Of String, String) = ReadHeaders(headerText)

            ' ParseAddress can return Nothing, and then From is set to Nothing.
            If headers.ContainsKey("from") Then m.From = ParseAddress(DecodeWords(headers("from")))
            If headers.ContainsKey("to") Then
                ' Each comma-separated recipient is decoded and parsed on its own. Entries that
                ' give no address are dropped, not added as Nothing.
                For Each one As String In SplitAddresses(headers("to"))
                    Dim adr As EMAIL_ADDRESS = ParseAddress(DecodeWords(one))
                    If adr IsNot Nothing Then m.ToAddr.Add(adr)
                Next
            End If
            If headers.ContainsKey("subject") Then m.Subject = DecodeWords(headers("subject")).Trim
            If headers.ContainsKey("date") Then m.DeliveryDate = ParseDate(headers("date"))
            m.Priority = ParsePriority(headers)

            ' One case-insensitive dictionary holds both Content-Type and Content-Disposition
            ' parameters. Disposition is read second, so its filename or name replaces a
            ' same-named Content-Type one.
            Dim params As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            If headers.ContainsKey("content-type") Then
                ' Only the media type is lowercased. Parameter values keep their case, which the
                ' boundary match in SplitParts needs.
                Dim type As String = ReadParameters(headers("content-type"), params).ToLower
                Dim slash As Integer = type.IndexOf("/"c)
                ' A type without a slash leaves MediaMainType and MediaSubType unassigned here.
                If slash > 0 Then
                    m.MediaMainType = type.Substring(0, slash)
                    m.MediaSubType = type.Substring(slash + 1)
                End If
            End If
            If headers.ContainsKey("content-disposition") Then ReadParameters(headers("content-disposition"), params)

            ' A multipart with a boundary returns after recursing into its parts, so it gets no
            ' Body or ContentStream of its own. A multipart with no boundary falls through and is
            ' read as one body.
            If m.MediaMainType = "multipart" AndAlso params.ContainsKey("boundary") Then
                For Each part As String In SplitParts(body, params("boundary"))
                    m.Entities.Add(ParseEntity(part, root))
                Next
                Return m
            End If

            Dim transfer As String = ""
            If headers.ContainsKey("content-transfer-encoding") Then transfer = headers("content-transfer-encoding").Trim.ToLower
            Dim bytes() As Byte
            Select Case transfer
                Case "base64"
                    ' Line breaks and any other characters outside the base64 alphabet are removed
                    ' before decoding.
                    bytes = Convert.FromBase64String(Regex.Replace(body, "[^A-Za-z0-9+/=]", ""))
                Case "quoted-printable"
                    bytes = DecodeQuotedPrintable(body)
                Case Else
                    ' Any other encoding (7bit, 8bit, none) keeps the body text and stores its
                    ' UTF-8 bytes.
                    bytes = Encoding.UTF8.GetBytes(body)
            End Select
            m.ContentStream = New MemoryStream(bytes)
            If m.MediaMainType = "text" Then
                ' Decoded text parts go through the declared charset. Otherwise Body is the text
                ' exactly as received.
                If transfer = "base64" OrElse transfer = "quoted-printable" Then
                    m.Body = CharsetOf(params).GetString(bytes)
                Else
                    m.Body = body
                End If
            End If

            Dim name As String = Nothing
            If params.ContainsKey("filename") Then
                name = params("filename")
            ElseIf params.ContainsKey("name") Then
                name = params("name")
            End If
            ' A named part of any media type is added to the root as an attachment. It gets its
            ' own MemoryStream over the same decoded bytes.
            If Not String.IsNullOrEmpty(name) Then
                root.Attachments.Add(New Attachment(New MemoryStream(bytes), DecodeWords(name), m.MediaMainType & "/" & m.MediaSubType))
            End If
            Return m
        End Function

        ''' <summary>
        ''' Header names in lower case; folded lines are joined; the first of a repeated header wins.
        ''' </summary>
        Private Shared Function ReadHeaders(ByVal text As String) As Dictionary(Of String, String)
            Dim headers As New Dictionary(Of String, String)
            ' Removing a CRLF that is followed by a space or tab joins a folded line but keeps the
            ' whitespace: "Subject: a", CRLF, " b" becomes "Subject: a b".
            Dim unfolded As String = Regex.Replace(text, "\r\n(?=[ \t])", "")
            For Each line As String In unfolded.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim colon As Integer = line.IndexOf(":"c)
                ' Lines with no colon, or one in first position, are skipped.
                If colon > 0 Then
                    Dim key As String = line.Substring(0, colon).Trim.ToLower
                    If Not headers.ContainsKey(key) Then headers.Add(key, line.Substring(colon + 1).Trim)
                End If
            Next
            Return headers
        End Function

        ''' <summary>
        ''' Returns the value before the first ";" and adds the name=value parameters after it.
        ''' </summary>
        Private Shared Function ReadParameters(ByVal value As String, ByVal params As Dictionary(Of String, String)) As String
            ' A value is either a quoted string, which may contain ";", or runs to the next ";".
            ' For text/plain; charset="utf-8"; format=flowed this stores charset=utf-8 and
            ' format=flowed and returns text/plain. A repeated name keeps its last value.
            For Each p As Match In Regex.Matches(value, ";\s*([^=;\s]+)\s*=\s*(""[^""]*""|[^;]*)")
                params(p.Groups(1).Value) = p.Groups(2).Value.Trim.Trim(""""c)
            Next
            Dim semi As Integer = value.IndexOf(";"c)
            If semi >= 0 Then value = value.Substring(0, semi)
            Return value.Trim
        End Function

        Private Shared Function SplitParts(ByVal body As String, ByVal boundary As String) As List(Of String)
            Dim parts As New List(Of String)
            Dim delimiter As String = "--" & boundary
            Dim current As StringBuilder = Nothing
            ' Lines before the first delimiter (the preamble) are ignored because current is still
            ' Nothing. Each delimiter line closes the part being built.
            For Each line As String In body.Split(New String() {vbCrLf}, StringSplitOptions.None)
                If line.TrimEnd() = delimiter OrElse line.TrimEnd() = delimiter & "--" Then
                    If current IsNot Nothing Then parts.Add(current.ToString())
                    ' Only the closing "--boundary--" line stops the scan, so the epilogue is
                    ' skipped. A part with no delimiter line after it is never added.
                    If line.TrimEnd().EndsWith("--") AndAlso line.TrimEnd() <> delimiter Then Exit For
                    current = New StringBuilder
                ElseIf current IsNot Nothing Then
                    ' Part lines are rejoined with CRLF, and the CRLF before the delimiter line is
                    ' not part of the part.
                    If current.Length > 0 Then current.Append(vbCrLf)
                    current.Append(line)
                End If
            Next
            Return parts
        End Function

        Private Shared Function SplitAddresses(ByVal list As String) As List(Of String)
            Dim result As New List(Of String)
            Dim quoted As Boolean = False
            Dim start As Integer = 0
            For i As Integer = 0 To list.Length - 1
                ' Commas inside double quotes do not split: a quoted display name holding a comma
                ' and its angle-bracket address stay one entry. An empty list gives one empty
                ' entry, which ParseAddress turns into Nothing.
                If list(i) = """"c Then quoted = Not quoted
                If list(i) = ","c AndAlso Not quoted Then
                    result.Add(list.Substring(start, i - start))
                    start = i + 1
                End If
            Next
            result.Add(list.Substring(start))
            Return result
        End Function

        Private Shared Function ParseAddress(ByVal value As String) As EMAIL_ADDRESS
            ' Without angle brackets, the address is the whole value with any parenthesised
            ' comments removed.
            Dim address As String = Regex.Replace(value, "\([^)]*\)", "").Trim
            Dim display As String = ""
            Dim lt As Integer = value.IndexOf("<"c)
            ' With "<", the address is the text up to ">" (or to the end if there is none). The
            ' display name is the text before "<" without its surrounding quotes.
            If lt >= 0 Then
                Dim gt As Integer = value.IndexOf(">"c, lt)
                If gt < 0 Then gt = value.Length
                address = value.Substring(lt + 1, gt - lt - 1).Trim
                display = value.Substring(0, lt).Trim.Trim(""""c).Trim
            End If
            If address = "" Then Return Nothing
            ' A FormatException from the EMAIL_ADDRESS constructor yields Nothing, as an empty
            ' address does.
            Try
                Return New EMAIL_ADDRESS(address, display)
            Catch ex As FormatException
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' RFC 2047 encoded words: =?charset?B?...?= and =?charset?Q?...?=.
        ''' </summary>
        Private Shared Function DecodeWords(ByVal value As String) As String
            ' Whitespace between two adjacent encoded words is dropped so their decoded texts join
            ' directly. Text outside encoded words is left unchanged.
            value = Regex.Replace(value, "(\?=)\s+(=\?)", "$1$2")
            Return Regex.Replace(value, "=\?([^?]+)\?([BbQq])\?([^?]*)\?=", _
                Function(w As Match)
                    Dim bytes() As Byte
                    If w.Groups(2).Value.ToUpper = "B" Then
                        bytes = Convert.FromBase64String(w.Groups(3).Value)
                    Else
                        ' In Q encoding "_" stands for a space, and the rest is quoted-printable.
                        bytes = DecodeQuotedPrintable(w.Groups(3).Value.Replace("_", " "))
                    End If
                    Return GetEncoding(w.Groups(1).Value).GetString(bytes)
                End Function)
        End Function

        Private Shared Function DecodeQuotedPrintable(ByVal text As String) As Byte()
            Dim bytes As New List(Of Byte)
            ' Soft line breaks ("=" at the end of a line) are removed first, joining the lines.
            text = Regex.Replace(text, "=\r\n", "")
            Dim i As Integer = 0
            While i < text.Length
                Dim c As Char = text(i)
                Dim hex As Integer
                ' "=" followed by two hex digits becomes one byte, so "=C3=A9" gives the bytes C3
                ' and A9. An "=" without two hex digits after it is kept as a literal character.
                If c = "="c AndAlso i + 2 < text.Length AndAlso _
                   Integer.TryParse(text.Substring(i + 1, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, hex) Then
                    bytes.Add(CByte(hex))
                    i += 3
                Else
                    ' Other characters are added as their UTF-8 bytes.
                    bytes.AddRange(Encoding.UTF8.GetBytes(CStr(c)))
                    i += 1
                End If
            End While
            Return bytes.ToArray()
        End Function

        Private Shared Function CharsetOf(ByVal params As Dictionary(Of String, String)) As Encoding
            If params.ContainsKey("charset") Then Return GetEncoding(params("charset"))
            Return Encoding.UTF8
        End Function

        ''' <summary>
        ''' An unknown charset name makes Encoding.GetEncoding throw ArgumentException, and UTF-8 is
        ''' used instead.
        ''' </summary>
        Private Shared Function GetEncoding(ByVal charset As String) As Encoding
            Try
                Return Encoding.GetEncoding(charset.Trim)
            Catch ex As ArgumentException
                Return Encoding.UTF8
            End Try
        End Function

        Private Shared Function ParseDate(ByVal value As String) As DateTime
            ' Removing comments, the weekday prefix, and the colon-less offset form rewrites the
            ' value into the "d MMM yyyy H:mm[:ss] zzz" shapes. UT, GMT and Z become +0000, and a
            ' +hhmm offset becomes +hh:mm for zzz.
            value = Regex.Replace(value, "\([^)]*\)", "").Trim
            value = Regex.Replace(value, "^[A-Za-z]+,\s*", "")
            value = Regex.Replace(value, "\s(UT|GMT|Z)$", " +0000")
            value = Regex.Replace(value, "([+-]\d\d)(\d\d)$", "$1:$2")
            Dim stamp As DateTimeOffset
            If DateTimeOffset.TryParseExact(value, New String() {"d MMM yyyy H:mm:ss zzz", "d MMM yyyy H:mm zzz"}, _
                                            CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, stamp) Then
                ' The result is converted to local time.
                Return stamp.LocalDateTime
            End If
            Dim plain As DateTime
            ' Values that fit neither format, such as named zones other than UT or GMT, go through
            ' a general parse. If that fails too, the result is DateTime.MinValue.
            DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, plain)
            Return plain
        End Function

        ''' <summary>
        ''' From the Priority, X-Priority (1-2 high, 4-5 low) and Importance headers.
        ''' </summary>
        Private Shared Function ParsePriority(ByVal headers As Dictionary(Of String, String)) As MailPriority
            Dim value As String = ""
            ' All three headers are joined into one string, each preceded by a space.
            For Each key As String In New String() {"priority", "x-priority", "importance"}
                If headers.ContainsKey(key) Then value &= " " & headers(key).ToLower
            Next
            ' High is tested first, so any high value wins over a low one in another header. "5
            ' (Lowest)" matches only the low pattern, and "3 (Normal)" matches neither.
            If Regex.IsMatch(value, "(^|\s)(urgent|high|1|2)\b") Then Return MailPriority.High
            If Regex.IsMatch(value, "(^|\s)(non-urgent|low|4|5)\b") Then Return MailPriority.Low
            Return MailPriority.Normal
        End Function
    End Class

End Namespace
