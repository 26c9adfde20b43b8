using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Net;
using System.Xml.Serialization;
using System.Security;
using System.DirectoryServices;
using System.DirectoryServices.AccountManagement;
using Logger = Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.DocKIT.Utilities.NetworkShare;

namespace Pelvera.DMS
{
    public class NTFSAttributeReader
    {

        #region Declarations

        /// <summary>
        /// Used by the SID translation, share lookup and server-name methods.
        /// </summary>
        Network network = new Network();

        #endregion

        #region Methods
        public NTFSAttributeReader()
        {

        }

        /// <summary>
        /// Returns AuthorizationRuleCollection for the given path
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public AuthorizationRuleCollection GetAuthorizationRuleCollection(string path)
        {
            AuthorizationRuleCollection arc = null;
            try
            {
                // Any path that is not an existing directory is treated as a file, so a missing
                // path fails inside File.GetAccessControl.
                if (Directory.Exists(path))
                {
                    DirectorySecurity ds = Directory.GetAccessControl(path);
                    // Includes both explicit and inherited rules, with identities given as
                    // SecurityIdentifier so that IdentityReference.Value is the SID string the
                    // filters compare.
                    arc = ds.GetAccessRules(true, true, typeof(SecurityIdentifier));
                }
                else
                {
                    FileSecurity fs = File.GetAccessControl(path);
                    arc = fs.GetAccessRules(true, true, typeof(SecurityIdentifier));
                }
            }
            catch (Exception ex)
            {
                Logger.ActiveErrorLogWriter.WriteToLog(@"NTFSAttributeReader", @"GetAuthorizationRuleCollection", ex.Message);
                // Callers receive a plain Exception carrying the same message; the original type
                // and stack trace are not carried over.
                throw new Exception(ex.Message);
            }
            return arc;
        }

        /// <summary>
        /// Returns the rights that matching rules allow and no matching rule denies, or 0 on any
        /// failure. A null rule array from GetAccessRulesArray throws on rules.Length and also ends
        /// up as 0.
        /// </summary>
        public FileSystemRights GetEffectiveRights(string referenceValue, string path, bool isSid)
        {
            try
            {
                FileSystemAccessRule[] rules = GetAccessRulesArray(referenceValue, path, isSid);
                FileSystemRights allows = (FileSystemRights)0;
                FileSystemRights denies = (FileSystemRights)0;

                for (int r = 0, c = rules.Length; r < c; r++)
                {
                    FileSystemAccessRule rule = rules[r];

                    // Rule order and inheritance are not considered: every matching deny rule
                    // beats every matching allow rule.
                    if (rule.AccessControlType == AccessControlType.Deny)
                    {
                        denies |= rule.FileSystemRights;
                    }
                    else
                    {
                        allows |= rule.FileSystemRights;
                    }
                }


                // Clears each denied bit, which is the same as allows & ~denies; for example,
                // allows Read|Write with denies Write gives Read.
                return (allows | denies) ^ denies;
            }
            catch (Exception ex)
            {
                Logger.ActiveErrorLogWriter.WriteToLog(@"NTFSAttributeReader", @"GetEffectiveRights", ex.Message);
            }

            return (FileSystemRights)0;
        }

        /// <summary>
        /// With isSID, each rule's SID string is compared to the reference value after trimming and
        /// ignoring case. Otherwise the name is resolved to SIDs, which must match exactly. Any
        /// exception, including the one rethrown by GetAuthorizationRuleCollection, is logged and
        /// gives null.
        /// </summary>
        FileSystemAccessRule[] GetAccessRulesArray(string referenceValue, string path, bool isSID)
        {
            try
            {
                var arc = GetAuthorizationRuleCollection(path);

                if (isSID)
                {
                    return (arc).Cast<FileSystemAccessRule>().Where(rule => string.Equals(referenceValue.Trim(), rule.IdentityReference.Value.Trim(), StringComparison.InvariantCultureIgnoreCase)).ToArray();
                }
                else
                {
                    var sids = GetSecurityIdentifierArray(referenceValue);
                    return (arc).Cast<FileSystemAccessRule>().Where(rule => sids.Contains(rule.IdentityReference.Value)).ToArray();
                }
            }
            catch (Exception ex)
            {
                Logger.ActiveErrorLogWriter.WriteToLog(@"NTFSAttributeReader", @"GetAccessRulesArray", ex.Message);
            }

            return null;
        }

