using System;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>
    /// The securable object whose role assignments a role-assignment mount request carries.
    /// </summary>
    public class SPDeploymentRoleAssignment
    {
        public Guid ObjectID { get; set; }

        public string ObjectPath { get; set; }

        public string ObjectType { get; set; }

        public int AnonymousPermMask { get; set; }
    }
}
