' Declares the main form's controls and a set of string fields for the options of a mail message,
' all starting empty except the priority. The constructor builds the controls through
' InitializeComponent. Dispose releases the components container and then lets the base form
' dispose itself.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents so that handlers with Handles clauses attach to whatever
    ''' instance is assigned to the field.
    ''' </summary>
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents txtAltMessage As System.Windows.Forms.TextBox
    Friend WithEvents cbNoHeader As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Open1, Open2 and Open3 are SaveFileDialog instances despite their names; only Open4 and
    ''' Open5 are OpenFileDialog.
    ''' </summary>
    Friend WithEvents Open3 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Open1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Open2 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Save1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Save2 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Open4 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Open5 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cbLogFile As System.Windows.Forms.ComboBox
    Friend WithEvents numPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbIMG As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cmbSSL As System.Windows.Forms.ComboBox
    Friend WithEvents cbRemote As System.Windows.Forms.CheckBox
    Friend WithEvents cbPrepend As System.Windows.Forms.CheckBox
    Friend WithEvents txtHeaders As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label

    ''' <summary>
    ''' Every option starts as an empty string, except sPriority, which starts as "normal".
    ''' </summary>
    Dim sTo As String = ""
    Dim sCC As String = ""
    Dim sBCC As String = ""
    Dim sFrom As String = ""
    Dim sSMTP As String = ""
    Dim sPort As String = ""
    Dim sUser As String = ""
    Dim sPass As String = ""
    Dim sSubject As String = ""
    Dim sMessage As String = ""
    Dim sPriority As String = "normal"
    Dim sLogFile As String = ""
    Dim sLogAppend As String = ""
    Dim sQuiet As String = ""
    Dim sEnv As String = ""
    Dim sHTML As String = ""
    Dim sIMG As String = ""
    Dim sRemote As String = ""
    Dim sPlain As String = ""
    Dim sAttach As String = ""
    Dim sEmbed As String = ""
    Dim sAltEmbed As String = ""
    Dim sAltMessage As String = ""
    Dim sNoHeader As String = ""
    Dim sHeaders As String = ""
    Dim sPrepend As String = ""
    Dim sSSL As String = ""
    ''' <summary>
    ''' CStr(False) stores the text "False", so this field holds a String rather than a Boolean.
    ''' </summary>
    Dim bRegistered As String = CStr(False)
    ''' <summary>
    ''' The bare name of the EZMailSend program, written before the switches of an exported batch
    ''' file; Load makes it the full path when the program lies beside this one.
    ''' </summary>
    Dim sEZMailSendExe As String = "EZMAILSEND.EXE"

    ''' <summary>
    ''' InitializeComponent runs first so that the controls exist before any other code touches
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block runs the base Dispose even if releasing the components throws.
        Try
            ' Components are released only when disposing is True, and only if the container was
            ' created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
