Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Sysavia.Common
Imports Sysavia.Common.Logging
Imports Xunit

Namespace CommonTests

    ' E-mail addresses, and a mail sent through an SMTP server on 127.0.0.1 (Debian's python3 smtpd).
    Public Class EmailTests

        Private ReadOnly logger As New AdvancedLogger("CommonTests")

        Private Const Server As String = "import smtpd, asyncore, sys" & vbLf &
            "class S(smtpd.SMTPServer):" & vbLf &
            "    def process_message(self, peer, mailfrom, rcpttos, data, **kw):" & vbLf &
            "        open(sys.argv[2], 'ab').write(('RCPT ' + ','.join(rcpttos) + '\n').encode() + data)" & vbLf &
            "S(('127.0.0.1', int(sys.argv[1])), None)" & vbLf &
            "print('ready', flush=True)" & vbLf &
            "asyncore.loop()"

        ''' <summary>
        ''' Binding to port 0 makes the OS choose a free port. Stopping the listener releases it for
        ''' the next user.
        ''' </summary>
        Friend Shared Function FreePort() As Integer
            Dim l As New TcpListener(IPAddress.Loopback, 0)
            l.Start()
            FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
            l.Stop()
        End Function

        <Fact>
        Public Sub Addresses_CheckedAndParsed()
            Assert.True(EmailFuncs.IsEmailValid("ops@example.com"))
            Assert.False(EmailFuncs.IsEmailValid("ops@example"))
            Assert.False(EmailFuncs.IsEmailValid(Nothing))
            Dim err As String = ""
            ' Both ";" and "," separate addresses. An invalid entry is skipped, and err names it.
            Dim list = EmailFuncs.ParseEmailAddresses("a@example.com; bad-entry, b@example.org", err, logger)
            Assert.Equal({"a@example.com", "b@example.org"}, list.Select(Function(m) m.Address))
            Assert.Contains("bad-entry", err)
            ' The image name is the folder, then the prefix and the original file name joined by
            ' "_", giving up/Welcome_logo.png.
            Assert.EndsWith(Path.Combine("up", "Welcome_logo.png"), EmailFuncs.GetEmbeddedImageFileName("up", "Welcome", "/tmp/logo.png"))
        End Sub

        <Fact>
        Public Sub Send_MailArrivesWithEmbeddedImage()
            ' A new GUID folder keeps each run's script, image and mail apart.
            Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "EmailTests" & Guid.NewGuid().ToString("N"))).FullName
            File.WriteAllBytes(Path.Combine(dir, "logo.png"), {1, 2, 3})
            Dim outFile = Path.Combine(dir, "mail.txt")
            File.WriteAllText(Path.Combine(dir, "smtp.py"), Server)
            Dim port = FreePort()
            ' The working directory is dir, so the relative smtp.py and mail.txt resolve there.
            ' stdout is redirected so the test can read "ready".
            Using py = Process.Start(New ProcessStartInfo("/usr/bin/python3", $"-W ignore smtp.py {port} mail.txt") With {.WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardOutput = True})
                Try
                    ' Waiting for "ready" makes sure the server is bound before Send connects.
                    Assert.Equal("ready", py.StandardOutput.ReadLine())
                    ' err still holds an earlier call's text: Send starts from an empty one.
                    Dim toAddr = "a@example.com; b@example.org", cc = "", err = "Invalid e-mail address: nobody. "
                    Dim ok = EmailFuncs.Send(toAddr, "<p>Hello</p><img src=""logo.png"">", "Report", "", "", "ops@example.com", dir,
                                             "127.0.0.1", port.ToString(), False, False, err, logger, cc)
                    Assert.True(ok, err)
                    ' toAddr is passed by reference and comes back normalised to comma-separated
                    ' addresses.
                    Assert.Equal("a@example.com,b@example.org", toAddr)
                    Dim mail = ""
                    ' The server writes the file on its own schedule, so this polls up to 50 times
                    ' at 100 ms, about 5 seconds in all.
                    For i = 1 To 50
                        If File.Exists(outFile) Then mail = File.ReadAllText(outFile)
                        If mail.Contains("Report") Then Exit For
                        System.Threading.Thread.Sleep(100)
                    Next
                    Assert.Contains("RCPT a@example.com,b@example.org", mail)
                    Assert.Contains("Subject: Report", mail)
                    ' The relative logo.png in the body becomes cid:img0, and the attachment
                    ' carries the matching Content-ID. ToLower lets the header match in any letter
                    ' case.
                    Assert.Contains("cid:img0", mail)
                    Assert.Contains("content-id: <img0>", mail.ToLower())

                    ' A closed port reports its error.
                    Dim okTo = "a@example.com", err3 = ""
                    ' A fresh FreePort result has no listener, so Send fails and fills err3.
                    Assert.False(EmailFuncs.Send(okTo, "x", "s", "", "", "ops@example.com", "", "127.0.0.1", FreePort().ToString(), False, False, err3, logger))
                    Assert.NotEmpty(err3)
                Finally
                    ' Kill in Finally stops the server even when an assertion above fails.
                    py.Kill()
                End Try
            End Using
        End Sub
    End Class
End Namespace
