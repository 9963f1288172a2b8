Public Class FormTests

    <Fact>
    Public Sub C1StartsUnregisteredAndLoadConfigFillsTheForm()
        Dim f As frmMain = ShowForm()
        Assert.EndsWith(" - UNREGISTERED VERSION", f.Text)
        Assert.False(f.Button7.Enabled)
        Assert.False(f.Button10.Enabled)
        Assert.Equal(Color.IndianRed, f.txtBCC.BackColor)

        f.LoadConfig(":: comment" & vbCrLf & "/TO:a@example.com;b@example.com" & vbCrLf & "/CC:c@example.com" & vbCrLf &
                     "/SUBJECT:Report a\/b" & vbCrLf & "/MESSAGE:one\ntwo" & vbCrLf & "/PORT:587")
        Assert.Equal({"a@example.com", "b@example.com"}, f.lstTO.Items.Cast(Of String).ToArray())
        Assert.Equal({"c@example.com"}, f.lstCC.Items.Cast(Of String).ToArray())
        Assert.Equal("Report a/b", f.txtSubject.Text)
        Assert.Equal("one" & vbCrLf & "two", f.txtMessage.Text)
        Assert.Equal(587D, f.numPort.Value)
    End Sub

    <Fact>
    Public Sub ValidateFieldsNeedsARecipientAndTheLoginWhenAuthorizationIsTicked()
        Dim f As frmMain = ShowForm()
        Assert.False(f.Button8.Enabled)
        f.txtBCC.Text = "x@example.com"
        f.ButtonBCC.PerformClick()
        Assert.True(f.Button8.Enabled)
        Assert.True(f.Button9.Enabled)

        f.txtSMTP.Text = "smtp.example.com"
        f.cbSMTPAuth.Checked = True
        Assert.False(f.Button8.Enabled)
        f.txtUser.Text = "al"
        Assert.False(f.Button9.Enabled)
        f.txtPass.Text = "pw"
        Assert.True(f.Button8.Enabled)

        f.lstBCC.SelectedIndex = 0
        f.Button5.PerformClick()
        Assert.False(f.Button8.Enabled)
        Assert.False(f.Button9.Enabled)
    End Sub

End Class
