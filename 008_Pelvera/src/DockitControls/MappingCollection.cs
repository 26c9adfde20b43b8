using System.Collections.Generic;
using System.DirectoryServices.ActiveDirectory;

namespace Pelvera.Dockit.UIManagement.Dialogs
{
    /// <summary>
    /// The directory entries the mapping views offer for mapping.
    /// </summary>
    public class MappingCollection
    {
        /// <summary>
        /// Names of the domains of the machine's Active Directory forest; throws where the machine
        /// is in no domain.
        /// </summary>
        public List<string> GetDomains()
        {
            List<string> domains = new List<string>();
            foreach (Domain domain in Forest.GetCurrentForest().Domains)
            {
                domains.Add(domain.Name);
            }
            return domains;
        }
    }
}
