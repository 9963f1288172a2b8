' Runs the EZMailSend program end to end. Each test starts it as a separate process through Send
' or RunMail from Helpers, then reads the messages the local SMTP server stored and matches their
' headers and bodies. Each test puts a fresh Mark in its subject, so Delivered and Message pick
' out only that test's mail from the shared mail folder. Send gives every run a new home folder,
' so saved settings never carry over between runs; E5 and E7 pass their own sHome to RunMail so
' settings persist across their calls. Several tests check the reduced behaviour of an
' unregistered copy.
Imports System.Text.RegularExpressions

Public Class EZMailSendTests

    ''' <summary>
    ''' The text printed beside each switch that needs registration; E12 expects it for five
    ''' switches.
    ''' </summary>
    Private Const sFeatureOff As String = "Feature Disabled, Please Register!"

    <Fact>
    Public Sub E1SendsFromSwitches()
        Dim m As String = Mark()
        ' The pieces of a switch value arrive as separate arguments and are expected to be joined
        ' with single spaces, with \n giving a line break and \/ a plain slash, so the body reads
        ' "Line one", then "Line a/b".
        Dim sOut As String = Send(NewDir(), "", "/to:bob@example.com;carol@example.com", "/cc:dave@example.com", "/subject:Hi", m, "/message:Line", "one\nLine", "a\/b")
        Assert.Contains("Success: The E-Mail has been sent", sOut)
        Dim sMail As String = Message(m)
        Assert.Contains("To: bob@example.com, carol@example.com", sMail)
        Assert.Contains("Cc: dave@example.com", sMail)
        Assert.Contains("From: al@example.com", sMail)
        Assert.Contains("Subject: Hi " & m, sMail)
        ' \r? accepts body lines ending in either LF or CRLF as the server stored them.
        Assert.Matches("\nLine one\r?\nLine a/b\r?\n", sMail)
    End Sub

    <Fact>
    Public Sub E2AttachesEachFile()
        Dim sDir As String = NewDir(), m As String = Mark()
        File.WriteAllText(Path.Combine(sDir, "a.txt"), "alpha")
        File.WriteAllBytes(Path.Combine(sDir, "b.bin"), {1, 2, 3})
        ' a.txt is relative and found in the working folder sDir; the second attachment is an
        ' absolute path with its slashes written as \/, the same escape the message switch uses.
        Send(sDir, "", "/to:bob@example.com", "/subject:" & m, "/message:files", "/attach:a.txt;" & Path.Combine(sDir, "b.bin").Replace("/", "\/"))
        ' These are the Base64 forms of the contents, "alpha" as YWxwaGE= and the bytes 1, 2, 3 as
        ' AQID, so a match shows the bytes were attached unchanged.
        Assert.Matches("filename=a.txt\s+YWxwaGE=\s", Message(m))
        Assert.Matches("filename=b.bin\s+AQID\s", Message(m))
    End Sub

    <Fact>
    Public Sub E3SendsHtmlWithAPlainTextAlternative()
        Dim m As String = Mark()
        Send(NewDir(), "", "/to:bob@example.com", "/subject:" & m, "/message:<b>bold-Ж<\/b>", "/html", "/plain", "/altmessage:plain-é")
        Dim sMail As String = Message(m)
        Assert.Contains("Content-Type: multipart/alternative", sMail)
        ' Accented and non-Latin letters reach both views intact, as UTF-8.
        Assert.Matches("content-type: text/plain; charset=utf-8\s+content-transfer-encoding: quoted-printable\s+plain-=C3=A9\s", sMail)
        ' Exactly one HTML part must carry Ж as its UTF-8 quoted-printable bytes with the escaped
        ' slash restored, and the next line rules out any second HTML part.
        Assert.Single(Regex.Matches(sMail, "content-type: text/html[^\n]*\s+content-transfer-encoding: quoted-printable\s+<b>bold-=D0=96</b>").Cast(Of Match))
        Assert.Single(Regex.Matches(sMail, "content-type: text/html").Cast(Of Match))
    End Sub

    <Fact>
    Public Sub E4SendsAConfigFileToItsFirstRecipientOnly()
        Dim sDir As String = NewDir(), m As String = Mark()
        File.WriteAllText(Path.Combine(sDir, "mail.ezms"), ":: saved" & vbCrLf & "/TO:bob@example.com;carol@example.com" & vbCrLf & "/FROM:al@example.com" & vbCrLf &
                          "/SUBJECT:" & m & vbCrLf & "/MESSAGE:one\ntwo" & vbCrLf & "/SMTP:127.0.0.1" & vbCrLf & "/PORT:" & SmtpPort & vbCrLf)
        ' Both the /config: form and a bare file name load the saved file, and the first run must
        ' print the notice that only the first recipient is used.
        Assert.Contains("(Using Only First Recipient, Please Register!)", RunMail(sDir, NewDir(), "", "/config:mail.ezms"))
        RunMail(sDir, NewDir(), "", "mail.ezms")
        Dim aMails() As String = Delivered(m)
        ' Two runs give two stored mails, and each must go only to bob, with carol dropped and the
        ' saved \n turned into a line break.
        Assert.Equal(2, aMails.Length)
        For Each sMail As String In aMails
            Assert.Matches("X-RcptTo: bob@example.com\r?\n", sMail)
            Assert.DoesNotContain("carol", sMail)
            Assert.Matches("\none\r?\ntwo\r?\n", sMail)
        Next
    End Sub

    <Fact>
    Public Sub E5SavedDefaultsSendLaterMailsAndClear()
        Dim sDir As String = NewDir(), sHome As String = NewDir(), m As String = Mark()
        ' /set saves the switches under sHome; the printed summary masks the password, and neither
        ' the output nor values.xml may hold it in plain text.
        Dim sOut As String = RunMail(sDir, sHome, "", "/set", "/from:al@example.com", "/smtp:127.0.0.1", "/port:" & SmtpPort, "/user:al", "/pass:s3cret")
        Assert.Contains("  SMTP Pass:   ******" & vbNewLine & "  Using SSL:   Off" & vbNewLine & "  Set:         On (Success: Your settings have been saved!)", sOut)
        Assert.DoesNotContain("s3cret", sOut & Settings(sHome))

        Assert.Contains("SMTP Pass:   ******", RunMail(sDir, sHome, "", "/to:bob@example.com", "/subject:" & m, "/message:x"))
        Assert.Contains("From: al@example.com", Message(m))

        ' An empty /smtp: saved with /set clears the server, so the next run falls back to
        ' localhost; /debug keeps that run from sending.
        RunMail(sDir, sHome, "", "/set", "/smtp:")
        Assert.Contains("SMTP Server: localhost (/SMTP missing, localhost used)", RunMail(sDir, sHome, "", "/to:bob@example.com", "/subject:x", "/message:x", "/debug"))
    End Sub

    <Fact>
    Public Sub E6PrintsHelpOrUsageAndSendsNothing()
        Dim sDir As String = NewDir(), m As String = Mark()
        ' /? prints the full help, and a run without /MESSAGE prints only the missing-field
        ' notice; the third run repeats /smtp, which Send also adds, and must print the full help,
        ' with no mail delivered.
        Assert.Contains("/PAUSE     Optional switch", RunMail(sDir, NewDir(), "", "/?"))
        Dim sOut As String = Send(sDir, "", "/to:bob@example.com", "/subject:" & m)
        Assert.Contains("  /MESSAGE:  Required field.", sOut)
        Assert.DoesNotContain("/PAUSE     Optional switch", sOut)
        Assert.Contains("/PAUSE     Optional switch", Send(sDir, "", "/to:bob@example.com", "/subject:" & m, "/message:x", "/smtp:127.0.0.1"))
        Assert.Empty(Delivered(m))
    End Sub

    <Fact>
    Public Sub E7RegistrationRefusesEachBadTry()
        Dim sDir As String = NewDir(), sHome As String = NewDir()
        ' Each try fails at a different check: the name "Al", a serial not shaped 4-4-4-4-2, then
        ' a well-shaped serial the registration check refuses. /register reads the name, serial
        ' and an N to the retry prompt from standard input, and no name may be saved.
        Assert.Contains("Invalid name! You are not registered.", RunMail(sDir, sHome, "", "/regname:Al", "/regserial:x"))
        Assert.Contains("Invalid serial! You are not registered.", RunMail(sDir, sHome, "", "/regname:Alice", "/regserial:AB12-CD34"))
        Assert.Contains("Invalid registration! You are not registered.", RunMail(sDir, sHome, "", "/regname:Alice", "/regserial:AB12-CD34-EF56-7890-Z9"))
        Assert.Contains("Invalid registration! Do you want to retry?", RunMail(sDir, sHome, "Alice" & vbLf & "AB12-CD34-EF56-7890-Z9" & vbLf & "N" & vbLf, "/register"))
        Assert.DoesNotContain("Alice", Settings(sHome))
    End Sub

    <Fact>
    Public Sub E8LogsEachRunAndAppends()
        Dim sDir As String = NewDir(), m1 As String = Mark(), m2 As String = Mark()
        For Each m As String In {m1, m2}
            ' /logappend makes the second run add to run.log instead of replacing it, so both
            ' subjects appear in order.
            Send(sDir, "", "/to:bob@example.com", "/subject:" & m, "/message:x", "/logfile:run.log", "/logappend")
        Next
        Assert.Matches("Subject:     " & m1 & "[\s\S]*Success: The E-Mail has been sent[\s\S]*Subject:     " & m2 & "[\s\S]*Success", File.ReadAllText(Path.Combine(sDir, "run.log")))
    End Sub

    <Fact>
    Public Sub E9ExpandsEnvironmentVariables()
        Dim sDir As String = NewDir(), m As String = Mark()
        Environment.SetEnvironmentVariable("EZMS_WHO", "World")
        ' With /env, %NAME% is expanded regardless of case, the undefined %nosuchvar% becomes
        ' empty, and %cd% gives the working folder sDir.
        Send(sDir, "", "/env", "/to:bob@example.com", "/subject:" & m, "%EZMS_WHO%", "/message:Hi", "%ezms_who%%nosuchvar%!", "in", "%cd%")
        Assert.Contains("Subject: " & m & " World", Message(m))
        Assert.Contains("Hi World! in " & sDir, Message(m))
    End Sub

    <Fact>
    Public Sub E10TakesTheMessageFromStandardInput()
        Dim m1 As String = Mark(), m2 As String = Mark()
        ' Without /message the piped text is the whole body; with /message the piped text follows
        ' it after a blank line.
        Send(NewDir(), "piped 1" & vbLf & "piped 2" & vbLf, "/to:bob@example.com", "/subject:" & m1)
        Assert.Matches("\npiped 1\r?\npiped 2\r?\n", Message(m1))
        Send(NewDir(), "piped body", "/to:bob@example.com", "/subject:" & m2, "/message:first")
        Assert.Matches("\nfirst\r?\n\r?\npiped body\r?\n", Message(m2))
    End Sub

    <Fact>
    Public Sub E11DebugBuildsTheMessageWithoutSending()
        Dim m As String = Mark()
        ' /debug alone builds and shows the message but sends it nowhere, so no stored mail
        ' carries the mark.
        Dim sOut As String = Send(NewDir(), "", "/to:bob@example.com", "/subject:" & m, "/message:x", "/debug")
        Assert.Contains("*** RUNNING IN DEBUG MODE ***", sOut)
        Assert.Contains("Mail not sent because EZMailSend is in debug mode without /DEBUGSEND.", sOut)
        Assert.Empty(Delivered(m))
    End Sub

    <Fact>
    Public Sub E12RegisteredOnlySwitchesAreDroppedWhileUnregistered()
        Dim sDir As String = NewDir(), m As String = Mark()
        File.WriteAllText(Path.Combine(sDir, "e.txt"), "embedded words")
        ' Every one of these switches needs registration, so each is listed as disabled and none
        ' of them changes the delivered mail.
        Dim sOut As String = Send(sDir, "", "/to:bob@example.com", "/bcc:eve@example.com", "/embed:e.txt", "/priority:high", "/headers:X-Ezms-Test=1", "/quiet", "/subject:" & m, "/message:body")
        For Each sLine As String In {"Blind Copy:  ", "Embedded:    ", "Priority:    ", "Headers:     ", "Quiet Mode:  "}
            Assert.Contains(sLine & sFeatureOff, sOut)
        Next
        Dim sMail As String = Message(m)
        Assert.Matches("X-RcptTo: bob@example.com\r?\n", sMail)
        Assert.DoesNotContain("eve@", sMail)
        Assert.DoesNotContain("X-Ezms-Test", sMail)
        Assert.DoesNotContain("embedded words", sMail)
        Assert.DoesNotContain("Importance: high", sMail)
    End Sub

    <Fact>
    Public Sub AMissingAttachmentIsAnErrorAndSendsNothing()
        Dim m As String = Mark()
        ' An attachment that cannot be found stops the run with an error naming it, before
        ' anything is sent.
        Dim sOut As String = Send(NewDir(), "", "/to:bob@example.com", "/subject:" & m, "/message:x", "/attach:nothere.txt")
        Assert.Matches("Error: .*nothere.txt", sOut)
        Assert.Empty(Delivered(m))
    End Sub

End Class
