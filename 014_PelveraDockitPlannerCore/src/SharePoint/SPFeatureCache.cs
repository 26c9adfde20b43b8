/*
 * Holds Guid-to-string feature tables, one for site scope and one for web scope under each of four
 * version labels, plus a helper that merges entries from one table into another.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public partial class SPFeatureCache
    {

        private Dictionary<Guid, string> _SiteFeatureCollection2016;
        private Dictionary<Guid, string> _SiteFeatureCollection2010;
        private Dictionary<Guid, string> _WebFeatureCollection2010;
        /// <summary>
        /// Only this table gets a value where it is declared.
        /// </summary>
        private Dictionary<Guid, string> _WebFeatureCollection2016 = new Dictionary<Guid, string>();

        private Dictionary<Guid, string> _SiteFeatureCollection2007;
        private Dictionary<Guid, string> _WebFeatureCollection2007;
        private Dictionary<Guid, string> _SiteFeatureCollection2013;
        private Dictionary<Guid, string> _WebFeatureCollection2013;


        /// <summary>
        /// Adds to a version table the entries of its first block whose keys the second block
        /// does not hold.
        /// </summary>
        private static void AddMissingEntries(Dictionary<Guid, string> table, Dictionary<Guid, string> earlierEntries)
        {
            // Copies each entry of earlierEntries whose key table lacks, so table {A:x} merged
            // with {A:y, B:z} ends as {A:x, B:z}, keeping its own value for A.
            foreach (KeyValuePair<Guid, string> entry in earlierEntries)
            {
                if (!table.ContainsKey(entry.Key))
                {
                    table.Add(entry.Key, entry.Value);
                }
            }
        }

        public SPFeatureCache()
        {
            // Each of the eight properties gets its own empty table, so a new instance starts with
            // no entries.
            SiteFeatureCollection2016 = new Dictionary<Guid, string>();
            WebFeatureCollection2016 = new Dictionary<Guid, string>();
            SiteFeatureCollection2007 = new Dictionary<Guid, string>();
            WebFeatureCollection2007 = new Dictionary<Guid, string>();
            SiteFeatureCollection2013 = new Dictionary<Guid, string>();
            WebFeatureCollection2013 = new Dictionary<Guid, string>();
            SiteFeatureCollection2010 = new Dictionary<Guid, string>();
            WebFeatureCollection2010 = new Dictionary<Guid, string>();
        }
    }
}
