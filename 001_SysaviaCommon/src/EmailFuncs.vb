' Builds and sends one SMTP message. The recipient lists are parsed and checked first, then local
' images that the HTML refers to are embedded, attachments are added, and SmtpClient sends the
' mail. Send reports through its return value and the ByRef err string instead of throwing. It
' also rewrites the ByRef address lists to the addresses actually used. ParseEmailAddresses and
' IsEmailValid serve Send and can also be called on their own.
Imports System.Net.Mail
Imports Sysavia.Common.Logging
Imports System.IO
Imports System.Text.RegularExpressions
Public Class EmailFuncs

    Public Shared Function Send(ByRef ToEmail As String, htmlMsg As String, subject As String, user As String, password As String, fromAddr As String, uploadDirPath As String, _
                                        emailServerHost As String, emailServerPort As String, authBefore As Boolean, useSSL As Boolean, ByRef err As String, logger As AdvancedLogger, Optional ByRef CCemail As String = "", Optional ByRef BCCemail As String = "", _
                                           Optional ByVal attachments As String = "", Optional isHtml As Boolean = True) As Boolean
        ' err is shared with the three parse calls below, which append to it. It must start empty
        ' so that a non-empty err after them means some address was bad.
        err = ""
        Try
            Using msg As New MailMessage()
                msg.From = New MailAddress(fromAddr)
                msg.Subject = subject
                msg.IsBodyHtml = isHtml
                ' Each list is parsed and handed back holding only the addresses sent to.
                Dim tos = ParseEmailAddresses(ToEmail, err, logger)
                Dim ccs = ParseEmailAddresses(CCemail, err, logger)
                Dim bccs = ParseEmailAddresses(BCCemail, err, logger)
                ' One invalid address in any of the three lists stops the send, even when valid
                ' addresses remain.
                If Not String.IsNullOrEmpty(err) Then Return False
                If tos.Count = 0 Then err = "No recipient." : Return False
                tos.ForEach(Sub(a) msg.To.Add(a))
                ccs.ForEach(Sub(a) msg.CC.Add(a))
                bccs.ForEach(Sub(a) msg.Bcc.Add(a))
                ToEmail = String.Join(",", tos.Select(Function(a) a.Address))
                CCemail = String.Join(",", ccs.Select(Function(a) a.Address))
                BCCemail = String.Join(",", bccs.Select(Function(a) a.Address))

                ' Images of uploadDirPath named by an <img src> of the HTML are embedded and
                ' referred to by content id.
                Dim body = htmlMsg
                Dim images As New List(Of LinkedResource)
                If isHtml AndAlso Not String.IsNullOrEmpty(uploadDirPath) Then
                    ' Distinct keeps each src value once, so a picture used twice gets one
                    ' LinkedResource. Replace then swaps every occurrence of that text in the
                    ' body.
                    For Each src In Regex.Matches(htmlMsg, "src\s*=\s*[""']([^""']+)[""']", RegexOptions.IgnoreCase).Cast(Of Match)().Select(Function(m) m.Groups(1).Value).Distinct()
                        ' Only the file name part of src is used, so a src of images/logo.png is
                        ' looked up as logo.png directly inside uploadDirPath. A src with no
                        ' matching file stays unchanged.
                        Dim imgPath = Path.Combine(uploadDirPath, Path.GetFileName(src))
                        If Not File.Exists(imgPath) Then Continue For
                        ' Content ids follow the number of images already added, giving img0, img1
                        ' and so on.
                        Dim img As New LinkedResource(imgPath) With {.ContentId = "img" & images.Count}
                        images.Add(img)
                        body = body.Replace(src, "cid:" & img.ContentId)
                    Next
                End If
                If images.Count > 0 Then
                    Dim view = AlternateView.CreateAlternateViewFromString(body, Nothing, "text/html")
                    images.ForEach(Sub(i) view.LinkedResources.Add(i))
                    ' The plain-text body goes first; the HTML view with its images is the preferred one.
                    msg.Body = HtmlFuncs.StripHTMLTags(body)
                    msg.IsBodyHtml = False
                    msg.AlternateViews.Add(view)
                Else
                    msg.Body = body
                End If

                ' Attachments are file paths separated by ";".
                For Each att In Split(attachments, ";").Select(Function(a) a.Trim()).Where(Function(a) a <> "")
                    msg.Attachments.Add(New Attachment(att))
                Next

                ' CInt throws for a non-numeric port. Like SMTP and attachment-file errors, that
                ' exception lands in the Catch below and is returned through err.
                Using client As New SmtpClient(emailServerHost, CInt(emailServerPort))
                    client.EnableSsl = useSSL
                    ' authBefore: the server wants the user to log in before it takes the mail.
                    If authBefore Then client.Credentials = New System.Net.NetworkCredential(user, password)
                    client.Send(msg)
                End Using
            End Using
            logger.Info("EmailFuncs.Send() - mail '" & subject & "' sent to " & ToEmail)
            Return True
        Catch ex As Exception
            err = ex.Message
            logger.Error(ex)
            Return False
        End Try
    End Function

    Public Shared Function IsEmailValid(emailAddr As String) As Boolean
        Return emailAddr IsNot Nothing AndAlso Regex.IsMatch(emailAddr, "^[^@\s<>,;""]+@[^@\s<>,;""]+\.[^@\s<>,;""]+$")
    End Function
    Public Shared Function GetEmbeddedImageFileName(uploadPath As String, templateName As String, originalFileName As String) As String
        ' An image uploaded for a template is stored in uploadPath under the template's name.
        Return Path.Combine(uploadPath, templateName & "_" & Path.GetFileName(originalFileName))
    End Function

    Public Shared Function ParseEmailAddresses(inputText As String, ByRef validationError As String, logger As AdvancedLogger) As List(Of MailAddress)
        ' Addresses are separated by ",", ";" or white space; each bad one is named in validationError.
        Dim result As New List(Of MailAddress)
        ' A null inputText is read as empty and yields an empty list. Runs of separators count as
        ' one split, so two valid addresses joined by "; " give two entries.
        For Each addr In Regex.Split(If(inputText, ""), "[,;\s]+").Where(Function(a) a <> "")
            If IsEmailValid(addr) Then
                result.Add(New MailAddress(addr))
            Else
                validationError &= "Invalid e-mail address: " & addr & ". "
                logger.Warning("EmailFuncs.ParseEmailAddresses() - invalid e-mail address: " & addr)
            End If
        Next
        Return result
    End Function


End Class
