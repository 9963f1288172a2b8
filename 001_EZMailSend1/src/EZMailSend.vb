' Sends one e-mail from a console command line through System.Net.Mail. ConsoleWrite and
' ConsoleWriteLine echo output to the console and, when logging is on, to a log file. Main turns
' the raw command line into marker-separated segments, fills an 18-slot argument array, and may
' run that parse a second time over the text of a config file. It then fills gaps from settings
' saved in the VB registry area, optionally saves new defaults with /set, prints either a usage
' text or a summary, builds the MailMessage (with alternate views and linked images when asked)
' and sends it with SmtpClient. The registration state read at start gates several features, and
' the module-level quiet, debug and log fields steer the two write helpers.
Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Microsoft.Win32

''' <summary>
''' The module-level fields are shared between Main and the two write helpers. Main sets the quiet,
''' debug and log fields while parsing, and the helpers read them on each call.
''' </summary>
Module EZMailSend
    ''' <summary>
    ''' Appended straight after the product version in the header that starts every summary and
    ''' usage text.
    ''' </summary>
    Private sPrivateInternal As String = ""

    ''' <summary>
    ''' Set by /quiet. The write helpers hide console output while it is set, unless bDebug is also
    ''' set.
    ''' </summary>
    Private bQuiet As Boolean = False
    ''' <summary>
    ''' bLogFile switches logging on and sLogFile holds the resolved path. The helpers write to the
    ''' log only when both are set, so any output written before the path is resolved reaches the
    ''' console only.
    ''' </summary>
    Private bLogFile As Boolean = False
    Private bDebug As Boolean = False
    Private sLogFile As String = ""
    ''' <summary>
    ''' Set by /logappend. The write helpers also flip it to True once a run has created the log
    ''' file.
    ''' </summary>
    Private bLogAppend As Boolean = False
    ''' <summary>
    ''' Result of the registration check in Main. It gates BCC, embedding, priority, custom headers,
    ''' quiet mode, the X-Mailer choice, the signature and the recipient limit for config files.
    ''' </summary>
    Private bRegistered As Boolean = False
    ''' <summary>
    ''' Collects temporary files created while resolving image references. It is passed to
    ''' Utils.GetImagePathFromURL for each image and to Utils.CleanTempFiles at the end of Main.
    ''' </summary>
    Private aTempFiles As ArrayList = New ArrayList

    ''' <summary>
    ''' Writes text without a line ending to the console and, when logging is on, to the log file.
    ''' Console output is skipped under /quiet unless /debug is set, and it is always skipped when
    ''' bWriteToLogOnly is True. The log receives the text whenever logging is on. Each call opens
    ''' and closes the file, so nothing stays locked between calls. Any I/O error is swallowed, so a
    ''' log problem never stops a send.
    ''' </summary>
    Public Sub ConsoleWrite(ByVal sStr As String, Optional ByVal bWriteToLogOnly As Boolean = False)
        ' The console condition works out as follows: quiet together with debug still prints,
        ' quiet alone prints nothing, and bWriteToLogOnly suppresses the console whatever the
        ' other two say.
        If (Not bQuiet Or bDebug) And Not bWriteToLogOnly Then Console.Write(sStr)
        Try
            If bLogFile And (sLogFile <> "") Then
                Dim writer As TextWriter
                ' The first write of a run with bLogAppend False creates or truncates the file and
                ' then sets the flag. The rest of this run's output is therefore appended rather
                ' than overwriting what was just written.
                If bLogAppend Then
                    writer = File.AppendText(sLogFile)
                Else
                    writer = File.CreateText(sLogFile)
                    bLogAppend = True
                End If
                writer.Write(sStr)
                writer.Flush()
                writer.Close()
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub
    ''' <summary>
    ''' Works the same way as ConsoleWrite but ends the text with a line break on both the console
    ''' and the log. The quiet, log-only and append rules are identical.
    ''' </summary>
    Public Sub ConsoleWriteLine(ByVal sStr As String, Optional ByVal bWriteToLogOnly As Boolean = False)
        If (Not bQuiet Or bDebug) And Not bWriteToLogOnly Then Console.WriteLine(sStr)
        Try
            If bLogFile And (sLogFile <> "") Then
                Dim writer As TextWriter
                If bLogAppend Then
                    writer = File.AppendText(sLogFile)
                Else
                    writer = File.CreateText(sLogFile)
                    bLogAppend = True
                End If
                writer.WriteLine(sStr)
                writer.Flush()
                writer.Close()
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub
    ''' <summary>
    ''' Runs the whole program in one pass: registration lookup, a host-derived fallback sender,
    ''' command-line and config-file parsing, optional registration, saved defaults and /set, log
    ''' setup, usage or summary output, message building and sending, and cleanup. Several exits use
    ''' End, which stops the process at once. Each of those exits writes stat_LastRunFinish itself
    ''' beforehand, as the Exit Sub paths do.
    ''' </summary>
    Sub Main()

        ' Records the program folder and the start time in the VB registry settings area, in the
        ' program's Settings section. stat_LastRunFinish is written at each exit, so the pair
        ' brackets a run.
        SaveSetting("Example Vendor\EZMailSend", "Settings", "LastPath", AppDomain.CurrentDomain.BaseDirectory)
        SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastRunStart", CStr(Now))

        ' Shown in the header as "Registered to ..."; it stays Unknown when the stored name is the
        ' placeholder default.
        Dim sDisplayName As String = "Unknown"
        Dim sHostName As String = ""
        Dim sDomain As String = ""
        ' Fallback sender address built from the user and host names, or Nothing when it cannot be
        ' built. Later it also serves as the flag that the fallback was used.
        Dim sUserName As String = Nothing
        Dim sHasDefaultSMTP As String = Nothing
        Dim bUsingConfigFile As Boolean = False
        Dim sConfigPath As String = ""
        Dim bNoHeader As Boolean = False, bEnableHTML As Boolean = False, bHTMLHasPlainText As Boolean = False, bNoXMailer As Boolean = False, bShowSig As Boolean = False
        Dim sName As String = ""
        Dim sSerial As String = ""
        ' Characters compared with the first character of the stored serial when choosing the lite
        ' edition.
        Dim sLiteSerie As String = "59B"
        Dim sRegSerial As String = Nothing
        Dim sRegName As String = Nothing
        ' SMTP port. The value 25 doubles as "not given": only another value is set on the client,
        ' and the saved default is read only while the port is still 25.
        Dim iPort As Integer = 25
        Dim bLiteEdition As Boolean = False, bHasAlternateBody As Boolean = False, bHasAlternateEmbedded As Boolean = False, bEnableEmbeddedImages As Boolean = False, bAllowRemoteImages As Boolean = False
        ' Lowercased local image paths to link into the HTML view, kept without duplicates. It is
        ' filled from the body and from /embed: files.
        Dim alFiles As ArrayList = New ArrayList
        ' bRequestedSSL records that /ssl or a saved SSL setting asked for SSL, separately from
        ' bUsingSSL, which /nossl can turn off.
        Dim bSetSender As Boolean = False, bUsingSSL As Boolean = False, bNoSSL As Boolean = False, bRequestedSSL As Boolean = False, bPause As Boolean = False, bSaveSettings As Boolean = False
        ' Plain-text signature appended to messages of unregistered, lite or /showsig runs. The
        ' version comes from the executing assembly's file version info.
        Dim sSignature As String = vbNewLine & vbNewLine & "___________________________________________________" & vbNewLine & "Sent with EZMailSend " & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductVersion & " by Example Vendor" & vbNewLine & "http://www.mailsender.example"

        Dim bHasSMTP As Boolean = False, bHasCC As Boolean = False, bHasBCC As Boolean = False, bHasAttach As Boolean = False, bHasTwoConfigs As Boolean = False, bDebugSend As Boolean = False, bDisplayCLHelp As Boolean = False, bHasSend As Boolean = False, bUsedLogSwitch As Boolean = False, bHasConfigFileSwitch As Boolean = False, bRegister As Boolean = False
        ' Record, for /set only, that a field was given with nothing after its colon, which means
        ' "clear the saved value".
        Dim bFromCheck As Boolean = False, bSMTPCheck As Boolean = False, bUserCheck As Boolean = False, bPassCheck As Boolean = False, bPortCheck As Boolean = False, bSSLCheck As Boolean = False
        Dim bUsingEnv As Boolean
        Dim sVar As Object
        ' Counts how many of SMTP user and password are non-empty. Credentials are applied only
        ' when it reaches 2.
        Dim iCredentials As Integer
        Dim saArgs() As String
        Dim saArguments() As String = Nothing
        Dim j As Integer
        Dim sSend As String = ""
        Dim sPriority As String
        Dim sHeader As Object
        Dim sXHeader As Object

        'Get the registration info
        Try
            ' Reads the stored registration and asks Register.IsRegistered to validate it. Any
            ' exception leaves bRegistered False, so the run continues as unregistered.
            sName = GetSetting("Example Vendor\EZMailSend", "Settings", "Name", "UNREGISTERED")
            sSerial = GetSetting("Example Vendor\EZMailSend", "Settings", "Serial", "0000-0000-0000-0000-00")
            bRegistered = Register.IsRegistered(sName, sSerial, False)
            If bRegistered Then
                ' The stored name replaces Unknown only when it is not the placeholder default
                ' returned for a missing setting.
                sDisplayName = IIf(sName = "UNREGISTERED", sDisplayName, sName)
                ' Lite edition: the first character of the trimmed serial is looked up among the
                ' characters of sLiteSerie, and any match marks the run as lite. A lite run still
                ' counts as registered but keeps the signature on sent mail.
                If InStr(sLiteSerie, Mid(Utils.SuperTrim(sSerial), 1, 1)) > 0 Then
                    bLiteEdition = True
                    sDisplayName += " *LITE EDITION USER*"
                End If
            End If
        Catch ex As Exception

        End Try

        Dim objHostnameNode As RegistryKey

        Try
            ' Host name and domain come from the TCP/IP parameters key under HKEY_LOCAL_MACHINE,
            ' opened read-only. If the key is missing, the Nothing result makes GetValue throw,
            ' and the Catch leaves sUserName as Nothing.
            objHostnameNode = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\Tcpip\Parameters", False)

            sHostName = CStr(objHostnameNode.GetValue("Hostname", ""))
            sDomain = CStr(objHostnameNode.GetValue("Domain", ""))
            objHostnameNode.Close()

            ' An empty domain is replaced so that the fallback address still has a domain part.
            If Len(sDomain) = 0 Then
                sDomain = "localhost"
            End If

            If Len(Environment.GetEnvironmentVariable("username")) > 0 And Len(sHostName) > 0 And Len(sDomain) > 0 Then
                sUserName = LCase(Environment.GetEnvironmentVariable("username") & "@" & sHostName & "." & sDomain)
            End If
        Catch ex As Exception
            sUserName = Nothing
        End Try

        ' Set when /env is seen. It later controls the second expansion over the built body and
        ' the Environment line in the summary.
        bUsingEnv = False

        ' Command() returns everything after the program name as one raw string, quotes included.
        ' All switch handling below therefore works on text rather than on an argument array.
        Dim sCLArgument As String = Command()
        Try
            ' A command line that is only an existing file path (quotes removed) and contains no
            ' /config is rewritten as /config:<path>. Running the program with just a file name
            ' therefore loads that file as a config. Errors such as illegal path characters are
            ' ignored, and the line is parsed as given.
            If File.Exists(Replace(Trim(sCLArgument), Chr(34), "")) And InStr(LCase(sCLArgument), "/config") < 1 Then sCLArgument = "/config:" & Replace(Trim(sCLArgument), Chr(34), "")
        Catch ex As Exception

        End Try

        ' Runs at most twice. The first pass parses the command line; if that pass decides to load
        ' a config file, it puts the file's text in sCLArgument and loops. bUsingConfigFile is set
        ' before the second pass, so the check at the bottom exits then. The argument slots are
        ' re-created on each pass, so a config file replaces command-line values. Flags outside
        ' the reset list below carry over from the first pass.
        Do
            ' Every listed switch ends up as the split marker followed by its lowercased name. The
            ' catch-all below would give the same result, so the list matters in two places: the
            ' renames (/body: becomes message:, /altbody: becomes altmessage:) and the fact that it
            ' runs before the escape step below. The comparison is case-insensitive, so "/TO:"
            ' and "/to:" both match.
            sCLArgument = Replace(sCLArgument, "/to:", "ÿÿÿÿ____switch____ÿÿÿÿto:", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/from:", "ÿÿÿÿ____switch____ÿÿÿÿfrom:", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/subject:", "ÿÿÿÿ____switch____ÿÿÿÿsubject:", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/message:", "ÿÿÿÿ____switch____ÿÿÿÿmessage:", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/body:", "ÿÿÿÿ____switch____ÿÿÿÿmessage:", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/altmessage:", "ÿÿÿÿ____switch____ÿÿÿÿaltmessage:", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/altbody:", "ÿÿÿÿ____switch____ÿÿÿÿaltmessage:", 1, , CompareMethod.Text)

            sCLArgument = Replace(sCLArgument, "/smtp:", "ÿÿÿÿ____switch____ÿÿÿÿsmtp:", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/user:", "ÿÿÿÿ____switch____ÿÿÿÿuser:", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/pass:", "ÿÿÿÿ____switch____ÿÿÿÿpass:", 1, , CompareMethod.Text)
            ' /ssl and /nossl take no colon. The /ssl replacement does not touch /nossl, because
            ' that slash is followed by "n".
            sCLArgument = Replace(sCLArgument, "/ssl", "ÿÿÿÿ____switch____ÿÿÿÿssl", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/nossl", "ÿÿÿÿ____switch____ÿÿÿÿnossl", 1, , CompareMethod.Text)

            sCLArgument = Replace(sCLArgument, "/cc:", "ÿÿÿÿ____switch____ÿÿÿÿcc:", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/bcc:", "ÿÿÿÿ____switch____ÿÿÿÿbcc:", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/attach:", "ÿÿÿÿ____switch____ÿÿÿÿattach:", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/embed:", "ÿÿÿÿ____switch____ÿÿÿÿembed:", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/altembed:", "ÿÿÿÿ____switch____ÿÿÿÿaltembed:", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/priority:", "ÿÿÿÿ____switch____ÿÿÿÿpriority:", 1, , CompareMethod.Text)

            sCLArgument = Replace(sCLArgument, "/config:", "ÿÿÿÿ____switch____ÿÿÿÿconfig:", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/logfile:", "ÿÿÿÿ____switch____ÿÿÿÿlogfile:", 1, , CompareMethod.Text)
            ' The colon form is replaced first, so its slash is already gone when the bare
            ' /logfile replacement runs. A bare /logfile is the only thing left for that line to
            ' match.
            sCLArgument = Replace(sCLArgument, "/logfile", "ÿÿÿÿ____switch____ÿÿÿÿlogfile", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/logappend", "ÿÿÿÿ____switch____ÿÿÿÿlogappend", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/noheader", "ÿÿÿÿ____switch____ÿÿÿÿnoheader", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/html", "ÿÿÿÿ____switch____ÿÿÿÿhtml", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/img", "ÿÿÿÿ____switch____ÿÿÿÿimg", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/remote", "ÿÿÿÿ____switch____ÿÿÿÿremote", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/plain", "ÿÿÿÿ____switch____ÿÿÿÿplain", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/headers:", "ÿÿÿÿ____switch____ÿÿÿÿheaders:", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/xheaders:", "ÿÿÿÿ____switch____ÿÿÿÿxheaders:", 1, , CompareMethod.Text)

            sCLArgument = Replace(sCLArgument, "/debug", "ÿÿÿÿ____switch____ÿÿÿÿdebug", 1, , CompareMethod.Text)
            ' /debug runs before /debugsend and already converts /debugsend while keeping its full
            ' name. The /debugsend line then finds nothing, and the segment still reads debugsend.
            sCLArgument = Replace(sCLArgument, "/debugsend", "ÿÿÿÿ____switch____ÿÿÿÿdebugsend", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/quiet", "ÿÿÿÿ____switch____ÿÿÿÿquiet", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/pause", "ÿÿÿÿ____switch____ÿÿÿÿpause", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/env", "ÿÿÿÿ____switch____ÿÿÿÿenv", 1, , CompareMethod.Text)

            sCLArgument = Replace(sCLArgument, "/noxmailer", "ÿÿÿÿ____switch____ÿÿÿÿnoxmailer", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/register", "ÿÿÿÿ____switch____ÿÿÿÿregister", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/regname", "ÿÿÿÿ____switch____ÿÿÿÿregname", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/regserial", "ÿÿÿÿ____switch____ÿÿÿÿregserial", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/showsig", "ÿÿÿÿ____switch____ÿÿÿÿshowsig", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/set", "ÿÿÿÿ____switch____ÿÿÿÿset", 1, , CompareMethod.Text)

            ' The segment produced for /? must be exactly "?" for the full help to be requested.
            sCLArgument = Replace(sCLArgument, "/?", "ÿÿÿÿ____switch____ÿÿÿÿ?", 1, , CompareMethod.Text)

            ' An escaped slash is hidden behind its own marker so the catch-all below does not
            ' split on it, and it is turned back into "/" after the split. This only protects a
            ' slash whose following text is not a listed switch name, because those replacements
            ' have already consumed their slash above.
            sCLArgument = Replace(sCLArgument, "\/", "ÿÿÿÿ____forwardslash____ÿÿÿÿ", 1, , CompareMethod.Text)
            sCLArgument = Replace(sCLArgument, "/", "ÿÿÿÿ____switch____ÿÿÿÿ", 1, , CompareMethod.Text)

            ' Expansion runs after the split markers are in place, so a slash inside a variable's
            ' value is never taken as a switch. The /env marker itself is removed so that it does
            ' not become a segment.
            If InStr(LCase(sCLArgument), "ÿÿÿÿ____switch____ÿÿÿÿenv", CompareMethod.Text) > 0 Then
                sCLArgument = Replace(sCLArgument, "ÿÿÿÿ____switch____ÿÿÿÿenv", "", 1, , CompareMethod.Text)

                bUsingEnv = True
                For Each sVar In Environment.GetEnvironmentVariables
                    ' Each environment variable's %NAME% is replaced by its value, matching the
                    ' name without regard to case.
                    sCLArgument = Replace(sCLArgument, "%" & sVar.Key & "%", sVar.Value, 1, , CompareMethod.Text)
                Next

                'Handle special variables
                If (Environment.GetEnvironmentVariable("time") = "") Then sCLArgument = Replace(sCLArgument, "%time%", Now.ToLongTimeString, 1, , CompareMethod.Text)
                ' The special names are filled in only when no environment variable of that name
                ' exists, so a defined variable takes precedence. %errorlevel% comes from
                ' Marshal.GetLastWin32Error, the last Win32 error code recorded for this process.
                If (Environment.GetEnvironmentVariable("date") = "") Then sCLArgument = Replace(sCLArgument, "%date%", Now.ToLongDateString, 1, , CompareMethod.Text)
                If (Environment.GetEnvironmentVariable("cd") = "") Then sCLArgument = Replace(sCLArgument, "%cd%", System.IO.Directory.GetCurrentDirectory(), 1, , CompareMethod.Text)
                If (Environment.GetEnvironmentVariable("errorlevel") = "") Then sCLArgument = Replace(sCLArgument, "%errorlevel%", Marshal.GetLastWin32Error().ToString(), 1, , CompareMethod.Text)
                If (Environment.GetEnvironmentVariable("random") = "") Then
                    Randomize()
                    ' The upper bound passed to Next is exclusive, so %random% becomes a number
                    ' from 0 to 32766.
                    sCLArgument = Replace(sCLArgument, "%random%", New Random().Next(0, 32767).ToString, 1, , CompareMethod.Text)
                End If

                ' Any %word% left after the substitutions is removed. An unknown variable such as
                ' %nosuch% therefore becomes an empty string rather than staying literal.
                Dim re As Regex = New Regex("%(\w+)%")
                sCLArgument = re.Replace(sCLArgument, "")
            End If

            ' Each element now starts with a lowercase switch name followed by its value. Text
            ' before the first switch lands in element 0.
            saArgs = Split(sCLArgument, "ÿÿÿÿ____switch____ÿÿÿÿ")

            ' Only these flags are reset on each pass. The HTML, SSL, debug, quiet, log, port,
            ' /set and registration-name values set in an earlier pass survive into the
            ' config-file pass.
            bHasSMTP = False
            bHasCC = False
            bHasBCC = False
            bHasAttach = False
            bHasTwoConfigs = False
            bDebugSend = False
            bDisplayCLHelp = False
            bHasSend = False
            bUsedLogSwitch = False
            bHasConfigFileSwitch = False
            bRegister = False

            ' Slot map: 0 from, 1 to, 2 subject, 3 message, 4 SMTP server, 5 user, 6 password, 7
            ' CC, 8 attachments, 9 log file, 10 priority, 11 config path, 12 embed files, 13 BCC,
            ' 14 alternate message, 15 alternate embed files, 16 headers, 17 X-headers. ReDim
            ' without Preserve empties every slot at the start of each pass.
            ReDim saArguments(17)

            For j = LBound(saArgs) To UBound(saArgs)
                ' Escaped slashes become real slashes only now, after the split, so they end up
                ' inside values.
                saArgs(j) = Replace(saArgs(j), "ÿÿÿÿ____forwardslash____ÿÿÿÿ", "/")

                ' Every segment is compared with every prefix after lowercasing and trimming, and
                ' the value is the part after the prefix's length. Repeated list switches are
                ' joined with semicolons. In VB an empty earlier value compares equal to Nothing,
                ' so no leading separator is added. Example: two /to: switches give
                ' "first;second", and each part is trimmed when the list is split.
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("to:")) = "to:" Then
                    saArguments(1) = IIf(saArguments(1) <> Nothing, saArguments(1) & ";", "") & Right(saArgs(j), Len(saArgs(j)) - Len("to:"))
                    ' Any switch that describes mail sets bHasSend. Without it the run is treated
                    ' as having no mail to send, which is what allows config-file loading and
                    ' registration mode.
                    bHasSend = True
                End If

                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("from:")) = "from:" Then
                    ' The settester marker appended to /from:, /smtp:, /user: and /pass: tells an
                    ' empty value apart from an absent switch. "/from:" with nothing after it
                    ' leaves only the marker, which /set reads as a request to clear the saved
                    ' field.
                    saArguments(0) = IIf(saArguments(0) <> Nothing, saArguments(0) & ";", "") & Right(saArgs(j), Len(saArgs(j)) - Len("from:")) & "ÿÿÿÿ____settester____ÿÿÿÿ"
                    bHasSend = True
                End If

                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("subject:")) = "subject:" Then
                    ' Repeated /subject: parts are joined with a space; message parts below are
                    ' joined with a literal "\n".
                    saArguments(2) = IIf(saArguments(2) <> Nothing, saArguments(2) & " ", "") & Right(saArgs(j), Len(saArgs(j)) - Len("subject:"))
                    bHasSend = True
                End If
                ' Example: /message:Hello /message:World gives "Hello \nWorld", which is sent as
                ' two lines once the literal is converted after validation.
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("message:")) = "message:" Then
                    saArguments(3) = IIf(saArguments(3) <> Nothing, saArguments(3) & "\n", "") & Right(saArgs(j), Len(saArgs(j)) - Len("message:"))
                    bHasSend = True
                End If
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("altmessage:")) = "altmessage:" Then
                    ' The alternate message is collected even without /plain, but it is dropped
                    ' after the loop unless /plain was given.
                    saArguments(14) = IIf(saArguments(14) <> Nothing, saArguments(14) & "\n", "") & Right(saArgs(j), Len(saArgs(j)) - Len("altmessage:"))
                    bHasAlternateBody = True
                    bHasSend = True
                End If

                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("smtp:")) = "smtp:" Then
                    ' Giving /smtp:, /user:, /pass:, /logfile: or /config: twice in one pass sets
                    ' bHasTwoConfigs. The required-field check then prints the help instead of
                    ' sending.
                    If saArguments(4) <> Nothing Then bHasTwoConfigs = True
                    ' This is a single-value slot. A second /smtp: overwrites the first, and the
                    ' earlier value only serves to set bHasTwoConfigs.
                    saArguments(4) = Right(saArgs(j), Len(saArgs(j)) - Len("smtp:")) & "ÿÿÿÿ____settester____ÿÿÿÿ"
                    bHasSend = True
                End If
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("user:")) = "user:" Then
                    If saArguments(5) <> Nothing Then bHasTwoConfigs = True
                    saArguments(5) = Right(saArgs(j), Len(saArgs(j)) - Len("user:")) & "ÿÿÿÿ____settester____ÿÿÿÿ"
                    bHasSend = True
                End If
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("pass:")) = "pass:" Then
                    If saArguments(6) <> Nothing Then bHasTwoConfigs = True
                    saArguments(6) = Right(saArgs(j), Len(saArgs(j)) - Len("pass:")) & "ÿÿÿÿ____settester____ÿÿÿÿ"
                    bHasSend = True
                End If

                ' CC, BCC, attachments and embeds all accumulate with semicolons, the same
                ' separator they are split on when the message is built.
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("cc:")) = "cc:" Then
                    saArguments(7) = IIf(saArguments(7) <> Nothing, saArguments(7) & ";", "") & Right(saArgs(j), Len(saArgs(j)) - Len("cc:"))
                    bHasSend = True
                End If
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("bcc:")) = "bcc:" Then
                    saArguments(13) = IIf(saArguments(13) <> Nothing, saArguments(13) & ";", "") & Right(saArgs(j), Len(saArgs(j)) - Len("bcc:"))
                    bHasSend = True
                End If
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("attach:")) = "attach:" Then
                    saArguments(8) = IIf(saArguments(8) <> Nothing, saArguments(8) & ";", "") & Right(saArgs(j), Len(saArgs(j)) - Len("attach:"))
                    bHasSend = True
                End If
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("embed:")) = "embed:" Then
                    saArguments(12) = IIf(saArguments(12) <> Nothing, saArguments(12) & ";", "") & Right(saArgs(j), Len(saArgs(j)) - Len("embed:"))
                    bHasSend = True
                End If
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("altembed:")) = "altembed:" Then
                    saArguments(15) = IIf(saArguments(15) <> Nothing, saArguments(15) & ";", "") & Right(saArgs(j), Len(saArgs(j)) - Len("altembed:"))
                    bHasAlternateEmbedded = True
                    bHasSend = True
                End If

                ' Headers are kept as semicolon-separated Name=Value items. X-headers go to their
                ' own slot and are merged into this one after validation.
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("headers:")) = "headers:" Then
                    saArguments(16) = IIf(saArguments(16) <> Nothing, saArguments(16) & ";", "") & Right(saArgs(j), Len(saArgs(j)) - Len("headers:"))
                    bHasSend = True
                End If
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("xheaders:")) = "xheaders:" Then
                    saArguments(17) = IIf(saArguments(17) <> Nothing, saArguments(17) & ";", "") & Right(saArgs(j), Len(saArgs(j)) - Len("xheaders:"))
                    bHasSend = True
                End If

                ' The registration name and serial go to trimmed local variables rather than
                ' slots. Both together start the non-interactive registration below.
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("regname:")) = "regname:" Then
                    sRegName = Utils.SuperTrim(Right(saArgs(j), Len(saArgs(j)) - Len("regname:")))
                End If
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("regserial:")) = "regserial:" Then
                    sRegSerial = Utils.SuperTrim(Right(saArgs(j), Len(saArgs(j)) - Len("regserial:")))
                End If

                ' /port: is not in the switch list; the catch-all slash replacement turns it into
                ' a segment. The value must be numeric and between 0 and 65535, otherwise the port
                ' is left as it was. Example: /port:587 sets 587, while /port:70000 keeps 25.
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("port:")) = "port:" Then
                    If IsNumeric(Utils.SuperTrim(Right(saArgs(j), Len(saArgs(j)) - Len("port:")))) Then
                        If (Val(Utils.SuperTrim(Right(saArgs(j), Len(saArgs(j)) - Len("port:")))) >= 0 And Val(Utils.SuperTrim(Right(saArgs(j), Len(saArgs(j)) - Len("port:")))) <= 65535) Then iPort = CInt(Utils.SuperTrim(Right(saArgs(j), Len(saArgs(j)) - Len("port:"))))
                    End If
                End If

                ' Bare switches must match the whole trimmed segment. A segment such as "debug
                ' extra" therefore does not count as /debug.
                If Utils.SuperTrim(LCase(saArgs(j))) = "debug" Then
                    bDebug = True
                End If

                If Utils.SuperTrim(LCase(saArgs(j))) = "debugsend" Then
                    bDebugSend = True
                End If
                If Utils.SuperTrim(LCase(saArgs(j))) = "html" Then
                    bEnableHTML = True
                End If
                If Utils.SuperTrim(LCase(saArgs(j))) = "img" Then
                    bEnableEmbeddedImages = True
                End If
                If Utils.SuperTrim(LCase(saArgs(j))) = "remote" Then
                    bAllowRemoteImages = True
                End If
                If Utils.SuperTrim(LCase(saArgs(j))) = "plain" Then
                    bHTMLHasPlainText = True
                End If

                If Utils.SuperTrim(LCase(saArgs(j))) = "showsig" Then
                    bShowSig = True
                End If

                If Utils.SuperTrim(LCase(saArgs(j))) = "pause" Then
                    bPause = True
                End If

                If Utils.SuperTrim(LCase(saArgs(j))) = "set" Then
                    bSetSender = True
                End If
                ' /ssl records the request in both flags. /nossl is applied only after the loop,
                ' so /nossl wins whatever its position on the line.
                If Utils.SuperTrim(LCase(saArgs(j))) = "ssl" Then
                    bUsingSSL = True
                    bRequestedSSL = True
                End If
                If Utils.SuperTrim(LCase(saArgs(j))) = "nossl" Then
                    bNoSSL = True
                End If

                If Utils.SuperTrim(LCase(saArgs(j))) = "?" Then
                    bDisplayCLHelp = True
                End If

                ' A /logfile: value turns logging on only with a .log or .txt extension and more
                ' than four characters. Example: /logfile:run.log turns logging on, while
                ' /logfile:.log or /logfile:run.doc leaves it off. The slot keeps the text in
                ' every case.
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("logfile:")) = "logfile:" Then
                    If saArguments(9) <> Nothing Then bHasTwoConfigs = True
                    saArguments(9) = Utils.SuperTrim(Right(saArgs(j), Len(saArgs(j)) - Len("logfile:")))
                    If Len(saArguments(9)) > 4 Then
                        If Right(LCase(saArguments(9)), 4) = ".log" Or Right(LCase(saArguments(9)), 4) = ".txt" Then
                            bLogFile = True
                            bHasSend = True
                        End If
                    End If
                End If
                ' A bare /logfile leaves slot 9 empty, so the default EZMailSend.log is chosen
                ' when the log file is resolved.
                If Utils.SuperTrim(LCase(saArgs(j))) = "logfile" Then
                    bLogFile = True
                    bHasSend = True
                    bUsedLogSwitch = True
                End If
                If Utils.SuperTrim(LCase(saArgs(j))) = "logappend" Then
                    bLogAppend = True
                End If

                ' The config path is stored here but read only at the bottom of the loop, where a
                ' path that does not exist falls back to the default config file.
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("config:")) = "config:" Then
                    If saArguments(11) <> Nothing Then bHasTwoConfigs = True
                    saArguments(11) = Utils.SuperTrim(Right(saArgs(j), Len(saArgs(j)) - Len("config:")))
                    bHasConfigFileSwitch = True
                End If

                ' The priority word is checked later, where unknown words become Normal. A second
                ' /priority: simply replaces the first.
                If Left(Utils.SuperTrim(LCase(saArgs(j))), Len("priority:")) = "priority:" Then
                    saArguments(10) = Right(saArgs(j), Len(saArgs(j)) - Len("priority:"))
                    bHasSend = True
                End If

                ' Interactive registration can only be requested from the command line; /register
                ' inside a config file is ignored.
                If Utils.SuperTrim(LCase(saArgs(j))) = "register" And Not bUsingConfigFile Then
                    bRegister = True
                End If

                ' /quiet counts as a send switch, so a run whose only switches are /quiet or the
                ' log switches does not load the default config file.
                If Utils.SuperTrim(LCase(saArgs(j))) = "quiet" Then
                    bQuiet = True
                    bHasSend = True
                End If

                If Utils.SuperTrim(LCase(saArgs(j))) = "noheader" Then
                    bNoHeader = True
                End If

                If Utils.SuperTrim(LCase(saArgs(j))) = "noxmailer" Then
                    bNoXMailer = True
                End If

            Next

            ' SSL and HTML sub-switches are resolved only after the whole pass, so their order on
            ' the line does not matter.
            If bNoSSL Then
                bUsingSSL = False
            End If

            ' The dependency chain is: /img needs /html, /remote needs /img, /plain needs /html,
            ' and the alternate message and alternate embeds need /plain. Example: /img /remote
            ' without /html clears both.
            If Not bEnableHTML Then
                bHTMLHasPlainText = False
                bEnableEmbeddedImages = False
                bAllowRemoteImages = False
            Else
                If Not bEnableEmbeddedImages Then
                    bAllowRemoteImages = False
                End If
            End If
            If Not bHTMLHasPlainText Then
                bHasAlternateBody = False
                bHasAlternateEmbedded = False
            End If

            'Check to see if we are registering
            If ((bRegister Or (Not sRegName = Nothing And Not sRegSerial = Nothing)) And Not bHasSend) Then

                Dim sRegUserName As String = ""
                Dim sRegSerialNumber As String = ""

                Console.Write(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductName & " " & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductVersion & Chr(13) & Chr(10) & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).LegalCopyright & Chr(13) & Chr(10) & Chr(13) & Chr(10))

                Console.Write(" *** Thank you for choosing to register " & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductName & "! ***" & Chr(13) & Chr(10))

                ' Non-interactive path: the name must have at least three characters, the serial
                ' must pass Register.ValidKeyFormat, and the pair must pass Register.IsRegistered.
                ' The first failure prints its reason and ends the run, leaving the stored
                ' registration untouched.
                If Not bRegister And Not sRegName = Nothing And Not sRegSerial = Nothing Then
                    If bRegistered Then Console.Write(vbNewLine & "You're already registered." & vbNewLine & "Attempting to update your Name and Serial...")
                    If Len(sRegName) < 3 Then
                        ConsoleWriteLine(vbNewLine & "Invalid name! " & IIf(Not bRegistered, "You are not registered. ", "You are still registered as " & sName))
                        ' In debug mode the window waits for a key so that the message can be
                        ' read.
                        If bDebug Then
                            Console.Write(vbNewLine & vbNewLine & "Press any key to close . . . ")
                            Console.ReadKey(True)
                        End If
                        SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastRunFinish", CStr(Now))
                        End
                    End If

                    If Not Register.ValidKeyFormat(sRegSerial, False) Then
                        ConsoleWriteLine(vbNewLine & "Invalid serial! " & IIf(Not bRegistered, "You are not registered. ", "You are still registered as " & sName))
                        If bDebug Then
                            Console.Write(vbNewLine & vbNewLine & "Press any key to close . . . ")
                            Console.ReadKey(True)
                        End If
                        SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastRunFinish", CStr(Now))
                        End
                    End If
                    If Not Register.IsRegistered(sRegName, sRegSerial, False) Then
                        ConsoleWriteLine(vbNewLine & "Invalid registration! " & IIf(Not bRegistered, "You are not registered. ", "You are still registered as " & sName))
                        If bDebug Then
                            Console.Write(vbNewLine & vbNewLine & "Press any key to close . . . ")
                            Console.ReadKey(True)
                        End If
                        SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastRunFinish", CStr(Now))
                        End
                    Else
                        sRegUserName = sRegName
                        sRegSerialNumber = sRegSerial
                        ' A valid pair skips the prompts and goes straight to saving.
                        GoTo SaveRegistration
                    End If
                End If

                ' Interactive path. When the run is already registered, an empty answer to either
                ' prompt keeps the stored value shown in brackets.
                If bRegistered Then
                    Console.Write("You're already registered." & vbNewLine & "You may update your Name and Serial or press enter to accept the current values" & vbNewLine & "in the brackets or press Ctrl+C to cancel." & vbNewLine & vbNewLine)
                End If

                ' iAttempts counts entries at the current prompt. iDoOver counts restarts after a
                ' failed registration check.
                Dim iAttempts As Object = 0, iDoOver As Object = 0
                Dim sAnswer As Object = Nothing
' Target of the retry answer below, which restarts the prompts from the name.
iLoop:
                Do While True
                    Console.Write("Enter your name (exactly as entered when ordering), then press enter . . ." & vbNewLine & vbNewLine & " Name" & IIf(bRegistered, " [" & sName & "]", "") & ": ")
                    sRegUserName = Utils.SuperTrim(Console.ReadLine())
                    If sRegUserName = "" And bRegistered Then
                        sRegUserName = sName
                    End If
                    ' The counter rises before the check, so the fourth entry ends the run before
                    ' it is validated. Three names can be tried.
                    iAttempts += 1
                    If iAttempts >= 4 Then
                        ConsoleWriteLine(vbNewLine & vbNewLine & "Too many tries! " & IIf(Not bRegistered, "You are not registered. ", "You are still registered as " & sName & vbNewLine & vbNewLine) & "Press any key to close . . . ")
                        Console.ReadKey(True)
                        SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastRunFinish", CStr(Now))
                        End
                    End If
                    If Len(sRegUserName) < 3 Then
                        Console.Write(vbNewLine & "Invalid name! Please try again or press Ctrl+C to cancel . . ." & vbNewLine & vbNewLine)
                        Continue Do
                    End If

                    ' The serial prompt gets its own count of three tries, and only the format is
                    ' checked there.
                    iAttempts = 0
                    Do While True
                        Console.Write(vbNewLine & "Now enter your serial number exactly as provided, then press enter . . ." & vbNewLine & vbNewLine & " Serial" & IIf(bRegistered, " [" & sSerial & "]", "") & ": ")
                        sRegSerialNumber = Utils.SuperTrim(Console.ReadLine())
                        If sRegSerialNumber = "" And bRegistered Then
                            sRegSerialNumber = sSerial
                        End If
                        iAttempts += 1
                        If iAttempts >= 4 Then
                            ConsoleWriteLine(vbNewLine & vbNewLine & "Too many tries! " & IIf(Not bRegistered, "You are not registered. ", "You are still registered as " & sName & vbNewLine & vbNewLine) & "Press any key to close . . . ")
                            Console.ReadKey(True)
                            SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastRunFinish", CStr(Now))
                            End
                        End If
                        If Register.ValidKeyFormat(sRegSerialNumber, False) Then
                            Exit Do
                        Else
                            Console.Write(vbNewLine & "Invalid serial! Please try again or press Ctrl+C to cancel . . ." & vbNewLine & vbNewLine)
                        End If
                    Loop

                    ' The pair is checked as a whole only after both prompts pass. On failure the
                    ' user is asked whether to retry: Y restarts from the name with fresh
                    ' counters, N ends the run, and any other answer repeats the question. Three
                    ' restarts, or four answers that are neither Y nor N, end the run.
                    If Not Register.IsRegistered(sRegUserName, sRegSerialNumber, False) Then
                        iAttempts = 0
                        Do
                            If iDoOver >= 3 Then
                                ConsoleWriteLine(vbNewLine & vbNewLine & "Too many tries! " & IIf(Not bRegistered, "You are not registered. ", "You are still registered as " & sName & vbNewLine & vbNewLine) & "Press any key to close . . . ")
                                Console.ReadKey(True)
                                SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastRunFinish", CStr(Now))
                                End
                            End If
                            If iAttempts >= 4 Then
                                ConsoleWriteLine(vbNewLine & vbNewLine & "Too many tries! " & IIf(Not bRegistered, "You are not registered. ", "You are still registered as " & sName & vbNewLine & vbNewLine) & "Press any key to close . . . ")
                                Console.ReadKey(True)
                                SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastRunFinish", CStr(Now))
                                End
                            End If
                            Console.Write(vbNewLine & "Invalid registration! Do you want to retry? (Y/N)? ")
                            iAttempts += 1
                            sAnswer = Console.ReadLine()
                            If UCase(Utils.SuperTrim(sAnswer)) = "Y" Then iAttempts = 0 : iDoOver += 1 : GoTo iLoop
                        Loop While UCase(Utils.SuperTrim(sAnswer)) <> "N"
                        ConsoleWriteLine(vbNewLine & vbNewLine & IIf(Not bRegistered, "You are not registered. ", "You are still registered as " & sName & vbNewLine & vbNewLine) & "Press any key to close . . . ")
                        Console.ReadKey(True)
                        SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastRunFinish", CStr(Now))
                        End
                    Else
                        ' A valid pair leaves the outer loop and falls through to saving.
                        Exit Do
                    End If
                Loop
' Shared by both paths. It stores the new name and serial and a registration time stamp in the
' settings.
SaveRegistration:
                SaveSetting("Example Vendor\EZMailSend", "Settings", "Name", sRegUserName)
                SaveSetting("Example Vendor\EZMailSend", "Settings", "Serial", sRegSerialNumber)

                SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_Registered", CStr(Now))

                ' There are three outcomes: a new registration, a re-entry of the same values, or
                ' changed values for a run that was already registered. The "press any key" text
                ' is added only for /register.
                If Not bRegistered Then
                    ConsoleWriteLine(vbNewLine & vbNewLine & " *** Thank you " & sRegUserName & " for registering! ***" & vbNewLine & vbNewLine & "You may now start using " & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductName & " to the fullest!" & IIf(bRegister, vbNewLine & vbNewLine & "Press any key to close . . . ", ""))
                ElseIf sRegUserName = sName And sRegSerialNumber = sSerial Then
                    ConsoleWriteLine(vbNewLine & vbNewLine & " *** Thank you " & sRegUserName & "! ***" & vbNewLine & "Your registration has remained the same." & vbNewLine & vbNewLine & "You may continue using " & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductName & " to the fullest!" & IIf(bRegister, vbNewLine & vbNewLine & "Press any key to close . . . ", ""))
                Else
                    ConsoleWriteLine(vbNewLine & vbNewLine & " *** Thank you " & sRegUserName & "! ***" & vbNewLine & "Your registration information has been updated." & vbNewLine & vbNewLine & "You may continue using " & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductName & " to the fullest!" & IIf(bRegister, vbNewLine & vbNewLine & "Press any key to close . . . ", ""))
                End If
                ' The key wait happens for /register and in debug mode; otherwise the
                ' non-interactive path ends at once.
                If bRegister Or bDebug Then Console.ReadKey(True)
                SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastRunFinish", CStr(Now))
                End
            End If

            ' These are reset on each pass and then set only under /set, for fields that were
            ' given empty. The marker alone, after trimming, means the switch appeared with
            ' nothing after its colon. Example: /set /smtp: sets bSMTPCheck, and the saved SMTP
            ' server is cleared later.
            bFromCheck = False
            bSMTPCheck = False
            bUserCheck = False
            bPassCheck = False
            bPortCheck = False
            bSSLCheck = False

            If bSetSender And Utils.SuperTrim(saArguments(0)) = "ÿÿÿÿ____settester____ÿÿÿÿ" Then bFromCheck = True
            If bSetSender And Utils.SuperTrim(saArguments(4)) = "ÿÿÿÿ____settester____ÿÿÿÿ" Then bSMTPCheck = True
            If bSetSender And Utils.SuperTrim(saArguments(5)) = "ÿÿÿÿ____settester____ÿÿÿÿ" Then bUserCheck = True
            If bSetSender And Utils.SuperTrim(saArguments(6)) = "ÿÿÿÿ____settester____ÿÿÿÿ" Then bPassCheck = True
            ' VB evaluates And before Or here. bUsingSSL is False after /ssl only when /nossl
            ' cleared it, so in practice this is true exactly when /set and /nossl were both
            ' given.
            If bSetSender And (Not bUsingSSL And bRequestedSSL Or bNoSSL) Then bSSLCheck = True
            If bSetSender And iPort = 25 Then bPortCheck = True
            ' Removes the markers and trims every filled slot up to slot 16. Slot 17 never
            ' receives a marker.
            For j = LBound(saArguments) To UBound(saArguments) - 1
                If Not saArguments(j) = Nothing Then
                    saArguments(j) = Utils.SuperTrim(Replace(saArguments(j), "ÿÿÿÿ____settester____ÿÿÿÿ", ""))
                End If
            Next

            ' When Utils.IsSTDIN reports piped input, the whole input becomes the body, or is
            ' added after a blank line to a /message: text.
            If Utils.IsSTDIN() Then
                'Get the message from STDIN
                If saArguments(3) = Nothing Then
                    saArguments(3) = Console.In.ReadToEnd()
                Else
                    saArguments(3) = saArguments(3) & vbNewLine & vbNewLine & Console.In.ReadToEnd()
                End If
            End If

            ' A placeholder body lets the required-message check pass when only /embed: was
            ' given. This is done only for registered users, so an unregistered run with only
            ' /embed: gets the usage text. The placeholder is never sent: building the body skips
            ' it and then removes it.
            If saArguments(3) = Nothing And (Not saArguments(12) = Nothing) And bRegistered Then saArguments(3) = "ÿÿÿÿ____embeddedfiles=true____ÿÿÿÿ"
            If saArguments(14) = Nothing And (Not saArguments(15) = Nothing) And bRegistered Then saArguments(14) = "ÿÿÿÿ____embeddedfiles=true____ÿÿÿÿ"

            ' A config file is read when the command line had no send switch or named a file with
            ' /config:, and only once. The /config: path is used if the file exists; otherwise the
            ' default .ezms file in the application base directory is used. If neither exists, or
            ' reading fails, the loop ends with what the current pass parsed. Example: a bare run
            ' with the default config file present sends whatever that file describes.
            If (Not bHasSend Or bHasConfigFileSwitch) And Not bUsingConfigFile Then
                bUsingConfigFile = True

                Try

                    sConfigPath = System.AppDomain.CurrentDomain.BaseDirectory + "EZMailSend.ezms"

                    If bHasConfigFileSwitch Then
                        If File.Exists(Utils.SuperTrim(saArguments(11))) Then sConfigPath = Utils.SuperTrim(saArguments(11))
                    End If

                    If File.Exists(sConfigPath) Then

                        ' The whole file is read as one string and parsed like a command line on
                        ' the next pass. Line breaks simply become part of the text between
                        ' switches, so switches may be spread over several lines.
                        Dim streamReader As TextReader = File.OpenText(sConfigPath)

                        sCLArgument = streamReader.ReadToEnd()

                        streamReader.Close()
                    Else
                        Exit Do
                    End If
                Catch ex As Exception

                    Exit Do
                End Try
            Else
                Exit Do
            End If
        Loop

        ' Saved defaults fill only slots that are still empty after parsing, and none are read in
        ' a /set run, so a /set run sees only what its own line gave. An empty stored value is
        ' ignored.
        Dim sSetting As String = Nothing
        If saArguments(0) = Nothing And Not bSetSender Then
            sSetting = Utils.SuperTrim(GetSetting("Example Vendor\EZMailSend", "Settings", "SetFrom", Nothing))
            If Not sSetting = Nothing And Len(sSetting) > 0 Then
                saArguments(0) = sSetting
            End If
        End If

        sSetting = Nothing
        If saArguments(4) = Nothing And Not bSetSender Then
            sSetting = Utils.SuperTrim(GetSetting("Example Vendor\EZMailSend", "Settings", "SetSMTP", Nothing))
            If Not sSetting = Nothing And Len(sSetting) > 0 Then
                saArguments(4) = sSetting
            End If
        End If

        sSetting = Nothing
        If saArguments(5) = Nothing And Not bSetSender Then
            sSetting = Utils.SuperTrim(GetSetting("Example Vendor\EZMailSend", "Settings", "SetUser", Nothing))
            If Not sSetting = Nothing And Len(sSetting) > 0 Then
                saArguments(5) = sSetting
            End If
        End If

        sSetting = Nothing
        If saArguments(6) = Nothing And Not bSetSender Then
            sSetting = Utils.SuperTrim(GetSetting("Example Vendor\EZMailSend", "Settings", "SetPass", Nothing))
            If Not sSetting = Nothing And Len(sSetting) > 0 Then
                ' The saved password is decoded with Utils.Encoder, and the prefix that /set
                ' writes is stripped. A stored value whose decoded form lacks the prefix is used
                ' exactly as stored.
                Dim sDecoded As String = Utils.Encoder(sSetting, True)
                If Mid(sDecoded, 1, Len("ezms:")) = "ezms:" Then
                    sSetting = Replace(sDecoded, "ezms:", "", 1, 1)
                End If
                saArguments(6) = sSetting
            End If
        End If

        sSetting = Nothing
        ' Read only while the port is still 25, so /port: always takes precedence over the saved
        ' value. The stored value must pass the same 0 to 65535 check.
        If iPort = 25 And Not bSetSender Then
            sSetting = Utils.SuperTrim(GetSetting("Example Vendor\EZMailSend", "Settings", "SetPort", "25"))
            If IsNumeric(sSetting) Then
                If (Val(sSetting) >= 0 And Val(sSetting) <= 65535) Then iPort = CInt(Val(sSetting))
            End If
        End If

        sSetting = Nothing
        ' The saved SSL flag applies only when neither /ssl nor /nossl was given. Any stored text
        ' other than true, in any letter case, leaves SSL off.
        If Not bRequestedSSL And Not bSetSender And Not bNoSSL Then
            sSetting = Utils.SuperTrim(GetSetting("Example Vendor\EZMailSend", "Settings", "SetSSL", "False"))
            If Trim(sSetting.ToLower) = "true" Then
                bUsingSSL = True
                bRequestedSSL = True
            End If
        End If

        ' From falls back to the address derived from the host name. sUserName is cleared
        ' otherwise, so the "(/FROM missing...)" note in the summary appears only when the fallback
        ' was used. If no address could be derived, From stays empty and the usage text is shown.
        If saArguments(0) = Nothing And Not bSetSender Then
            saArguments(0) = sUserName
        Else
            sUserName = Nothing
        End If

        ' Because the subject is never empty after this, the required-field check below never
        ' fails on the subject.
        If saArguments(2) = Nothing Then
            saArguments(2) = "(no subject)"
        End If

        ' The alternate-view flags are cleared when their slots are empty, so later code can take
        ' each flag to mean that there is alternate text or files.
        If saArguments(14) = Nothing Then
            bHasAlternateBody = False
        End If
        If saArguments(15) = Nothing Then
            bHasAlternateEmbedded = False
        End If

        ' Without /smtp: and without a saved server, localhost is used, and sHasDefaultSMTP marks
        ' the note shown in the summary. A /set run skips this, so localhost is never saved as a
        ' default.
        If saArguments(4) = Nothing And Not bSetSender Then
            saArguments(4) = "localhost"
            sHasDefaultSMTP = "localhost"
        Else
            sHasDefaultSMTP = Nothing
        End If


        ' Resolves the log path. A usable name from /logfile: is made absolute. A missing name, an
        ' unusable extension together with a bare /logfile, a folder that does not exist, or any
        ' path error all lead to the default .log file in the application base directory.
        If bLogFile Or bUsedLogSwitch Then
            If Not Utils.SuperTrim(saArguments(9)) = Nothing And Not Utils.SuperTrim(saArguments(9)) = "" Then
                sLogFile = Utils.SuperTrim(saArguments(9))
                Try

                    If Len(sLogFile) > 4 Then
                        If Not Right(LCase(sLogFile), 4) = ".log" And Not Right(LCase(sLogFile), 4) = ".txt" Then
                            If bUsedLogSwitch Then
                                sLogFile = System.AppDomain.CurrentDomain.BaseDirectory + "EZMailSend.log"
                            Else
                                bLogFile = False
                                sLogFile = ""
                            End If
                        End If
                    End If

                    ' A name without a folder resolves against the current directory.
                    sLogFile = System.IO.Path.GetFullPath(sLogFile)
                    If Not Directory.Exists(System.IO.Path.GetDirectoryName(sLogFile)) Then
                        sLogFile = System.AppDomain.CurrentDomain.BaseDirectory + "EZMailSend.log"
                    End If
                Catch ex As Exception
                    sLogFile = System.AppDomain.CurrentDomain.BaseDirectory + "EZMailSend.log"
                End Try
            Else
                sLogFile = System.AppDomain.CurrentDomain.BaseDirectory + "EZMailSend.log"
            End If
        End If

        'Make log file easier to read
        If bLogAppend Then ConsoleWriteLine(vbNewLine, True)

        ' Each _Raw pair records, for one saved setting, whether /set should write it and the text
        ' to write.
        Dim bSetFrom_Raw As Boolean = False, sSetFrom_Raw As String = "", bSetSMTP_Raw As Boolean = False, sSetSMTP_Raw As String = "", bSetUser_Raw As Boolean = False, sSetUser_Raw As String = "", bSetPass_Raw As Boolean = False, sSetPass_Raw As String = "", bSetPort_Raw As Boolean = False, sSetPort_Raw As String = "", bSetSSL_Raw As Boolean = False, sSetSSL_Raw As String = ""

        ' With /set, a setting is written when its switch carried a value or was given empty.
        ' Settings whose switch was absent keep their stored value, except the port.
        If bSetSender Then

            sSetFrom_Raw = Utils.SuperTrim(saArguments(0))
            If Not sSetFrom_Raw = Nothing Or bFromCheck Then bSetFrom_Raw = True : bSaveSettings = True

            sSetSMTP_Raw = Utils.SuperTrim(saArguments(4))
            If Not sSetSMTP_Raw = Nothing Or bSMTPCheck Then bSetSMTP_Raw = True : bSaveSettings = True

            sSetUser_Raw = Utils.SuperTrim(saArguments(5))
            If Not sSetUser_Raw = Nothing Or bUserCheck Then bSetUser_Raw = True : bSaveSettings = True

            sSetPass_Raw = Utils.SuperTrim(saArguments(6))
            If Not sSetPass_Raw = Nothing Or bPassCheck Then bSetPass_Raw = True : bSaveSettings = True

            sSetPort_Raw = CStr(iPort)
            ' With /set the port is written on every run, because bPortCheck is true whenever
            ' iPort is 25. Port 25 is stored as an empty string, which the saved port's loader
            ' sees as non-numeric, so the default stays.
            If Not sSetPort_Raw = 25 Or bPortCheck Then bSetPort_Raw = True : bSaveSettings = True

            sSetSSL_Raw = bUsingSSL.ToString
            ' /nossl forces the stored SSL value to False. SSL is written only when /ssl or /nossl
            ' appeared, so a /set run without either keeps the stored choice.
            If bNoSSL Then sSetSSL_Raw = "False" : bSSLCheck = True
            If bRequestedSSL Or bSSLCheck Then bSetSSL_Raw = True : bSaveSettings = True

            If bSaveSettings Then

                If bSetFrom_Raw Then SaveSetting("Example Vendor\EZMailSend", "Settings", "SetFrom", sSetFrom_Raw)
                If bSetSMTP_Raw Then SaveSetting("Example Vendor\EZMailSend", "Settings", "SetSMTP", sSetSMTP_Raw)
                If bSetUser_Raw Then SaveSetting("Example Vendor\EZMailSend", "Settings", "SetUser", sSetUser_Raw)
                ' The password is saved with an "ezms:" prefix through Utils.Encoder, which the
                ' saved password's loader relies on when reading it back. An empty /pass: stores
                ' "" and clears the default.
                If bSetPass_Raw Then SaveSetting("Example Vendor\EZMailSend", "Settings", "SetPass", IIf(Len(sSetPass_Raw) > 0, Utils.Encoder("ezms:" & sSetPass_Raw, False), ""))
                If bSetPort_Raw Then SaveSetting("Example Vendor\EZMailSend", "Settings", "SetPort", IIf(Not sSetPort_Raw = 25, sSetPort_Raw, ""))
                If bSetSSL_Raw Then SaveSetting("Example Vendor\EZMailSend", "Settings", "SetSSL", sSetSSL_Raw)

            End If
        End If

        Dim sOut As String = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductName & " " & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductVersion & sPrivateInternal & vbNewLine & _
                System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).LegalCopyright & vbNewLine & _
                IIf(bRegistered = False, "UNREGISTERED VERSION - Please register at http://www.mailsender.example" & vbNewLine & vbNewLine & "Registering will remove the EZMailSend signature on sent e-mails, enable /BCC," & vbNewLine & "/EMBED, /ALTEMBED, /PRIORITY, /IMG, /HEDARES, /CONFIG and /QUIET as well as" & vbNewLine & "providing FREE updates and discounted upgrades!" & vbNewLine & "Please see http://www.mailsender.example/register for more information.", "Registered to " & sDisplayName) & vbNewLine & vbNewLine & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).Comments & vbNewLine & vbNewLine & _
                IIf(bDebug, "*** RUNNING IN DEBUG MODE ***" & vbNewLine & IIf(bDebugSend, "*** MAIL WILL BE SENT SINCE /DEBUGSEND WAS USED ***", "*** MAIL WILL NOT BE SENT UNLESS USING /DEBUGSEND ALSO ***") & IIf(bQuiet, vbNewLine & "*** IN DEBUG MODE /QUIET IS IGNORED ***", "") & vbNewLine & vbNewLine, "")

        ' A message with no /to: is still allowed when CC or BCC recipients exist. bHasSeparateTos
        ' then also skips every To step below.
        Dim bHasSeparateTos As Boolean = False
        If saArguments(1) = Nothing And (Not saArguments(13) = Nothing Or Not saArguments(7) = Nothing) Then
            bHasSeparateTos = True
        End If

        ' Required fields are a sender, a recipient (To, or CC/BCC) and a body; the subject always
        ' has a default by now. A repeated single-value switch also lands here. When /set saved
        ' something, a short saved-settings report is printed instead of the usage, so a /set line
        ' without mail details saves its settings and exits.
        If saArguments(0) = Nothing Or ((saArguments(1) = Nothing And Not bHasSeparateTos) Or saArguments(2) = Nothing Or saArguments(3) = Nothing) Or bHasTwoConfigs Then
            If bSaveSettings Then
                ' The settings report shows only fields that have values. The password appears as
                ' one asterisk per character.
                If Not Replace(saArguments(0), "\n", "") = Nothing AndAlso Len(Utils.SuperTrim(Replace(saArguments(0), "\n", ""))) > 0 Then
                    sOut = sOut & "  From:        " & Utils.SuperTrim(saArguments(0)) & vbNewLine
                End If
                If Not saArguments(4) = Nothing AndAlso Len(Utils.SuperTrim(saArguments(4))) > 0 Then
                    sOut = sOut & "  SMTP Server: " & Utils.SuperTrim(saArguments(4)) & IIf(Not sHasDefaultSMTP = Nothing, " (/SMTP missing, localhost used)", "") & vbNewLine
                End If
                If Not saArguments(5) = Nothing AndAlso Len(Utils.SuperTrim(saArguments(5))) > 0 Then
                    sOut = sOut & "  SMTP User:   " & Utils.SuperTrim(saArguments(5)) & vbNewLine
                End If
                If Not saArguments(6) = Nothing AndAlso Len(Utils.SuperTrim(saArguments(6))) > 0 Then
                    sOut = sOut & "  SMTP Pass:   " & "*".PadRight(Len(Utils.SuperTrim(saArguments(6))), "*"c) & vbNewLine
                End If
                sOut = sOut & "  Using SSL:   " & IIf(bUsingSSL, "On", "Off") & vbNewLine
                sOut += "  Set:         On (Success: Your settings have been saved!)" & vbNewLine

                ConsoleWrite(sOut, False)
                If Debugger.IsAttached Or bDebug Or bPause Then
                    ConsoleWriteLine(vbNewLine & vbNewLine & "Press any key to close . . . ", False)
                    Console.ReadKey(True)
                End If
                SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastRunFinish", CStr(Now))
                Exit Sub
            ElseIf bDisplayCLHelp And Not bHasSend Or bHasTwoConfigs Then
                ' Unregistered runs get the registration instructions ahead of the switch list.
                sSend = sSend & IIf(Not bRegistered, _
                        "*".PadRight(79, "*"c) & vbNewLine & _
                        "  /REGISTER  Start the interactive registration process for EZMailSend." & vbNewLine & _
                        "             First you will need to register and purchase a serial number at" & vbNewLine & _
                        "             http://www.mailsender.example/register" & vbNewLine & _
                        "             Once you receive your serial number you can enter it using the" & vbNewLine & _
                        "             /REGISTER switch." & vbNewLine & _
                        "  notes      You may also register in a non-interactive mode by using" & vbNewLine & _
                        "             /REGNAME:Name /REGSERIAL:Serial, instead of /REGISTER" & vbNewLine & _
                        "*".PadRight(79, "*"c) & vbNewLine, "")

                sSend = sSend & "  /TO:       Recipient of the E-Mail (not required if using /CC or /BCC)." & vbNewLine
                sSend = sSend & "  /FROM:     Sender of the E-Mail (If blank EZMailSend uses your local" & vbNewLine
                sSend = sSend & "             username@hostname.domain if available)." & vbNewLine
                sSend = sSend & "  /SUBJECT:  Subject of the E-Mail." & vbNewLine
                sSend = sSend & "  /MESSAGE:  Message (body) of the E-Mail (not required if using /EMBED)." & vbNewLine
                sSend = sSend & "  notes       Please remember to escape forward slashes (/), i.e." & vbNewLine
                sSend = sSend & "              " & Chr(34) & "<b>bold</b>" & Chr(34) & " must be typed " & Chr(34) & "<b>bold<\/b>" & Chr(34) & "." & vbNewLine
                sSend = sSend & "              (unless using with /EMBED as mentioned below)." & vbNewLine
                sSend = sSend & "  /HTML       Allows for HTML content in message (via /MESSAGE: and/or /EMBED)." & vbNewLine
                sSend = sSend & "  options      /IMG will allow images to be embedded with HTML content." & vbNewLine
                sSend = sSend & "               When used, EZMailSend will automatically find and attach any" & vbNewLine
                sSend = sSend & "               local images referenced by the HTML." & vbNewLine
                sSend = sSend & "               Supports GIF, JPEG, PNG, TIFF and ICO files." & vbNewLine
                sSend = sSend & "               The /IMG option is not needed if HTML references images hosted" & vbNewLine
                sSend = sSend & "               on a remote web server." & vbNewLine
                sSend = sSend & "               /REMOTE when used with the /IMG option will cause any remote" & vbNewLine
                sSend = sSend & "               images to be downloaded and then attached rather than reference" & vbNewLine
                sSend = sSend & "               their location on the remote server" & vbNewLine
                sSend = sSend & IIf(Not bRegistered, _
                        "  *NOTICE*     The /IMG and /REMOTE switches are disabled in this" & vbNewLine & _
                        "               unregistered version." & vbNewLine, "")
                sSend = sSend & "               /PLAIN When used will also encode a plain-text alternate version" & vbNewLine
                sSend = sSend & "               of the message for email client compatibility." & vbNewLine
                sSend = sSend & "               /ALTMESSAGE When used with /PLAIN, allows you to specify what" & vbNewLine
                sSend = sSend & "               message to use in the alternate plain-text part of your message." & vbNewLine
                sSend = sSend & "               /ALTEMBED when used with /PLAIN, allows you to specify which" & vbNewLine
                sSend = sSend & "               files to embed in the plain-text part of your message." & vbNewLine
                sSend = sSend & IIf(Not bRegistered, _
                        "  *NOTICE*     The /ALTEMBED switch is disabled in this unregistered version." & vbNewLine, "")
                sSend = sSend & "  /SMTP:     SMTP server hostname or IP." & vbNewLine
                sSend = sSend & "  options     /USER:  Optional username for SMTP server authentication." & vbNewLine
                sSend = sSend & "              /PASS:  Optional password for SMTP server authentication." & vbNewLine
                sSend = sSend & "              /SSL    Use a secure SSL (Explicit) connection" & vbNewLine
                sSend = sSend & "              /NOSSL  Turns off secure SSL connection when /SSL is set via /SET" & vbNewLine
                sSend = sSend & "              /PORT:  Optional alternate SMTP port (default is 25)" & vbNewLine
                sSend = sSend & "  /SET       Save default sender credentials to easily send future e-mails" & vbNewLine
                sSend = sSend & "             without needing to specify From or SMTP settings. Must be used" & vbNewLine
                sSend = sSend & "             with any or all of the following switches: /FROM:, /SMTP:, /USER:" & vbNewLine
                sSend = sSend & "             /PASS:, /SSL and /PORT:. To clear a field simply leave it blank" & vbNewLine
                sSend = sSend & "             after the colon." & vbNewLine
                sSend = sSend & "  notes      The saved settings are only used if the switches are not set when" & vbNewLine
                sSend = sSend & "             running EZMailSend." & vbNewLine
                sSend = sSend & "  /CC:       Optional Carbon copy recipients (separate multiple recipients with" & vbNewLine
                sSend = sSend & "             semicolon)" & vbNewLine

                sSend = sSend & "  /BCC:      Optional Blind Carbon copy recipients (separate multiple" & vbNewLine
                sSend = sSend & "             recipients with semicolon)" & vbNewLine

                sSend = sSend & IIf(Not bRegistered, _
                        "  *NOTICE*   The /BCC switch is disabled in this unregistered version." & vbNewLine, "")
                sSend = sSend & "  /ATTACH:   Optional file attachments (separate multiple files with" & vbNewLine
                sSend = sSend & "             semicolon)." & vbNewLine
                sSend = sSend & "  /EMBED:    Optional embeds the contents of the specified files which are" & vbNewLine
                sSend = sSend & "             inserted into the message body (separate multiple files with" & vbNewLine
                sSend = sSend & "             semicolon)." & vbNewLine
                sSend = sSend & "  options     /NOHEADER Optional when used with /EMBED: will supress the" & vbNewLine
                sSend = sSend & "              " & Chr(34) & "Contents of 'file1.ext':" & Chr(34) & " header before each embedded file" & vbNewLine
                sSend = sSend & "              contents." & vbNewLine
                sSend = sSend & "  notes      Forward slashes (/) do not need to be escaped in embedded files." & vbNewLine

                sSend = sSend & IIf(Not bRegistered, _
                        "  *NOTICE*   The /EMBED switch is disabled in this unregistered version." & vbNewLine, "")

                sSend = sSend & "  /PRIORITY: Optional priority switch for High, Normal(default) & Low priority." & vbNewLine

                sSend = sSend & IIf(Not bRegistered, _
                        "  *NOTICE*   The /PRIORITY switch is disabled in this unregistered version." & vbNewLine, "")

                sSend = sSend & "  /HEADERS:  Optional switch allows you to specify additional custom e-mail" & vbNewLine
                sSend = sSend & "             headers. Each header should be a key and a value separated by an" & vbNewLine
                sSend = sSend & "             equals sign (=), e.g. Name=Value. Separate multiple headers with a" & vbNewLine
                sSend = sSend & "             semicolon. Note: Custom headers should start with" & vbNewLine
                sSend = sSend & "             X- (e.g. X-Name=Value) to prevent conflicts with existing or" & vbNewLine
                sSend = sSend & "             reserved headers." & vbNewLine

                sSend = sSend & IIf(Not bRegistered, _
                        "  *NOTICE*   The /HEADERS switch is disabled in this unregistered version." & vbNewLine, "")

                sSend = sSend & "  /XHEADERS: Same as /HEADERS except this will automatically add X- in front of" & vbNewLine
                sSend = sSend & IIf(Not bRegistered, _
                        "  *NOTICE*   The /XHEADERS switch is disabled in this unregistered version." & vbNewLine, "")

                sSend = sSend & "             the headers if not already present." & vbNewLine
                sSend = sSend & "  /LOGFILE:  Optional log file for EZMailSend output. Must be .log or .txt!" & vbNewLine
                sSend = sSend & "  notes       If no file is specified, EZMailSend.log will be created in the" & vbNewLine
                sSend = sSend & "              current directory." & vbNewLine

                sSend = sSend & "  /LOGAPPEND Optional switch, when used with /LOGFILE, causes log file data to " & vbNewLine
                sSend = sSend & "             be appended to an existing log file rather than overwriting it. If" & vbNewLine
                sSend = sSend & "             no log file previously exists a new one will be created." & vbNewLine

                sSend = sSend & "  /ENV       Optional switch allows access to environment variables using " & vbNewLine
                sSend = sSend & "             %variable%. (For example, /subject:My temp directory is %temp%)." & vbNewLine

                sSend = sSend & "  /QUIET:    Optional switch which hides all screen output but console will" & vbNewLine
                sSend = sSend & "             still be displayed." & vbNewLine
                sSend = sSend & IIf(Not bRegistered, _
                        "  *NOTICE*   The /QUIET switch is disabled in this unregistered version." & vbNewLine, "")
                sSend = sSend & "  /CONFIG:   Optional switch to load settings from a config file. The settings" & vbNewLine
                sSend = sSend & "             in the file may be on multiple lines. Simply use the same switch" & vbNewLine
                sSend = sSend & "             formatting as would be used in the command line. Alternatively you" & vbNewLine
                sSend = sSend & "             can create a EZMailSend.ezms and place it in the same directory as" & vbNewLine
                sSend = sSend & "             EZMailSend.exe and it will be used when running EZMailSend.exe" & vbNewLine
                sSend = sSend & "             without any command line switches." & vbNewLine
                sSend = sSend & IIf(Not bRegistered, _
                        "  *NOTICE*   The /CONFIG feature is limited to 2 recipients in this" & vbNewLine & _
                        "             unregistered version (1 for /TO and 1 for /CC)." & vbNewLine, "")
                sSend = sSend & "  /PAUSE     Optional switch causes EZMailSend to wait for user input before" & vbNewLine
                sSend = sSend & "             exiting." & vbNewLine
                sSend = sSend & vbNewLine
                sSend = sSend & "- You must escape any forward slashes (/) contained in any parts of your e-mail" & vbNewLine
                sSend = sSend & "  (i.e. subject, message, etc). To do this simply place a backslash (\) in" & vbNewLine
                sSend = sSend & "  So (/) becomes (\/). This will prevent any parts of your e-mail from being" & vbNewLine
                sSend = sSend & "  front interpreted as command line switches by EZMailSend." & vbNewLine
                sSend = sSend & "- Optional sub-switches are ignored if their parent switch is not set." & vbNewLine
                sSend = sSend & "- When working with files (/ATTACH, /EMBED, /LOGFILE, /CONFIG) the current" & vbNewLine
                sSend = sSend & "  directory will be used if you do not specify a full path." & vbNewLine
            Else
                sSend = "  /TO:       Required field." & vbNewLine
                sSend = sSend & "  notes       When using /CC or /BCC this option is not required." & vbNewLine
                sSend = sSend & "  /MESSAGE:  Required field." & vbNewLine
                sSend = sSend & "  notes       When using /EMBED this option is not required." & vbNewLine
                sSend = sSend & vbNewLine
                sSend = sSend & "For more detailed instructions please use /?" & vbNewLine
            End If

            ' The usage line is placed ahead of either help text. The registration switches are
            ' shown only to unregistered runs.
            sOut = sOut & "EZMAILSEND " & IIf(Not bRegistered, "[[/REGISTER] [/REGNAME:Name /REGSERIAL:Serial]]" & Chr(13) & Chr(10) & "  ", "") & "/TO:recipient@example.com" & " " & "[/FROM:sender@example.com]" & Chr(13) & Chr(10) & "  " & "[/SUBJECT:Subject] " & "/MESSAGE|BODY:Message" & " " & "[/HTML [/IMG [/REMOTE]]" & Chr(13) & Chr(10) & "    " & "[/PLAIN [/ALTMESSAGE|ALTBODY:Message /ALTEMBED:file1.ext;file2.ext]]]" & Chr(13) & Chr(10) & "  [/SMTP:smtp.example.com [/USER:username] [/PASS:password] [/PORT:25]" & Chr(13) & Chr(10) & "    " & "[/SSL|/NOSSL] /SET]" & Chr(13) & Chr(10) & "  [/CC:cc1@example.com;cc2@example.com;...]" & Chr(13) & Chr(10) & "  [/BCC:bcc1@example.com;bcc2@example.com;...]" & Chr(13) & Chr(10) & "  [/ATTACH:file1.ext;file2.ext;...]" & Chr(13) & Chr(10) & "  [/EMBED:file1.ext;file2.ext;... [/NOHEADER]] [PRIORITY:high|normal|low] " & Chr(13) & Chr(10) & "  [/HEADERS|XHEADERS:X-Name1=Value1;X-Name2=Value2;X-Name3=Value3]" & Chr(13) & Chr(10) & "  [LOGFILE:EZMailSend.log|EZMailSend.txt [/LOGAPPEND]] [/ENV] [/QUIET]" & Chr(13) & Chr(10) & "  [CONFIG:settings.ezms] [/PAUSE]" & Chr(13) & Chr(10) & vbNewLine & sSend
            ConsoleWrite(sOut, False)

            If Debugger.IsAttached Or bDebug Or bPause Then
                ConsoleWriteLine(vbNewLine & vbNewLine & "Press any key to close . . . ", False)
                Console.ReadKey(True)
            End If
            SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastRunFinish", CStr(Now))
            Exit Sub
        End If

        ' From here the required slots are known to be non-empty strings, so the string methods
        ' below never receive Nothing. The literal \n is stripped from single-line fields and
        ' becomes a line break only in the message.
        saArguments(0) = saArguments(0).Replace("\n", "")
        ' Slot 1 may be Nothing when only CC or BCC were given, which is why this line is guarded.
        If Not bHasSeparateTos Then saArguments(1) = saArguments(1).Replace("\n", "")
        saArguments(2) = saArguments(2).Replace("\n", "")
        saArguments(3) = saArguments(3).Replace("\n", vbNewLine)

        sOut = sOut & "Sending E-Mail with the following options..." & vbNewLine & vbNewLine

        If bUsingConfigFile And (Not sConfigPath = "") Then
            sOut = sOut & "  Config File: " & sConfigPath & vbNewLine
        End If

        sOut = sOut & "  From:        " & Utils.SuperTrim(saArguments(0)) & IIf(Not sUserName = Nothing, " (/FROM missing, localhost used)", "") & vbNewLine

        ' For unregistered runs in config-file mode, the summary warns that only the first of
        ' several To or CC recipients will be used, which matches the message building below.
        If Not bHasSeparateTos Then sOut = sOut & "  To:          " & Utils.SuperTrim(saArguments(1)) & IIf(Not bRegistered And bUsingConfigFile And InStr(saArguments(1), ";") > 0, vbNewLine & "               (Using Only First Recipient, Please Register!)", "") & vbNewLine
        If Not saArguments(7) = Nothing AndAlso Len(Utils.SuperTrim(saArguments(7))) > 0 Then bHasCC = True : sOut = sOut & "  Carbon Copy: " & Utils.SuperTrim(saArguments(7)) & IIf(Not bRegistered And bUsingConfigFile And InStr(saArguments(7), ";") > 0, vbNewLine & "               (Using Only First Recipient, Please Register!)", "") & vbNewLine
        ' BCC is listed as disabled for unregistered runs and then removed, so no BCC address is
        ' sent.
        If Not saArguments(13) = Nothing AndAlso Len(Utils.SuperTrim(saArguments(13))) > 0 Then bHasBCC = True : sOut = sOut & "  Blind Copy:  " & IIf(bRegistered, Utils.SuperTrim(saArguments(13)), "Feature Disabled, Please Register!") & vbNewLine : If Not bRegistered Then bHasBCC = False : saArguments(13) = Nothing
        ' The summary shows the message on one line. Line breaks become spaces, and text of 62
        ' characters or more is cut to its first 61 characters plus "...". The embedded-files
        ' placeholder is shown as a phrase instead.
        sOut = sOut & "  Subject:     " & Utils.SuperTrim(saArguments(2)) & vbNewLine & "  Message:     " & IIf(Not saArguments(3) = "ÿÿÿÿ____embeddedfiles=true____ÿÿÿÿ", IIf(Len(Utils.SuperTrim(saArguments(3)).Replace(vbNewLine, " ")) < 62, Utils.SuperTrim(saArguments(3).Replace(vbNewLine, " ")), Left(Utils.SuperTrim(saArguments(3)).Replace(vbNewLine, " "), 61) & "..."), "(using embedded file(s) as message)") & vbNewLine

        If bEnableHTML Then
            sOut = sOut & "  Using HTML:  " & IIf(bRegistered, "On" & IIf(bHTMLHasPlainText, " (with plain-text view)", ""), "Feature Disabled, Please Register!") & vbNewLine
            ' Unregistered runs lose image embedding and remote images here.
            If Not bRegistered Then bEnableEmbeddedImages = False : bAllowRemoteImages = False
            If bEnableEmbeddedImages Then sOut = sOut & "  Images:      On" & IIf(bHTMLHasPlainText, " (with plain-text view)", "") & vbNewLine
            If bEnableEmbeddedImages And bAllowRemoteImages Then sOut = sOut & "  Remote Img:  On (images will be downloaded from remote servers)" & vbNewLine
        End If

        If bHasAlternateBody And Not saArguments(14) = Nothing Then sOut = sOut & "  Alt Message: " & IIf(Not saArguments(14) = "ÿÿÿÿ____embeddedfiles=true____ÿÿÿÿ", IIf(Len(Utils.SuperTrim(saArguments(14)).Replace(vbNewLine, " ")) < 62, Utils.SuperTrim(saArguments(14).Replace(vbNewLine, " ")), Left(Utils.SuperTrim(saArguments(14)).Replace(vbNewLine, " "), 61) & "..."), "(using embedded file(s) as message)") & vbNewLine

        ' bHasSMTP is set here. The port line appears only for a port other than 25.
        If Not saArguments(4) = Nothing AndAlso Len(Utils.SuperTrim(saArguments(4))) > 0 Then bHasSMTP = True : sOut = sOut & "  SMTP Server: " & Utils.SuperTrim(saArguments(4)) & IIf(Not sHasDefaultSMTP = Nothing, " (/SMTP missing, localhost used)", "") & vbNewLine : If Not iPort = 25 Then sOut = sOut & "  SMTP Port:   " & CStr(iPort) & vbNewLine
        iCredentials = 0
        ' iCredentials reaches 2 only when both user and password are non-empty after trimming.
        If Not saArguments(5) = Nothing AndAlso Len(Utils.SuperTrim(saArguments(5))) > 0 Then iCredentials += 1 : sOut = sOut & "  SMTP User:   " & Utils.SuperTrim(saArguments(5)) & vbNewLine
        If Not saArguments(6) = Nothing AndAlso Len(Utils.SuperTrim(saArguments(6))) > 0 Then iCredentials += 1 : sOut = sOut & "  SMTP Pass:   " & "*".PadRight(Len(Utils.SuperTrim(saArguments(6))), "*"c) & vbNewLine

        ' The SSL line appears only when /ssl, /nossl or a saved SSL setting made SSL a choice.
        If bRequestedSSL Or bNoSSL Then sOut = sOut & "  Using SSL:   " & IIf(bUsingSSL, "On", "Off") & vbNewLine

        ' bHasAttach becomes True only here, so attachments depend on this summary step having
        ' run.
        If Not saArguments(8) = Nothing AndAlso Len(Utils.SuperTrim(saArguments(8))) > 0 Then bHasAttach = True : sOut = sOut & "  Attachments: " & Utils.SuperTrim(saArguments(8)) & vbNewLine
        ' Embedded files are listed as disabled and dropped for unregistered runs. The next line
        ' does the same for alternate embedded files.
        If Not saArguments(12) = Nothing AndAlso Len(Utils.SuperTrim(saArguments(12))) > 0 Then sOut = sOut & "  Embedded:    " & IIf(bRegistered, Utils.SuperTrim(saArguments(12)), "Feature Disabled, Please Register!") & vbNewLine : If Not bRegistered Then saArguments(12) = Nothing
        If Not saArguments(15) = Nothing And bHasAlternateEmbedded AndAlso Len(Utils.SuperTrim(saArguments(15))) > 0 Then sOut = sOut & "  Alt Embed:   " & IIf(bRegistered, Utils.SuperTrim(saArguments(15)), "Feature Disabled, Please Register!") & vbNewLine : If Not bRegistered Then saArguments(15) = Nothing : bHasAlternateEmbedded = False

        ' Unknown priority words fall back to Normal, both here and when the message is built.
        If Not saArguments(10) = Nothing Then
            sPriority = "Normal"
            Select Case LCase(Utils.SuperTrim(saArguments(10)))
                Case "high"
                    sPriority = "High"
                Case "normal"
                    sPriority = "Normal"
                Case "low"
                    sPriority = "Low"
                Case Else
                    sPriority = "Normal"
            End Select

            ' For unregistered runs the priority is listed as disabled and the slot is cleared, so
            ' the message gets Normal.
            sOut = sOut & "  Priority:    " & IIf(bRegistered, Utils.SuperTrim(sPriority), "Feature Disabled, Please Register!") & vbNewLine : If Not bRegistered Then sPriority = "Normal" : saArguments(10) = Nothing
        End If

        ' Each X-header item must hold exactly one "=". The name is given an X- prefix, and an
        ' existing x- prefix in any letter case is rewritten as X-. Example: "x-Tag=1;Foo=2;a=b=c"
        ' adds "X-Tag=1;X-Foo=2" to the headers slot and drops "a=b=c". Items without "=" are
        ' dropped too.
        If Not saArguments(17) = Nothing AndAlso Len(Utils.SuperTrim(saArguments(17))) > 0 Then
            Try

                If Not saArguments(17) = Nothing Then
                    Dim aHeaders() As String = Split(Utils.SuperTrim(saArguments(17)), ";")
                    For Each sXHeader In aHeaders
                        If InStr(sXHeader, "=") > 0 Then
                            Dim HeaderParts() As String = Split(sXHeader, "=")
                            If HeaderParts.Length = 2 Then
                                If HeaderParts(0).ToUpper().StartsWith("X-") Then
                                    HeaderParts(0) = "X-" & HeaderParts(0).Substring(2)
                                Else
                                    HeaderParts(0) = "X-" & HeaderParts(0)
                                End If

                                saArguments(16) = IIf(Not saArguments(16) = Nothing, saArguments(16) & ";", "") & HeaderParts(0) & "=" & HeaderParts(1)
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try
        End If

        ' Builds a display string from the valid Name=Value items and leaves out items with no "="
        ' or more than one. Unregistered runs see the feature as disabled and lose the headers
        ' slot below.
        If Not saArguments(16) = Nothing AndAlso Len(Utils.SuperTrim(saArguments(16))) > 0 Then
            Try
                Dim sHeadersStr As String = ""
                If Not saArguments(16) = Nothing Then
                    Dim aHeaders() As String = Split(Utils.SuperTrim(saArguments(16)), ";")
                    For Each sHeader In aHeaders
                        If InStr(sHeader, "=") > 0 Then
                            Dim HeaderParts() As String = Split(sHeader, "=")
                            If HeaderParts.Length = 2 Then
                                ' This string is for the summary only. The real header list is
                                ' split again from slot 16 when the message is built, under the
                                ' same one-"=" rule.
                                sHeadersStr = sHeadersStr & IIf(Not sHeadersStr = "", ";", "") & HeaderParts(0) & "=" & HeaderParts(1)
                            End If
                        End If
                    Next
                End If
                If Not sHeadersStr = "" And bRegistered Then
                    sOut = sOut & "  Headers:     " & sHeadersStr & vbNewLine
                ElseIf Not bRegistered Then
                    sOut = sOut & "  Headers:     " & "Feature Disabled, Please Register!" & vbNewLine
                End If
            Catch ex As Exception
                sOut = sOut & "  Headers:     " & IIf(bRegistered, Utils.SuperTrim(saArguments(16)), "Feature Disabled, Please Register!") & vbNewLine
            End Try
        End If
        ' Unregistered runs send none of the custom headers, including the merged X-headers.
        If Not bRegistered And Not saArguments(16) = Nothing Then
            saArguments(16) = Nothing
        End If

        ' The log lines are listed only when logging is on.
        If bLogFile Then sOut = sOut & "  Log File:    " & Utils.SuperTrim(sLogFile) & vbNewLine

        If bLogFile And bLogAppend Then sOut = sOut & "  Log Append:  On" & vbNewLine

        If bUsingEnv Then sOut = sOut & "  Enviroment:  On" & vbNewLine

        ' /quiet is cancelled for unregistered runs before the summary is printed.
        If bQuiet Then sOut = sOut & "  Quiet Mode:  " & IIf(bRegistered, "Enabled", "Feature Disabled, Please Register!") & vbNewLine : If Not bRegistered Then bQuiet = False

        If bDebug Then
            sOut = sOut & "  Debug Mode:  On" & vbNewLine

            If bDebugSend Then
                sOut = sOut & "  Debug Send:  On" & vbNewLine
            End If
        End If

        If bSaveSettings Then sOut = sOut & "  Set:         On (Success: Your settings have been saved!)" & vbNewLine

        ' The summary is the first output of a send run. Under /quiet in a registered run it goes
        ' to the log only.
        ConsoleWrite(sOut, False)

        ' objMsg is declared outside the Try so that the cleanup after it can dispose the message
        ' even when building or sending failed. Any exception while building, such as a malformed
        ' address or a missing attachment, skips the send and goes to the error report.
        Dim objMsg As MailMessage = Nothing
        Try
            objMsg = New MailMessage
            With objMsg
                If bEnableHTML Then .IsBodyHtml = True
                ' MailAddress rejects a malformed sender, which ends the send through the outer
                ' Catch.
                .From = New MailAddress(Utils.SuperTrim(saArguments(0)))

                If Not bHasSeparateTos Then
                    ' Addresses are split on ";" and empty entries are skipped. In config-file
                    ' mode an unregistered run adds only the first entry. Example: "a;b;c" from a
                    ' config file adds only a.
                    If InStr(saArguments(1), ";") > 0 Then
                        Dim iEntry As Integer = 0
                        For Each sTo As String In Split(Utils.SuperTrim(saArguments(1)), ";")
                            If Not bRegistered And bUsingConfigFile Then
                                If iEntry = 0 Then .To.Add(Utils.SuperTrim(sTo))
                            Else
                                If Not Utils.SuperTrim(sTo) = "" Then .To.Add(Utils.SuperTrim(sTo))
                            End If
                            iEntry += 1
                        Next
                    Else
                        .To.Add(Utils.SuperTrim(saArguments(1)))
                    End If
                End If

                .Subject = Utils.SuperTrim(saArguments(2))
                ' The body starts empty so that /embed: content can be appended even when the
                ' message slot holds only the placeholder.
                .Body = ""
                If Not saArguments(3) = "ÿÿÿÿ____embeddedfiles=true____ÿÿÿÿ" Then
                    .Body = Utils.SuperTrim(saArguments(3))

                    Try
                        ' Image references found by Utils.ParseImages are resolved against the
                        ' current directory, or against the config file's folder when that file
                        ' exists. Each resolved path is recorded once in alFiles. An error here
                        ' leaves the rest of the body unchanged, and the send continues.
                        If bEnableEmbeddedImages Then
                            Dim asImages As ArrayList = Utils.ParseImages(.Body)
                            For i As Integer = 0 To asImages.Count - 1
                                Dim sImageSource As String = Environment.CurrentDirectory
                                If (bUsingConfigFile And Not sConfigPath = "") AndAlso File.Exists(sConfigPath) Then sImageSource = Path.GetDirectoryName(sConfigPath)
                                Dim newpath As String = Utils.GetImagePathFromURL(Trim(asImages(i).ToString), sImageSource, bAllowRemoteImages, bDebug, bPause, aTempFiles)
                                ' A reference that cannot be resolved comes back as Nothing and
                                ' stays unchanged in the body.
                                If Not newpath = Nothing Then
                                    If Not alFiles.Contains(newpath.ToLower) Then alFiles.Add(newpath.ToLower)
                                    ' Only image extensions get their reference rewritten to
                                    ' "cid:<lowercased file name>@<MD5 of lowercased path>". This
                                    ' must stay identical to the linked image's ContentId, or the
                                    ' HTML will not find its linked image.
                                    If LCase(Path.GetExtension(newpath)) = ".gif" Or LCase(Path.GetExtension(newpath)) = ".jpg" Or LCase(Path.GetExtension(newpath)) = ".jpeg" Or LCase(Path.GetExtension(newpath)) = ".png" Or LCase(Path.GetExtension(newpath)) = ".tif" Or LCase(Path.GetExtension(newpath)) = ".tiff" Or LCase(Path.GetExtension(newpath)) = ".ico" Then .Body = Replace(.Body, Trim(asImages(i).ToString), "cid:" & Path.GetFileName(Utils.SuperTrim(newpath.ToLower)) & "@" & Utils.GenerateMD5(newpath.ToLower))
                                End If
                            Next
                        End If
                    Catch ex As Exception

                    End Try

                End If
                saArguments(3) = Replace(saArguments(3), "ÿÿÿÿ____embeddedfiles=true____ÿÿÿÿ", "")

                ' Uses the same mapping as the summary. Because unregistered runs had the slot
                ' cleared, they always get Normal.
                If Not saArguments(10) = Nothing Then
                    Select Case LCase(Utils.SuperTrim(saArguments(10)))
                        Case "high"
                            .Priority = MailPriority.High
                        Case "normal"
                            .Priority = MailPriority.Normal
                        Case "low"
                            .Priority = MailPriority.Low
                        Case Else
                            .Priority = MailPriority.Normal
                    End Select
                Else
                    .Priority = MailPriority.Normal
                End If

                ' X-Mailer is added unless a registered run asked for /noxmailer. Unregistered
                ' runs always carry it, marked as unregistered.
                If Not bNoXMailer Or Not bRegistered Then .Headers.Add("X-Mailer", System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductName & " version " & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).ProductVersion & " by Example Vendor (http://www.mailsender.example)" & IIf(Not bRegistered, " - UNREGISTERED", ""))

                If Not saArguments(16) = Nothing Then
                    Dim aHeaders() As String = Split(Utils.SuperTrim(saArguments(16)), ";")
                    For Each sHeader In aHeaders
                        If InStr(sHeader, "=") > 0 Then
                            Dim HeaderParts() As String = Split(sHeader, "=")
                            If HeaderParts.Length = 2 Then
                                ' Only items with exactly one "=" are added, so a header value
                                ' cannot contain "=".
                                .Headers.Add(HeaderParts(0), HeaderParts(1))
                            End If
                        End If
                    Next
                End If

                ' CC follows the same first-entry limit as To for unregistered runs in config-file
                ' mode; otherwise empty entries are skipped.
                If bHasCC Then
                    Dim iAdded As Integer = 0
                    For Each sTo As String In Split(Utils.SuperTrim(saArguments(7)), ";")
                        If Not bRegistered And bUsingConfigFile Then
                            If iAdded = 0 Then .CC.Add(Utils.SuperTrim(sTo)) : iAdded += 1
                        Else
                            If Not Utils.SuperTrim(sTo) = "" Then .CC.Add(Utils.SuperTrim(sTo)) : iAdded += 1
                        End If
                    Next
                End If

                ' Only registered runs reach this, because the summary cleared bHasBCC otherwise.
                If bHasBCC Then
                    For Each sTo As String In Split(Utils.SuperTrim(saArguments(13)), ";")
                        If Not Utils.SuperTrim(sTo) = "" Then .Bcc.Add(Utils.SuperTrim(sTo))
                    Next
                End If

                If bHasAttach Then
                    'Add Attachments here
                    Dim aAttachments() As String = Split(Utils.SuperTrim(saArguments(8)), ";")
                    For Each sAttach As String In aAttachments
                        ' A missing attachment throws here and aborts the whole send through the
                        ' outer Catch. Missing /embed: files, by contrast, are skipped.
                        .Attachments.Add(New System.Net.Mail.Attachment(Utils.SuperTrim(sAttach)))
                    Next
                End If

                ' Each /embed: file is read as text and appended to the body, separated by a blank
                ' line and, unless /noheader is given, preceded by a "Contents of" line naming the
                ' file. Missing, empty or unreadable files are skipped one by one without stopping
                ' the send.
                If Not saArguments(12) = Nothing AndAlso Len(Utils.SuperTrim(saArguments(12))) > 0 Then
                    Dim aEmbeds() As String = Split(Utils.SuperTrim(saArguments(12)), ";")
                    Dim sEmbed As String = ""
                    For Each sAttach As String In aEmbeds
                        sEmbed = ""
                        Try

                            If File.Exists(Utils.SuperTrim(sAttach)) Then
                                Dim streamReader As TextReader = File.OpenText(Utils.SuperTrim(sAttach))

                                sEmbed = streamReader.ReadToEnd()

                                streamReader.Close()
                            End If

                            If Not sEmbed = "" And Not sEmbed = Nothing Then

                                If Not bNoHeader Then
                                    .Body = .Body & IIf(Not .Body = "", vbNewLine & vbNewLine, "") & "Contents of '" & Path.GetFileName(Utils.SuperTrim(sAttach)) & "':" & vbNewLine
                                Else
                                    .Body = .Body & IIf(Not .Body = "", vbNewLine & vbNewLine, "")
                                End If

                                Try
                                    ' Image references inside an embedded file resolve against
                                    ' that file's folder, or against the current directory when
                                    ' the path has no folder. Their cid rewrite uses the same form
                                    ' as in the body.
                                    If bEnableEmbeddedImages Then
                                        Dim asImages As ArrayList = Utils.ParseImages(sEmbed)
                                        For i As Integer = 0 To asImages.Count - 1
                                            Dim sImageSource As String = Path.GetDirectoryName(Utils.SuperTrim(sAttach))
                                            If Utils.SuperTrim(sImageSource) = "" Then
                                                sImageSource = Environment.CurrentDirectory
                                            End If
                                            Dim newpath As String = Utils.GetImagePathFromURL(Trim(asImages(i).ToString), sImageSource, bAllowRemoteImages, bDebug, bPause, aTempFiles)
                                            If Not newpath = Nothing Then
                                                If Not alFiles.Contains(newpath.ToLower) Then alFiles.Add(newpath.ToLower)
                                                If LCase(Path.GetExtension(newpath)) = ".gif" Or LCase(Path.GetExtension(newpath)) = ".jpg" Or LCase(Path.GetExtension(newpath)) = ".jpeg" Or LCase(Path.GetExtension(newpath)) = ".png" Or LCase(Path.GetExtension(newpath)) = ".tif" Or LCase(Path.GetExtension(newpath)) = ".tiff" Or LCase(Path.GetExtension(newpath)) = ".ico" Then sEmbed = Replace(sEmbed, Trim(asImages(i).ToString), "cid:" & Path.GetFileName(Utils.SuperTrim(newpath.ToLower)) & "@" & Utils.GenerateMD5(newpath.ToLower))
                                            End If
                                        Next
                                    End If
                                Catch ex As Exception

                                End Try

                                .Body = .Body & sEmbed
                            End If

                        Catch ex As Exception

                        End Try
                    Next
                End If

            End With

            ' A second expansion is needed because the embedded file contents were not part of the
            ' command line expanded above.
            If bUsingEnv Then
                ' The substitution rules are the same as on the command line: named variables
                ' first, special names only when undefined, and leftovers removed.
                For Each sVar In Environment.GetEnvironmentVariables
                    objMsg.Body = Replace(objMsg.Body, "%" & sVar.Key & "%", sVar.Value, 1, , CompareMethod.Text)
                Next

                'Handle special variables
                If (Environment.GetEnvironmentVariable("time") = "") Then objMsg.Body = Replace(objMsg.Body, "%time%", Now.ToLongTimeString, 1, , CompareMethod.Text)
                If (Environment.GetEnvironmentVariable("date") = "") Then objMsg.Body = Replace(objMsg.Body, "%date%", Now.ToLongDateString, 1, , CompareMethod.Text)
                If (Environment.GetEnvironmentVariable("cd") = "") Then objMsg.Body = Replace(objMsg.Body, "%cd%", System.IO.Directory.GetCurrentDirectory(), 1, , CompareMethod.Text)
                If (Environment.GetEnvironmentVariable("errorlevel") = "") Then objMsg.Body = Replace(objMsg.Body, "%errorlevel%", Marshal.GetLastWin32Error().ToString(), 1, , CompareMethod.Text)
                If (Environment.GetEnvironmentVariable("random") = "") Then
                    Randomize()
                    objMsg.Body = Replace(objMsg.Body, "%random%", New Random().Next(0, 32767).ToString, 1, , CompareMethod.Text)
                End If

                Dim re As Regex = New Regex("%(\w+)%")
                objMsg.Body = re.Replace(objMsg.Body, "")
            End If

            ' With /html plus /plain or /img, the message is built as two alternate views, plain
            ' text first and HTML second, both UTF-8 and quoted-printable. Body is then cleared so
            ' the content lives only in the views.
            If (bEnableHTML And (bHTMLHasPlainText Or bEnableEmbeddedImages)) Then
                ' The plain view holds the HTML body itself when there is no alternate content.
                ' Otherwise it holds the alternate message plus the alternate embedded files.
                Dim sAltBody As String = ""
                If (bHasAlternateBody = False And bHasAlternateEmbedded = False) Then
                    sAltBody = objMsg.Body
                Else
                    ' The placeholder, set when only /altembed: was given, yields an empty start
                    ' text that the embedded files then fill.
                    If Not saArguments(14) = "ÿÿÿÿ____embeddedfiles=true____ÿÿÿÿ" Then sAltBody = Utils.SuperTrim(saArguments(14))

                    saArguments(14) = Replace(saArguments(14), "ÿÿÿÿ____embeddedfiles=true____ÿÿÿÿ", "")

                    ' Alternate embedded files follow the same header and separator rules as
                    ' /embed: files, but get no image handling, since they go into the plain view.
                    If Not saArguments(15) = Nothing And bHasAlternateEmbedded AndAlso Len(Utils.SuperTrim(saArguments(15))) > 0 Then
                        Dim aEmbeds() As String = Split(Utils.SuperTrim(saArguments(15)), ";")
                        Dim sEmbed As String = ""
                        For Each sAttach As String In aEmbeds
                            sEmbed = ""
                            Try

                                If File.Exists(Utils.SuperTrim(sAttach)) Then

                                    Dim streamReader As TextReader = File.OpenText(Utils.SuperTrim(sAttach))

                                    sEmbed = streamReader.ReadToEnd()

                                    streamReader.Close()
                                End If

                                If Not sEmbed = "" And Not sEmbed = Nothing Then

                                    If Not bNoHeader Then
                                        sAltBody = sAltBody & IIf(Not sAltBody = "", vbNewLine & vbNewLine, "") & "Contents of '" & Path.GetFileName(Utils.SuperTrim(sAttach)) & "':" & vbNewLine
                                    Else
                                        sAltBody = sAltBody & IIf(Not sAltBody = "", vbNewLine & vbNewLine, "")
                                    End If

                                    sAltBody = sAltBody & sEmbed
                                End If

                            Catch ex As Exception

                            End Try
                        Next
                    End If

                    ' The alternate text needs its own /env pass because it was not part of
                    ' objMsg.Body when the body was expanded.
                    If bUsingEnv Then
                        For Each sVar In Environment.GetEnvironmentVariables
                            sAltBody = Replace(sAltBody, "%" & sVar.Key & "%", sVar.Value, 1, , CompareMethod.Text)
                        Next

                        'Handle special variables
                        If (Environment.GetEnvironmentVariable("time") = "") Then sAltBody = Replace(sAltBody, "%time%", Now.ToLongTimeString, 1, , CompareMethod.Text)
                        If (Environment.GetEnvironmentVariable("date") = "") Then sAltBody = Replace(sAltBody, "%date%", Now.ToLongDateString, 1, , CompareMethod.Text)
                        If (Environment.GetEnvironmentVariable("cd") = "") Then sAltBody = Replace(sAltBody, "%cd%", System.IO.Directory.GetCurrentDirectory(), 1, , CompareMethod.Text)
                        If (Environment.GetEnvironmentVariable("errorlevel") = "") Then sAltBody = Replace(sAltBody, "%errorlevel%", Marshal.GetLastWin32Error().ToString(), 1, , CompareMethod.Text)
                        If (Environment.GetEnvironmentVariable("random") = "") Then
                            Randomize()
                            sAltBody = Replace(sAltBody, "%random%", New Random().Next(0, 32767).ToString, 1, , CompareMethod.Text)
                        End If

                        Dim re As Regex = New Regex("%(\w+)%")
                        sAltBody = re.Replace(sAltBody, "")
                    End If
                End If
                If (bHasAlternateBody = False And bHasAlternateEmbedded = False And bEnableEmbeddedImages) Then sAltBody = objMsg.Body
                ' The signature goes on both views for unregistered, lite or /showsig runs. In the
                ' HTML view it sits inside <pre> so that its line breaks survive.
                Dim plainView As AlternateView = AlternateView.CreateAlternateViewFromString(sAltBody & IIf(Not bRegistered Or bShowSig Or bLiteEdition, sSignature, ""), System.Text.Encoding.UTF8, MediaTypeNames.Text.Plain)
                plainView.TransferEncoding = TransferEncoding.QuotedPrintable
                objMsg.AlternateViews.Add(plainView)
                ' BodyEncoding concerns only Body, which is cleared below; each view carries its
                ' own UTF-8 encoding.
                objMsg.BodyEncoding = System.Text.Encoding.GetEncoding("iso-8859-1")
                ' The HTML view takes the built Body, including the cid rewrites and the appended
                ' embedded files.
                Dim htmlView As AlternateView = AlternateView.CreateAlternateViewFromString(objMsg.Body & IIf(Not bRegistered Or bShowSig Or bLiteEdition, "<br /><br /><pre>" & sSignature & "</pre>", ""), System.Text.Encoding.UTF8, MediaTypeNames.Text.Html)
                htmlView.TransferEncoding = TransferEncoding.QuotedPrintable
                Try

                    ' Linked images are attached whenever alFiles holds paths, from the body or from
                    ' an /embed: file. The extension decides the media type; anything unlisted
                    ' falls back to image/jpeg.
                    If bEnableHTML And alFiles.Count > 0 Then

                        ' Reset to image/jpeg once; each listed extension overwrites it before
                        ' use.
                        Dim mediaType As String = "image/jpeg"
                        For f As Integer = 0 To alFiles.Count - 1
                            Dim sFileName As String = Trim(alFiles(f).ToString)
                            If Not sFileName = Nothing AndAlso (LCase(Path.GetExtension(sFileName)) = ".gif" Or LCase(Path.GetExtension(sFileName)) = ".jpg" Or LCase(Path.GetExtension(sFileName)) = ".jpeg" Or LCase(Path.GetExtension(sFileName)) = ".png" Or LCase(Path.GetExtension(sFileName)) = ".tif" Or LCase(Path.GetExtension(sFileName)) = ".tiff" Or LCase(Path.GetExtension(sFileName)) = ".ico") Then

                                Select Case LCase(Path.GetExtension(Utils.SuperTrim(sFileName)))
                                    Case ".gif"
                                        mediaType = "image/gif"
                                    Case ".jpg"
                                        mediaType = "image/jpeg"
                                    Case ".jpeg"
                                        mediaType = "image/jpeg"
                                    Case ".png"
                                        mediaType = "image/png"
                                    Case ".tif"
                                        mediaType = "image/tiff"
                                    Case ".tiff"
                                        mediaType = "image/tiff"
                                    Case ".ico"
                                        mediaType = "image/vnd.microsoft.icon"
                                    Case Else
                                        mediaType = "image/jpeg"
                                End Select

                                ' LinkedResource opens the file here. A failure skips the
                                ' remaining images, but the HTML view is still added with the
                                ' images already linked.
                                Dim linkedImage As New LinkedResource(Utils.SuperTrim(sFileName), mediaType)
                                ' Built exactly like the cid: references written into the body and
                                ' the embedded files. Both sides lowercase the path before
                                ' hashing, so the case of a file name cannot break the link.
                                linkedImage.ContentId = Path.GetFileName(Utils.SuperTrim(alFiles(f).ToString.ToLower)) & "@" & Utils.GenerateMD5(alFiles(f).ToString.ToLower)
                                htmlView.LinkedResources.Add(linkedImage)
                            End If
                        Next
                    End If
                Catch ex As Exception

                End Try
                objMsg.AlternateViews.Add(htmlView)
                objMsg.BodyEncoding = System.Text.Encoding.GetEncoding("iso-8859-1")
                objMsg.Body = Nothing
            Else
                ' Without alternate views the signature is appended to the body, wrapped in <pre>
                ' when the body is HTML.
                If Not bRegistered Or bShowSig Or bLiteEdition Then objMsg.Body = objMsg.Body & IIf(bEnableHTML, "<br /><br /><pre>", "") & sSignature & IIf(bEnableHTML, "</pre>", "")
            End If
            ' The client connects to the host in slot 4, which is localhost if nothing else was
            ' given. The port is set only when it differs from 25, the client's default.
            Dim smtp As New SmtpClient(saArguments(4))
            If Not iPort = 25 Then smtp.Port = iPort
            If bUsingSSL Then smtp.EnableSsl = True
            ' iCredentials counts how many of user and password were non-empty in the summary.
            ' Credentials are set only when both are present; one alone sends without
            ' authentication.
            If iCredentials = 2 Then
                smtp.UseDefaultCredentials = False
                smtp.Credentials = New NetworkCredential(Utils.SuperTrim(saArguments(5)), Utils.SuperTrim(saArguments(6)))
            End If

            ' Mail is sent unless debug mode is on without /debugsend. In debug mode the run waits
            ' for a key before sending, so the summary can be checked.
            If Not bDebug Or bDebugSend Then
                If bDebug Then
                    ConsoleWriteLine(vbNewLine & vbNewLine & "Press any key to continue . . . ", False)
                    Console.ReadKey(True)
                End If

                smtp.Send(objMsg)
                SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastMailSent", CStr(Now))

                ' The sent counter is kept as text, and a non-numeric or negative stored value
                ' restarts it. Example: "41" becomes "42", and "abc" becomes "1".
                Dim sMailSent As String = GetSetting("Example Vendor\EZMailSend", "Settings", "stat_MailSent", "0")
                If Not IsNumeric(sMailSent) Or Val(sMailSent) < 0 Then sMailSent = "0"

                SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_MailSent", CStr(CDbl(sMailSent) + 1))

                ConsoleWriteLine(vbNewLine & "Success: The E-Mail has been sent" & vbNewLine, False)
            Else
                ConsoleWriteLine(vbNewLine & "Mail not sent because EZMailSend is in debug mode without /DEBUGSEND." & vbNewLine, False)
            End If
            If Debugger.IsAttached Or bDebug Or bPause Then
                ConsoleWriteLine(vbNewLine & vbNewLine & "Press any key to close . . . ", False)
                Console.ReadKey(True)
            End If
        Catch ex As Exception
            ' Any failure while building or sending is reported with its message, plus the stack
            ' trace in debug mode. It is also recorded in the settings with a time stamp.
            ConsoleWriteLine(vbNewLine & "Error: " & ex.Message & IIf(bDebug, vbNewLine & vbNewLine & "Stack Trace:" & vbNewLine & ex.StackTrace, "") & vbNewLine, False)
            SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastError", CStr(Now))
            SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastErrorMsg", ex.Message)
            If Debugger.IsAttached Or bDebug Or bPause Then
                ConsoleWriteLine(vbNewLine & vbNewLine & "Press any key to close . . . ", False)
                Console.ReadKey(True)
            End If
        End Try

        Try
            ' Disposing the message releases its open attachment and linked-image files; then the
            ' temporary files recorded in aTempFiles by GetImagePathFromURL are removed, whether
            ' the send succeeded, failed or was skipped.
            If Not objMsg Is Nothing Then objMsg.Dispose()
            Utils.CleanTempFiles(aTempFiles)
        Catch ex As Exception

        End Try

        ' The finish time is the last setting written; End then stops the process.
        SaveSetting("Example Vendor\EZMailSend", "Settings", "stat_LastRunFinish", CStr(Now))
        End
    End Sub

End Module
