/*
 * WPF page that collects licensee details, a serial number and the machine ID. It either stores
 * these through the activation manager singleton and checks activation, or composes a mailto
 * registration request and may copy the details to the clipboard. The constructor fills in the
 * machine ID from the MAC address and keeps a callback that the back button invokes. SaveSettings
 * and EmailRequest both call ValidateUI first, which stops at the first empty required field and
 * shows its message in lblError. Both write the trimmed field values into the shared
 * ActivationInfo object, and a successful activation check shuts the application down.
 */
using ActivationHandler;
using CommonData;
using System;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;

namespace LinkedInProfileGrabber.GUI
{
    /// <summary>
    /// Interaction logic for Registration.xaml
    /// </summary>
    public partial class Registration : Page
    {
        /// <summary>
        /// Supplied by the host and invoked as is by GoBack to leave this page.
        /// </summary>
        private readonly System.Action _Callback;
        public Registration(System.Action callback)
        {
            InitializeComponent();
            _Callback = callback;
            // Shown in txtMachineId, which is where the mail body and the clipboard text read the
            // machine ID from.
            txtMachineId.Text = ActivationHandler.Util.GetMacAddress();
        }

        /// <summary>
        /// Opens the hyperlink target with the shell's default handler; setting Handled stops the
        /// hosting frame from also navigating to it.
        /// </summary>
        private void StartURL(object sender, RequestNavigateEventArgs e)
        {
            System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo(e.Uri.AbsoluteUri));
            e.Handled = true;
        }

        private void GoBack(object sender, RoutedEventArgs e)
        {
            _Callback();
        }

        /// <summary>
        /// To save data and generate License key.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SaveSettings(object sender, RoutedEventArgs e)
        {
            // validate if we need to generate license key.
            if (ValidateUI())
            {
                // After the required fields pass, saving also requires a serial, which
                // EmailRequest does not.
                if (string.IsNullOrEmpty(txtSerial.Text.Trim()))
                {
                    lblError.Text = "Please enter Serial.";
                    return;
                }
                // Clears any earlier validation message before the values are stored.
                lblError.Text = string.Empty;

                ActivationHandler.ActivationManager.Instance.ActivationInfo.CompanyName = txtCompanyName.Text.Trim();
                ActivationHandler.ActivationManager.Instance.ActivationInfo.FullName = txtFullName.Text.Trim();
                ActivationHandler.ActivationManager.Instance.ActivationInfo.Address = txtAddress.Text.Trim();
                ActivationHandler.ActivationManager.Instance.ActivationInfo.Telephone = txtTelephone.Text.Trim();
                ActivationHandler.ActivationManager.Instance.ActivationInfo.Fax = txtFax.Text.Trim();
                ActivationHandler.ActivationManager.Instance.ActivationInfo.Email = txtEmail.Text.Trim();
                if (!string.IsNullOrEmpty(txtSerial.Text.Trim()))
                {
                    // The serial is kept in ActivationInfo only in encrypted form.
                    ActivationHandler.ActivationManager.Instance.ActivationInfo.key = ActivationHandler.Util.EncryptData(txtSerial.Text.Trim(), "YOUR_ENCRYPTION_KEY");
                }

                try
                {
                    // The values are saved first and activation state is queried afterwards. On
                    // success the application exits with code 0, as the message box tells the
                    // user.
                    ActivationHandler.ActivationManager.Instance.SaveToFile();
                    if (ActivationHandler.ActivationManager.Instance.IsActivatedVersion())
                    {
                        MessageBox.Show("Thank you for licensing this software. Select OK to activate and restart the application.", "Facebook Investigator", MessageBoxButton.OK, MessageBoxImage.Information);
                        System.Windows.Application.Current.Shutdown(0);
                    }
                    else
                        MessageBox.Show("The registration serial number entered cannot be validated. Please contact Contoso Software to confirm licence information.", "Facebook Investigator", MessageBoxButton.OK, MessageBoxImage.Information);
                }
                catch (Exception ex)
                {
                    //do nothing.
                }
            }
       }

