/*
 * Shows a support contact form: it fills in product, operating system and license details, lets
 * the user pick attachment files, checks the entered fields, and opens a pre-filled support email
 * through the Windows Simple MAPI mail client. Lost-focus and drop-down handlers write messages
 * into error labels, and checkInputs reads those labels back, so the page's validity depends on
 * which fields the user has already left. The Send button builds the message body from the page's
 * text boxes. The nested SendMail class collects recipients and attachment paths, marshals them
 * into unmanaged MapiRecipDesc and MapiFileDesc arrays, calls MAPISendMail, and then frees that
 * memory and clears its lists.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Mail;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Runtime.InteropServices;
using System.IO;
using System.Xml.Linq;
using Microsoft.VisualBasic.Devices;
using Pelvera.DocKIT.Core;
using System.Windows.Forms;
using MessageBox = System.Windows.Forms.MessageBox;

namespace DockitMigrator.View.DMSHome
{
    /// <summary>
    /// Interaction logic for ContactUsPage.xaml
    /// </summary>
    public partial class ContactUsPage : System.Windows.Controls.Page
    {

        #region "Constructor"

        /// <summary>
        /// InitializeComponent builds the controls declared in the XAML, so every handler below
        /// needs it to have run first.
        /// </summary>
        public ContactUsPage()
        {
            InitializeComponent();
        }

        #endregion

        #region "Event Handler"

        /// <summary>
        /// Fills the read-only details from the running system and license provider each time the
        /// page loads, before the user types anything.
        /// </summary>
        private void ContactUsPage_Loaded(object sender, RoutedEventArgs e)
        {

            // Environment.OSVersion.ServicePack is a text such as "Service Pack 1", or an empty
            // string when none is installed; the value shown in the architecture field comes from
            // here.
            var servicepack = Environment.OSVersion.ServicePack;

            var osInfo = new ComputerInfo();

            var value1 = osInfo.OSFullName;
            // Product is read through static members here, so no instance is created.
            e_productName.Text = Product.FullName;
            e_version.Text = Product.Version;
            e_os.Text = value1.ToString();
            // An empty service pack string leaves e_architecture empty, and checkInputs then
            // treats the form as incomplete until the user types a value.
            e_architecture.Text = servicepack.ToString();

            // A new LicenseProvider supplies both the license key and the licensed user name shown
            // below.
            Pelvera.DocKIT.Core.LicenseProvider cDetail = new Pelvera.DocKIT.Core.LicenseProvider();

            e_licenseKey.Text = cDetail.LicenseKey();
            e_licenseType.Text = Product.LicenseType;
            e_userName.Text = cDetail.UpdateLicenseUser();
        }

       

        public bool Multiselect
        { get; set; }

        /// <summary>
        /// Replaces any earlier attachment list with the files picked in a multi-select dialog,
        /// stored as one semicolon-joined string.
        /// </summary>
        private void txt_Browse_Click(object sender, RoutedEventArgs e)
        {
            txt_Copy.Text = string.Empty;
            OpenFileDialog dlg = new OpenFileDialog();
            dlg.Multiselect = true;
            dlg.ShowDialog();

            // The loop appends a trailing ';' to each path, so picking C:\a.txt and C:\b.txt gives
            // "C:\a.txt;C:\b.txt;".
            string files = string.Empty;
            if (txt_Copy.Text.Length == 0)
            {
                if (dlg.FileNames != null)
                {
                    // When the dialog is cancelled, FileNames is an empty array, so files stays
                    // empty and txt_Copy remains cleared.
                    foreach (string file in dlg.FileNames)
                    {
                        try
                        {
                            FileInfo fileInfo = new FileInfo(file);
                            files = files + fileInfo.FullName + ";";
                        }
                        catch (Exception ex)
                        {
                            MessageBox.Show("File can not be opened." + ex.Message);
                        }
                    }
                }

                // txt_Copy is only set when at least one path was collected, so a dialog where
                // every file failed leaves no attachments.
                if (!string.IsNullOrEmpty(files))
                {
                    txt_Copy.Text = files;
                }
            }
        }


        /// <summary>
        /// Returns false whenever the txt_emailAddress text contains a '.', '\' or '/' character,
        /// and true otherwise, including for empty text.
        /// </summary>
        private bool openEmailCheck()
        {
            // Both character classes contain '.', so either pattern alone rejects any text with a
            // dot.
            string pattern = @"[\.\\]";
            string pattern1 = @"[/.]";

            if (Regex.IsMatch(txt_emailAddress.Text, pattern) || Regex.IsMatch(txt_emailAddress.Text, pattern1))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Applies the same '.', '\' and '/' test as openEmailCheck, but to txt_User.
        /// </summary>
        private bool openCompanyCheck()
        {
            string pattern = @"[\.\\]";
            string pattern1 = @"[/.]";

            if (Regex.IsMatch(txt_User.Text, pattern) || Regex.IsMatch(txt_User.Text, pattern1))
            {
                return false;
            }
            return true;
        }


        /// <summary>
        /// Inverted result: returns false when e_emailAddress matches the address pattern and true
        /// when it does not, so callers read false as a valid address.
        /// </summary>
        private bool regexEmail()
        {
            if (Regex.IsMatch(e_emailAddress.Text.TrimEnd(), "^[a-z][a-z|0-9|]*([_][a-z|0-9]+)*([.][a-z|0-9]+([_][a-z|0-9]+)*)?@[a-z][a-z|0-9|-]*\\.([a-z][a-z|0-9|-]*(\\.[a-z][a-z|0-9|-]*)?)$", RegexOptions.IgnoreCase))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Decides whether the form can be sent by reading field lengths and the error labels set
        /// by the lost-focus handlers, and shows or hides the mandatory-fields notice as a side
        /// effect. Any exception gives false.
        /// </summary>
        private bool checkInputs()
        {
            try
            {
                // First gate: if any listed field is empty and any of these error labels is also
                // empty, the form is rejected. A field the user never left therefore still blocks
                // sending.
                if (cmb_inquiry.SelectedIndex == 0 || txt_emailAddress.Text.Length == 0
                    || txt_User.Text.Length == 0 || e_userName.Text.Length == 0 || e_licenseKey.Text.Length == 0
                    || e_licenseType.Text.Length == 0 || e_architecture.Text.Length == 0)
                {
                    if (inquiryErrorMessage.Text == "" || ErrorMessage.Text == "" || emailErrorMessage.Text == "" ||
                        email_Error.Text == "" || nameErrorMessage.Text == "" || licenseKey_Error.Text == "" || elicense_Error.Text == ""
                        || archi_Error.Text == "")
                    {
                        mandatoryFields.Visibility = Visibility.Visible;
                        return false;
                    }
                }

                // Second gate catches the fully empty form, including e_emailAddress, which the
                // first gate does not test.
                if (cmb_inquiry.SelectedIndex == 0 && txt_emailAddress.Text.Length == 0 && txt_User.Text.Length == 0
                     && e_emailAddress.Text.Length == 0 && e_userName.Text.Length == 0 && e_licenseType.Text.Length == 0 && e_licenseKey.Text.Length == 0
                     && e_architecture.Text.Length == 0)
                {
                    mandatoryFields.Visibility = Visibility.Visible;
                    return false;
                }

                // Third gate: any non-empty error label, set by one of the lost-focus handlers,
                // blocks sending even if the fields have since been filled.
                if (inquiryErrorMessage.Text != "" || ErrorMessage.Text != "" || emailErrorMessage.Text != ""
                    || email_Error.Text != "" || nameErrorMessage.Text != "" || elicense_Error.Text != ""
                    || productnameError.Text != "" || versionError.Text != "" || eos_Error.Text != ""
                    || archi_Error.Text != "" || licenseKey_Error.Text != "")
                {
                    mandatoryFields.Visibility = Visibility.Visible;
                    return false;
                }

                // Only this branch returns true: every field, including product name, version and
                // OS, must be non-empty, and the gates above must have passed.
                if (cmb_inquiry.SelectedIndex != 0 && txt_emailAddress.Text.Length != 0 && txt_User.Text.Length != 0 &&
                     e_emailAddress.Text.Length != 0 && e_userName.Text.Length != 0 && e_licenseType.Text.Length != 0 && e_productName.Text.Length != 0
                        && e_version.Text.Length != 0 && e_os.Text.Length != 0 && e_architecture.Text.Length != 0 && e_licenseKey.Text.Length != 0)
                    {
                        mandatoryFields.Visibility = Visibility.Collapsed;
                        mandatoryFields.Text = "";
                        return true;
                    }
               
                
            }
            catch (Exception)
            {
                // Any exception during the checks counts as invalid input rather than reaching the
                // caller.
                return false;
            }

            return false;

        }


        /// <summary>
        /// Builds a small XML request whose LicenseInfo holds two ProductName elements: the fixed
        /// "DocKIT Deploy" and then the txt_emailAddress text. On failure it logs and returns an
        /// empty string.
        /// </summary>
        public string DownloadRequestBody()
        {
            string returnXml = string.Empty;
            try
            {
                // XDocument.ToString produces indented XML with no declaration line.
                XDocument xDoc = new XDocument(new XElement("DownloadDockitRequest",
                                                new XElement("LicenseInfo",
                                                new XElement("ProductName", "DocKIT Deploy"),
                                                new XElement("ProductName", txt_emailAddress.Text))));
                returnXml = xDoc.ToString();
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Create ContactUs Message ", "DownloadRequestBody", ex.Message);
            }

            return returnXml;
        }

        /// <summary>
        /// Opens the support email only when all four checks agree; if any fails, nothing is shown
        /// here beyond what checkInputs made visible.
        /// </summary>
        private void Button_Click(object sender, RoutedEventArgs e)
        {

            // Note the negation: regexEmail returns false for a matching address, so !regexEmail()
            // means the e_emailAddress pattern matched.
            if (checkInputs() && !regexEmail() && openEmailCheck() && openCompanyCheck())
            {

                try
                {

                    // Joins three inputs with "::", for example "Licensing::Acme::Jo", which
                    // becomes the Inquiry line of the body.
                    string strInquiryType = cmb_inquiry.Text + "::" + txt_emailAddress.Text + "::" + txt_User.Text;

                    List<string> str = new List<string>();

                    SendMail sendMail = new SendMail();
                    // With no attachment text, the mail goes to the single support recipient with
                    // no files; otherwise the paths are split and attached first.
                    if (string.IsNullOrWhiteSpace(txt_Copy.Text.ToString()))
                    {
                        sendMail.AddRecipientTo("support@helpdesk.example");
                        sendMail.SendMailPopup("Support Inquiry", "Name: " + e_userName.Text + "\n" + "Email Address: " + e_emailAddress.Text + "\n" + "Inquiry: " + strInquiryType.ToString() + "\n" + "License Type: " + e_licenseType.Text + "\n" + "Product Name: " + e_productName.Text + "\n"
                                            + "Version: " + e_version.Text + "\n" + "Operating System: " + e_os.Text + "\n" + "Architecture: " + e_architecture.Text + "\n" + "License: " + e_licenseKey.Text ?? "");
                    }
                    else
                    {
                        string strCopy = txt_Copy.Text.ToString();
                        // RemoveEmptyEntries already drops the empty piece after the trailing ';',
                        // so "C:\a.txt;C:\b.txt;" gives two entries.
                        string[] mailerArray = strCopy.Split(new[] { ";" }, StringSplitOptions.RemoveEmptyEntries);
                        // A final entry made only of spaces, such as from "C:\a.txt; ", is dropped
                        // here; trimming below handles spaces around real paths.
                        if (string.IsNullOrWhiteSpace(mailerArray[mailerArray.Length - 1]))
                        {
                            mailerArray = mailerArray.Take(mailerArray.Count() - 1).ToArray();
                        }

                        foreach (string mailer in mailerArray)
                        {
                            str.Add(mailer.Trim());
                        }
                        // SendMail attaches none of these files when there are more than 20; see
                        // GetAttachments.
                        sendMail.AddAttachments(str);

                        sendMail.AddRecipientTo("support@helpdesk.example");

                        sendMail.SendMailPopup("Support Inquiry", "Name: " + e_userName.Text + "\n" + "Email Address: " + e_emailAddress.Text + "\n" + "Inquiry: " + strInquiryType.ToString() + "\n" + "License Type: " + e_licenseType.Text + "\n" + "Product Name: " + e_productName.Text + "\n"
                                           + "Version: " + e_version.Text + "\n" + "Operating System: " + e_os.Text + "\n" + "Architecture: " + e_architecture.Text + "\n" + "License: " + e_licenseKey.Text ?? "");

                    }
                }
                catch (Exception ex)
                {
                    // Shows the full exception text, stack trace included, in a message box.
                    MessageBox.Show(ex.ToString());
                }
            }
        }


        /// <summary>
        /// Replaces the #Inquiry#, #Email# and #user# tokens with fixed labels. #LicenseType# is
        /// replaced by the same text, so that token stays in the result.
        /// </summary>
        public string BodyHeader(string body)
        {

            string _body = "Inquiry";
            string _emailAddress = "Email";
            string _licenseType = "#LicenseType#";
            string _laserName = "User";



            body = body.Replace("#Inquiry#", _body);
            body = body.Replace("#Email#", _emailAddress);
            body = body.Replace("#LicenseType#", _licenseType);
            body = body.Replace("#user#", _laserName);




            return body.ToString();

        }

        /// <summary>
        /// Adds reply-to addresses to message: with ';' in the input, the first address is added
        /// without a display name and each later one with _name. Returns the same message, or null
        /// after logging if an address cannot be parsed.
        /// </summary>
        MailMessage AddReplyTo(MailMessage message, string _emailAddress, string _name)
            {
                try
                {
                    if (_emailAddress.Contains(';'))
                    {
                        bool first = true;
                        // Split keeps empty pieces, so a trailing ';' yields an empty address;
                        // MailAddress throws on it and the method returns null.
                        foreach (string mailer in _emailAddress.Split(';'))
                        {
                            if (first)
                            {
                                message.ReplyToList.Add(new MailAddress(mailer));
                                first = false;
                            }
                            else
                            {
                                message.ReplyToList.Add(new MailAddress(mailer, _name));
                            }
                        }
                    }
                    else
                    {
                        message.ReplyToList.Add(new MailAddress(_emailAddress, _name));
                    }

                    return message;
                }
                catch (Exception ex)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Create ContactUs Message ", "_message", ex.Message);
                }
                return null;
            }

     



        /// <summary>
        /// Sets the inquiry error label when the drop-down closes on index 0, the placeholder
        /// choice that checkInputs rejects.
        /// </summary>
        private void productNameDropDownClosed(object sender, EventArgs e)
        {
            if (cmb_inquiry.SelectedIndex == 0)
            {

                inquiryErrorMessage.Text = "Must be selected ";
            }
            else
            {
                inquiryErrorMessage.Text = "";
            }
        }



      


        /// <summary>
        /// Sets ErrorMessage for txt_emailAddress; the 'valid email' message appears whenever the
        /// text contains '.', '\' or '/'.
        /// </summary>
        private void supportTXT_LostFocus(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrWhiteSpace(txt_emailAddress.Text))
            {
                ErrorMessage.Text = "Must be supplied";
            }
            else if (!openEmailCheck())
            {
                ErrorMessage.Text = "Please enter a valid email id";
            }
            else
            {
                ErrorMessage.Text = "";
            }
        }

        /// <summary>
        /// Writes its result into emailErrorMessage, the label checkInputs reads for txt_User.
        /// </summary>
        private void outgoingTXT_LostFocus(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrWhiteSpace(txt_User.Text))
            {
                emailErrorMessage.Text = "Must be supplied";
            }
            else if (!openCompanyCheck())
            {
                emailErrorMessage.Text = "Please enter a valid email id";
            }
            else
            {
                emailErrorMessage.Text = "";
            }

        }

        /// <summary>
        /// This is the only handler that uses the address pattern; regexEmail returning true means
        /// no match.
        /// </summary>
        private void senderTXT_LostFocus(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrWhiteSpace(e_emailAddress.Text))
            {
                email_Error.Text = "Must be supplied";
            }
            else if (regexEmail())
            {
                email_Error.Text = "Please enter a valid email id";
            }
            else
            {
                email_Error.Text = "";
            }

        }

        /// <summary>
        /// The remaining handlers only test for blank or whitespace text and set the matching label
        /// that checkInputs reads.
        /// </summary>
        private void archiverTXT_LostFocus(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrWhiteSpace(e_userName.Text))
            {
                nameErrorMessage.Text = "Must be supplied";
            }
            else
            {
                nameErrorMessage.Text = "";
            }
        }

        private void archivepathTXT_LostFocus(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrWhiteSpace(e_licenseType.Text))
            {
                elicense_Error.Text = "Must be supplied";
            }
            else
            {
                elicense_Error.Text = "";
            }
        }

        private void inputpathTXT_LostFocus(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrWhiteSpace(e_os.Text))
            {
                eos_Error.Text = "Must be supplied";
            }
            else
            {
                eos_Error.Text = "";
            }
        }

        private void outputTXT_LostFocus(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrWhiteSpace(e_architecture.Text))
            {
                archi_Error.Text = "Must be supplied";
            }
            else
            {
                archi_Error.Text = "";
            }
        }

        private void nodataTXT_LostFocus(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrWhiteSpace(e_version.Text))
            {
                versionError.Text = "Must be supplied";
            }
            else
            {
                versionError.Text = "";
            }
        }

        private void customertxt_LostFocus(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrWhiteSpace(e_productName.Text))
            {
                productnameError.Text = "Must be supplied";
            }
            else
            {
                productnameError.Text = "";
            }

        }

        private void licenseKeyTXT_LostFocus(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrWhiteSpace(e_licenseKey.Text))
            {
                licenseKey_Error.Text = "Must be supplied";
            }
            else
            {
                licenseKey_Error.Text = "";
            }
        }

        #endregion
		/// <summary>
		/// Wraps Simple MAPI sending. Recipients and attachments build up through the Add methods,
		/// and a single SendMailPopup or SendMailDirect call sends them and then clears both lists.
		/// </summary>
		internal class SendMail
        {
            /// <summary>
            /// Numeric values are passed as recipClass to MAPI: 0 originator, 1 To, 2 CC, 3 BCC.
            /// </summary>
            internal enum RecipientClass
            {
                MAPI_ORIG = 0,
                MAPI_TO,
                MAPI_CC,
                MAPI_BCC
            } // the MAPI recipient class
            /// <summary>
            /// Holds the last MAPISendMail return code only until CleanUp resets it to 0.
            /// </summary>
            private int mapiResult;
            private const int MapiLogonUi = 0x00000001;
            private const int MapiDialog = 0x00000008;
            /// <summary>
            /// Upper bound checked in GetAttachments; with more paths, the message goes without any
            /// files.
            /// </summary>
            private const int MaxAttachments = 20;
            /// <summary>
            /// The MapiMessage class is marshaled by reference, so MAPI receives a pointer to a
            /// sequential copy of its fields.
            /// </summary>
            [DllImport("MAPI32.DLL")]
            static extern int MAPISendMail(IntPtr sess, IntPtr hwnd, MapiMessage message, int flg, int rsv);
            /// <summary>
            /// Indexed by the MAPI return code, 0 to 26; GetLastError relies on this order and
            /// count.
            /// </summary>
            private readonly string[] errors = new[] { "OK [0]", "User abort [1]", "General MAPI failure [2]", "MAPI login failure [3]", "Disk full [4]", "Insufficient memory [5]", "Access denied [6]", "-unknown- [7]", "Too many sessions [8]", "Too many files were specified [9]"
                                                     , "Too many recipients were specified [10]", "A specified attachment was not found [11]", "Attachment open failure [12]", "Attachment write failure [13]", "Unknown recipient [14]", "Bad recipient type [15]", "No messages [16]", "Invalid message [17]", "Text too large [18]"
                                                     , "Invalid session [19]", "Type not supported [20]", "A recipient was specified ambiguously [21]", "Message in use [22]", "Network failure [23]", "Invalid edit fields [24]", "Invalid recipients [25]", "Not supported [26]"};
            private List<MapiRecipDesc> emailRecipients = new List<MapiRecipDesc>();
            private List<string> emailAttachments = new List<string>();

            public bool AddRecipientTo(string email)
            {
                return AddRecipient(email, RecipientClass.MAPI_TO); //Add a TO recipient
            }
            public bool AddRecipientCC(string email)
            {
                return AddRecipient(email, RecipientClass.MAPI_CC); //Add a CC recipient
            }
            public bool AddRecipientBCC(string email)
            {
                return AddRecipient(email, RecipientClass.MAPI_BCC); //Add a BCC recipient
            }
            /// <summary>
            /// Appends to, rather than replaces, any paths already added.
            /// </summary>
            public void AddAttachments(List<string> attachments)
            {
                
                emailAttachments.AddRange(attachments);
            }
            public void AddAttachment(string strAttachmentFileName)
            {
                emailAttachments.Add(strAttachmentFileName); //Add an attachment
            }
            /// <summary>
            /// MapiLogonUi | MapiDialog (0x9) lets MAPI prompt for a logon and opens the compose
            /// window so the user can edit before sending.
            /// </summary>
            public int SendMailPopup(string strSubject, string strBody)
            {
                return SendMapiMail(strSubject, strBody, MapiLogonUi | MapiDialog); //Show mail client
            }
            /// <summary>
            /// Without MapiDialog, MAPI sends without showing the compose window, prompting only if
            /// a logon is needed.
            /// </summary>
            public int SendMailDirect(string strSubject, string strBody)
            {
                return SendMapiMail(strSubject, strBody, MapiLogonUi); //Send directly
            }
            /// <summary>
            /// Builds the message, sends it, reports codes above 1 (1 is a user abort), then frees
            /// unmanaged memory and empties the lists, whatever the result.
            /// </summary>
            private int SendMapiMail(string strSubject, string strBody, int how)
            {
                MapiMessage msg = new MapiMessage();
                msg.subject = strSubject;
                msg.noteText = strBody;
                // The out arguments write the counts straight into the message fields, so pointer
                // and count always agree.
                msg.recips = GetRecipients(out msg.recipCount);
                msg.files = GetAttachments(out msg.fileCount);

                // Zero session and window handles let MAPI use its own session and a
                // desktop-parented dialog.
                mapiResult = MAPISendMail(new IntPtr(0), new IntPtr(0), msg, how, 0);
                // GetLastError must run before CleanUp, because CleanUp resets mapiResult to 0.
                if(mapiResult > 1)
                    MessageBox.Show(GetLastError(), "Can not send mail (MAPISendMail failed)");

                // Runs after every send, so each SendMail instance starts empty for the next
                // message.
                CleanUp(ref msg);

                return mapiResult;
            }
            /// <summary>
            /// Stores the address only in name; address and entryID stay unset. Always returns
            /// true.
            /// </summary>
            private bool AddRecipient(string email, RecipientClass recipientType)
            {
                MapiRecipDesc recipient = new MapiRecipDesc();

                recipient.recipClass = (int)recipientType;
                recipient.name = email;

                emailRecipients.Add(recipient);

                return true;
            }
            /// <summary>
            /// Copies recipients into one unmanaged block, one MapiRecipDesc after another; with
            /// none, returns IntPtr.Zero and a count of 0.
            /// </summary>
            private IntPtr GetRecipients(out int recipCount)
            {
                recipCount = 0;
                if (emailRecipients.Count == 0)
                    return IntPtr.Zero;

                int recipientSize = Marshal.SizeOf(typeof(MapiRecipDesc));
                // Two recipients take 2 * SizeOf(MapiRecipDesc) bytes; CleanUp frees this block.
                IntPtr intPtr = Marshal.AllocHGlobal(emailRecipients.Count * recipientSize);

                long ptr = intPtr.ToInt64();
                foreach (MapiRecipDesc mapiDesc in emailRecipients)
                {
                    // StructureToPtr allocates unmanaged copies of the string fields, which
                    // DestroyStructure in CleanUp releases.
                    Marshal.StructureToPtr(mapiDesc, (IntPtr)ptr, false);
                    ptr += recipientSize;
                }

                recipCount = emailRecipients.Count;

                return intPtr;
            }
            /// <summary>
            /// Lays out one MapiFileDesc per path in a single block, or returns IntPtr.Zero with
            /// count 0 for none or more than MaxAttachments.
            /// </summary>
            private IntPtr GetAttachments(out int fileCount)
            {
                fileCount = 0;
                if (emailAttachments == null)
                    return IntPtr.Zero;
                // With 21 paths, this returns zero and the mail is sent with no attachments rather
                // than failing.
                if ((emailAttachments.Count <= 0) || (emailAttachments.Count > MaxAttachments))
                    return IntPtr.Zero;

                int fileDescSize = Marshal.SizeOf(typeof(MapiFileDesc));

                IntPtr intPtr = Marshal.AllocHGlobal(emailAttachments.Count * fileDescSize);

                MapiFileDesc fileDesc = new MapiFileDesc();
                // A position of -1 lets MAPI choose where each attachment appears in the body.
                fileDesc.position = -1;
                long ptr = intPtr.ToInt64();
                foreach (string strAttachment in emailAttachments)
                {
                    // name is only the file name shown to the recipient, while path keeps the full
                    // location MAPI opens, for example "b.txt" and "C:\docs\b.txt".
                    fileDesc.name = Path.GetFileName(strAttachment);
                    fileDesc.path = strAttachment;

                    Marshal.StructureToPtr(fileDesc, (IntPtr)ptr, false);
                    ptr += fileDescSize;
                }

                fileCount = emailAttachments.Count;

                return intPtr;
            }
            /// <summary>
            /// Releases everything GetRecipients and GetAttachments allocated, first the marshaled
            /// strings in each element and then the blocks, and resets the instance for reuse.
            /// </summary>
            private void CleanUp(ref MapiMessage msg)
            {
                int size = Marshal.SizeOf(typeof(MapiRecipDesc));
                long ptr = 0;

                if (msg.recips != IntPtr.Zero)
                {
                    ptr = msg.recips.ToInt64();
                    for (int i = 0; i < msg.recipCount; i++)
                    {
                        // Each element is destroyed at its own offset, in the same stride used
                        // when it was written.
                        Marshal.DestroyStructure((IntPtr)ptr, typeof(MapiRecipDesc));
                        ptr += size;
                    }

                    Marshal.FreeHGlobal(msg.recips);
                }

                if (msg.files != IntPtr.Zero)
                {
                    size = Marshal.SizeOf(typeof(MapiFileDesc));

                    ptr = msg.files.ToInt64();
                    for (int i = 0; i < msg.fileCount; i++)
                    {
                        Marshal.DestroyStructure((IntPtr)ptr, typeof(MapiFileDesc));
                        ptr += size;
                    }

                    Marshal.FreeHGlobal(msg.files);
                }

                // Clearing here means recipients must be added again before the next send.
                emailRecipients.Clear();
                emailAttachments.Clear();
                mapiResult = 0;
            }
            /// <summary>
            /// Maps the stored MAPI code to its text; codes above 26 get a generic "MAPI error [n]"
            /// message.
            /// </summary>
            public string GetLastError()
            {
                if (mapiResult <= 26)
                    return errors[mapiResult];

                return "MAPI error [" + mapiResult.ToString() + "]";
            }
        }
        #region TO MAPI
        /// <summary>
        /// Field order and types must follow the Simple MAPI message structure, because
        /// MAPISendMail reads it as raw sequential memory; do not reorder or add fields.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public class MapiMessage
        {
            public int reserved;
            public string subject;
            public string noteText;
            public string messageType;
            public string dateReceived;
            public string conversationID;
            public int flags;
            public IntPtr originator;
            public int recipCount;
            public IntPtr recips;
            public int fileCount;
            public IntPtr files;
        }
        /// <summary>
        /// One attachment entry; GetAttachments fills name, path and position, and the rest stays
        /// at default values.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public class MapiFileDesc
        {
            public int reserved;
            public int flags;
            public int position;
            public string path;
            public string name;
            public IntPtr type;
        }
        /// <summary>
        /// One recipient entry; AddRecipient sets recipClass and name, and the rest stays at
        /// default values.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public class MapiRecipDesc
        {
            public int reserved;
            public int recipClass;
            public string name;
            public string address;
            public int eIDSize;
            public IntPtr entryID;
        }
        #endregion
    }
}