        /// <summary>
        /// Resolves a name in the current domain by trying user SAM account name, user display
        /// name, user email, group SAM account name and group display name, in that order. The
        /// first match wins, and ApplicationException is thrown when none of them match.
        /// </summary>
        string[] GetSecurityIdentifierArray(string userName)
        {
            // With no domain name given, the context binds to the domain of the current security
            // context.
            PrincipalContext context = new PrincipalContext(ContextType.Domain);
            GroupPrincipal group = null;
            UserPrincipal userPrincipal = new UserPrincipal(context);
            userPrincipal.SamAccountName = userName;
            PrincipalSearcher searcher = new PrincipalSearcher();
            searcher.QueryFilter = userPrincipal;
            // Query by example: FindOne returns the first principal whose set property matches, or
            // null.
            userPrincipal = searcher.FindOne() as UserPrincipal;

            if (userPrincipal == null)
            {
                userPrincipal = new UserPrincipal(context);
                userPrincipal.DisplayName = userName;
                searcher = new PrincipalSearcher();
                searcher.QueryFilter = userPrincipal;
                userPrincipal = searcher.FindOne() as UserPrincipal;

                if (userPrincipal == null)
                {
                    userPrincipal = new UserPrincipal(context);
                    userPrincipal.EmailAddress = userName;
                    searcher = new PrincipalSearcher();
                    searcher.QueryFilter = userPrincipal;
                    userPrincipal = searcher.FindOne() as UserPrincipal;

                    if (userPrincipal == null)
                    {
                        group = new GroupPrincipal(context);
                        group.SamAccountName = userName;
                        searcher = new PrincipalSearcher();
                        searcher.QueryFilter = group;
                        group = searcher.FindOne() as GroupPrincipal;

                        if (group == null)
                        {
                            group = new GroupPrincipal(context);
                            group.DisplayName = userName;
                            searcher = new PrincipalSearcher();
                            searcher.QueryFilter = group;
                            group = searcher.FindOne() as GroupPrincipal;

                            if (group == null)
                            {
                                throw new ApplicationException(string.Format(@"No user or group associated with the identity {0} found on the system", userName));
                            }
                        }
                    }
                }

            }

            // When only a group matched, its own SID is the only entry.
            if (userPrincipal == null)
            {
                return new string[] { group.Sid.Value };
            }

            // Builds an identity from the user principal name through Kerberos S4U logon so that
            // the user's group SIDs can be read.
            WindowsIdentity wi = new WindowsIdentity(userPrincipal.UserPrincipalName);
            // Index 0 holds the user's SID and indexes 1..n hold the group SIDs; for example, 3
            // groups give a 4-entry array, with Groups[0] at index 1.
            string[] sids = new String[wi.Groups.Count + 1];
            sids[0] = wi.User.Value;
            for (int i = 1, c = wi.Groups.Count; i <= c; i++)
            {
                sids[i] = wi.Groups[i - 1].Value;
            }

            return sids;
        }       

        /// <summary>
        /// Get Domain List available in the network
        /// </summary>
        /// <returns>List of domain</returns>
        public List<string> GetDomainList()
        {
            List<string> domainList = new List<string>();

            try
            {
                // The WinNT: root lists network domains and workgroups; only children whose schema
                // class is "domain", compared ignoring case, are kept.
                DirectoryEntry domainRoot = new DirectoryEntry();
                domainRoot.Path = @"WinNT:";
                foreach (DirectoryEntry childEntry in domainRoot.Children)
                {
                    if (string.Compare(childEntry.SchemaClassName, @"domain", true) == 0)
                    {
                        domainList.Add(childEntry.Name);
                    }
                }
            }
            catch (Exception)
            {                
            }

            // A failure returns whatever was collected so far, possibly an empty list, and nothing
            // is logged.
            return domainList;
        }

