Public Class EZMailSendTests

    <Fact>
    Public Sub E1SendsFromSwitches()
        Dim sMarker As String = Guid.NewGuid().ToString("N")
        Dim sOut As String = RunMail(NewDir(), NewDir(), "", "/to:bob@example.com;carol@example.com", "/cc:dave@example.com", "/from:al@example.com",
                                     "/subject:Hi", sMarker, "/message:Line one\nLine a\/b", "/smtp:127.0.0.1", "/port:" & SmtpPort)
        Assert.Contains("Success: The E-Mail has been sent", sOut)
        Dim sMail As String = Message(sMarker)
        Assert.Contains("To: bob@example.com, carol@example.com", sMail)
        Assert.Contains("Cc: dave@example.com", sMail)
        Assert.Contains("From: al@example.com", sMail)
        Assert.Contains("Subject: Hi " & sMarker, sMail)
        Assert.Contains("Line one" & vbCrLf & "Line a/b", sMail.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf))
    End Sub

End Class
