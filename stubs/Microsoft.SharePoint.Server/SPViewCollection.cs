// Stand-in for Microsoft.SharePoint.SPViewCollection of the SharePoint farm object model: its view types.
namespace Microsoft.SharePoint
{
    public sealed class SPViewCollection
    {
        private SPViewCollection() { }

        public enum SPViewType { Html, Grid, Calendar, Recurrence, Chart, Gantt }
    }
}
