// Stand-in for the SharePoint farm object model: namespaces the web service imports that hold no
// type it calls.
namespace Microsoft.SharePoint.Workflow { internal static class NamespaceMarker { } }
namespace Microsoft.SharePoint.BusinessData.Runtime { internal static class NamespaceMarker { } }
namespace Microsoft.SharePoint.BusinessData.MetadataModel { internal static class NamespaceMarker { } }
namespace Microsoft.BusinessData.Infrastructure { internal static class NamespaceMarker { } }
namespace Microsoft.Office.Policy { internal static class NamespaceMarker { } }
