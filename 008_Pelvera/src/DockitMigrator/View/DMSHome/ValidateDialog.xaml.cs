/*
 * Holds a nested role collector that a remoting collection call can feed. It reports back the url,
 * version family and definition type it was built with, and appends the name of each role it
 * receives to a list supplied by the caller. The caller keeps that list and can read the collected
 * permission level names from it.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using Pelvera.SharePoint.Remoting;

namespace DockitMigrator.View.DMSHome
{
    public partial class ValidateDialog : Window
    {
        public class RoleManager : IRoleCollector
        {
            private readonly RoleDefinition.DefinitionType type;

            private readonly SPVersionFamily versionFamily;

            /// <summary>
            /// This is the caller's list, stored by reference; OnCollect adds to it, and duplicate
            /// role names are appended as they come.
            /// </summary>
            private readonly List<string> Permissionlevels;

            private readonly string url;

            public RoleManager(string url, SPVersionFamily family, RoleDefinition.DefinitionType type, List<string> Permissionlevels)
            {
                this.type = type;
                this.versionFamily = family;
                this.Permissionlevels = Permissionlevels;
                this.url = url;
            }

            public void OnCollect(CollectedItem result)
            {
                // The cast throws if the result is not a role.
                var role = (RoleEntry)result;

                this.Permissionlevels.Add(role.GetRoleName());
            }

            string IRoleCollector.Name
            {
                // The collector always reports an empty name.
                get { return string.Empty; }
            }

            RoleDefinition.DefinitionType IRoleCollector.Type
            {
                get { return this.type; }
            }

            SPVersionFamily IVersionAware.Family
            {
                get { return this.versionFamily; }
            }

            string ICollectionSource.Url
            {
                get { return this.url; }
            }

            /// <summary>
            /// The end and prepare callbacks throw, so a collector that calls them fails. Only
            /// OnCollect is supported.
            /// </summary>
            void ICollectionSource.OnEndCollect()
            {
                throw new NotSupportedException();
            }

            void ICollectionSource.OnPrepareCollect(int total)
            {
                throw new NotSupportedException();
            }

        }


    }
}