        /// <summary>
        /// Gets domain name of the user
        /// </summary>
        /// <param name="UserName">User Name</param>
        /// <returns>returns domain name of the user</returns>
        public string GetUserDomain(string UserName)
        {
            string UserDomain = string.Empty;
            if (UserName.Contains(@"\"))
            {
                string[] strName = UserName.Split('\\');
                if (strName.Length > 1)
                {
                    UserDomain = strName[0];
                }
            }
            else if (UserName.Contains(@"@"))
            {
                string[] strName = UserName.Split('@');
                if (strName.Length > 1)
                {
                    UserDomain = strName[1];
                }
            }
            return UserDomain;
        }

        /// <summary>
        /// Returns UserName alone
        /// </summary>
        /// <param name="UserName">User Name</param>
        /// <returns>user name</returns>
        public string GetUserName(string UserName)
        {
            string fun_UserName = string.Empty;
            // Mirrors GetUserDomain: returns the second backslash-separated part or the part
            // before the first @, or the whole string when it has neither. For example, "a\b\c"
            // gives "b".
            if (UserName.Contains(@"\"))
            {
                string[] strName = UserName.Split('\\');
                if (strName.Length > 1)
                {
                    fun_UserName = strName[1];
                }
                else if (strName.Length == 0)
                {
                    fun_UserName = UserName;
                }
            }
            else if (UserName.Contains(@"@"))
            {
                string[] strName = UserName.Split('@');
                if (strName.Length > 1)
                {
                    fun_UserName = strName[0];
                }
                else if (strName.Length == 0)
                {
                    fun_UserName = UserName;
                }
            }
            else
            {
                fun_UserName = UserName;
            }
            return fun_UserName;
        }

        /// <summary>
        /// Gets the display name of the collective user
        /// </summary>
        public string GetDisplayName(string UserName)
        {
            // Searches the local machine's accounts, not the domain, for a case-insensitive SAM
            // account name match. A missing account, a null display name or a failed search all
            // give an empty string.
            string displayName = "";

            try
            {
                UserPrincipal up = new UserPrincipal(new PrincipalContext(ContextType.Machine, Environment.MachineName));
                // The wildcard makes FindAll return every local user, and each one is compared in
                // turn.
                up.Name = "*";
                PrincipalSearcher ps = new PrincipalSearcher();

                ps.QueryFilter = up;

                foreach (Principal result in ps.FindAll())
                {
                    using (UserPrincipal user = (UserPrincipal)result)
                    {
                        if (String.Equals(UserName, user.SamAccountName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            displayName = user.DisplayName;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SharePointGroup", "GetDisplayName", ex.Message);
            }

            return displayName == null ? "" : displayName;
        }

        /// <summary>
        /// Gets the email address of the collective user
        /// </summary>
        public string GetEmailAddress(string UserName)
        {
            string emailAddress = "";

            try
            {
                // Same local scan as GetDisplayName, returning the match's EmailAddress, or an
                // empty string when there is no match, the address is null, or the search fails.
                UserPrincipal up = new UserPrincipal(new PrincipalContext(ContextType.Machine, Environment.MachineName));
                up.Name = "*";
                PrincipalSearcher ps = new PrincipalSearcher();

                ps.QueryFilter = up;

                foreach (Principal result in ps.FindAll())
                {
                    using (UserPrincipal user = (UserPrincipal)result)
                    {
                        if (String.Equals(UserName, user.SamAccountName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            emailAddress = user.EmailAddress;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SharePointGroup", "GetEmailAddress", ex.Message);
            }

            return emailAddress == null ? "" : emailAddress;
        }

        /// <summary>
        /// Method to convert the SID to user account
        /// </summary>
        /// <param name="serverName"></param>
        /// <param name="sid"></param>
        /// <returns></returns>
        public string ConvertSIDtoUserAccount(string serverName, SecurityIdentifier sid)
        {
            string accountName = "";
            string domainName = "";
            // Only the account part is returned; the domain written back by the helper is
            // discarded.
            network.TranslateAccountSid(sid, serverName, ref accountName, ref domainName);
            return accountName;
        }

        /// <summary>
        /// Method to get all sid and numeric values with the share name
        /// </summary>
        /// <param name="serverName"></param>
        /// <param name="shareName"></param>
        /// <param name="credentials"></param> 
        public Dictionary<string, string> GetSharesUsersList(string serverName, string shareName, NetworkCredential credentials, out string errorMessage)
        {
            Dictionary<string, string> userPermissions = new Dictionary<string, string>();
            string strerrorMessage = string.Empty;
            // The helper fills the dictionary through ref and returns a message string, which is
            // passed out as errorMessage.
            strerrorMessage = network.GetSharePermissions(serverName, shareName, credentials, ref userPermissions);
            errorMessage = strerrorMessage;

            return userPermissions;
        }

        /// <summary>
        /// Method to check whether the folder is shared
        /// </summary>
        /// <param name="Path"></param>
        /// <param name="serverName"></param>
        /// <param name="credential"></param>
        /// <param name="ShareName"></param>
        /// <returns></returns>
        public bool IsFolderShared(string Path, string serverName, NetworkCredential credential, out string ShareName)
        {
            string strerrorMessage = string.Empty;
            string strShareName = string.Empty;
            bool isShareExisting = false;
            try
            {
                // An exception here is logged and reported as not shared with an empty share name,
                // so false covers both cases.
                isShareExisting = network.IsShareExists(serverName, Path, credential, ref strShareName);
            }
            catch (Exception ex)
            {
                Logger.ActiveErrorLogWriter.WriteToLog("NTFSAttributeReader", "IsFolderShared", ex.Message);
            }
            ShareName = strShareName;
            return isShareExisting;
        }

        /// <summary>
        /// Method to get the server name from the file path
        /// </summary>
        /// <param name="Path"></param>
        /// <returns></returns>
        public string GetserverName(string Path)
        {
            // A UNC path gets its server from the Network helper; any other path counts as local
            // and returns this machine's name.
            if (Path.StartsWith(@"\\"))
            {
                return network.GetServerName(Path);
            }
            return Environment.MachineName;
        }
        #endregion
    }

    [Serializable]
    [XmlType("ColumnManagerBase")]
    public class ColumnManagerBase
    {
        public ColumnManagerBase()
        {

        }

        [XmlIgnore]
        public static string StoredColumnSettingsFile
        {
            // Each read makes sure the config folder exists, so reading the property touches the
            // file system and can throw on I/O errors. The settings file itself is not created.
            // ConfigFolderPath must end with a separator, because the file name is appended by
            // plain concatenation.
            get
            {
                if (!Directory.Exists(TaskManager.ConfigFolderPath))
                {
                    Directory.CreateDirectory(TaskManager.ConfigFolderPath);
                }
                return TaskManager.ConfigFolderPath + "File Migrator Column Settings.xml";
            }
        }
    }
}
