/*
 * Supplies the vector icons and the brush for a tile-style menu, and builds that menu as an
 * observable list. MetroMenuResources turns resource path-markup strings into Geometry objects on
 * demand, and MetroMenu reads those geometries while filling its collection. A MetroMenu is filled
 * once, in its constructor, and only when the option passed in matches one resource value; any
 * other option leaves Menu empty.
 */
namespace DockitMigrator.View.DMSHome
{
    public class MetroMenuResources
    {
        /// <summary>
        /// Each getter calls Geometry.Parse on every access, so callers get a new Geometry each
        /// time. A malformed markup string raises its FormatException where the property is read,
        /// not at startup.
        /// </summary>
        public static class Logo
        {
            public static System.Windows.Media.Geometry Office { get { return System.Windows.Media.Geometry.Parse(Resources.x0f17); } }
            public static System.Windows.Media.Geometry User { get { return System.Windows.Media.Geometry.Parse(Resources.x0f16); } }
            public static System.Windows.Media.Geometry Permission { get { return System.Windows.Media.Geometry.Parse(Resources.x0f15); } }
            public static System.Windows.Media.Geometry ActiveSync { get { return System.Windows.Media.Geometry.Parse(Resources.x0f14); } }
            public static System.Windows.Media.Geometry Messaging { get { return System.Windows.Media.Geometry.Parse(Resources.x0f13); } }
            public static System.Windows.Media.Geometry MailboxOptions { get { return System.Windows.Media.Geometry.Parse(Resources.x0f12); } }
            public static System.Windows.Media.Geometry Domain { get { return System.Windows.Media.Geometry.Parse(Resources.x0f11); } }
            public static System.Windows.Media.Geometry Compliance { get { return System.Windows.Media.Geometry.Parse(Resources.x0f10); } }
            public static System.Windows.Media.Geometry Migration { get { return System.Windows.Media.Geometry.Parse(Resources.x0f09); } }
            public static System.Windows.Media.Geometry Provision { get { return System.Windows.Media.Geometry.Parse(Resources.x0f08); } }

            public static System.Windows.Media.Geometry Settings { get { return System.Windows.Media.Geometry.Parse(Resources.x0f07); } }
            public static System.Windows.Media.Geometry Impersonation { get { return System.Windows.Media.Geometry.Parse(Resources.x0f20); } }
            public static System.Windows.Media.Geometry Reports { get { return System.Windows.Media.Geometry.Parse(Resources.x0f06); } }
            public static System.Windows.Media.Geometry Tools { get { return System.Windows.Media.Geometry.Parse(Resources.x266b); } }
            public static System.Windows.Media.Geometry Help { get { return System.Windows.Media.Geometry.Parse(Resources.x2139); } }
            public static System.Windows.Media.Geometry About { get { return System.Windows.Media.Geometry.Parse(Resources.x2139); } }
            public static System.Windows.Media.Geometry Tick { get { return System.Windows.Media.Geometry.Parse(Resources.x2714); } }
            public static System.Windows.Media.Geometry Cross { get { return System.Windows.Media.Geometry.Parse(Resources.x2718); } }
            public static System.Windows.Media.Geometry Star { get { return System.Windows.Media.Geometry.Parse(Resources.x2714); } }
            public static System.Windows.Media.Geometry Exit { get { return System.Windows.Media.Geometry.Parse(Resources.x2BC0); } }
        }

        public static class CustomColor
        {
            /// <summary>
            /// Builds a new opaque brush on each read (alpha 255, red 0, green 114, blue 198), so
            /// changing one returned brush does not affect the others.
            /// </summary>
            public static System.Windows.Media.SolidColorBrush Blue
            {
                get { return new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 0, 114, 198)); }
            }
        }
    }

    public class MetroMenu
    {
        /// <summary>
        /// Created first in the constructor, so Menu returns a collection even when filling it
        /// throws.
        /// </summary>
        System.Collections.ObjectModel.ObservableCollection<DockitMigrator.View.DMSHome.MetroMenuItem> menu;

        /// <summary>
        /// Exposes the live collection itself, so items added to it raise change notifications to
        /// anything bound to it.
        /// </summary>
        public System.Collections.ObjectModel.ObservableCollection<DockitMigrator.View.DMSHome.MetroMenuItem> Menu { get { return menu; } }

        public MetroMenu(string option)
        {
            try
            {
                menu = new System.Collections.ObjectModel.ObservableCollection<DockitMigrator.View.DMSHome.MetroMenuItem>();

                // The comparison is by string value; for any other option no items are added and
                // Menu stays empty.
                if (option == Resources.x007F)
                {
                    GetDockitMenu();
                }
            }
            catch (System.Exception ex)
            {
                // Only the exception message is logged and nothing is rethrown, so construction
                // still succeeds. If GetDockitMenu fails part way, the items added before the
                // failure stay in the menu.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.x007D, Resources.x007E, ex.Message);
            }
        }
        
        /// <summary>
        /// Adds five items in a fixed order, which is their order in the collection. The first
        /// three pass the Cross geometry as the third argument and the last two pass Star.
        /// </summary>
        void GetDockitMenu()
        {
            menu.Add(new MetroMenuItem(Resources.x0084, MetroMenuResources.Logo.Migration, MetroMenuResources.Logo.Cross));
            menu.Add(new MetroMenuItem(Resources.x0085, MetroMenuResources.Logo.Reports, MetroMenuResources.Logo.Cross));
            menu.Add(new MetroMenuItem(Resources.x0086, MetroMenuResources.Logo.Tools, MetroMenuResources.Logo.Cross));
            menu.Add(new MetroMenuItem(Resources.x0087, MetroMenuResources.Logo.Help, MetroMenuResources.Logo.Star));
            menu.Add(new MetroMenuItem(Resources.x0088, MetroMenuResources.Logo.Exit, MetroMenuResources.Logo.Star));
        }
    }
}
