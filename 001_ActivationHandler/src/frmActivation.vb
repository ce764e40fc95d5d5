Imports System.IO
Imports System.Text
Imports LogHelper

Public Class frmActivation

    ''' <summary>
    ''' Created in the constructor and used only by the serial-key request, which first
    ''' authenticates with it and then asks it for a serial key.
    ''' </summary>
    Dim ReqGenerator As RequestGenerator

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        Me.Text = My.Settings.SoftwareName
        ' Puts the configured software name in front of the label text set in the designer, so the
        ' label reads as the name followed by the designer text.
        Dim lblText As String = lblMessage1.Text
        lblMessage1.Text = My.Settings.SoftwareName & lblText
        ReqGenerator = New RequestGenerator()

        'Load the public key and initialize the encryption utility
        Dim exeDir As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        ' The public key file is looked for in the folder of the running assembly. EncryptUtil is
        ' initialized here, before the user can send any request from this form.
        Dim key_file_path = System.IO.Path.Combine(exeDir, Constants.PUBLIC_KEY_FILE)
        EncryptUtil.Initialize(key_file_path)
    End Sub

    Private Sub frmActivation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtboxCompanyName.Focus()

        ' Fills the fields from the activation info held by the ActivationManager singleton. The
        ' machine ID is recalculated from the MAC address each time the form loads.
        txtboxCompanyName.Text = ActivationManager.Instance.ActivationInfo.CompanyName
        txtboxFullName.Text = ActivationManager.Instance.ActivationInfo.FullName
        txtboxAddress.Text = ActivationManager.Instance.ActivationInfo.Address
        txtboxTelephone.Text = ActivationManager.Instance.ActivationInfo.Telephone
        txtboxFax.Text = ActivationManager.Instance.ActivationInfo.Fax
        txtboxEmail.Text = ActivationManager.Instance.ActivationInfo.Email
        txtboxMachineID.Text = Util.GetMacAddress()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        ' Closing raises the FormClosed handler below, which also stops the logger and ends the
        ' process.
        Me.Close()
        Logger.Instance().Stop()

    End Sub

    Private Sub btnActivte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivte.Click
        ' Values are trimmed before they are stored. The serial is encrypted and stored only when
        ' its box has text, so an empty box keeps whatever key was already there.
        ActivationManager.Instance.ActivationInfo.CompanyName = txtboxCompanyName.Text.Trim
        ActivationManager.Instance.ActivationInfo.FullName = txtboxFullName.Text.Trim
        ActivationManager.Instance.ActivationInfo.Address = txtboxAddress.Text.Trim
        ActivationManager.Instance.ActivationInfo.Telephone = txtboxTelephone.Text.Trim
        ActivationManager.Instance.ActivationInfo.Fax = txtboxFax.Text.Trim
        ActivationManager.Instance.ActivationInfo.Email = txtboxEmail.Text.Trim
        If Not String.IsNullOrEmpty(txtboxSerial.Text) Then
            ActivationManager.Instance.ActivationInfo.key = Util.EncryptData(txtboxSerial.Text.Trim(), "YOUR_ENCRYPTION_KEY")
        End If
        ' After saving, the process is ended and the user is asked to restart, so the saved
        ' details are picked up on the next run.
        ActivationManager.Instance.SaveToFile()

        MessageBox.Show("Please restart the application...", My.Settings.SoftwareName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Logger.Instance().Stop()
        System.Environment.Exit(0)
    End Sub

    Private Function ExecuteMail(ByVal FileName As String) As Boolean
        Dim proc As Process = New Process()
        proc.StartInfo.FileName = FileName
        proc.StartInfo.UseShellExecute = True
        proc.StartInfo.RedirectStandardOutput = False
        proc.Start()
        proc.Dispose()
    End Function

    Private Sub btnGetSerialKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetSerialKey.Click

        Dim sbHeader As New StringBuilder()
        Dim sbFormVariables As New StringBuilder()

        ' Each field becomes a "Label:value" entry followed by %0D%0A, a URL-encoded CR LF. Full
        ' name and company are always added. The other fields are added only when their box is not
        ' empty.
        sbFormVariables.Append("FullName:" & txtboxFullName.Text.Trim())
        sbFormVariables.Append("%0D%0A")
        sbFormVariables.Append("CompanyName: " & txtboxCompanyName.Text.Trim())
        sbFormVariables.Append("%0D%0A")
        If Not String.IsNullOrEmpty(txtboxAddress.Text) Then
            sbFormVariables.Append("Address:" & txtboxAddress.Text.Trim())
            sbFormVariables.Append("%0D%0A")
        End If
        If Not String.IsNullOrEmpty(txtboxEmail.Text) Then
            sbFormVariables.Append("Email:" & txtboxEmail.Text.Trim())
            sbFormVariables.Append("%0D%0A")
        End If
        If Not String.IsNullOrEmpty(txtboxTelephone.Text) Then
            sbFormVariables.Append("Telephone:" & txtboxTelephone.Text.Trim())
            sbFormVariables.Append("%0D%0A")
        End If
        If Not String.IsNullOrEmpty(txtboxFax.Text) Then
            sbFormVariables.Append("Fax:" & txtboxFax.Text.Trim())
            sbFormVariables.Append("%0D%0A")
        End If
        If Not String.IsNullOrEmpty(txtboxMachineID.Text) Then
            sbFormVariables.Append("Machine ID:" & txtboxMachineID.Text.Trim())
            sbFormVariables.Append("%0D%0A")
        End If

        ' These values are stored without trimming. The module, transaction and machine IDs are
        ' also set so the generator can include them in its requests.
        ActivationManager.Instance.ActivationInfo.CompanyName = txtboxCompanyName.Text
        ActivationManager.Instance.ActivationInfo.FullName = txtboxFullName.Text
        ActivationManager.Instance.ActivationInfo.Address = txtboxAddress.Text
        ActivationManager.Instance.ActivationInfo.Telephone = txtboxTelephone.Text
        ActivationManager.Instance.ActivationInfo.Fax = txtboxFax.Text
        ActivationManager.Instance.ActivationInfo.Email = txtboxEmail.Text
        ActivationManager.Instance.ActivationInfo.ModuleID = Constants.MODULE_ID
        ActivationManager.Instance.ActivationInfo.TransactionID = txtTransactionID.Text.Trim()
        ActivationManager.Instance.ActivationInfo.MachineID = Util.GetMacAddress()
        ReqGenerator.ServerURL = "http://" + txtServerIP.Text.Trim + "/AKPS/getserialkey.aspx"
        ' The serial request is sent only after authentication succeeds. On failure this handler
        ' returns without showing anything.
        If Not ReqGenerator.SendAuthenticateRequest() Then
            Return
        End If

        Dim response_value As String = ReqGenerator.SendGetSerialRequest()
        ' An empty response, or one that matches none of the three known constants, shows no
        ' message.
        If response_value.Length > 0 Then
            If response_value.Equals(Constants.RESPONSE_SUCCESS) Then
                MessageBox.Show("Serial key has been emailed to you.", My.Settings.SoftwareName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf response_value.Equals(Constants.RESPONSE_BLOCKED) Then
                MessageBox.Show("Client is blocked. Please try after some time.", My.Settings.SoftwareName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf response_value.Equals(Constants.RESPONSE_INVALID_PAYMENT) Then
                MessageBox.Show("Paymnet for the activation is not received yet. Please make the payment.", My.Settings.SoftwareName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

    End Sub

    Private Sub txtboxSerial_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtboxSerial.TextChanged
        ' Enables Activate once the serial has non-blank text. Nothing here disables it again if
        ' the box is later cleared.
        If txtboxSerial.Text.Trim.Length > 0 Then
            btnActivte.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Closing the form by any route stops the logger and ends the whole process, not just this
    ''' window.
    ''' </summary>
    Private Sub frmActivation_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Logger.Instance().Stop()
        System.Environment.Exit(0)
    End Sub

End Class