        /// <summary>
        /// Validate UI controls.
        /// </summary>
        public bool ValidateUI()
        {
            // Fields are checked in a fixed order, and only the first empty one is reported.
            // Because of Trim, a field holding only spaces counts as empty. Fax is optional and is
            // not checked.
            if (string.IsNullOrEmpty(txtCompanyName.Text.Trim()))
            {
                lblError.Text = "Please enter Company Name.";
                return false;
            }
            if (string.IsNullOrEmpty(txtFullName.Text.Trim()))
            {
                lblError.Text = "Please enter Full Name.";
                return false;
            }
            if (string.IsNullOrEmpty(txtAddress.Text.Trim()))
            {
                lblError.Text = "Please enter Address.";
                return false;
            }
            if (string.IsNullOrEmpty(txtTelephone.Text.Trim()))
            {
                lblError.Text = "Please enter Telephone.";
                return false;
            }
            if (string.IsNullOrEmpty(txtEmail.Text.Trim()))
            {
                lblError.Text = "Please enter Email.";
                return false;
            }

            return true;
        }

        /// <summary>
        /// To launch confidential request automatic email.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void EmailRequest(object sender, RoutedEventArgs e)
        {
            // Uses the same validation as saving, but no serial is needed to send a request.
            if (!ValidateUI()) return;
            lblError.Text = string.Empty;

            // Body lines are separated by %0D%0A, a percent-encoded CR LF, because the body
            // travels inside a mailto URI.
            StringBuilder EmailPath = new StringBuilder();
            StringBuilder EmailBody = new StringBuilder();
            EmailBody.Append("Full Name:" + txtFullName.Text.Trim());
            EmailBody.Append("%0D%0A");

            EmailBody.Append("Company Name:" + txtCompanyName.Text.Trim());
            EmailBody.Append("%0D%0A");

            EmailBody.Append("Address:" + txtAddress.Text.Trim());
            EmailBody.Append("%0D%0A");

            EmailBody.Append("Email:" + txtEmail.Text.Trim());
            EmailBody.Append("%0D%0A");

            EmailBody.Append("Telephone:" + txtTelephone.Text.Trim());
            EmailBody.Append("%0D%0A");

            EmailBody.Append("Fax:" + txtFax.Text.Trim());
            EmailBody.Append("%0D%0A");

            EmailBody.Append("Machine ID:" + txtMachineId.Text.Trim());
            EmailBody.Append("%0D%0A");

            // Runs before the mail client is launched, so the user can take a clipboard copy when
            // the COM check in IsOutlookInstalled fails.
            CopyInformationIfNeeded();

            EmailBody.Append(Data.Mail_Soft_Type + ActivationHandler.ActivationManager.Instance.Soft_Type);
            EmailBody.Append("%0D%0A");

            EmailBody.Append(Data.Mail_Version + ActivationHandler.ActivationManager.Instance.Version_Number);
            EmailBody.Append("%0D%0A");

            // Recipient, cc, subject and body are joined as mailto URI parts.
            EmailPath.Append("mailto:fb@contoso.example?cc=software@contoso.example");
            EmailPath.Append("&subject=Facebook Investigator  - Software Licence Registration");
            EmailPath.Append("&body=" + EmailBody.ToString());

            ExecuteMail(EmailPath.ToString());

            // After the mail is launched, the details, module ID and MAC address are stored in
            // ActivationInfo in memory; this path does not call SaveToFile.
            ActivationHandler.ActivationManager.Instance.ActivationInfo.CompanyName = txtCompanyName.Text.Trim();
            ActivationHandler.ActivationManager.Instance.ActivationInfo.FullName = txtFullName.Text.Trim();
            ActivationHandler.ActivationManager.Instance.ActivationInfo.Address = txtAddress.Text.Trim();
            ActivationHandler.ActivationManager.Instance.ActivationInfo.Telephone = txtTelephone.Text.Trim();
            ActivationHandler.ActivationManager.Instance.ActivationInfo.Fax = txtFax.Text.Trim();
            ActivationHandler.ActivationManager.Instance.ActivationInfo.Email = txtEmail.Text.Trim();
            ActivationHandler.ActivationManager.Instance.ActivationInfo.ModuleID = ActivationHandler.Constants.MODULE_ID;
            ActivationHandler.ActivationManager.Instance.ActivationInfo.MachineID = ActivationHandler.Util.GetMacAddress();
        }

