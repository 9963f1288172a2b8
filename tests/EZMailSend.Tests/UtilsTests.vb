Imports System.Net
Imports System.Net.Sockets

Public Class UtilsTests

    ''' <summary>
    ''' SuperTrim removes carriage returns, line feeds, tabs and spaces from both ends only, so the
    ''' inner space survives, and Nothing comes back as an empty string.
    ''' </summary>
    <Fact>
    Public Sub SuperTrimStripsLineBreaksTabsAndSpacesAtBothEnds()
        Assert.Equal("to:a@b.c d", SuperTrim(vbCrLf & vbTab & " to:a@b.c d " & vbLf & vbCr))
        Assert.Equal("", SuperTrim(Nothing))
    End Sub

    <Fact>
    Public Sub EncoderRoundTripHidesThePlainText()
        ' Encoder with False encodes and with True decodes; the test asks only that the secret
        ' part is not readable in the stored form and that decoding restores it exactly.
        Dim sStored As String = Utils.Encoder("ezms:s3cret", False)
        Assert.DoesNotContain("s3cret", sStored)
        Assert.Equal("ezms:s3cret", Utils.Encoder(sStored, True))
    End Sub

    <Fact>
    Public Sub ValidKeyFormatTakesOnlyTheSerialShapeAndNotTheDefault()
        ' A valid key is five hyphen-separated groups of 4, 4, 4, 4 and 2 letters or digits, in
        ' either case; a missing group or a punctuation character fails, and a key of the right
        ' shape can still be refused, as the last case shows.
        Assert.True(Register.ValidKeyFormat("AB12-cd34-EF56-7890-Z9", False))
        Assert.False(Register.ValidKeyFormat("AB12-CD34-EF56-7890", False))
        Assert.False(Register.ValidKeyFormat("AB12-CD34-EF5!-7890-Z9", False))
        Assert.False(Register.ValidKeyFormat("0000-0000-0000-0000-00", False))
    End Sub

    <Fact>
    Public Sub ParseImagesFindsEachImgSource()
        ' Only img tags count, matched in any case, with double, single or no quotes; the anchor's
        ' href is skipped and sources keep their order in the markup.
        Dim a As ArrayList = ParseImages("<p><IMG alt=""x"" SRC=""logo.png""><img src='b c.gif' /><img src=http://h/x.jpg></p><a href=""y.png"">")
        Assert.Equal({"logo.png", "b c.gif", "http://h/x.jpg"}, a.Cast(Of String).ToArray())
    End Sub

    <Fact>
    Public Sub GetImagePathFromURLResolvesLocalFilesOnly()
        Dim sDir As String = NewDir()
        File.WriteAllText(Path.Combine(sDir, "logo.png"), "png")
        Dim aTemp As New ArrayList
        ' A relative name is resolved against the base directory, while a file URI ignores it; a
        ' missing local file gives Nothing even with the download flag on, and local files never
        ' enter the temp list.
        Assert.Equal(Path.Combine(sDir, "logo.png"), GetImagePathFromURL("logo.png", sDir, False, False, False, aTemp))
        Assert.Equal(Path.Combine(sDir, "logo.png"), GetImagePathFromURL(New Uri(Path.Combine(sDir, "logo.png")).AbsoluteUri, "/", False, False, False, aTemp))
        Assert.Null(GetImagePathFromURL("missing.png", sDir, True, False, False, aTemp))
        Assert.Empty(aTemp)
    End Sub

    <Fact>
    Public Sub GetImagePathFromURLDownloadsRemoteImagesOnlyWhenAllowed()
        ' Binding to port 0 makes the system pick a free port, which is released again so
        ' HttpListener can claim it.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim iPort As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Using server As New HttpListener
            server.Prefixes.Add("http://127.0.0.1:" & iPort & "/")
            server.Start()
            ' Serves exactly one request, echoing the requested path after the GIF header so the
            ' test can prove the saved bytes came from that URL.
            Dim serve = Task.Run(Sub()
                                     Dim ctx As HttpListenerContext = server.GetContext()
                                     Dim b() As Byte = Text.Encoding.ASCII.GetBytes("GIF89a-" & ctx.Request.Url.AbsolutePath)
                                     ctx.Response.OutputStream.Write(b, 0, b.Length)
                                     ctx.Response.Close()
                                 End Sub)
            Dim aTemp As New ArrayList
            Dim sURL As String = "http://127.0.0.1:" & iPort & "/img/logo.gif"
            ' With the third argument False, a remote URL yields Nothing.
            Assert.Null(GetImagePathFromURL(sURL, NewDir(), False, False, False, aTemp))
            ' With downloads allowed, the image is saved to a new file that keeps the URL's
            ' extension, and that path is added to aTemp for later cleanup.
            Dim sFile As String = GetImagePathFromURL(sURL, NewDir(), True, False, False, aTemp)
            ' Waiting for the server task ensures the response has been fully written before the
            ' file is checked.
            serve.Wait()
            Assert.Equal(".gif", Path.GetExtension(sFile))
            Assert.Equal("GIF89a-/img/logo.gif", File.ReadAllText(sFile))
            Assert.Equal({sFile}, aTemp.Cast(Of String).ToArray())

            ' CleanTempFiles deletes every listed file and then empties the list.
            CleanTempFiles(aTemp)
            Assert.False(File.Exists(sFile))
            Assert.Empty(aTemp)
        End Using
    End Sub

    <Fact>
    Public Sub GenerateMD5GivesLowerCaseHex()
        ' The hash of "abc" must come back as 32 lowercase hex digits.
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", GenerateMD5("abc"))
    End Sub

End Class
