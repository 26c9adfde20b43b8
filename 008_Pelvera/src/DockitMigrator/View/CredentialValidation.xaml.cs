using System;


using System.Windows;

using System.Windows.Controls;







namespace DockitMigrator.View

{
    /// <summary>

    /// Interaction logic for CredentialValidation.xaml

    /// </summary>

    public partial class CredentialValidation : Window

    {
        #region Variables



        private static string _filePath;

        private static string _zipPath;

        #endregion



        public CredentialValidation()

        {

            InitializeComponent();

        }



        private void ClickNo(object sender, RoutedEventArgs e)

        {

            this.Close();

        }



        /// <summary>
        /// Zips the log folder and opens a mail window addressed to support with the zip attached.
        /// The zip is deleted once the mail popup call returns.
        /// </summary>
        private void ClickYes(object sender, RoutedEventArgs e)

        {

            try

            {

                DockitMigrator.View.DMSHome.ContactUsPage.SendMail oldmail = new DockitMigrator.View.DMSHome.ContactUsPage.SendMail();

                _filePath = Pelvera.DocKIT.Core.Product.LogFolderPath;

                try

                {

                    // The zip is written to the temp folder, outside the folder it is built from.
                    _zipPath = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "DocKIT.zip");

                    if (System.IO.File.Exists(_zipPath))
                        System.IO.File.Delete(_zipPath);

                    // A failure here is not rethrown. The path is then cleared, so the existence
                    // check below offers no mail with a partial or earlier zip.
                    System.IO.Compression.ZipFile.CreateFromDirectory(_filePath, _zipPath);

                }

                catch (Exception)

                { _zipPath = null; }

                if (System.IO.File.Exists(_zipPath))

                {

                    oldmail.AddRecipientTo("support@docs-help.example");

                    oldmail.AddAttachment(_zipPath);

                    oldmail.SendMailPopup("View Log and Feedback", "Hi,\r\n\r\nPlease review and respond to the attached logs from our application. We will do our best to help you out.\r\n\r\nThank you,\r\nSupport Team");

                    System.IO.File.Delete(_zipPath);

                }

                // The path is cleared so the static field carries nothing into the next click.
                _zipPath = null;

            }

            catch (Exception ex)

            {

                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitMigrator.Modal.Constantss.Action_Report, DockitMigrator.Modal.Constantss.Action_SendErrorTo_Pelvera_Titile, new string[] { ex.Message });

            }



        }  

    }

}
