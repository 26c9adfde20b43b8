using System;
using System.Collections.Generic;
using System.Windows;
using Pelvera.SharePoint.Remoting;

namespace DockitMigrator.View.DMSHome
{
    public partial class ValidateDialog : Window
    {
        /// <summary>
        /// Adds the name of each collected role to the caller's Permissionlevels list, which is
        /// shared and not copied.
        /// </summary>
        public class RoleManager :
          IAuthoringProvider,
          IGettable,
        IEndCollectable,
        IPrepareCollectable,
        IPermissionReceiver
        {
            private readonly DefinitionType type;

            private readonly SPVersionFamily versionFamily;

            private readonly List<string> Permissionlevels;

            private readonly string url;

            public RoleManager(string url, SPVersionFamily family, DefinitionType type, List<string> Permissionlevels)
            {
                this.type = type;
                this.versionFamily = family;
                this.Permissionlevels = Permissionlevels;
                this.url = url;
            }

            public void OnCollect(CollectedResult result)
            {
                // The cast throws if the result is not a Role.
                var role = (Role)result;

                this.Permissionlevels.Add(role.Name);
            }

            string IAuthoringProvider.Name
            {
                get { return string.Empty; }
            }

            DefinitionType IAuthoringProvider.Type
            {
                get { return this.type; }
            }

            SPVersionFamily IVersionChecker.Family
            {
                get { return this.versionFamily; }
            }

            string IGettable.Url
            {
                get { return this.url; }
            }

            /// <summary>
            /// The end, prepare and explicit permission callbacks throw, so a collector that calls
            /// them fails. Only the public OnCollect is supported.
            /// </summary>
            void IEndCollectable.OnEndCollect()
            {
                throw new NotSupportedException();
            }

            void IPrepareCollectable.OnPrepareCollect(int total)
            {
                throw new NotSupportedException();
            }

            /// <summary>
            /// An explicit implementation, so a call made through IPermissionReceiver comes here
            /// and throws, not to the public OnCollect above.
            /// </summary>
            void IPermissionReceiver.OnCollect(CollectedResult result)
            {
                throw new NotSupportedException();
            }
        }


    }
}
