' Keeps the form's string fields in step with its controls, so that the code that loads and writes
' EZMS files can read the current settings from those fields. Text boxes and combo boxes copy
' their text into a matching field, and check boxes store "true" or "". The To, CC and BCC buttons
' rebuild a semicolon-joined address string from their list boxes. On load, the form reads the
' registration name and serial from the user's settings, highlights and disables some controls
' when they fail the check, sets defaults, and passes any .ezms or .bat file named on the command
' line to LoadConfig. Most recipient, credential and subject handlers finish by calling
' ValidateFields.
Option Explicit On
Option Strict Off
Imports System.IO
Imports Microsoft.VisualBasic.ControlChars

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' End stops the whole application at once, so closing this form exits the program.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        End
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Command() returns the command line as one string, and its double quotes are removed so
        ' that a quoted path with spaces can go straight to File.Exists.
        Dim sLoad As String = Replace(SuperTrim(Microsoft.VisualBasic.Command()), Chr(34), "")
        ' When the sender executable sits beside this program, the field becomes its full
        ' upper-cased path, wrapped in double quotes if it contains a space, as a command line
        ' needs for such a path.
        If File.Exists(AppDomain.CurrentDomain.BaseDirectory & sEZMailSendExe) = True Then
            sEZMailSendExe = UCase(AppDomain.CurrentDomain.BaseDirectory & sEZMailSendExe)
            If InStr(sEZMailSendExe, " ") Then
                sEZMailSendExe = Chr(34) & sEZMailSendExe & Chr(34)
            End If
        End If
        Dim sName, sSerial
        ' The defaults apply when nothing has been saved, so a fresh install reads as name
        ' "UNREGISTERED".
        sName = GetSetting("Example Vendor\EZMailSend", "Settings", "Name", "UNREGISTERED")
        sSerial = GetSetting("Example Vendor\EZMailSend", "Settings", "Serial", "0000-0000-0000-0000-00")
        ' Registration needs both a serial accepted by Register.ValidKeyFormat and a name longer
        ' than two characters, so a valid serial with the name "Al" still counts as unregistered.
        bRegistered = IIf(Register.ValidKeyFormat(sSerial, False) = True And Len(sName) > 2, True, False)
        ' When unregistered, the restricted controls turn red and both import buttons are
        ' disabled, but a file named on the command line still loads further down.
        If Not CBool(bRegistered) Then
            txtBCC.BackColor = Color.IndianRed
            lstBCC.BackColor = Color.IndianRed
            txtEmbed.BackColor = Color.IndianRed
            lstEmbed.BackColor = Color.IndianRed
            cbAltEmbed.BackColor = Color.IndianRed
            cmbPriority.BackColor = Color.IndianRed
            cbQuiet.BackColor = Color.IndianRed
            Button7.Enabled = False
            Button10.Enabled = False
            Button7.BackColor = Color.IndianRed
            Button10.BackColor = Color.IndianRed
            MsgBox(Me.Text & " has detecting that you are using an unregistered version of EZMailSend." & CrLf & CrLf & _
            Me.Text & " allows you to create EZMS files using all EZMailSend" & CrLf & _
            "features however please note that some features will not work until you register EZMailSend." & CrLf & CrLf & _
            "The features that will not work with your unregistered version of EZMailSend have been highlighted in red." & CrLf & CrLf & _
            "In addition, please note that the unregistered version of EZMailSend will only send to 2 recipients" & CrLf & _
            "(1 for To and 1 for CC) total while using config files.", MsgBoxStyle.Information, "Please register EZMailSend to use all available features!")
            Me.Text = Me.Text & " - UNREGISTERED VERSION"
        Else
            ' If a valid serial is stored with the default name, the title shows "Unknown" rather
            ' than "UNREGISTERED".
            Me.Text = Me.Text & " - Registered to " & IIf(sName <> "UNREGISTERED", sName, "Unknown")
        End If
        ' Clearing FileName makes each dialog open without a file name already filled in.
        Open1.FileName = ""
        Open2.FileName = ""
        Open3.FileName = ""
        Open4.FileName = ""
        Open5.FileName = ""
        Save1.FileName = ""
        Save2.FileName = ""
        ' Setting the indexes raises SelectedIndexChanged, which fills sPriority and sSSL with the
        ' second priority item and the first SSL item.
        cmbPriority.SelectedIndex = 1
        cmbSSL.SelectedIndex = 0
        TabPage2.Enabled = False
        ' Running the checks before any file loads gives the form the same starting state as every
        ' later edit.
        ValidateFields()
        ' An empty or missing path fails File.Exists, and any extension other than .ezms or .bat
        ' (compared in lower case) is ignored without a message.
        If File.Exists(sLoad) Then
            If LCase(Path.GetExtension(sLoad)) = ".ezms" Or LCase(Path.GetExtension(sLoad)) = ".bat" Then
                ' The file is read whole and closed before LoadConfig runs, so it is not held open
                ' while the form fills.
                Dim LoadFile As TextReader = File.OpenText(sLoad)
                Dim Config
                Config = LoadFile.ReadToEnd()
                LoadFile.Close()
                LoadConfig(Config)
            End If
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ImportFile(Open4, "Import EZMS File", "EZMailSend Config Files (*.ezms)|*.ezms")
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        ImportFile(Open5, "Import Batch File", "Batch Files (*.bat)|*.bat")
    End Sub

    ''' <summary>
    ''' Fills the form from the file picked in dlg, as frmMain_Load does for a file on the command line.
    ''' </summary>
    Private Sub ImportFile(ByVal dlg As OpenFileDialog, ByVal sTitle As String, ByVal sFilter As String)
        dlg.Title = sTitle
        dlg.Filter = sFilter
        ' A cancelled dialog leaves the form unchanged, while any chosen file replaces the
        ' settings through LoadConfig.
        If dlg.ShowDialog(Me) = DialogResult.Cancel Then Exit Sub
        LoadConfig(File.ReadAllText(dlg.FileName))
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' An empty box adds nothing, but the warning and ValidateFields below still run.
        If txtTo.Text <> "" Then
            Dim sNewAddress As String
            Dim s
            sNewAddress = ""
            lstTO.Items.Add(txtTo.Text)
            txtTo.Text = ""
            ' The string is rebuilt from every item, so list entries "a@x" and "b@y" give sTo =
            ' "a@x;b@y", and duplicates are kept.
            For Each s In lstTO.Items
                sNewAddress = IIf(sNewAddress = "", s, sNewAddress & ";" & s)
            Next
            sTo = sNewAddress
        End If
        ' The reminder appears on every click once the list holds more than one address, even when
        ' nothing new was added.
        If bRegistered = False And lstTO.Items.Count > 1 Then
            MsgBox("Please remember, since you're using an unregistered version of EZMailSend," & CrLf & _
            "that EZMailSend will only send to 1 recipient while using EZMS files.", MsgBoxStyle.Information, _
            "Please Register!")
        End If
        ValidateFields()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Without a selection the list and sTo stay as they are.
        If lstTO.SelectedIndex >= 0 Then
            Dim sNewAddress As String
            Dim s
            lstTO.Items.RemoveAt(lstTO.SelectedIndex)
            sNewAddress = ""
            For Each s In lstTO.Items
                sNewAddress = IIf(sNewAddress = "", s, sNewAddress & ";" & s)
            Next
            sTo = sNewAddress
        End If
        ValidateFields()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If txtCC.Text <> "" Then
            Dim sNewAddress As String
            Dim s
            sNewAddress = ""
            ' Same rebuild as for To, applied to the CC list and sCC.
            lstCC.Items.Add(txtCC.Text)
            txtCC.Text = ""
            For Each s In lstCC.Items
                sNewAddress = IIf(sNewAddress = "", s, sNewAddress & ";" & s)
            Next
            sCC = sNewAddress
        End If
        ' Unregistered users see this warning once the CC list holds more than one address.
        If bRegistered = False And lstCC.Items.Count > 1 Then
            MsgBox("Please remember, since you're using an unregistered version of EZMailSend," & CrLf & _
            "that EZMailSend will only send to 1 recipient while using EZMS files.", MsgBoxStyle.Information, _
            "Please Register!")
        End If
        ValidateFields()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If lstCC.SelectedIndex >= 0 Then
            Dim sNewAddress As String
            Dim s
            lstCC.Items.RemoveAt(lstCC.SelectedIndex)
            sNewAddress = ""
            For Each s In lstCC.Items
                sNewAddress = IIf(sNewAddress = "", s, sNewAddress & ";" & s)
            Next
            sCC = sNewAddress
        End If
        ValidateFields()
    End Sub

    Private Sub ButtonBCC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBCC.Click
        ' BCC is added the same way, with no registration warning even though its controls were
        ' marked red on load.
        If txtBCC.Text <> "" Then
            Dim sNewAddress As String
            Dim s
            sNewAddress = ""
            lstBCC.Items.Add(txtBCC.Text)
            txtBCC.Text = ""
            For Each s In lstBCC.Items
                sNewAddress = IIf(sNewAddress = "", s, sNewAddress & ";" & s)
            Next
            sBCC = sNewAddress
        End If
        ValidateFields()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If lstBCC.SelectedIndex >= 0 Then
            Dim sNewAddress As String
            Dim s
            ' Removing the last address leaves sBCC as "".
            lstBCC.Items.RemoveAt(lstBCC.SelectedIndex)
            sNewAddress = ""
            For Each s In lstBCC.Items
                sNewAddress = IIf(sNewAddress = "", s, sNewAddress & ";" & s)
            Next
            sBCC = sNewAddress
        End If
        ValidateFields()
    End Sub

    Private Sub txtFrom_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFrom.TextChanged
        sFrom = txtFrom.Text
    End Sub

    Private Sub txtSMTP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSMTP.TextChanged
        ' The auth box is usable only while a server is entered, and user and password only while
        ' auth is also ticked. Clearing the server disables them but leaves sUser and sPass as
        ' they were.
        sSMTP = txtSMTP.Text
        If txtSMTP.Text <> "" Then
            cbSMTPAuth.Enabled = True
            If cbSMTPAuth.Checked Then
                txtUser.Enabled = True
                txtPass.Enabled = True
            End If
        Else
            cbSMTPAuth.Enabled = False
            txtUser.Enabled = False
            txtPass.Enabled = False
        End If
    End Sub

    Private Sub txtUser_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUser.TextChanged
        sUser = txtUser.Text
        ValidateFields()
    End Sub

    Private Sub txtPass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPass.TextChanged
        sPass = txtPass.Text
        ValidateFields()
    End Sub

    Private Sub txtSubject_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSubject.TextChanged
        sSubject = txtSubject.Text
        ValidateFields()
    End Sub

    Private Sub txtMessage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMessage.TextChanged
        sMessage = txtMessage.Text
    End Sub

    Private Sub cmbPriority_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPriority.SelectedIndexChanged
        ' The priority is stored in lower case, whatever the combo item's case.
        sPriority = LCase(cmbPriority.Text)
    End Sub

    Private Sub cbLogAppend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbLogAppend.CheckedChanged
        ' Check-box flags are stored as "true" when ticked and "" when not.
        If cbLogAppend.Checked Then
            sLogAppend = "true"
        Else
            sLogAppend = ""
        End If
    End Sub

    Private Sub cbSMTPAuth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSMTPAuth.CheckedChanged
        ' Unticking clears sUser and sPass while the boxes keep their text, so ticking again
        ' restores the credentials from the boxes.
        If cbSMTPAuth.Checked Then
            txtUser.Enabled = True
            txtPass.Enabled = True
            sUser = txtUser.Text
            sPass = txtPass.Text
        Else
            txtUser.Enabled = False
            txtPass.Enabled = False
            sUser = ""
            sPass = ""
        End If
        ValidateFields()
    End Sub

    Private Sub cbEnv_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbEnv.CheckedChanged
        If cbEnv.Checked Then
            sEnv = "true"
        Else
            sEnv = ""
        End If
    End Sub

    Private Sub txtCC_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCC.TextChanged
        ' CC typing only revalidates, because sCC comes from the list, not from this box.
        ValidateFields()
    End Sub

    Private Sub txtAltMessage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAltMessage.TextChanged
        sAltMessage = txtAltMessage.Text
    End Sub

    Private Sub numPort_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numPort.ValueChanged
        ' Port 25 is the default, which the exports leave out.
        sPort = CStr(numPort.Value)
    End Sub

    Private Sub cmbSSL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSSL.SelectedIndexChanged
        ' "(none)", "yes" or "no", as the exports compare it.
        sSSL = LCase(cmbSSL.Text)
    End Sub

    ''' <summary>
    ''' Typed and picked log paths both end up in sLogFile through this event.
    ''' </summary>
    Private Sub cbLogFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbLogFile.TextChanged
        sLogFile = cbLogFile.Text
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' EZMailSend writes only .log and .txt log files.
        cbLogFile.Text = PickFile(Open3, "Log File", "Log Files (*.log;*.txt)|*.log;*.txt", cbLogFile.Text)
    End Sub

    ''' <summary>
    ''' Open1 to Open3 only pick a file, so choosing an existing one asks nothing. Cancel keeps
    ''' sCurrent.
    ''' </summary>
    Private Function PickFile(ByVal dlg As SaveFileDialog, ByVal sTitle As String, ByVal sFilter As String, ByVal sCurrent As String) As String
        dlg.Title = sTitle
        dlg.Filter = sFilter
        ' With no overwrite prompt, choosing an existing file returns its name without asking.
        dlg.OverwritePrompt = False
        If dlg.ShowDialog(Me) = DialogResult.Cancel Then Return sCurrent
        Return dlg.FileName
    End Function

    Private Sub cbIMG_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbIMG.CheckedChanged
        ' Include Remote is usable only while inline images are ticked under HTML.
        If cbIMG.Checked Then
            sIMG = "true"
            ' Include Remote follows cbHTML only at the moment inline images are ticked. Disabling
            ' it keeps its tick, so sRemote can stay "true".
            cbRemote.Enabled = cbHTML.Checked
        Else
            sIMG = ""
            cbRemote.Enabled = False
        End If
    End Sub

    Private Sub cbRemote_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbRemote.CheckedChanged
        sRemote = IIf(cbRemote.Checked, "true", "")
    End Sub

    Private Sub cbNoHeader_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbNoHeader.CheckedChanged
        sNoHeader = IIf(cbNoHeader.Checked, "true", "")
    End Sub

    Private Sub cbPrepend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPrepend.CheckedChanged
        sPrepend = IIf(cbPrepend.Checked, "true", "")
    End Sub

    ''' <summary>
    ''' The grey text is a placeholder, never a header. Both events are handled, since LoadConfig
    ''' sets the text and the colour in either order.
    ''' </summary>
    Private Sub txtHeaders_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHeaders.TextChanged, txtHeaders.ForeColorChanged
        ' While the placeholder is grey, sHeaders is "" and Prepend is disabled. Real text enables
        ' Prepend only when it is not empty.
        sHeaders = IIf(txtHeaders.ForeColor = SystemColors.GrayText, "", txtHeaders.Text)
        cbPrepend.Enabled = sHeaders <> ""
    End Sub

    Private Sub txtHeaders_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHeaders.Enter
        ' The text is cleared while it is still grey, so sHeaders stays "". The colour change then
        ' recomputes it from the empty box.
        If txtHeaders.ForeColor = SystemColors.GrayText Then
            txtHeaders.Text = ""
            txtHeaders.ForeColor = SystemColors.ControlText
        End If
    End Sub

    Private Sub txtHeaders_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHeaders.Leave
        ' The colour turns grey before the placeholder text is written, so the TextChanged that
        ' follows keeps sHeaders at "".
        If txtHeaders.Text = "" Then
            txtHeaders.ForeColor = SystemColors.GrayText
            txtHeaders.Text = "header1=value;header2=value2"
        End If
    End Sub
End Class
