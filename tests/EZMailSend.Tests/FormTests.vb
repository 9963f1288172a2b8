Public Class FormTests

    ''' <summary>The switches of an .ezms export, one a line, after its "::" line.</summary>
    Private Function Switches(ByVal sText As String) As String()
        ' Splitting only on CRLF keeps a bare LF inside a value, as the /MESSAGE in C6C7 shows.
        ' Skip(1) drops the "::" header line, and RemoveEmptyEntries drops the empty piece after a
        ' trailing CRLF. A multi-line message typed with CRLF, like FillAll's, still splits into
        ' "/MESSAGE:one" and "two".
        Return sText.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Skip(1).ToArray()
    End Function

    ''' <summary>The last line of a batch export: EZMAILSEND and its switches.</summary>
    Private Function BatchLine(ByVal sText As String) As String
        ' With StringSplitOptions.None, an export ending in CRLF would give an empty last line, so
        ' these comparisons depend on the batch file ending right after the EZMAILSEND line.
        Return sText.Split({vbCrLf}, StringSplitOptions.None).Last()
    End Function

    ''' <summary>Picks a new file named sName through a browse button and gives back its path.</summary>
    Private Function Browse(ByVal b As Button, ByVal sName As String) As String
        ' FileToPick must be set before the click, because the Answer timer types it into the
        ' dialog the button opens. The file is written first so that an Open dialog finds an
        ' existing file. C10 expects a Base64 attachment body made from this one-character
        ' content.
        FileToPick = Path.Combine(NewDir(), sName)
        File.WriteAllText(FileToPick, "x")
        b.PerformClick()
        Return FileToPick
    End Function

    Private Sub AddTo(ByVal f As frmMain, ByVal sAddress As String)
        ' Typing alone does not list the address; Button1 moves txtTo into lstTO, as C2's export
        ' shows.
        f.txtTo.Text = sAddress
        f.Button1.PerformClick()
    End Sub

    ''' <summary>Sets every option a user can set, with file names in the current directory.</summary>
    Private Sub FillAll(ByVal f As frmMain)
        AddTo(f, "a@example.com")
        f.txtCC.Text = "c@example.com"
        f.Button4.PerformClick()
        f.txtBCC.Text = "d@example.com"
        f.ButtonBCC.PerformClick()
        f.txtFrom.Text = "al@example.com"
        f.txtSubject.Text = "Weekly report a/b"
        f.txtSMTP.Text = "smtp.example.com"
        f.cbSMTPAuth.Checked = True
        f.txtUser.Text = "al"
        f.txtPass.Text = "pw"
        f.numPort.Value = 587
        f.cmbSSL.SelectedIndex = 1
        f.cmbPriority.SelectedIndex = 0
        f.cbLogFile.Text = "run.log"
        f.cbLogAppend.Checked = True
        f.cbEnv.Checked = True
        f.cbQuiet.Checked = True
        f.cbHTML.Checked = True
        f.cbPlain.Checked = True
        f.cbIMG.Checked = True
        f.cbRemote.Checked = True
        ' The header box puts back a sample text when it loses focus while empty (see C5), so it
        ' is focused before "A=1" is typed, and the later exports expect /XHEADERS:A=1.
        f.txtHeaders.Focus()
        f.txtHeaders.Text = "A=1"
        f.cbPrepend.Checked = True
        f.cbNoHeader.Checked = True
        f.txtMessage.Text = "one" & vbCrLf & "two"
        f.txtAltMessage.Text = "plain words"
        f.txtAttach.Text = "a.txt"
        f.Button12.PerformClick()
        f.txtEmbed.Text = "e.html"
        f.Button16.PerformClick()
        f.cbAltEmbed.Checked = True
        f.txtEmbed.Text = "alt.txt"
        f.Button16.PerformClick()
    End Sub

    <Fact>
    Public Sub C1StartsUnregisteredAndLoadConfigFillsTheForm()
        ' Answer must be running before ShowForm, because the form shows a notice when it starts.
        ' Each Using ends by disposing the timer.
        Using Answer()
            Dim f As frmMain = ShowForm()
            Assert.EndsWith(" - UNREGISTERED VERSION", f.Text)
            Assert.False(f.Button7.Enabled)
            Assert.False(f.Button10.Enabled)
            Assert.Equal(Color.IndianRed, f.txtBCC.BackColor)

            ' The "::" line is skipped, "a\/b" turns back into "a/b", and "\n" becomes a CRLF in
            ' the text box.
            f.LoadConfig(":: comment" & vbCrLf & "/TO:a@example.com;b@example.com" & vbCrLf & "/CC:c@example.com" & vbCrLf &
                         "/SUBJECT:Report a\/b" & vbCrLf & "/MESSAGE:one\ntwo" & vbCrLf & "/PORT:587")
            Assert.Equal({"a@example.com", "b@example.com"}, f.lstTO.Items.Cast(Of String).ToArray())
            Assert.Equal({"c@example.com"}, f.lstCC.Items.Cast(Of String).ToArray())
            Assert.Equal("Report a/b", f.txtSubject.Text)
            Assert.Equal("one" & vbCrLf & "two", f.txtMessage.Text)
            Assert.Equal(587D, f.numPort.Value)
        End Using
    End Sub

    <Fact>
    Public Sub ValidateFieldsNeedsARecipientAndTheLoginWhenAuthorizationIsTicked()
        Using Answer()
            Dim f As frmMain = ShowForm()
            Assert.False(f.Button8.Enabled)
            f.txtBCC.Text = "x@example.com"
            f.ButtonBCC.PerformClick()
            Assert.True(f.Button8.Enabled)
            Assert.True(f.Button9.Enabled)

            f.txtSMTP.Text = "smtp.example.com"
            f.cbSMTPAuth.Checked = True
            ' With authorization ticked, a recipient is no longer enough: both exports stay
            ' disabled until user and password are both filled, and a user alone still leaves
            ' Button9 off.
            Assert.False(f.Button8.Enabled)
            f.txtUser.Text = "al"
            Assert.False(f.Button9.Enabled)
            f.txtPass.Text = "pw"
            Assert.True(f.Button8.Enabled)

            f.lstBCC.SelectedIndex = 0
            ' Removing the only recipient turns both exports off again, even though the login is
            ' complete.
            f.Button5.PerformClick()
            Assert.False(f.Button8.Enabled)
            Assert.False(f.Button9.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub C2RecipientsAddedAndRemovedReachTheExport()
        Using Answer()
            Dim f As frmMain = ShowForm()
            AddTo(f, "a@example.com")
            AddTo(f, "b@example.com")
            AddTo(f, "e@example.com")
            f.lstTO.SelectedIndex = 0
            f.Button2.PerformClick()
            f.txtCC.Text = "c@example.com"
            f.Button4.PerformClick()
            f.txtBCC.Text = "d@example.com"
            f.ButtonBCC.PerformClick()
            Assert.Equal({"/TO:b@example.com;e@example.com", "/CC:c@example.com", "/BCC:d@example.com"}, Switches(Export(f.Button8, ".ezms")))
        End Using
    End Sub

    <Fact>
    Public Sub C3AttachmentsPickedAndAddedReachTheExport()
        Using Answer()
            Dim f As frmMain = ShowForm()
            AddTo(f, "a@example.com")
            Dim sFile As String = Browse(f.Button13, "report.txt")
            Assert.Equal(sFile, f.txtAttach.Text)
            f.Button12.PerformClick()
            f.txtAttach.Text = "b.txt"
            f.Button12.PerformClick()
            f.lstAttach.SelectedIndex = 1
            ' Index 1 is b.txt, so only the browsed path is left. It is exported with each "/"
            ' written as "\/".
            f.Button11.PerformClick()
            Assert.Equal({"/TO:a@example.com", "/ATTACH:" & sFile.Replace("/", "\/")}, Switches(Export(f.Button8, ".ezms")))
        End Using
    End Sub

    <Fact>
    Public Sub C4EmbedsAndAlternativeEmbedsFollowPlainText()
        Using Answer()
            Dim f As frmMain = ShowForm()
            AddTo(f, "a@example.com")
            Dim sPage As String = Browse(f.Button14, "page.html")
            Assert.Equal(sPage, f.txtEmbed.Text)
            f.Button16.PerformClick()
            f.cbHTML.Checked = True
            f.cbPlain.Checked = True
            f.cbAltEmbed.Checked = True
            For Each sFile As String In {"alt.txt", "gone.txt"}
                f.txtEmbed.Text = sFile
                f.Button16.PerformClick()
            Next
            ' The items are the page, "ALTEMBED: alt.txt" and "ALTEMBED: gone.txt"; index 2
            ' removes gone.txt.
            f.lstEmbed.SelectedIndex = 2
            f.Button15.PerformClick()
            Assert.Equal({sPage, "ALTEMBED: alt.txt"}, f.lstEmbed.Items.Cast(Of String).ToArray())

            ' Unticking Plain keeps the alternative embed in the list but marks it "DISABLED: ".
            ' The export then drops both /PLAIN and /ALTEMBED, and ticking Plain again brings them
            ' back.
            f.cbPlain.Checked = False
            Assert.Equal({sPage, "DISABLED: alt.txt"}, f.lstEmbed.Items.Cast(Of String).ToArray())
            Assert.Equal({"/TO:a@example.com", "/HTML", "/EMBED:" & sPage.Replace("/", "\/")}, Switches(Export(f.Button8, ".ezms")))
            f.cbPlain.Checked = True
            Assert.Equal({"/TO:a@example.com", "/HTML", "/PLAIN", "/ALTEMBED:alt.txt", "/EMBED:" & sPage.Replace("/", "\/")}, Switches(Export(f.Button8, ".ezms")))
        End Using
    End Sub

    <Fact>
    Public Sub C5EveryOptionReachesTheExport()
        Using Answer()
            Dim f As frmMain = ShowForm()
            FillAll(f)
            ' The browsed log path replaces "run.log" from FillAll, so the /LOGFILE switch carries
            ' a full path with its slashes escaped.
            Dim sLog As String = Browse(f.Button6, "mail.log")
            Assert.Equal({"/TO:a@example.com", "/FROM:al@example.com", "/SUBJECT:Weekly report a\/b", "/MESSAGE:one", "two", "/HTML", "/IMG", "/REMOTE", "/PLAIN",
                          "/ALTMESSAGE:plain words", "/ALTEMBED:alt.txt", "/CC:c@example.com", "/BCC:d@example.com", "/SMTP:smtp.example.com", "/USER:al", "/PASS:pw",
                          "/PORT:587", "/SSL", "/PRIORITY:high", "/XHEADERS:A=1", "/LOGFILE:" & sLog.Replace("/", "\/"), "/LOGAPPEND", "/ENV", "/QUIET", "/ATTACH:a.txt", "/EMBED:e.html", "/NOHEADER"},
                         Switches(Export(f.Button8, ".ezms")))

            ' cbRemote depends on cbIMG and is disabled once IMG is off.
            f.cbIMG.Checked = False
            Assert.False(f.cbRemote.Enabled)
            f.txtHeaders.Text = ""
            ' Moving focus away from the emptied header box brings back the sample text. That text
            ' disables cbPrepend and is not exported: no "HEADERS" switch appears, while /NOHEADER
            ' does not contain that word.
            f.txtSubject.Focus()
            Assert.Equal("header1=value;header2=value2", f.txtHeaders.Text)
            Assert.False(f.cbPrepend.Enabled)
            Assert.DoesNotContain("HEADERS", Export(f.Button8, ".ezms"))
        End Using
    End Sub

    <Fact>
    Public Sub C6C7ExportsWriteTheSwitchesTheFormShows()
        Using Answer()
            Dim f As frmMain = ShowForm()
            AddTo(f, "a@example.com")
            f.txtSubject.Text = "Report a/b"
            f.txtMessage.Text = "one" & vbLf & "two/three"
            f.cbEnv.Checked = True
            ' In the .ezms file the bare LF stays raw inside /MESSAGE, since only CRLF ends a line
            ' there. The batch line below writes it as "\n" instead. Both escape "/" as "\/".
            Assert.Equal({"/TO:a@example.com", "/SUBJECT:Report a\/b", "/MESSAGE:one" & vbLf & "two\/three", "/ENV"}, Switches(Export(f.Button8, ".ezms")))
            Dim sBatch As String = Export(f.Button9, ".bat")
            Assert.StartsWith(":: File Generated by EZMailSend Configuration File Creator on ", sBatch)
            Assert.EndsWith(vbCrLf & "@ECHO OFF" & vbCrLf & "EZMAILSEND.EXE /TO:a@example.com /SUBJECT:Report a\/b /MESSAGE:one\ntwo\/three /ENV", sBatch)
        End Using
    End Sub

    <Fact>
    Public Sub C8C9ExportsReadBackGiveTheSameForm()
        Using Answer()
            Dim f As frmMain = ShowForm()
            FillAll(f)
            ' Each export sets FileToPick to a new path, so the two files do not overwrite each
            ' other.
            Dim sConfig As String = Export(f.Button8, ".ezms"), sBatch As String = Export(f.Button9, ".bat")

            Dim fConfig As frmMain = ShowForm()
            fConfig.LoadConfig(sConfig)
            ' A round trip through LoadConfig must give the same switches. For the batch file only
            ' its last line is compared, because its first line carries the creation time.
            Assert.Equal(Switches(sConfig), Switches(Export(fConfig.Button8, ".ezms")))
            Dim fBatch As frmMain = ShowForm()
            fBatch.LoadConfig(sBatch)
            Assert.Equal(BatchLine(sBatch), BatchLine(Export(fBatch.Button9, ".bat")))
            ' Loading a batch file does not register the form, so the two buttons that are off
            ' while unregistered stay disabled.
            Assert.False(fBatch.Button7.Enabled Or fBatch.Button10.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub C10AnExportedFileIsSentByEZMailSend()
        Dim m As String = Mark()
        Using Answer()
            Dim f As frmMain = ShowForm()
            AddTo(f, "bob@example.com")
            f.txtFrom.Text = "al@example.com"
            f.txtSubject.Text = m
            f.txtMessage.Text = "Hello" & vbCrLf & "from EZMSCreator"
            f.txtSMTP.Text = "127.0.0.1"
            f.numPort.Value = CDec(SmtpPort)
            Dim sFile As String = Browse(f.Button13, "report.txt")
            f.Button12.PerformClick()
            Dim sConfig As String = Export(f.Button8, ".ezms")
            ' Loading the export back must restore the browsed attachment path exactly and export
            ' the same switches again.
            f.LoadConfig(sConfig)
            Assert.Equal({sFile}, f.lstAttach.Items.Cast(Of String).ToArray())
            Assert.Equal(Switches(sConfig), Switches(Export(f.Button8, ".ezms")))
        End Using
        ' After the Using block, FileToPick still holds the .ezms path that Export picked last, so
        ' EZMailSend is sent the form's own export. Its "/" characters are escaped for the command
        ' line.
        Assert.Contains("Success: The E-Mail has been sent", RunMail(NewDir(), NewDir(), "", "/config:" & FileToPick.Replace("/", "\/")))
        ' The textbox's CRLF becomes two body lines, and the attachment body is the Base64 of what
        ' Browse wrote into report.txt.
        Assert.Matches("X-RcptTo: bob@example.com\r?\n[\s\S]*\nHello\r?\nfrom EZMSCreator\r?\n[\s\S]*filename=report.txt\s+eA==\s", Message(m))
    End Sub

End Class
