using System.Collections.ObjectModel;

namespace Pelvera.DMS.Controls
{
    /// <summary>
    /// The pages of a wizard in their order. A page added here knows its navigator and is chained
    /// after the page before it.
    /// </summary>
    public class Navigator : Collection<Page>
    {
        protected override void InsertItem(int index, Page page)
        {
            base.InsertItem(index, page);
            page.Navigator = this;
            if (index > 0) this[index - 1].NextPage = page;
            if (index + 1 < Count) page.NextPage = this[index + 1];
        }
    }

    public delegate void StatusChangedDelegate(Page page);
}
