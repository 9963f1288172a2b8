' Reads a slash-switch configuration string into the form's controls and then derives the settings
' that depend on each other. LoadConfig first turns every switch into a split marker, clears the
' form to defaults, and splits the string into one segment per switch. It then fills the lists,
' text boxes, check boxes and combos from each segment. After that it fixes dependent states
' (alternate view tab, SMTP auth, disabled alternate embeds, remote images), rebuilds the
' semicolon-joined sTo, sCC, sBCC, sAttach, sEmbed and sAltEmbed fields from the lists, and merges
' header switches. It ends by calling ValidateFields, which enables Button8 and Button9 only when
' the recipient and authorization rules hold.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Functions and Subs"


    'Load Config String
    Public Sub LoadConfig(ByVal sConfigStr As String)
        Dim i As Object
        Dim ListItem As Object
        Dim sXHeadersSwitch As String
        Dim sHeadersSwitch As String
        Dim sArray() As String
        Dim saItems() As String
        Dim sItem As String
        Dim s As String
        Dim sTemp As String

        Try
            ' Each known switch loses its slash and gets a marker in front, so the split below
            ' starts a new segment at every switch. CompareMethod.Text makes the match
            ' case-insensitive, so "/TO:" is found too.
            sConfigStr = Replace(sConfigStr, "/to:", "ÿÿÿÿ____switch____ÿÿÿÿto:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/from:", "ÿÿÿÿ____switch____ÿÿÿÿfrom:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/subject:", "ÿÿÿÿ____switch____ÿÿÿÿsubject:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/message:", "ÿÿÿÿ____switch____ÿÿÿÿmessage:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/altmessage:", "ÿÿÿÿ____switch____ÿÿÿÿaltmessage:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/smtp:", "ÿÿÿÿ____switch____ÿÿÿÿsmtp:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/user:", "ÿÿÿÿ____switch____ÿÿÿÿuser:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/pass:", "ÿÿÿÿ____switch____ÿÿÿÿpass:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/port:", "ÿÿÿÿ____switch____ÿÿÿÿport:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/ssl", "ÿÿÿÿ____switch____ÿÿÿÿssl", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/nossl", "ÿÿÿÿ____switch____ÿÿÿÿnossl", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/cc:", "ÿÿÿÿ____switch____ÿÿÿÿcc:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/bcc:", "ÿÿÿÿ____switch____ÿÿÿÿbcc:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/attach:", "ÿÿÿÿ____switch____ÿÿÿÿattach:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/embed:", "ÿÿÿÿ____switch____ÿÿÿÿembed:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/altembed:", "ÿÿÿÿ____switch____ÿÿÿÿaltembed:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/priority:", "ÿÿÿÿ____switch____ÿÿÿÿpriority:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/logfile:", "ÿÿÿÿ____switch____ÿÿÿÿlogfile:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/headers:", "ÿÿÿÿ____switch____ÿÿÿÿheaders:", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/xheaders:", "ÿÿÿÿ____switch____ÿÿÿÿxheaders:", 1, -1, CompareMethod.Text)

            ' A bare /logfile gives a segment with no colon, which the "logfile:" test below does
            ' not match.
            sConfigStr = Replace(sConfigStr, "/logfile", "ÿÿÿÿ____switch____ÿÿÿÿlogfile", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/logappend", "ÿÿÿÿ____switch____ÿÿÿÿlogappend", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/noheader", "ÿÿÿÿ____switch____ÿÿÿÿnoheader", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/html", "ÿÿÿÿ____switch____ÿÿÿÿhtml", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/plain", "ÿÿÿÿ____switch____ÿÿÿÿplain", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/img", "ÿÿÿÿ____switch____ÿÿÿÿimg", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/remote", "ÿÿÿÿ____switch____ÿÿÿÿremote", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/quiet", "ÿÿÿÿ____switch____ÿÿÿÿquiet", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/env", "ÿÿÿÿ____switch____ÿÿÿÿenv", 1, -1, CompareMethod.Text)

            ' An escaped "\/" is hidden behind its own marker before the next line turns every
            ' remaining slash into a split marker. Slashes that are not known switches therefore
            ' still start a new segment, but that segment matches none of the tests below and is
            ' ignored. Each escaped slash comes back as a plain "/" at the top of the loop.
            sConfigStr = Replace(sConfigStr, "\/", "ÿÿÿÿ____forwardslash____ÿÿÿÿ", 1, -1, CompareMethod.Text)
            sConfigStr = Replace(sConfigStr, "/", "ÿÿÿÿ____switch____ÿÿÿÿ", 1, -1, CompareMethod.Text)

            ' The whole form is reset before parsing, so nothing from a previously loaded config
            ' survives. Switches that are absent keep these defaults: port 25, priority index 1
            ' (between high at 0 and low at 2), SSL index 0, and the gray placeholder in
            ' txtHeaders.
            lstTO.Items.Clear()
            lstCC.Items.Clear()
            lstBCC.Items.Clear()
            lstAttach.Items.Clear()
            lstEmbed.Items.Clear()

            txtSubject.Text = ""
            txtTo.Text = ""
            txtFrom.Text = ""
            txtCC.Text = ""
            txtBCC.Text = ""
            cbLogFile.Text = ""
            txtAttach.Text = ""
            txtEmbed.Text = ""
            txtSMTP.Text = ""
            numPort.Value = 25
            txtUser.Text = ""
            txtPass.Text = ""
            txtMessage.Text = ""
            txtAltMessage.Text = ""
            cbAltEmbed.Checked = False
            cbEnv.Checked = False
            cbHTML.Checked = False
            cbIMG.Checked = False
            cbNoHeader.Checked = False
            cbPlain.Checked = False
            cbQuiet.Checked = False
            cbSMTPAuth.Checked = False
            cbPrepend.Checked = False
            cmbPriority.SelectedIndex = 1
            cmbSSL.SelectedIndex = 0
            cbLogAppend.Checked = False
            txtHeaders.Text = "header1=value;header2=value2"
            txtHeaders.ForeColor = SystemColors.GrayText
            cbRemote.Checked = False

            sHeadersSwitch = ""
            sXHeadersSwitch = ""

            sArray = Split(sConfigStr, "ÿÿÿÿ____switch____ÿÿÿÿ")
            s = ""
            ' For every segment, each prefix test is run in turn. A repeated single-value switch
            ' such as from: or smtp: overwrites the earlier one, so the last occurrence wins,
            ' while list switches append.
            For i = LBound(sArray) To UBound(sArray)
                sArray(i) = Replace(sArray(i), "ÿÿÿÿ____forwardslash____ÿÿÿÿ", "/")
                ' Only the prefix test is done on the lowercased, SuperTrim'd text. The value
                ' itself is cut from the original segment, so its case is kept. Mid starts just
                ' after "to:", and because the requested length runs past the end, Mid simply
                ' returns the rest of the segment.
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("to:")) = "to:" Then
                    s = SuperTrim(Mid(sArray(i), Len("to:") + 1, Len(sArray(i)) - (Len("to:") - 1)))
                    ' InStr returns a nonzero position when a semicolon is present, which counts
                    ' as True. Split items are added without trimming, so "a;b;" adds "a", "b" and
                    ' an empty entry.
                    If InStr(s, ";") Then
                        saItems = Split(s, ";")
                        For Each sItem In saItems
                            lstTO.Items.Add(sItem)
                        Next
                    Else
                        lstTO.Items.Add(s)
                    End If
                End If
                ' A "bcc:" segment does not pass this test, because its first three characters are
                ' "bcc", not "cc:".
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("cc:")) = "cc:" Then
                    s = SuperTrim(Mid(sArray(i), Len("cc:") + 1, Len(sArray(i)) - (Len("cc:") - 1)))
                    If InStr(s, ";") Then
                        saItems = Split(s, ";")
                        For Each sItem In saItems
                            lstCC.Items.Add(sItem)
                        Next
                    Else
                        lstCC.Items.Add(s)
                    End If
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("bcc:")) = "bcc:" Then
                    s = SuperTrim(Mid(sArray(i), Len("bcc:") + 1, Len(sArray(i)) - (Len("bcc:") - 1)))
                    If InStr(s, ";") Then
                        saItems = Split(s, ";")
                        For Each sItem In saItems
                            lstBCC.Items.Add(sItem)
                        Next
                    Else
                        lstBCC.Items.Add(s)
                    End If
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("attach:")) = "attach:" Then
                    s = SuperTrim(Mid(sArray(i), Len("attach:") + 1, Len(sArray(i)) - (Len("attach:") - 1)))
                    If InStr(s, ";") Then
                        saItems = Split(s, ";")
                        For Each sItem In saItems
                            lstAttach.Items.Add(sItem)
                        Next
                    Else
                        lstAttach.Items.Add(s)
                    End If
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("embed:")) = "embed:" Then
                    s = SuperTrim(Mid(sArray(i), Len("embed:") + 1, Len(sArray(i)) - (Len("embed:") - 1)))
                    If InStr(s, ";") Then
                        saItems = Split(s, ";")
                        For Each sItem In saItems
                            lstEmbed.Items.Add(sItem)
                        Next
                    Else
                        lstEmbed.Items.Add(s)
                    End If
                End If
                ' Alternate embeds share lstEmbed with normal embeds and are told apart only by
                ' the "ALTEMBED: " prefix. The later loop that builds sEmbed and sAltEmbed relies
                ' on this prefix.
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("altembed:")) = "altembed:" Then
                    s = SuperTrim(Mid(sArray(i), Len("altembed:") + 1, Len(sArray(i)) - (Len("altembed:") - 1)))
                    If InStr(s, ";") Then
                        saItems = Split(s, ";")
                        For Each sItem In saItems
                            lstEmbed.Items.Add("ALTEMBED: " & sItem)
                        Next
                    Else
                        lstEmbed.Items.Add("ALTEMBED: " & s)
                    End If
                End If

                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("from:")) = "from:" Then
                    s = SuperTrim(Mid(sArray(i), Len("from:") + 1, Len(sArray(i)) - (Len("from:") - 1)))
                    txtFrom.Text = s
                End If
                ' An "xheaders:" segment cannot match here because it starts with "x". Headers are
                ' only stored here and are applied to txtHeaders after the loop, once both
                ' switches are known.
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("headers:")) = "headers:" Then
                    s = SuperTrim(Mid(sArray(i), Len("headers:") + 1, Len(sArray(i)) - (Len("headers:") - 1)))
                    sHeadersSwitch = s
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("xheaders:")) = "xheaders:" Then
                    s = SuperTrim(Mid(sArray(i), Len("xheaders:") + 1, Len(sArray(i)) - (Len("xheaders:") - 1)))
                    sXHeadersSwitch = s
                    ' May be cleared again below when headers: is also present.
                    cbPrepend.Checked = True
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("message:")) = "message:" Then
                    s = SuperTrim(Mid(sArray(i), Len("message:") + 1, Len(sArray(i)) - (Len("message:") - 1)))
                    ' A literal "\n" in the value becomes a real line break. For example,
                    ' "Hi\nBye" becomes two lines.
                    txtMessage.Text = Replace(Replace(s, "\n", vbCrLf), "\/", "/")
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("subject:")) = "subject:" Then
                    s = SuperTrim(Mid(sArray(i), Len("subject:") + 1, Len(sArray(i)) - (Len("subject:") - 1)))
                    txtSubject.Text = Replace(s, "\/", "/")
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("altmessage:")) = "altmessage:" Then
                    s = SuperTrim(Mid(sArray(i), Len("altmessage:") + 1, Len(sArray(i)) - (Len("altmessage:") - 1)))
                    txtAltMessage.Text = Replace(Replace(s, "\n", vbCrLf), "\/", "/")
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("smtp:")) = "smtp:" Then
                    s = SuperTrim(Mid(sArray(i), Len("smtp:") + 1, Len(sArray(i)) - (Len("smtp:") - 1)))
                    txtSMTP.Text = s
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("port:")) = "port:" Then
                    s = SuperTrim(Mid(sArray(i), Len("port:") + 1, Len(sArray(i)) - (Len("port:") - 1)))
                    ' Out-of-range or non-numeric values are ignored, so the port stays at the 25
                    ' set above or at an earlier valid port:. For example, "port:587" sets 587,
                    ' while "port:70000" leaves the old value.
                    If IsNumeric(s) AndAlso Val(s) >= 0 And Val(s) <= 65535 Then
                        numPort.Value = CDec(Val(s))
                    End If
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("user:")) = "user:" Then
                    s = SuperTrim(Mid(sArray(i), Len("user:") + 1, Len(sArray(i)) - (Len("user:") - 1)))
                    txtUser.Text = s
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("pass:")) = "pass:" Then
                    s = SuperTrim(Mid(sArray(i), Len("pass:") + 1, Len(sArray(i)) - (Len("pass:") - 1)))
                    txtPass.Text = s
                End If
                ' SSL index 0 is the default, "ssl" selects 1 and "nossl" selects 2. A "nossl"
                ' segment starts with "n", so it never trips this test. When both switches appear,
                ' the later one wins.
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("ssl")) = "ssl" Then
                    cmbSSL.SelectedIndex = 1
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("nossl")) = "nossl" Then
                    cmbSSL.SelectedIndex = 2
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("priority:")) = "priority:" Then
                    ' Anything other than high or low leaves the priority at index 1.
                    s = LCase(SuperTrim(Mid(sArray(i), Len("priority:") + 1, Len(sArray(i)) - (Len("priority:") - 1))))
                    Select Case s
                        Case "high" : cmbPriority.SelectedIndex = 0
                        Case "low" : cmbPriority.SelectedIndex = 2
                        Case Else
                    End Select
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("logfile:")) = "logfile:" Then
                    s = SuperTrim(Mid(sArray(i), Len("logfile:") + 1, Len(sArray(i)) - (Len("logfile:") - 1)))
                    cbLogFile.Text = s
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("logappend")) = "logappend" Then
                    cbLogAppend.Checked = True
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("noheader")) = "noheader" Then
                    cbNoHeader.Checked = True
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("html")) = "html" Then
                    cbHTML.Checked = True
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("img")) = "img" Then
                    cbIMG.Checked = True
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("remote")) = "remote" Then
                    cbRemote.Checked = True
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("plain")) = "plain" Then
                    cbPlain.Checked = True
                End If
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("quiet")) = "quiet" Then
                    cbQuiet.Checked = True
                End If
                ' Like the other flag tests, this only checks the start of the segment, so any
                ' segment beginning with "env" ticks the box.
                If Mid(SuperTrim(LCase(sArray(i))), 1, Len("env")) = "env" Then
                    cbEnv.Checked = True
                End If
            Next
            ' TabPage2 is enabled only when HTML and plain are both ticked. The ElseIf is simply the
            ' opposite case.
            If cbHTML.Checked = False Or cbPlain.Checked = False Then
                TabPage2.Enabled = False
            ElseIf cbHTML.Checked = True And cbPlain.Checked = True Then
                TabPage2.Enabled = True
            End If
            ' Authorization is ticked as soon as both a server and a user are given; a password is
            ' not required here. ValidateFields then keeps the export buttons disabled until a
            ' password is also present.
            If txtSMTP.Text <> "" And txtUser.Text <> "" Then cbSMTPAuth.Checked = True
            ' Unless both HTML and plain are ticked, alternate embeds are relabeled "DISABLED: ",
            ' and the join loop below skips that prefix, so they do not reach sAltEmbed. RemoveAt
            ' followed by Insert at the same index keeps the item count and order, so the For
            ' bound taken at loop start stays valid.
            If cbHTML.Checked = False Or cbPlain.Checked = False Then
                For i = 0 To lstEmbed.Items.Count - 1
                    If Mid(lstEmbed.Items(i), 1, Len("ALTEMBED: ")) = "ALTEMBED: " Then
                        s = Mid(lstEmbed.Items(i), Len("ALTEMBED: ") + 1, Len(lstEmbed.Items(i)) - (Len("ALTEMBED: ") - 1))
                        lstEmbed.Items.RemoveAt(i)
                        lstEmbed.Items.Insert(i, "DISABLED: " & s)
                    End If
                Next
            Else
                ' The reverse relabeling restores "DISABLED: " items to "ALTEMBED: " when both
                ' formats are on. Since the list was cleared above, such items can only come from
                ' embed values that themselves start with "DISABLED: ".
                For i = 0 To lstEmbed.Items.Count - 1
                    If Mid(lstEmbed.Items(i), 1, Len("DISABLED: ")) = "DISABLED: " Then
                        s = Mid(lstEmbed.Items(i), Len("DISABLED: ") + 1, Len(lstEmbed.Items(i)) - (Len("DISABLED: ") - 1))
                        lstEmbed.Items.RemoveAt(i)
                        lstEmbed.Items.Insert(i, "ALTEMBED: " & s)
                    End If
                Next
            End If
            ' Each list is joined back into one semicolon-separated string for the form-level
            ' fields. For example, items "a@x" and "b@x" give "a@x;b@x", and an empty list gives
            ' "".
            s = ""
            For Each ListItem In lstTO.Items
                s = IIf(s = "", ListItem, s & ";" & ListItem)
            Next
            sTo = s
            s = ""
            For Each ListItem In lstCC.Items
                s = IIf(s = "", ListItem, s & ";" & ListItem)
            Next
            sCC = s
            s = ""
            For Each ListItem In lstBCC.Items
                s = IIf(s = "", ListItem, s & ";" & ListItem)
            Next
            sBCC = s
            s = ""
            For Each ListItem In lstAttach.Items
                s = IIf(s = "", ListItem, s & ";" & ListItem)
            Next
            sAttach = s
            s = ""
            sTemp = ""
            ' Embed entries are sorted three ways. "ALTEMBED: " entries lose the prefix and go to
            ' sTemp, "DISABLED: " entries are dropped, and all others go to s. For example,
            ' "x.png" and "ALTEMBED: y.png" give sEmbed "x.png" and sAltEmbed "y.png".
            For Each ListItem In lstEmbed.Items
                If Mid(ListItem, 1, Len("ALTEMBED: ")) = "ALTEMBED: " Then
                    sTemp = IIf(sTemp = "", Mid(ListItem, Len("ALTEMBED: ") + 1, Len(ListItem) - (Len("ALTEMBED: ") - 1)), sTemp & ";" & Mid(ListItem, Len("ALTEMBED: ") + 1, Len(ListItem) - (Len("ALTEMBED: ") - 1)))
                Else
                    If Mid(ListItem, 1, Len("DISABLED: ")) <> "DISABLED: " Then
                        s = IIf(s = "", ListItem, s & ";" & ListItem)
                    End If
                End If
            Next
            sEmbed = s
            sAltEmbed = sTemp
            ' Remote images are only kept when image embedding is ticked.
            If cbIMG.Checked = False And cbRemote.Checked Then
                cbRemote.Checked = False
            End If
            ' There are four header cases. headers: alone is shown as given. xheaders: alone is
            ' shown with Prepend ticked. Both together are merged with an explicit "X-" on each
            ' xheader. With neither, the gray placeholder set above is kept.
            If sXHeadersSwitch = "" And sHeadersSwitch <> "" Then
                txtHeaders.Text = sHeadersSwitch
                txtHeaders.ForeColor = SystemColors.ControlText
            ElseIf sXHeadersSwitch <> "" And sHeadersSwitch = "" Then
                txtHeaders.Text = sXHeadersSwitch
                cbPrepend.Checked = True
                txtHeaders.ForeColor = SystemColors.ControlText
            ElseIf sXHeadersSwitch <> "" And sHeadersSwitch <> "" Then
                ' Adding a leading ";" makes every header, including the first, get the "X-"
                ' prefix. For example, "B=2;C=3" becomes ";X-B=2;X-C=3", and appended to "A=1"
                ' gives "A=1;X-B=2;X-C=3". Prepend is then cleared so the prefix is not added a
                ' second time.
                sXHeadersSwitch = Replace(";" + sXHeadersSwitch, ";", ";X-")
                sHeadersSwitch = sHeadersSwitch & sXHeadersSwitch
                txtHeaders.Text = sHeadersSwitch
                cbPrepend.Checked = False
                txtHeaders.ForeColor = SystemColors.ControlText
                MsgBox("Notice: You are using the /HEADERS: and /XHEADERS: options together." & vbCrLf & vbCrLf & "The headers in /XHEADERS: have been prepended with ""X-"" automatically and the ""Prepend ""X-"" option has been deselected." & vbCrLf & vbCrLf & "To combine /HEADERS: and /XHEADERS: options in the future simply prepend the headers that need ""X-"" manually and leave the ""Prepend ""X-"" option deselected.", MsgBoxStyle.Information)
            End If
            ' This runs last because it reads the lists and the auth state filled in above.
            ValidateFields()
        Catch ex As Exception
            ' Any exception stops parsing at that point, and the form keeps whatever was filled in
            ' so far.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
        End Try


    End Sub

    'Both exports need a recipient, and the user and password when authorization is ticked
    Public Sub ValidateFields()
        ' Only items already in the three recipient lists count; text left in txtTo, txtCC or
        ' txtBCC does not. Both export buttons always get the same enabled state.
        Dim bValid As Boolean = lstTO.Items.Count + lstCC.Items.Count + lstBCC.Items.Count > 0 And (Not cbSMTPAuth.Checked Or (txtUser.Text <> "" And txtPass.Text <> ""))
        Button8.Enabled = bValid
        Button9.Enabled = bValid
    End Sub

#End Region

End Class
