''' <summary>
''' Runs EZMailSend as a user does and reads what aiosmtpd stored; answers the form's dialogs.
''' </summary>
Friend Module Helpers

    ''' <summary>The folder aiosmtpd's Mailbox handler stores into, and its port (tests/run.sh).</summary>
    Public ReadOnly MailDir As String = Environment.GetEnvironmentVariable("EZMS_MAILDIR")
    Public ReadOnly SmtpPort As String = Environment.GetEnvironmentVariable("EZMS_SMTP_PORT")

    Public Function NewDir() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "ezms-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Return sDir
    End Function

    ''' <summary>A text that no other message holds, to find a test's own message by.</summary>
    Public Function Mark() As String
        Return "m" & Guid.NewGuid().ToString("N")
    End Function

    ''' <summary>
    ''' Runs "mono EZMailSend.exe args" in sDir with its own settings (Mono keeps them under sHome),
    ''' feeding sInput to its standard input, and gives back what it printed.
    ''' </summary>
    Public Function RunMail(ByVal sDir As String, ByVal sHome As String, ByVal sInput As String, ByVal ParamArray args() As String) As String
        Dim psi As New ProcessStartInfo("mono", "'" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EZMailSend.exe") & "' " & String.Join(" ", args.Select(Function(a) "'" & a.Replace("'", "'\''") & "'")))
        psi.UseShellExecute = False
        psi.WorkingDirectory = sDir
        psi.RedirectStandardInput = True
        psi.RedirectStandardOutput = True
        psi.EnvironmentVariables("HOME") = sHome
        Using p As Process = Process.Start(psi)
            p.StandardInput.Write(sInput)
            p.StandardInput.Close()
            Dim sOut As String = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(60000), "EZMailSend did not end")
            Return sOut
        End Using
    End Function

    ''' <summary>RunMail with new settings, from al@example.com through aiosmtpd.</summary>
    Public Function Send(ByVal sDir As String, ByVal sInput As String, ByVal ParamArray args() As String) As String
        Return RunMail(sDir, NewDir(), sInput, args.Concat({"/from:al@example.com", "/smtp:127.0.0.1", "/port:" & SmtpPort}).ToArray())
    End Function

    ''' <summary>The text of the settings that EZMailSend saved under sHome.</summary>
    Public Function Settings(ByVal sHome As String) As String
        Return File.ReadAllText(Assert.Single(Directory.GetFiles(sHome, "values.xml", SearchOption.AllDirectories)))
    End Function

    ''' <summary>The stored messages that contain sMarker.</summary>
    Public Function Delivered(ByVal sMarker As String) As String()
        Return Directory.GetFiles(Path.Combine(MailDir, "new")).Select(Function(f) File.ReadAllText(f)).Where(Function(m) m.Contains(sMarker)).ToArray()
    End Function

    ''' <summary>The one stored message that contains sMarker.</summary>
    Public Function Message(ByVal sMarker As String) As String
        Return Assert.Single(Delivered(sMarker))
    End Function

    ''' <summary>The path typed into the next file dialog.</summary>
    Public FileToPick As String

    ''' <summary>
    ''' Starts a timer that answers each modal dialog while it runs: a message box is closed, and
    ''' a file dialog gets FileToPick typed into its "File name:" box and its Save or Open button
    ''' pressed. It runs in the message loop of a dialog on this thread.
    ''' </summary>
    Public Function Answer() As Timer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   If f.GetType().Name = "MessageBoxForm" Then f.Close()
                                   If f.GetType().Name = "DialogForm" Then
                                       Dim controls As IEnumerable(Of Control) = AllControls(f)
                                       controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileToPick
                                       controls.OfType(Of Button).First(Function(b) b.Text = "Save" Or b.Text = "Open").PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    Private Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>frmMain, shown as EZMSCreator starts it (its notice needs Answer running).</summary>
    Public Function ShowForm() As frmMain
        Dim f As New frmMain
        f.Show()
        Return f
    End Function

    ''' <summary>Clicks an export button, picking a new file, and gives back what it wrote.</summary>
    Public Function Export(ByVal b As Button, ByVal sExt As String) As String
        FileToPick = Path.Combine(NewDir(), "out" & sExt)
        b.PerformClick()
        Return File.ReadAllText(FileToPick)
    End Function

End Module
