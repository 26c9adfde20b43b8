namespace Pelvera.DocKIT.UX.ViewModel
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Net;
    using System.Security.AccessControl;
    using System.Security.Principal;
    using System.IO;
    using System.DirectoryServices;
    using Pelvera.DocKIT.Utilities.NetworkShare;
    using Pelvera.DocKIT.Core.Utilities;
    using System.DirectoryServices.AccountManagement;

    /// <summary>
    /// Represents the attributes reader for NTFS folders and files.
    /// </summary>
    public class NTFSAttributeReader
    {
        private readonly FileSystemInfoCache fileInfo;

        /// <summary>
        /// Initializes a new instance of the NTFSAttributeReader class.
        /// </summary>
        public NTFSAttributeReader()
        {
        }

        /// <summary>
        /// Initializes a new instance of the NTFSAttributeReader class.
        /// </summary>
        /// <param name="fileInfo">The FileSystemInfo instance to access the file/folder properties.</param>
        public NTFSAttributeReader(FileSystemInfoCache fileInfo)
        {
            this.fileInfo = fileInfo;
        }

        /// <summary>
        /// This method retrieves permissions for a file or folder. 
        /// </summary>
        /// <param name="path">The path.</param>
        /// <returns>AuthorizationRuleCollection containing identity and rights.</returns>
        public AuthorizationRuleCollection GetAuthorizationRuleCollection(string path)
        {
            AuthorizationRuleCollection collection = null;
            try
            {
                // Explicit and inherited rules are both included and identities come back as SIDs.
                // The SID branch of GetAccessRules matches on the SID text.
                FileSystemSecurity security = Directory.Exists(path) ? (FileSystemSecurity)new DirectoryInfo(path).GetAccessControl() : new FileInfo(path).GetAccessControl();
                collection = security.GetAccessRules(true, true, typeof(SecurityIdentifier));
            }
            catch (Exception ex)
            {
                // A failure is logged and null is returned, so callers must handle a null
                // collection.
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Localization.FailedGetPermissions, Localization.ItemNotHaveRights, new string[] { ex.Message });

            }
            return collection;
        }
        /// <summary>
        /// This method retrieves permissions for an existing file or folder. 
        /// </summary>
        /// <returns>AuthorizationRuleCollection containing identity and rights.</returns>
        public AuthorizationRuleCollection GetAuthorizationRuleCollection()
        {
            AuthorizationRuleCollection collection = null;
            try
            {
                collection = this.fileInfo.GetAccessControl().GetAccessRules(true, true, typeof(SecurityIdentifier));
            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Localization.FailedGetPermissions, Localization.ItemNotHaveRights, new string[] { ex.Message });
            }
            return collection;
        }



        /// <summary>
        /// This method retrieves the effective rights for a specific reference.
        /// </summary>
        /// <param name="accessRuleCollection">The access rule collection.</param>
        /// <param name="referenceValue">The reference value.</param>
        /// <param name="isSid">True if the reference is a SID, otherwise false.</param>
        /// <returns>The file system rights.</returns>
        public FileSystemRights GetEffectiveRights(AuthorizationRuleCollection accessRuleCollection, string referenceValue, bool isSid)
        {
            try
            {
                FileSystemAccessRule[] accessRules = this.GetAccessRules(accessRuleCollection, referenceValue, isSid);
                // FullControl XOR FullControl is zero, so both accumulators start with no rights.
                FileSystemRights deniedRights = FileSystemRights.FullControl ^ FileSystemRights.FullControl;
                FileSystemRights allowedRights = FileSystemRights.FullControl ^ FileSystemRights.FullControl;

                for (int i = 0, l = accessRules.Length; i < l; i++)
                {
                    FileSystemAccessRule accessRule = accessRules[i];
                    if (accessRule.AccessControlType == AccessControlType.Deny)
                    {
                        deniedRights |= accessRule.FileSystemRights;
                    }
                    else
                    {
                        allowedRights |= accessRule.FileSystemRights;
                    }
                }

                // Every bit of a deny rule is removed even if an allow rule grants it: OR-ing in
                // the denied bits and then XOR-ing them out clears them. Example: allowed
                // Read|Write with denied Write gives Read.
                return (allowedRights | deniedRights) ^ deniedRights;
            }
            catch (Exception)
            {
            }

            // Any failure while matching or combining rules gives no rights instead of an
            // exception. This includes a null array from GetAccessRules or a lookup that finds
            // nobody.
            return FileSystemRights.FullControl ^ FileSystemRights.FullControl;

        }

        /// <summary>
        /// This method retrieves the effective rights for a specific identity reference.
        /// </summary>
        /// <param name="accessRules">The access rule collection.</param>
        /// <param name="sid">The SID of the identity reference.</param>
        /// <returns>The file system rights.</returns>
        public FileSystemRights GetEffectiveRights(AuthorizationRuleCollection accessRules, IdentityReference sid)
        {

            // The identity is compared with the == operator, so only rules whose reference equals
            // the given one count. Pass the same reference type as the collection holds,
            // SecurityIdentifier when it was read with typeof(SecurityIdentifier).
            var accRules = accessRules.Cast<FileSystemAccessRule>().Where(r => sid == r.IdentityReference).ToArray();

            FileSystemRights deniedRights = FileSystemRights.FullControl ^ FileSystemRights.FullControl;
            FileSystemRights allowedRights = FileSystemRights.FullControl ^ FileSystemRights.FullControl;

            foreach (FileSystemAccessRule accessRule in accRules)
            {
                if (accessRule.AccessControlType == AccessControlType.Deny)
                {
                    deniedRights |= accessRule.FileSystemRights;
                }
                else
                {
                    allowedRights |= accessRule.FileSystemRights;
                }
            }

            // Deny wins over allow here too; the result holds only allowed bits that no deny rule
            // names.
            return (allowedRights | deniedRights) ^ deniedRights;
        }

        private FileSystemAccessRule[] GetAccessRules(AuthorizationRuleCollection accessRuleCollection, string referenceValue, bool isSid)
        {
            try
            {
                if (isSid)
                {

                    // The SID text is trimmed on both sides and compared case-insensitively, so
                    // surrounding spaces or letter case in the reference do not block a match.
                    var accessRules = accessRuleCollection.Cast<FileSystemAccessRule>().Where(r => string.Equals(referenceValue.Trim(), r.IdentityReference.Value.Trim(), StringComparison.InvariantCultureIgnoreCase)).ToArray();
                    return accessRules;
                }
                else
                {
                    // For an account name, the user's own SID and all of its group SIDs are
                    // collected, so rules granted through group membership also count toward the
                    // effective rights.
                    string[] sids = this.GetSids(referenceValue);
                    var accessRules = accessRuleCollection.Cast<FileSystemAccessRule>().Where(r => sids.Contains(r.IdentityReference.Value)).ToArray();
                    return accessRules;
                }
            }
            catch (Exception)
            {
            }

            // Returned when the lookup throws, for example when no user or group matches. The
            // caller's loop then fails on the null array and falls back to no rights.
            return null;
        }

        private string[] GetSids(string referenceValue)
        {
            // The search order is user by account name, then display name, then e-mail address,
            // then group by account name, then group display name. The first hit wins, and no
            // match at all throws.
            PrincipalContext pc = new PrincipalContext(ContextType.Domain);
            GroupPrincipal gp = null;
            UserPrincipal up = new UserPrincipal(pc);
            up.SamAccountName = referenceValue;
            up = new PrincipalSearcher() { QueryFilter = up }.FindOne() as UserPrincipal;

            if (up == null)
            {
                up = new UserPrincipal(pc);
                up.DisplayName = referenceValue;
                up = new PrincipalSearcher() { QueryFilter = up }.FindOne() as UserPrincipal;
                if (up == null)
                {
                    up = new UserPrincipal(pc);
                    up.EmailAddress = referenceValue;
                    up = new PrincipalSearcher() { QueryFilter = up }.FindOne() as UserPrincipal;
                    if (up == null)
                    {
                        gp = new GroupPrincipal(pc);
                        gp.SamAccountName = referenceValue;
                        gp = new PrincipalSearcher() { QueryFilter = gp }.FindOne() as GroupPrincipal;
                        if (gp == null)
                        {
                            gp = new GroupPrincipal(pc);
                            gp.DisplayName = referenceValue;
                            gp = new PrincipalSearcher() { QueryFilter = gp }.FindOne() as GroupPrincipal;
                            if (gp == null)
                            {
                                throw new ApplicationException(string.Format(Localization.UserGroupNotFound, referenceValue));
                            }
                        }
                    }
                }
            }
            // When only a group matched, the group's own SID is returned. Otherwise the token is
            // built from the user principal.
            if (up == null)
            {
                return new string[] { gp.Sid.Value };
            }
            WindowsIdentity identity = new WindowsIdentity(up.UserPrincipalName);
            // Slot zero holds the user's own SID and the group SIDs fill the rest, so the array is
            // one longer than the group count.
            string[] sids = new string[identity.Groups.Count + 1];
            sids[0] = identity.User.Value;
            for (int i = 1, l = identity.Groups.Count + 1; i < l; i++)
            {
                sids[i] = identity.Groups[i - 1].Value;
            }
            return sids;
        }
        /// <summary>
        /// This method retreives the Domain accounts.
        /// </summary>
        /// <returns>The list of domains if available.</returns>
        public List<string> GetDomainList()
        {
            List<string> domains = new List<string>();
            try
            {
                DirectoryEntry root = new DirectoryEntry();
                root.Path = Localization.RootPath;

                foreach (DirectoryEntry child in root.Children)
                {
                    // Only children whose schema class matches the localized domain class name are
                    // kept. The comparison is case-sensitive.
                    if (string.Compare(child.SchemaClassName, Localization.Domain, false) == 0)
                    {
                        domains.Add(child.Name);
                    }
                }
            }
            catch (Exception)
            {
            }

            // On any directory error the domains found so far are returned, possibly an empty
            // list, and no exception is raised.
            return domains;
        }
        Network network = new Network();

        /// <summary>
        /// Converts the sid into the account.
        /// </summary>
        /// <param name="serverName">The name of the server.</param>
        /// <param name="sid">SID to convert.</param>
        /// <returns>If available, the account.</returns>
        public string ConvertSIDtoUserAccount(string serverName, SecurityIdentifier sid)
        {
            string sAccountName = "";
            string sDomainName = "";

            // Only the account name is returned; the domain name filled in by the lookup is
            // dropped. The result stays empty when nothing is filled in.
            network.TranslateAccountSid(sid, serverName, ref sAccountName, ref sDomainName);

            return sAccountName;
        }



        /// <summary>
        /// Retrieves the users and rights for a specifc folder if it is shared.
        /// </summary>
        /// <param name="serverName">The server name.</param>
        /// <param name="shareName">The sharename.</param>
        /// <param name="credentials">The credentials.</param>
        /// <param name="errorMessage">Any error during acess.</param>
        /// <returns>The dictionary of users and their rights.</returns>
        public Dictionary<string, string> GetSharesUsersList(string serverName, string shareName, System.Net.NetworkCredential credentials, out string errorMessage)
        {
            Dictionary<string, string> dicShareUsers = new Dictionary<string, string>();
            string sErrorMessage = string.Empty;
            sErrorMessage = network.GetSharePermissions(serverName, shareName, credentials, ref dicShareUsers);
            // The error text comes from the share lookup; the dictionary can still be empty when
            // an error is reported.
            errorMessage = sErrorMessage;
            return dicShareUsers;
        }

        /// <summary>
        /// Returns whether the folders is shared or not.
        /// </summary>
        /// <param name="Path">The path.</param>
        /// <param name="serverName">The servername.</param>
        /// <param name="credential">The credentials.</param>
        /// <param name="ShareName">The sharename if available.</param>
        /// <returns>True or false.</returns>
        public bool IsFolderShared(string Path, string serverName, NetworkCredential credential, out string ShareName)
        {
            string shareUNCNameWithPath = string.Empty;
            string sShareName = string.Empty;
            bool isFoldershared = false;
            try
            {
                // Any exception reports the folder as not shared, with an empty share name.
                isFoldershared = network.IsShareExists(serverName, Path, credential, ref sShareName);
            }
            catch (Exception)
            {
            }

            ShareName = sShareName;
            return isFoldershared;

        }

        /// <summary>
        /// This method retreives the server name.
        /// </summary>
        /// <param name="Path">The path.</param>
        /// <returns>Servername.</returns>
        public string GetserverName(string Path)
        {
            // Paths that start with the UNC prefix take their server from the path itself; all
            // others are treated as local to this machine.
            if (Path.StartsWith(Localization.UNC))
            {
                return network.GetServerName(Path);
            }
            else
                return Environment.MachineName;
        }

        /// <summary>
        /// This method returns the domain name of the user.
        /// </summary>
        /// <param name="UserName">The username.</param>
        /// <returns>The domainname if available.</returns>
        public string GetUserDomain(string UserName)
        {
            string sDomainName = string.Empty;
            if (UserName.Contains('\\'))
            {
                string[] sArrayName = UserName.Split('\\');
                if (sArrayName.Length > 1)
                {
                    sDomainName = sArrayName[0];
                }
            }
            else if (UserName.Contains('@'))
            {
                string[] sArrayName = UserName.Split('@');
                if (sArrayName.Length > 1)
                {
                    sDomainName = sArrayName[1];
                }
            }

            return sDomainName;
        }

        /// <summary>
        /// This method returns the actual username without Domain.
        /// </summary>
        /// <param name="UserName">The username</param>
        /// <returns>The actual username</returns>
        public string GetUserName(string UserName)
        {
            string sUserName = string.Empty;
            if (UserName.Contains('\\'))
            {
                string[] sArrayName = UserName.Split('\\');
                // Split always returns at least one element, so only the length check for more
                // than one element can succeed here. A name like DOMAIN\a\b gives "a".
                if (sArrayName.Length > 1)
                {
                    sUserName = sArrayName[1];
                }
                else if (sArrayName.Length == 0)
                {
                    sUserName = UserName;
                }
            }
            else if (UserName.Contains('@'))
            {
                string[] sArrayName = UserName.Split('@');
                if (sArrayName.Length > 1)
                {
                    sUserName = sArrayName[0];
                }
                else if (sArrayName.Length == 0)
                {
                    sUserName = UserName;
                }
            }
            else
            {
                // Names with no separator come back unchanged.
                sUserName = UserName;
            }
            return sUserName;
        }

        /// <summary>
        /// This method returns the Display name of the user.
        /// </summary>
        /// <param name="UserName">The username</param>
        /// <returns>The displayname if available.</returns>
        public string GetDisplayName(string UserName)
        {
            string sDisplayName = "";
            try
            {
                UserPrincipal up = new UserPrincipal(new PrincipalContext(ContextType.Machine, Environment.MachineName));
                // The wildcard name lists every local account. Each one is then compared by
                // account name, ignoring case, and the last match wins.
                up.Name = "*";

                PrincipalSearcher pS = new PrincipalSearcher();
                pS.QueryFilter = up;

                foreach (Principal p in pS.FindAll())
                {
                    // Every result is disposed once checked. The cast assumes the local search
                    // yields only user principals.
                    using (var user = (UserPrincipal)p)
                    {
                        if (string.Equals(UserName, user.SamAccountName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            sDisplayName = user.DisplayName;
                        }
                    }
                }
            }
            catch (Exception)
            {
            }

            // A match whose display name is null and a failed lookup both give an empty string,
            // never null.
            return sDisplayName == null ? "" : sDisplayName;
        }

        /// <summary>
        /// Used to get the Email address of the user
        /// </summary>
        /// <param name="UserName">The Username </param>
        /// <returns>The emailaddress of user</returns>
        public string GetEmailAddress(string UserName)
        {
            string sEmailID = "";
            try
            {
                UserPrincipal up = new UserPrincipal(new PrincipalContext(ContextType.Machine, Environment.MachineName));
                up.Name = "*";

                PrincipalSearcher pS = new PrincipalSearcher();
                pS.QueryFilter = up;

                foreach (Principal p in pS.FindAll())
                {
                    using (var user = (UserPrincipal)p)
                    {
                        if (string.Equals(UserName, user.SamAccountName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            sEmailID = user.EmailAddress;
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            // An account with no e-mail address gives an empty string, as does a failed search.
            return sEmailID == null ? "" : sEmailID;
        }
    }
}
