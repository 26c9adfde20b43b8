// Stand-in for the legacy SharePoint 2007/2010 export library (organizer, list, field and export
// data types) that the list metadata collator calls when a site answers as SharePoint 2010 or
// older. That library is not part of these sources and no served package does its work; this
// plain stand-in connects to nothing, so the collator's legacy path finds no list and stops there.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Net;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.SharePoint.Remoting.RequestManagement
{
    public enum StsProvider
    {
        Sts2007
    }

    public enum SPAuthenticationMode
    {
        Windows,
        Forms,
        MSOnlineClaims,
        MSOnlineFederated
    }
}

namespace Pelvera.SharePoint.Core
{
    public class SPOrganizerSettings
    {
        public Dictionary<string, string> ConnectionSettings;
        public NetworkCredential Credentials;
    }

    public class SPOrganizer
    {
        private readonly Data _data = new Data();
        private ListCache _list;

        public void Connect(SPOrganizerSettings settings)
        {
        }

        /// <summary>
        /// Always false: no legacy server is reached, so no list is loaded.
        /// </summary>
        public bool ConnectSourceSharePoint(string url, StsProvider provider, SPAuthenticationMode mode, string tempFolderPath)
        {
            return false;
        }

        public ListCache GetList()
        {
            return _list;
        }

        public ListCache List()
        {
            return _list;
        }

        public Data Data()
        {
            return _data;
        }
    }

    /// <summary>
    /// What a legacy export writes: the chosen fields and their types, the target file and sheet.
    /// </summary>
    public class Data
    {
        public System.Collections.Generic.List<Field> fields = new System.Collections.Generic.List<Field>();
        public Dictionary<string, string> dictfieldtypes = new Dictionary<string, string>();
        public bool alldetails;
        public string sheetname;
        public string filepath;
        public object writer;
        public CultureInfo OutputCultureInfo;

        public void overwrite()
        {
            throw new NotSupportedException("The legacy SharePoint export library is not part of this build.");
        }

        public void close()
        {
        }

        public abstract class List
        {
            public abstract Guid ID();
            public abstract string Title();
            public abstract IEnumerable<Field> Fields();
        }

        public abstract class Field
        {
            public abstract bool Hidden();
            public abstract string InternalName();
            public abstract string Type();
            public abstract string getDisplayName();
        }
    }

    public abstract class ListCache : Data.List
    {
        public enum Version
        {
            current,
            all
        }

        public abstract Data.Field Field(string internalName);

        public abstract void ExportMetadata(string separator, string siteUrl, Version version, string tempFolderPath);
    }
}