        /// <summary>
        /// Offers the clipboard copy only when IsOutlookInstalled returns false, and copies only if
        /// the user answers Yes.
        /// </summary>
        private void CopyInformationIfNeeded()
        {
            if (!IsOutlookInstalled())
            {
                if (MessageBox.Show("Do you want to copy registration information to clipboard? ", "Facebook Investigator", MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes)
                    btnCopy_Click(null, null);
            }
        }

        /// <summary>
        /// Resolves the COM class from the GUID and creates an instance, releasing it at once
        /// because only successful creation matters. A null type or a COMException gives false;
        /// other exception types propagate to the caller.
        /// </summary>
        public static bool IsOutlookInstalled()
        {
            try
            {
                //Outlook class GUID
                Type officeType = Type.GetTypeFromCLSID(new Guid("0006F03A-0000-0000-C000-000000000046"));
                if (officeType == null)
                    return false;
                object outlookObj = Activator.CreateInstance(officeType);
                System.Runtime.InteropServices.Marshal.ReleaseComObject(outlookObj);
                return true;
            }
            catch (System.Runtime.InteropServices.COMException)
            {
                //no Outlook installed
                return false;
            }
        }

        #region >>> Copy Information : 29-03-2012 >>>
        /// <summary>
        /// Extend feature : Copy Information
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnCopy_Click(object sender, EventArgs e)
        {
            // Builds plain text with one labelled field per line, including the serial as typed,
            // then clears the clipboard and sets the text. Any exception, such as the clipboard
            // being unavailable, is ignored. The sender and event arguments are not used, so
            // CopyInformationIfNeeded passes nulls.
            try
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendLine(Data.Mail_Company_Name + txtCompanyName.Text.Trim());
                sb.AppendLine(Data.Mail_Full_Name + txtFullName.Text.Trim());
                sb.AppendLine(Data.Mail_Address + txtAddress.Text.Trim());
                sb.AppendLine(Data.Mail_Telephone + txtTelephone.Text.Trim());
                sb.AppendLine(Data.Mail_Fax + txtFax.Text.Trim());
                sb.AppendLine(Data.Mail_Email_Address + txtEmail.Text.Trim());
                sb.AppendLine("Machine ID: " + txtMachineId.Text.Trim());
                sb.AppendLine("Seaial:" + txtSerial.Text.Trim());
                sb.AppendLine(Data.Mail_Soft_Type + ActivationHandler.ActivationManager.Instance.Soft_Type);
                sb.AppendLine(Data.Mail_Version + ActivationHandler.ActivationManager.Instance.Version_Number);
                //Clear prev. copy.
                System.Windows.Clipboard.Clear();
                System.Windows.Clipboard.SetData(DataFormats.Text, sb.ToString());
            }
            catch
            {
            }
        }
        #endregion <<< Copy Information : 29-03-2012 <<<

        /// <summary>
        /// With UseShellExecute set, the operating system opens the mailto URI with its registered
        /// handler. Dispose frees only this Process object; the launched mail client keeps running.
        /// </summary>
        private void ExecuteMail(string FileName)
        {
            System.Diagnostics.Process process = new System.Diagnostics.Process();
            process.StartInfo.FileName = FileName;
            process.StartInfo.UseShellExecute = true;
            process.StartInfo.RedirectStandardOutput = false;
            process.Start();
            process.Dispose();
        }
    }
}
