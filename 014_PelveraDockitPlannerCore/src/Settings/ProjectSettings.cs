/*
 * Holds a project's migration choices: site and list traversal and migration modes as enum fields,
 * plus lists of column, domain and user/group mappings. The nested classes are plain source and
 * target pairs with no behavior, and the enums define the allowed modes.
 */
using System;
using System.Collections.Generic;
using Pelvera.Dockit.Planner.Core.Utilities;

namespace Pelvera.Dockit.Planner.Core.Settings
{
    public class ProjectSettings
    {
        public class PermissionMapping
        {
            public string source ;
            public string target;

        }

        /// <summary>
        /// Type is free text carried with Source and Target; nothing here limits its values.
        /// </summary>
        public class UserGroupMapping
        {
            public string Source
            {
                get;
                set;
            }
            public string Target
            {
                get;
                set;
            }
            public string Type
            {
                get;
                set;
            }
        }

        public class DomainMapping
        {
            public string Source
            {
                get;
                set;
            }
            public string Target
            {
                get;
                set;
            }
        }

        public class ColumnMapping
        {
            public string Source
            {
                get;
                set;
            }
            public string Target
            {
                get;
                set;
            }
        }

        public class MappedListOption

        {

            public string SourceTemplateName;

            public string TargetTemplateName;
        }

        /// <summary>
        /// Unlike the outer fields, the two traversal choices here are strings, not enum values, so
        /// nothing checks them against SiteTraversalOption or ListTraversalOption.
        /// </summary>
        public class SiteMigrationOptions
        {
            public string SourceTemplateName;
            public string SelectedTemplateName;

            public string _siteTraversalOption;
            public string _listtraversalOption;

        }

        /// <summary>
        /// Enum fields left unassigned hold their first member, value 0: AllSitesAndSubSites,
        /// CreateAsSubSite, All and MergeList.
        /// </summary>
        public SiteTraversalOption TraversalOption;
        public SiteOption MigrationOption;

        public ListTraversalOption ListTraversal;
        public ListMigrationOption ListMigration;

        /// <summary>
        /// The lists start empty, not null, so mappings can be added to or enumerated on a new
        /// instance without a null check.
        /// </summary>
        public List<ColumnMapping> _columnMappingList = new List<ColumnMapping>();
        public List<DomainMapping> _doaminMappingList = new List<DomainMapping>();
        public List<UserGroupMapping> _userGroupMapping = new List<UserGroupMapping>();

        /// <summary>
        /// Members are numbered from 0 in declared order, so inserting a member shifts the numbers
        /// of every member after it.
        /// </summary>
        public enum SiteTraversalOption
        {
            AllSitesAndSubSites,
            TopLevelContentOnly
        }
        
        public enum SiteOption
        {
            CreateAsSubSite,
            MergeSite,
            DeleteAndCreate,
        }
     
        public enum FolderTraversalOption
        {
            AllFilesAndFolders,
            FilesOnly,
            TopLevelFilesOnly,
            FoldersOnly,
            None,
        }
        public enum ListTraversalOption
        {
            All, TopLevelListItemsOnly,
            AllFoldersOnly,AllItemsOnly
        }
        public enum ListMigrationOption
        {
            MergeList,
            DeleteAndCreate

        }
        public enum ProjectType
        {
            Dockit365Migrator, DockitMigrator,
            SharePoint, FileSystem, CSOMToOM
        }
       
    }
 }
