/*
 * Static helpers reach the main view model through the application's main window and the MainPage
 * shown in its fnw frame. They test whether import items exist, show a validation message for a
 * limited time, and gate running a job on the license check. Each helper catches exceptions and
 * writes them to the active log writer instead of throwing, so callers get a default result: false
 * from HasFiles and true from CanProceedForRunJob. The three static fields are shared by all
 * callers but are not read or written by the methods here.
 */
#region Reference

using System;
using System.Threading.Tasks;
using System.Windows;
using DockitMigrator;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.UX.View;

#endregion

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SharePointOnlineItemsViewModel 
    {
        public static long _jobUploadFileSize = 0;

        public static string _errorMsg = string.Empty;

        public static bool _isDirty = false;

        /// <summary>
        /// To check has any files to migrate
        /// </summary>
        /// <returns></returns>
        public static bool HasFiles()
        {
            // Stays false when the main view model is null or the window lookup throws, so a
            // failed lookup reads as nothing to migrate.
            bool hasFiles = false;
            try
            {
                MainWindow mw = System.Windows.Application.Current.MainWindow as MainWindow;
                MainPage mp = mw.fnw.Content as MainPage;
                if (mp._mainViewModel != null)
                {
                    if (mp._mainViewModel.ImportItems.Count > 0)
                    {
                        hasFiles = true;
                    }
                }
            }
            catch (System.Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CultureStrings.General, CultureStrings.Error, new string[] { ex.Message });
            }
            return hasFiles;
        }

        /// <param name="errorMsg"></param>
        public static void DisplayValidationErrorMsg(string errorMsg)
        {
            try
            {
                // Null, empty or whitespace-only text is ignored, and any message already shown is
                // left in place.
                if (string.IsNullOrWhiteSpace(errorMsg))
                {
                    return;
                }
                // Runs on a worker task so the caller returns at once, while the main window and
                // view model are touched only inside dispatcher calls on the UI thread.
                Task.Run(async () =>
                  {
                      await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                      {
                          MainWindow mw = System.Windows.Application.Current.MainWindow as MainWindow;
                          MainPage mp = mw.fnw.Content as MainPage;
                          if (mp._mainViewModel != null)
                          {
                              mp._mainViewModel.ValidationErrorMsg = errorMsg;
                          }
                      }));
                      // The message stays for 8000 ms (8 seconds) before it is cleared. If a
                      // second call sets a new message 3 seconds after the first, the first call's
                      // timer clears it at 8 seconds, so it shows for about 5.
                      await Task.Delay(8000);
                      await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                      {
                          MainWindow mw = System.Windows.Application.Current.MainWindow as MainWindow;
                          MainPage mp = mw.fnw.Content as MainPage;
                          mp._mainViewModel.ValidationErrorMsg = string.Empty;
                      }));
                  });
            }
            catch (System.Exception ex)
            {
                // Only failures while starting the task reach this handler, because exceptions
                // inside the task body are not caught here.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CultureStrings.General, CultureStrings.Information, new string[] { ex.Message });
            }
        }
        /// <summary>
        /// To check the eval details to run the process.
        /// </summary>
        /// <returns></returns>
        public static bool CanProceedForRunJob()
        {
            try
            {
                MainWindow mw = System.Windows.Application.Current.MainWindow as MainWindow;
                MainPage mp = mw.fnw.Content as MainPage;
                // The license check runs on every call, before the evaluation flag is read.
                ProductLicenseManager plm = new ProductLicenseManager();
                plm.CheckLicense();
                // When execution is not allowed, the error details view shows the evaluation
                // message, and this is the only path that returns false.
                if (EvalRestrictor.CanAllowExecutive == false)
                {
                    mp._mainViewModel.DisplayErrorDetailsView(CultureStrings.EvalMessageForAllowExecutive);
                    return false;
                }
            }
            catch (System.Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CultureStrings.General, CultureStrings.FileException, new string[] { ex.Message });
            }
            // Also reached after an exception is logged, so a failed lookup or license check still
            // lets the job proceed.
            return true;
        }
    }
}
