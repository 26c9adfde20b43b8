using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Xml.Serialization;

namespace Pelvera.DMS
{
    /// <summary>
    /// The user's stored credential profiles. A profile is named after its account
    /// (domain\user or user@domain); its password is kept encrypted for the current user.
    /// </summary>
    public class ProfileManagerBase
    {
        /// <summary>Marks a password box whose password is taken from the stored profile.</summary>
        public const string ProfileNameAsPassword = "ProfileNameAsPassword";

        /// <summary>The file that holds the profiles.</summary>
        public static string ProfilesFilePath { get; set; } = Path.Combine(
            Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Pelvera", "Profiles.xml");

        public static string[] GetProfiles(bool sorted)
        {
            var names = Load().Select(p => p.Name);
            return (sorted ? names.OrderBy(n => n, StringComparer.InvariantCultureIgnoreCase) : names).ToArray();
        }

        public static bool IsProfileExists(string profileName)
        {
            return Find(Load(), profileName) != null;
        }

        /// <summary>Adds a profile; false if one of that name is already stored.</summary>
        public static bool AddProfile(string userName, string password)
        {
            var profiles = Load();
            if (string.IsNullOrWhiteSpace(userName) || Find(profiles, userName) != null) { return false; }
            profiles.Add(new StoredProfile { Name = userName.Trim(), Password = Protect(password) });
            Save(profiles);
            return true;
        }

        /// <summary>Replaces a stored profile's password; false if there is no such profile.</summary>
        public static bool UpdateProfile(string userName, string password)
        {
            var profiles = Load();
            var profile = Find(profiles, userName);
            if (profile == null) { return false; }
            profile.Password = Protect(password);
            Save(profiles);
            return true;
        }

        public static bool RemoveProfile(string userName)
        {
            var profiles = Load();
            var profile = Find(profiles, userName);
            if (profile == null) { return false; }
            profiles.Remove(profile);
            Save(profiles);
            return true;
        }

        /// <summary>
        /// The stored account of a profile; the current user's default credentials when no such
        /// profile is stored.
        /// </summary>
        public static NetworkCredential GetNetworkCredential(string profileName)
        {
            var profile = Find(Load(), profileName);
            string userName = null, domain = null;
            if (profile == null || !GetUserAndDomainName(profile.Name, ref userName, ref domain))
            {
                return CredentialCache.DefaultNetworkCredentials;
            }
            return new NetworkCredential(userName, Unprotect(profile.Password), domain);
        }

        /// <summary>Splits domain\user; any other non-empty name is the user itself, with no domain.</summary>
        public static bool GetUserAndDomainName(string profileName, ref string userName, ref string domainName)
        {
            if (string.IsNullOrWhiteSpace(profileName)) { return false; }
            string name = profileName.Trim();
            int separator = name.IndexOf('\\');
            domainName = separator < 0 ? string.Empty : name.Substring(0, separator);
            userName = name.Substring(separator + 1);
            return userName.Length > 0;
        }

        static StoredProfile Find(List<StoredProfile> profiles, string profileName)
        {
            return profileName == null ? null
                : profiles.FirstOrDefault(p => string.Equals(p.Name, profileName.Trim(), StringComparison.InvariantCultureIgnoreCase));
        }

        static List<StoredProfile> Load()
        {
            if (!File.Exists(ProfilesFilePath)) { return new List<StoredProfile>(); }
            using (var stream = File.OpenRead(ProfilesFilePath))
            {
                return (List<StoredProfile>)new XmlSerializer(typeof(List<StoredProfile>)).Deserialize(stream);
            }
        }

        static void Save(List<StoredProfile> profiles)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(ProfilesFilePath));
            using (var stream = File.Create(ProfilesFilePath))
            {
                new XmlSerializer(typeof(List<StoredProfile>)).Serialize(stream, profiles);
            }
        }

        static string Protect(string password)
        {
            byte[] data = Encoding.UTF8.GetBytes(password ?? string.Empty);
            return Convert.ToBase64String(ProtectedData.Protect(data, null, DataProtectionScope.CurrentUser));
        }

        static string Unprotect(string password)
        {
            byte[] data = ProtectedData.Unprotect(Convert.FromBase64String(password), null, DataProtectionScope.CurrentUser);
            return Encoding.UTF8.GetString(data);
        }
    }

    [XmlType("Profile")]
    public class StoredProfile
    {
        public string Name { get; set; }
        public string Password { get; set; }
    }
}
