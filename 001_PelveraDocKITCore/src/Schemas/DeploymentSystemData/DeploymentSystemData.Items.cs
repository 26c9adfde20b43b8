namespace Pelvera.DocKIT.Core.Schemas.DeploymentSystemData
{
    /// <summary>A manifest file a package's system data lists; no caller fills one yet.</summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "urn:deployment-systemdata-schema")]
    public partial class SPManifestFile
    {
    }

    /// <summary>A system object a package's system data lists; no caller fills one yet.</summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "urn:deployment-systemdata-schema")]
    public partial class SPSystemObject
    {
    }
}
