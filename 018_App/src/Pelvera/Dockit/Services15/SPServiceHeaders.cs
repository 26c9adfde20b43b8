namespace Pelvera.Dockit.Services15
{
    using System;
    using System.Web.Services.Protocols;
    using System.Xml;
    using System.Xml.Serialization;

    /// <summary>
    /// Header of Verify: the client's parity and version in, the service ticket out.
    /// </summary>
    [XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/"), XmlRoot(Namespace = "http://schemas.microsoft.com/sharepoint/soap/", IsNullable = false)]
    public class SPServiceHeader : SoapHeader
    {
        public String ServiceTicket;
        public String ServiceParity;
        public String ServiceVersion;
        [XmlAnyAttribute]
        public XmlAttribute[] AnyAttr;
    }

    /// <summary>
    /// Header of the update methods: the ticket from Verify, the request token and its parity.
    /// </summary>
    [XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/"), XmlRoot(Namespace = "http://schemas.microsoft.com/sharepoint/soap/", IsNullable = false)]
    public class SPMetadataUpdaterHeader : SoapHeader
    {
        public String ServiceTicket;
        public String RequestToken;
        public String RequestParity;
        [XmlAnyAttribute]
        public XmlAttribute[] AnyAttr;
    }

    /// <summary>
    /// Header of the fetch methods: the ticket from Verify and the fetch parity.
    /// </summary>
    [XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/"), XmlRoot(Namespace = "http://schemas.microsoft.com/sharepoint/soap/", IsNullable = false)]
    public class SPMetadataFetcherHeader : SoapHeader
    {
        public String ServiceTicket;
        public String FetchRequestParity;
        [XmlAnyAttribute]
        public XmlAttribute[] AnyAttr;
    }
}
