/*
 * Checks credentials gathered by a CredentialDialog against SharePoint sites and records the
 * resulting connection and profile settings for the connection view model. ValidateTarget and
 * ValidateSource build the claims contexts held in _context and _spContext. They then copy the
 * dialog's authentication mode and trimmed profile name into the shared profile manager and save
 * non-token logins as profiles. ValidateSourceConnection and ValidateGlobalSiteConnection add
 * site-admin and site-type checks on _context, and ValidateGlobalSiteConnection runs
 * ValidateTarget first. ConnectSourceSP resets the job settings, opens the credential dialog and
 * hands its OnSuccess handler to ValidateSource.
 */
using System;
using System.Net;
using System.Threading.Tasks;
using System.Windows;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Utilities.RequestManagement;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;
using ProfileManagerBase = Pelvera.DMS.ProfileManagerBase;

namespace Pelvera.DocKIT.UX.ViewModel
{
	public partial class SPConnectionViewModel : ViewModelBase
	{
		/// <summary>
		/// Returns false with TargetErrorMsg set when the dialog result is false or anything
		/// throws, since the outer catch turns every exception into the invalid-credentials
		/// message. _context is replaced only when the dialog supplies cookies, so otherwise the
		/// checks below read the context the view model already holds.
		/// </summary>
		private async Task<bool> ValidateTarget(CredentialDialog credentialDialog)
		{
			try
			{
				string userName = string.Empty;
				string password = string.Empty;
				ICredentials credentials = null;
				CookieContainer cookies = null;
				if (!credentialDialog.Result)
				{
					TargetErrorMsg = $"{SPSiteConnectionUrl} : " + StringResources.InvalidCredentials;
					return false;
				}
				credentials = credentialDialog.Credentials;
				cookies = credentialDialog.Cookies;
				userName = credentialDialog._userName;
				password = credentialDialog.password;
				if (cookies != null)
				{
					_context = await SPOnlineClaimsContext.CreateContextAsync(SPSiteConnectionUrl, cookies);
					try
					{
						// The mode is applied here so that a Windows login can copy the dialog's
						// credentials onto the new context; it is set again below on every path.
						_mainViewModel._settings.profileManager.TargetAuthenticationMode = (SPAuthenticationMode)credentialDialog.SPAuth;
						if (_mainViewModel._settings.profileManager.TargetAuthenticationMode == SPAuthenticationMode.Windows)
						{
							_context._authenticationMode = SPAuthenticationMode.Windows;
							_context._credentials = credentials;
						}
					}
					catch (Exception)
					{
					}
				}
				// A MigrationWithMetadataCollator job needs a SharePoint Online target, so any
				// other version family stops here, before any profile is saved, and the status bar
				// is cleared.
				if (_settings.MigrationJobType == JobType.MigrationWithMetadataCollator && _context.Version != SPVersionFamily.SharePointOnline)
				{
					TargetErrorMsg = "The target site must be a SharePoint Online site for this job.";
					_mainViewModel.StatusText = string.Empty;
					_mainViewModel.StatusBarVisiblity = Visibility.Collapsed;
					return false;
				}
				_mainViewModel._settings.profileManager.TargetAuthenticationMode = (SPAuthenticationMode)credentialDialog.SPAuth;
				_mainViewModel._settings.profileManager.TargetProfileName = credentialDialog.ProfileText;
				// The stored name is trimmed, so a profile text of " Dev " becomes "Dev".
				_mainViewModel._settings.profileManager.TargetProfileName = _mainViewModel._settings.profileManager.TargetProfileName.Trim();
				// ForAccessToken logins store no user profile and clear the profile name. Every
				// other mode records the user name and registers the user name and password with
				// ProfileManagerBase.
				if (_mainViewModel._settings.profileManager.TargetAuthenticationMode != SPAuthenticationMode.ForAccessToken)
				{
					_targetUserName = userName;
					ProfileManagerBase.AddProfile(userName, password);
					try
					{
						// UpdateProfile runs only when a password was actually typed. Blank text,
						// the text "SavedPassword" or a PasswordTag of "SavedPasswordTag" leave
						// the stored profile unchanged. A failure here is logged and does not fail
						// validation.
						if (!string.IsNullOrWhiteSpace(credentialDialog.PasswordText) && !string.Equals(credentialDialog.PasswordText, "SavedPassword", StringComparison.InvariantCultureIgnoreCase) && !string.Equals(credentialDialog.PasswordTag.ToString(), "SavedPasswordTag", StringComparison.InvariantCultureIgnoreCase))
						{
							ProfileManagerBase.UpdateProfile(userName, password);
						}
					}
					catch (Exception ex)
					{
						LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPConnectionViewModel", "Error occured while updating target profile", new string[2] { "Profile", ex.Message });
					}
				}
				else
				{
					_mainViewModel._settings.profileManager.TargetProfileName = "";
				}
				return true;
			}
			catch (Exception ex)
			{
				LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPConnectionViewModel", "Error occured while validating credentials", new string[1] { ex.Message });
				TargetErrorMsg = $"{SPSiteConnectionUrl} : " + StringResources.InvalidCredentials;
				return false;
			}
		}
		/// <summary>
		/// Source counterpart of ValidateTarget, working on _spContext and SourceErrorMsg. Unlike
		/// the target path, it always creates a new context: from cookies when present, otherwise
		/// from the dialog's ICredentials. It has no job-type check and no Windows-auth step.
		/// </summary>
		private async Task<bool> ValidateSource(CredentialDialog credentialDialog)
		{
			try
			{
				string userName = string.Empty;
				string password = string.Empty;
				ICredentials credentials = null;
				CookieContainer cookies = null;
				if (!credentialDialog.Result)
				{
					SourceErrorMsg = $"{SPOSiteConnectionUrl} : " + StringResources.InvalidCredentials;
					return false;
				}
				credentials = credentialDialog.Credentials;
				cookies = credentialDialog.Cookies;
				userName = credentialDialog._userName;
				password = credentialDialog.password;
				if (cookies != null)
				{
					_spContext = await SPClaimsContext.CreateContextAsync(SPOSiteConnectionUrl, cookies);
				}
				else
				{
					_spContext = await SPClaimsContext.CreateContextAsync(SPOSiteConnectionUrl, credentials);
				}
				_mainViewModel._settings.profileManager.SourceAuthenticationMode = (SPAuthenticationMode)credentialDialog.SPAuth;
				_mainViewModel._settings.profileManager.SourceProfileName = credentialDialog.ProfileText;
				_mainViewModel._settings.profileManager.SourceProfileName = _mainViewModel._settings.profileManager.SourceProfileName.Trim();
				// Same profile rule as the target: ForAccessToken clears SourceProfileName, and
				// the other modes store the login.
				if (_mainViewModel._settings.profileManager.SourceAuthenticationMode != SPAuthenticationMode.ForAccessToken)
				{
					_sourceUserName = userName;
					ProfileManagerBase.AddProfile(userName, password);
					try
					{
						if (!string.IsNullOrWhiteSpace(credentialDialog.PasswordText) && !string.Equals(credentialDialog.PasswordText.ToString(), "SavedPassword", StringComparison.InvariantCultureIgnoreCase) && !string.Equals(credentialDialog.PasswordTag.ToString(), "SavedPasswordTag", StringComparison.InvariantCultureIgnoreCase))
						{
							ProfileManagerBase.UpdateProfile(userName, password);
						}
					}
					catch (Exception ex)
					{
						LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPConnectionViewModel", "Error occured while updating source profile", new string[2] { "Profile", ex.Message });
					}
				}
				else
				{
					_mainViewModel._settings.profileManager.SourceProfileName = "";
				}
				return true;
			}
			catch (Exception ex)
			{
				LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPConnectionViewModel", "Error occured while validating credentials", new string[1] { ex.Message });
				SourceErrorMsg = $"{SPOSiteConnectionUrl} : " + StringResources.InvalidCredentials;
				return false;
			}
		}
		/// <summary>
		/// Succeeds only when VerifyOnlineCredentialsInternalAsync returns true and the user is a
		/// site collection admin on _context. On success the site is added to the recent list under
		/// MigrationWithMetadataCollator. Exceptions are logged and yield false without a message
		/// to the user.
		/// </summary>
		private async Task<bool> ValidateSourceConnection()
		{
			try
			{
				if (!(await VerifyOnlineCredentialsInternalAsync()))
				{
					return false;
				}
				if (_context.IsSiteAdmin)
				{
					LogService.ActiveLogWriter.WriteLine(Guid.Empty, "DisplayValidationErrorMsg", "Source site collection admin validated", new string[2] { "Source", _context.Web.Url });
					await _mainViewModel.AddRecentSite(JobType.MigrationWithMetadataCollator, _context.Web.Url, _context.Web.Title);
					return true;
				}
				SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(StringResources.NOTSITECOLLECTIONADMIN);
				_mainViewModel.StatusText = string.Empty;
				_mainViewModel.StatusBarVisiblity = Visibility.Collapsed;
				return false;
			}
			catch (Exception ex)
			{
				LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ValidateGlobalSiteConnection", "Error while Validate Source SPO Connection.", new string[1] { ex.Message });
			}
			return false;
		}
		/// <summary>
		/// Runs ValidateTarget first, then classifies the web template of _context into a user type
		/// stored on the main view model. Only a PERSONAL site goes on to the admin check.
		/// </summary>
		private async Task<bool> ValidateGlobalSiteConnection(CredentialDialog credentialdialog)
		{
			try
			{
				if (!(await ValidateTarget(credentialdialog)))
				{
					return false;
				}
				// Example: the template "SPSPERS#10" gives PERSONAL and continues, while
				// "RedirectSite#0" gives TENANTADMIN and is still rejected below, as is any other
				// template through OTHER.
				string webTemplate = _context.Web.WebTemplate;
				if (string.Equals(webTemplate, "RedirectSite#0"))
				{
					_mainViewModel.UserType = MainViewModel.SiteUserType.TENANTADMIN;
				}
				else if (string.Equals(webTemplate, "SPSPERS#10"))
				{
					_mainViewModel.UserType = MainViewModel.SiteUserType.PERSONAL;
				}
				else
				{
					_mainViewModel.UserType = MainViewModel.SiteUserType.OTHER;
				}
				if (_mainViewModel.UserType != MainViewModel.SiteUserType.PERSONAL)
				{
					SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(string.Format(StringResources.SecondSitePersonalSite));
					_mainViewModel.StatusText = string.Empty;
					_mainViewModel.StatusBarVisiblity = Visibility.Collapsed;
					return false;
				}
				// A personal site also needs the current user to be its admin. On success it is
				// recorded as a recent TenantMigrationWithMetadataCollator site.
				if (_context.IsSiteAdmin)
				{
					LogService.ActiveLogWriter.WriteLine(Guid.Empty, "DisplayValidationErrorMsg", "Source personal site admin validated", new string[2] { "Source", _context.Web.Url });
					await _mainViewModel.AddRecentSite(JobType.TenantMigrationWithMetadataCollator, _context.Web.Url, _context.Web.Title);
					return true;
				}
				SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(StringResources.NOTSITECOLLECTIONADMIN);
				_mainViewModel.StatusText = string.Empty;
				_mainViewModel.StatusBarVisiblity = Visibility.Collapsed;
				return false;
			}
			catch (Exception ex)
			{
				LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "ValidateGlobalSiteConnection", "Error while Validate Source SPO Connection.", new string[1] { ex.Message });
			}
			return false;
		}
		/// <summary>
		/// Sets up a MigrationWithAddOnly job for the current user, hides the connection details
		/// and marks both connections as disconnected before asking for source credentials.
		/// </summary>
		private async Task<bool> ConnectSourceSP()
		{
			try
			{
				_settings.MigrationJobType = JobType.MigrationWithAddOnly;
				_settings.MigrationJobUserType = Pelvera.DocKIT.Core.Settings.JobUserType.CurrentUser;
				_mainViewModel.ConnectionDetailsViewModel.connectionDetailsVisble = Visibility.Collapsed;
				_mainViewModel.IsSPConnected = false;
				_mainViewModel.IsSPOConnected = false;
				await _mainViewModel.SaveRenamingRulesTemplate();
				bool isConnected = false;
				CredentialDialog credentialdialog = null;
				// With no saved source profile name, the dialog gets an empty profile and
				// showdialog true. Otherwise it gets the trimmed saved profile and showdialog
				// false.
				if (string.IsNullOrWhiteSpace(_settings.profileManager.SourceProfileName.Trim()))
				{
					credentialdialog = new CredentialDialog(SPOSiteConnectionUrl, _settings.MigrationJobType, _settings.profileManager.SourceAuthenticationMode, Pelvera.DocKIT.UX.View.MigrationEnvironmentTypes.Source, "", showdialog: true);
				}
				else
				{
					credentialdialog = new CredentialDialog(SPOSiteConnectionUrl, _settings.MigrationJobType, _settings.profileManager.SourceAuthenticationMode, Pelvera.DocKIT.UX.View.MigrationEnvironmentTypes.Source, _settings.profileManager.SourceProfileName.Trim(), showdialog: false);
				}
				credentialdialog.ErrorMessagePanelVisisbility = Visibility.Collapsed;
				// This handler decides the dialog outcome. On success it refreshes _settings from
				// the main view model, records the recent site and the source site title, then
				// closes the dialog. On failure it keeps the dialog open, shows the error panel
				// and tooltip and hides the progress bar.
				credentialdialog.OnSuccess = async delegate
				{
					if (await ValidateSource(credentialdialog))
					{
						_settings = _mainViewModel._settings;
						isConnected = true;
						await _mainViewModel.AddRecentSite(JobType.MigrationWithAddOnly, _spContext.Web.Url, _spContext.Web.Title);
						_settings.SourceSiteName = _spContext.Web.Title;
						credentialdialog.Close();
						return true;
					}
					isConnected = false;
					string errorMessage = $"{SPOSiteConnectionUrl} : " + StringResources.InvalidCredentials;
					credentialdialog.ErrorMessageButtonToolTip = errorMessage;
					credentialdialog.ProgressBarVisibility = Visibility.Collapsed;
					credentialdialog.ErrorMessagePanelVisisbility = Visibility.Visible;
					return false;
				};
				ShowCredentialDialog(credentialdialog);
				// isConnected is captured by the handler, so it is true here only if OnSuccess has
				// already finished successfully by the time ShowCredentialDialog returns. A null
				// _spContext or a false ValidateSp also give false.
				return isConnected && _spContext != null && ValidateSp();
			}
			catch (Exception ex)
			{
				// Any exception in this method, including one from SaveRenamingRulesTemplate, is
				// logged and the method returns false.
				LogService.ActiveLogWriter.WriteError(Guid.Empty, "ConnectErrorLog", "SharePointConnectionViewModel.FillConnection()", new string[1] { ex.Message });
			}
			return false;
		}
	}
}
