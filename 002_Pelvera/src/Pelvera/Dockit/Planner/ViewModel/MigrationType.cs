/*
 * Names three migration kinds with explicit values zero to two.
 */
using System.Collections.Generic;

namespace Pelvera.Dockit.Planner.ViewModel
{
    public enum MigrationType
    {
        /// <summary>
        /// Zero, so an unassigned MigrationType defaults to Site.
        /// </summary>
        Site = 0,
        List = 1,
        Item = 2
    }
}
