/*
 * Holds a list of per-user OneDrive details and saves or loads it as XML at a caller-given path.
 * Each detail is written as one OneDriveUserDetail element, and all of its properties are
 * attributes.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Threading.Tasks;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("OneDriveUserSettings", Namespace = "http://schemas.pelvera.com/dockit365/onedriveusersettings/")]
    public class OneDriveUserSettings
    {
        /// <summary>
        /// Starts empty rather than null, so code can add entries to a new instance before any
        /// load.
        /// </summary>
        [XmlArray("OneDriveUserDetails")]
        [XmlArrayItem("OneDriveUserDetail")]
        public List<OneDriveUserDetail> UserDetails = new List<OneDriveUserDetail>();

        public Task SaveAsync(string filePath)
        {
            return XmlSerializationManager<OneDriveUserSettings>.SerializeAsync(this, filePath);
        }

        public static Task<OneDriveUserSettings> LoadAsync(string filePath)
        {
            return XmlSerializationManager<OneDriveUserSettings>.DeserializeAsync(filePath);
        }
    }

    [Serializable]
    public class OneDriveUserDetail
    {
        /// <summary>
        /// The string attributes start as null on a new detail until they are set or read.
        /// </summary>
        [XmlAttribute]
        public string UserName
        {
            get;
            set;
        }

        [XmlAttribute]
        public string LoginName
        {
            get;
            set;
        }

        [XmlAttribute]
        public string UserID
        {
            get;
            set;
        }

        [XmlAttribute]
        public string PersonalUrl
        {
            get;
            set;
        }

        /// <summary>
        /// The only non-string attribute here; it is false on a new detail.
        /// </summary>
        [XmlAttribute]
        public bool IsGranted
        {
            get;
            set;
        }

        [XmlAttribute]
        public string Email
        {
            get;
            set;
        }
    }
}
