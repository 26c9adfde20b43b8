/*
 * Holds one feature's identifier, display name, site flag and dependency identifiers, as filled in
 * by SPFeatureReader.TryGetDependentFeatures from a row of the feature table.
 */
using System;
using System.Collections.Generic;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public class FeatureInfo
    {
        private string id = String.Empty;
        private string displayname = String.Empty;
        private bool issite;

        /// <summary>
        /// Unlike the string fields, this starts as null; TryGetDependentFeatures always assigns a
        /// list before returning, but a FeatureInfo built elsewhere has none until it is set.
        /// </summary>
        private List<string> dependencies;
        public bool IsSite
        {
            get
            {
                return issite;
            }
            set
            {
                issite = value;
            }
        }

        public List<string> Dependencies
        {
            get
            {
                return dependencies;
            }
            set
            {
                dependencies = value;
            }
        }

        public string Id
        {
            get
            {
                return id;
            }
            set
            {
                id = value;
            }
        }

        public string DisplayName
        {
            get
            {
                return displayname;
            }
            set
            {
                displayname = value;
            }
        }
    }
}
