using System.Collections.Generic;
using Pelvera.DocKIT.UX.Model;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>AuditLogType</summary>
    public enum AuditLogType
    {
        /// <summary>Site</summary>
        Site,
        /// <summary>List</summary>
        List
    }
}
