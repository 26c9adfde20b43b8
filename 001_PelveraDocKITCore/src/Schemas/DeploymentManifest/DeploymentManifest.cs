// The classes of the deployment manifest (Manifest.xml of a content migration package, namespace
// urn:deployment-manifest-schema) that the package builder fills: only the members it sets.
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Schemas.DeploymentManifest
{
    public partial class SPGenericObject { }
    public partial class SPFolder { }
    public partial class SPFile { }
    public partial class SPListItem { }
    public partial class SPList { }
    public partial class SPDocumentLibrary { }
    public partial class SPField { }
    public partial class DictionaryEntry { }
    public partial class SPAttachment { }
    public partial class SPLink { }
    public partial class SPFieldCollection { }
    public partial class SPContentTypeCollection { }
    public partial class DeploymentRoles { }
    public partial class DeploymentRole { }
    public partial class DeploymentRoleAssignments { }
    public partial class DeploymentRoleAssignment { }
    public partial class DeploymentAssignment { }
}
