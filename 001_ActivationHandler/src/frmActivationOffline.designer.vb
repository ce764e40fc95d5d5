<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActivationOffline
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmActivationOffline))
        Me.txtboxMachineID = New System.Windows.Forms.TextBox()
        Me.lblMachineID = New System.Windows.Forms.Label()
        Me.txtboxSerial = New System.Windows.Forms.TextBox()
        Me.lblSerial = New System.Windows.Forms.Label()
        Me.picboxLogo = New System.Windows.Forms.PictureBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnActivte = New System.Windows.Forms.Button()
        Me.lblCompanyName = New System.Windows.Forms.Label()
        Me.txtboxCompanyName = New System.Windows.Forms.TextBox()
        Me.lblFullName = New System.Windows.Forms.Label()
        Me.txtboxFullName = New System.Windows.Forms.TextBox()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.txtboxAddress = New System.Windows.Forms.TextBox()
        Me.lblTelephone = New System.Windows.Forms.Label()
        Me.txtboxTelephone = New System.Windows.Forms.TextBox()
        Me.lblFax = New System.Windows.Forms.Label()
        Me.txtboxFax = New System.Windows.Forms.TextBox()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.txtboxEmail = New System.Windows.Forms.TextBox()
        Me.grpboxUserInformation = New System.Windows.Forms.GroupBox()
        Me.grpboxActivation = New System.Windows.Forms.GroupBox()
        Me.btnGetSerialKey = New System.Windows.Forms.Button()
        Me.lblMessage1 = New System.Windows.Forms.Label()
        Me.lblMessage2 = New System.Windows.Forms.Label()
        CType(Me.picboxLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpboxUserInformation.SuspendLayout()
        Me.grpboxActivation.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtboxMachineID
        '
        Me.txtboxMachineID.Location = New System.Drawing.Point(110, 19)
        Me.txtboxMachineID.Name = "txtboxMachineID"
        Me.txtboxMachineID.ReadOnly = True
        Me.txtboxMachineID.Size = New System.Drawing.Size(209, 20)
        Me.txtboxMachineID.TabIndex = 9
        '
        'lblMachineID
        '
        Me.lblMachineID.AutoSize = True
        Me.lblMachineID.Location = New System.Drawing.Point(13, 22)
        Me.lblMachineID.Name = "lblMachineID"
        Me.lblMachineID.Size = New System.Drawing.Size(71, 13)
        Me.lblMachineID.TabIndex = 12
        Me.lblMachineID.Text = "Machine ID : "
        '
        'txtboxSerial
        '
        Me.txtboxSerial.Location = New System.Drawing.Point(110, 45)
        Me.txtboxSerial.Name = "txtboxSerial"
        Me.txtboxSerial.Size = New System.Drawing.Size(209, 20)
        Me.txtboxSerial.TabIndex = 10
        '
        'lblSerial
        '
        Me.lblSerial.AutoSize = True
        Me.lblSerial.Location = New System.Drawing.Point(13, 48)
        Me.lblSerial.Name = "lblSerial"
        Me.lblSerial.Size = New System.Drawing.Size(42, 13)
        Me.lblSerial.TabIndex = 14
        Me.lblSerial.Text = "Serial : "
        '
        'picboxLogo
        '
        Me.picboxLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.picboxLogo.Image = My.Resources.Resources.wall_of_binary_code_logo
        Me.picboxLogo.Location = New System.Drawing.Point(0, 1)
        Me.picboxLogo.Name = "picboxLogo"
        Me.picboxLogo.Size = New System.Drawing.Size(352, 64)
        Me.picboxLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picboxLogo.TabIndex = 16
        Me.picboxLogo.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(61, 349)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 11
        Me.btnClose.Text = "&DEMO"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnActivte
        '
        Me.btnActivte.Enabled = False
        Me.btnActivte.Location = New System.Drawing.Point(266, 349)
        Me.btnActivte.Name = "btnActivte"
        Me.btnActivte.Size = New System.Drawing.Size(75, 23)
        Me.btnActivte.TabIndex = 13
        Me.btnActivte.Text = "&ACTIVATE"
        Me.btnActivte.UseVisualStyleBackColor = True
        '
        'lblCompanyName
        '
        Me.lblCompanyName.AutoSize = True
        Me.lblCompanyName.Location = New System.Drawing.Point(14, 18)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(91, 13)
        Me.lblCompanyName.TabIndex = 0
        Me.lblCompanyName.Text = "Company Name : "
        '
        'txtboxCompanyName
        '
        Me.txtboxCompanyName.Location = New System.Drawing.Point(111, 15)
        Me.txtboxCompanyName.Name = "txtboxCompanyName"
        Me.txtboxCompanyName.Size = New System.Drawing.Size(209, 20)
        Me.txtboxCompanyName.TabIndex = 2
        '
        'lblFullName
        '
        Me.lblFullName.AutoSize = True
        Me.lblFullName.Location = New System.Drawing.Point(14, 44)
        Me.lblFullName.Name = "lblFullName"
        Me.lblFullName.Size = New System.Drawing.Size(63, 13)
        Me.lblFullName.TabIndex = 2
        Me.lblFullName.Text = "Full Name : "
        '
        'txtboxFullName
        '
        Me.txtboxFullName.Location = New System.Drawing.Point(111, 41)
        Me.txtboxFullName.Name = "txtboxFullName"
        Me.txtboxFullName.Size = New System.Drawing.Size(209, 20)
        Me.txtboxFullName.TabIndex = 3
        '
        'lblAddress
        '
        Me.lblAddress.AutoSize = True
        Me.lblAddress.Location = New System.Drawing.Point(14, 70)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(54, 13)
        Me.lblAddress.TabIndex = 4
        Me.lblAddress.Text = "Address : "
        '
        'txtboxAddress
        '
        Me.txtboxAddress.Location = New System.Drawing.Point(111, 67)
        Me.txtboxAddress.Name = "txtboxAddress"
        Me.txtboxAddress.Size = New System.Drawing.Size(209, 20)
        Me.txtboxAddress.TabIndex = 4
        '
        'lblTelephone
        '
        Me.lblTelephone.AutoSize = True
        Me.lblTelephone.Location = New System.Drawing.Point(14, 96)
        Me.lblTelephone.Name = "lblTelephone"
        Me.lblTelephone.Size = New System.Drawing.Size(67, 13)
        Me.lblTelephone.TabIndex = 6
        Me.lblTelephone.Text = "Telephone : "
        '
        'txtboxTelephone
        '
        Me.txtboxTelephone.Location = New System.Drawing.Point(111, 93)
        Me.txtboxTelephone.Name = "txtboxTelephone"
        Me.txtboxTelephone.Size = New System.Drawing.Size(209, 20)
        Me.txtboxTelephone.TabIndex = 5
        '
        'lblFax
        '
        Me.lblFax.AutoSize = True
        Me.lblFax.Location = New System.Drawing.Point(14, 122)
        Me.lblFax.Name = "lblFax"
        Me.lblFax.Size = New System.Drawing.Size(33, 13)
        Me.lblFax.TabIndex = 8
        Me.lblFax.Text = "Fax : "
        '
        'txtboxFax
        '
        Me.txtboxFax.Location = New System.Drawing.Point(111, 119)
        Me.txtboxFax.Name = "txtboxFax"
        Me.txtboxFax.Size = New System.Drawing.Size(209, 20)
        Me.txtboxFax.TabIndex = 6
        '
        'lblEmail
        '
        Me.lblEmail.AutoSize = True
        Me.lblEmail.Location = New System.Drawing.Point(14, 148)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(41, 13)
        Me.lblEmail.TabIndex = 10
        Me.lblEmail.Text = "Email : "
        '
        'txtboxEmail
        '
        Me.txtboxEmail.Location = New System.Drawing.Point(111, 145)
        Me.txtboxEmail.Name = "txtboxEmail"
        Me.txtboxEmail.Size = New System.Drawing.Size(209, 20)
        Me.txtboxEmail.TabIndex = 7
        '
        'grpboxUserInformation
        '
        Me.grpboxUserInformation.Controls.Add(Me.txtboxEmail)
        Me.grpboxUserInformation.Controls.Add(Me.lblEmail)
        Me.grpboxUserInformation.Controls.Add(Me.txtboxFax)
        Me.grpboxUserInformation.Controls.Add(Me.lblFax)
        Me.grpboxUserInformation.Controls.Add(Me.txtboxTelephone)
        Me.grpboxUserInformation.Controls.Add(Me.lblTelephone)
        Me.grpboxUserInformation.Controls.Add(Me.txtboxAddress)
        Me.grpboxUserInformation.Controls.Add(Me.lblAddress)
        Me.grpboxUserInformation.Controls.Add(Me.txtboxFullName)
        Me.grpboxUserInformation.Controls.Add(Me.lblFullName)
        Me.grpboxUserInformation.Controls.Add(Me.txtboxCompanyName)
        Me.grpboxUserInformation.Controls.Add(Me.lblCompanyName)
        Me.grpboxUserInformation.Location = New System.Drawing.Point(12, 73)
        Me.grpboxUserInformation.Name = "grpboxUserInformation"
        Me.grpboxUserInformation.Size = New System.Drawing.Size(331, 174)
        Me.grpboxUserInformation.TabIndex = 18
        Me.grpboxUserInformation.TabStop = False
        Me.grpboxUserInformation.Text = "User Information"
        '
        'grpboxActivation
        '
        Me.grpboxActivation.Controls.Add(Me.txtboxSerial)
        Me.grpboxActivation.Controls.Add(Me.lblSerial)
        Me.grpboxActivation.Controls.Add(Me.txtboxMachineID)
        Me.grpboxActivation.Controls.Add(Me.lblMachineID)
        Me.grpboxActivation.Location = New System.Drawing.Point(12, 257)
        Me.grpboxActivation.Name = "grpboxActivation"
        Me.grpboxActivation.Size = New System.Drawing.Size(329, 80)
        Me.grpboxActivation.TabIndex = 19
        Me.grpboxActivation.TabStop = False
        Me.grpboxActivation.Text = "Software Activation"
        '
        'btnGetSerialKey
        '
        Me.btnGetSerialKey.Location = New System.Drawing.Point(142, 349)
        Me.btnGetSerialKey.Name = "btnGetSerialKey"
        Me.btnGetSerialKey.Size = New System.Drawing.Size(118, 23)
        Me.btnGetSerialKey.TabIndex = 12
        Me.btnGetSerialKey.Text = "&REQUEST SERIAL"
        Me.btnGetSerialKey.UseVisualStyleBackColor = True
        '
        'lblMessage1
        '
        Me.lblMessage1.AutoSize = True
        Me.lblMessage1.Location = New System.Drawing.Point(8, 378)
        Me.lblMessage1.Name = "lblMessage1"
        Me.lblMessage1.Size = New System.Drawing.Size(233, 13)
        Me.lblMessage1.TabIndex = 21
        Me.lblMessage1.Text = " is running in trial mode – please request or enter"
        '
        'lblMessage2
        '
        Me.lblMessage2.AutoSize = True
        Me.lblMessage2.Location = New System.Drawing.Point(9, 399)
        Me.lblMessage2.Name = "lblMessage2"
        Me.lblMessage2.Size = New System.Drawing.Size(308, 13)
        Me.lblMessage2.TabIndex = 22
        Me.lblMessage2.Text = "a serial  number to activate the software and unlock all features."
        '
        'frmActivationOffline
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.ClientSize = New System.Drawing.Size(353, 420)
        Me.Controls.Add(Me.lblMessage2)
        Me.Controls.Add(Me.lblMessage1)
        Me.Controls.Add(Me.btnGetSerialKey)
        Me.Controls.Add(Me.grpboxActivation)
        Me.Controls.Add(Me.grpboxUserInformation)
        Me.Controls.Add(Me.btnActivte)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.picboxLogo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmActivationOffline"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "YouTube Investigator"
        CType(Me.picboxLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpboxUserInformation.ResumeLayout(False)
        Me.grpboxUserInformation.PerformLayout()
        Me.grpboxActivation.ResumeLayout(False)
        Me.grpboxActivation.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtboxMachineID As System.Windows.Forms.TextBox
    Friend WithEvents lblMachineID As System.Windows.Forms.Label
    Friend WithEvents txtboxSerial As System.Windows.Forms.TextBox
    Friend WithEvents lblSerial As System.Windows.Forms.Label
    Friend WithEvents picboxLogo As System.Windows.Forms.PictureBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnActivte As System.Windows.Forms.Button
    Friend WithEvents lblCompanyName As System.Windows.Forms.Label
    Friend WithEvents txtboxCompanyName As System.Windows.Forms.TextBox
    Friend WithEvents lblFullName As System.Windows.Forms.Label
    Friend WithEvents txtboxFullName As System.Windows.Forms.TextBox
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents txtboxAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblTelephone As System.Windows.Forms.Label
    Friend WithEvents txtboxTelephone As System.Windows.Forms.TextBox
    Friend WithEvents lblFax As System.Windows.Forms.Label
    Friend WithEvents txtboxFax As System.Windows.Forms.TextBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents txtboxEmail As System.Windows.Forms.TextBox
    Friend WithEvents grpboxUserInformation As System.Windows.Forms.GroupBox
    Friend WithEvents grpboxActivation As System.Windows.Forms.GroupBox
    Friend WithEvents btnGetSerialKey As System.Windows.Forms.Button
    Friend WithEvents lblMessage1 As System.Windows.Forms.Label
    Friend WithEvents lblMessage2 As System.Windows.Forms.Label

End Class
