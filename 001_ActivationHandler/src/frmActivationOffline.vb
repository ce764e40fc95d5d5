' Offline activation form: it pre-fills customer details from the shared ActivationManager record
' and shows the machine ID. The user can send those details by mail to ask for a serial, or type a
' serial and activate. Activation writes the trimmed details and the encrypted serial back to the
' same record, saves it and ends the process. The constructor must run EncryptUtil.Initialize
' before any of this, and closing the form in any way also stops the logger and exits.
Imports System.IO
Imports System.Text

Public Class frmActivationOffline
    Private ReqGenerator As RequestGenerator
    Public Sub New()
        InitializeComponent()
        Me.Text = My.Settings.SoftwareName
        ' The designer text of the label is kept as a suffix, so the software name ends up in
        ' front of it.
        Dim messageString = lblMessage1.Text
        lblMessage1.Text = My.Settings.SoftwareName + messageString
        ReqGenerator = New RequestGenerator
        Dim strExeFilePath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        ' The public key file is looked up beside the running assembly, not in the working
        ' directory.
        Dim strPublicKeyFilePath As String = System.IO.Path.Combine(strExeFilePath, Constants.PUBLIC_KEY_FILE)
        EncryptUtil.Initialize(strPublicKeyFilePath)
    End Sub

    Private Sub frmActivation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtboxCompanyName.Focus()

        txtboxCompanyName.Text = ActivationManager.Instance.ActivationInfo.CompanyName
        txtboxFullName.Text = ActivationManager.Instance.ActivationInfo.FullName
        txtboxAddress.Text = ActivationManager.Instance.ActivationInfo.Address
        txtboxTelephone.Text = ActivationManager.Instance.ActivationInfo.Telephone
        txtboxFax.Text = ActivationManager.Instance.ActivationInfo.Fax
        txtboxEmail.Text = ActivationManager.Instance.ActivationInfo.Email
        ' The machine ID always comes fresh from the MAC address, never from the stored record.
        txtboxMachineID.Text = Util.GetMacAddress()

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
        LogHelper.Logger.Instance().Stop()
    End Sub

    Private Sub btnActivte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivte.Click
        ' Values are trimmed before they are stored here, unlike in btnGetSerialKey_Click, which
        ' stores the raw text.
        ActivationManager.Instance.ActivationInfo.CompanyName = txtboxCompanyName.Text.Trim()
        ActivationManager.Instance.ActivationInfo.FullName = txtboxFullName.Text.Trim()
        ActivationManager.Instance.ActivationInfo.Address = txtboxAddress.Text.Trim()
        ActivationManager.Instance.ActivationInfo.Telephone = txtboxTelephone.Text.Trim()
        ActivationManager.Instance.ActivationInfo.Fax = txtboxFax.Text.Trim()
        ActivationManager.Instance.ActivationInfo.Email = txtboxEmail.Text.Trim()

        ' The check runs on the untrimmed text, so a serial of only spaces passes and is encrypted
        ' as an empty string after trimming.
        If Not String.IsNullOrEmpty(txtboxSerial.Text) Then
            ActivationManager.Instance.ActivationInfo.key = Util.EncryptData(txtboxSerial.Text.Trim(), "YOUR_ENCRYPTION_KEY")
        End If

        'SHOW DIALOG MESSAGE
        ActivationManager.Instance.SaveToFile()
        MessageBox.Show("Please restart the application...", My.Settings.SoftwareName, MessageBoxButtons.OK, MessageBoxIcon.Information)

        LogHelper.Logger.Instance().Stop()
        Environment.Exit(0)

    End Sub

    ''' <summary>
    ''' With UseShellExecute set, the string can be a mailto URI, and the shell opens it in the
    ''' default mail handler.
    ''' </summary>
    Private Function ExecuteMail(ByVal FileName As String) As Boolean

        Dim process1 As New Process
        process1.StartInfo.FileName = FileName
        process1.StartInfo.UseShellExecute = True
        process1.StartInfo.RedirectStandardOutput = False
        process1.Start()
        process1.Dispose()
    End Function

    Private Sub btnGetSerialKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetSerialKey.Click

        ' The mail body lines are joined with %0D%0A, a percent-encoded CRLF, so each field
        ' appears on its own line. For example, FullName "Ann" and CompanyName "X" give
        ' "FullName:Ann%0D%0ACompanyName: X%0D%0A". Empty optional fields are skipped entirely.
        Dim sb As New StringBuilder()
        Dim sb_Body As New StringBuilder()
        sb_Body.Append("FullName:" & txtboxFullName.Text.Trim())
        sb_Body.Append("%0D%0A")
        sb_Body.Append("CompanyName: " & txtboxCompanyName.Text.Trim())
        sb_Body.Append("%0D%0A")
        If Not String.IsNullOrEmpty(txtboxAddress.Text) Then
            sb_Body.Append("Address:" & txtboxAddress.Text.Trim())
            sb_Body.Append("%0D%0A")
        End If
        If Not String.IsNullOrEmpty(txtboxEmail.Text) Then
            sb_Body.Append("Email:" & txtboxEmail.Text.Trim())
            sb_Body.Append("%0D%0A")
        End If
        If Not String.IsNullOrEmpty(txtboxTelephone.Text) Then
            sb_Body.Append("Telephone:" & txtboxTelephone.Text.Trim())
            sb_Body.Append("%0D%0A")
        End If
        If Not String.IsNullOrEmpty(txtboxFax.Text) Then
            sb_Body.Append("Fax:" & txtboxFax.Text.Trim())
            sb_Body.Append("%0D%0A")
        End If

        If Not String.IsNullOrEmpty(txtboxMachineID.Text) Then
            sb_Body.Append("Machine ID:" & txtboxMachineID.Text.Trim())
            sb_Body.Append("%0D%0A")
        End If


        ' The record is updated in memory only here; nothing is saved until activation.
        ActivationManager.Instance.ActivationInfo.CompanyName = txtboxCompanyName.Text
        ActivationManager.Instance.ActivationInfo.FullName = txtboxFullName.Text
        ActivationManager.Instance.ActivationInfo.Address = txtboxAddress.Text
        ActivationManager.Instance.ActivationInfo.Telephone = txtboxTelephone.Text
        ActivationManager.Instance.ActivationInfo.Fax = txtboxFax.Text
        ActivationManager.Instance.ActivationInfo.Email = txtboxEmail.Text

        ActivationManager.Instance.ActivationInfo.ModuleID = Constants.MODULE_ID
        ActivationManager.Instance.ActivationInfo.MachineID = Util.GetMacAddress()

        sb.Append("mailto:activation@licensing.example")
        sb.Append("?subject=SysInfo Analyst v1 - Software Activation Request")
        sb.Append("&body=" & sb_Body.ToString())

        ExecuteMail(sb.ToString())

    End Sub

    Private Sub txtboxSerial_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtboxSerial.TextChanged
        ' The button is only ever enabled here, so clearing the serial afterwards leaves it
        ' enabled.
        If txtboxSerial.Text.Trim().Length > 0 Then
            btnActivte.Enabled = True
        End If
    End Sub

    Private Sub frmActivation_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        LogHelper.Logger.Instance().Stop()
        ' Closing this form ends the whole application, not just the window.
        Environment.Exit(0)
    End Sub
End Class
