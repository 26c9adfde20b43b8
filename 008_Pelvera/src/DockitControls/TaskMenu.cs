/*
 * Supplies menu icons and a brush, and builds menu item lists for the metro navigation bar. Each
 * icon property in MetroMenuResources.Logo parses a geometry string from AppStrings on every read,
 * and CustomColor.Blue returns a new brush on every read. MetroMenu fills an ObservableCollection
 * of MetroMenuItem in its constructor according to a TemplateType: SharePoint gets its own list,
 * and FileShare or any other value gets the file share list. Each item is built from a menu text,
 * one of these geometries and an empty string.
 */
namespace DockitControls
{
    #region using
    using System.Collections.ObjectModel;
    using DockitMigrator.View.DMSHome;
    using System.IO;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Media;
    #endregion


    /// <summary>
    /// Icon geometries and colors used by the menu items in the left nav bar of metro UI.
    /// </summary>
    public class MetroMenuResources
    {
        /// <summary>
        /// Logo Panel.
        /// </summary>
        public class Logo
        {
            /// <summary>
            /// Each read parses the AppStrings path markup anew, so callers get a separate Geometry
            /// each time, and invalid markup makes the getter itself throw.
            /// </summary>
            public static Geometry Office
            {
                get
                {
                    return Geometry.Parse(AppStrings.OfficeGeometry);
                }
            }
            public static Geometry User
            {
                get
                {
                    return Geometry.Parse(AppStrings.UserGeometry);
                }
            }
            public static Geometry Permission
            {
                get
                {
                    return Geometry.Parse(AppStrings.PermissionGeometry);
                }
            }

            public static Geometry ActiveSync
            {
                get
                {
                    return Geometry.Parse(AppStrings.ActiveSyncGeometry);
                }
            }
            public static Geometry Messaging
            {
                get
                {
                    return Geometry.Parse(AppStrings.MessagingGeometry);
                }
            }
            public static Geometry MailboxOptions
            {
                get
                {
                    return Geometry.Parse(AppStrings.MailboxOptionsGeometry);
                }
            }
            public static Geometry Domain
            {
                get
                {
                    return Geometry.Parse(AppStrings.DomainGeometry);
                }
            }
            public static Geometry Compliance
            {
                get
                {
                    return Geometry.Parse(AppStrings.ComplianceGeometry);
                }
            }

            public static Geometry Migration
            {
                get
                {
                    return Geometry.Parse(AppStrings.MigrationGeometry);
                }
            }
            public static Geometry Provision
            {
                get
                {
                    return Geometry.Parse(AppStrings.ProvisionGeometry);
                }
            }


            public static Geometry Settings
            {
                get
                {
                    return Geometry.Parse(AppStrings.SettingsGeometry);
                }
            }

            public static Geometry Impersonation
            {
                get
                {
                    return Geometry.Parse(AppStrings.ImpersonationGeometry);
                }
            }
            public static Geometry Reports
            {
                get
                {
                    return Geometry.Parse(AppStrings.ReportsGeometry);
                }
            }
            public static Geometry About
            {
                get
                {
                    return Geometry.Parse(AppStrings.AboutGeometry);
                }
            }
            public static Geometry Renaming
            {
                get
                {
                    return Geometry.Parse(AppStrings.RenamingGeometry);
                }
            }
            public static Geometry UserMapping
            {
                get
                {
                    return Geometry.Parse(AppStrings.UserMappingGeometry);
                }
            }
            public static Geometry PermissionNew
            {
                get
                {
                    return Geometry.Parse(AppStrings.PermissionNewGeometry);
                }
            }
            public static Geometry UserGroup
            {
                get
                {
                    return Geometry.Parse(AppStrings.UserGroupGeometry);
                }
            }
            public static Geometry SiteList
            {
                get
                {
                    return Geometry.Parse(AppStrings.SiteListGeometry);
                }
            }
            public static Geometry temp1
            {
                get
                {
                    return Geometry.Parse(AppStrings.Temp1Geometry);
                }
            }
            public static Geometry temp2
            {
                get
                {
                    return Geometry.Parse(AppStrings.Temp2Geometry);
                }
            }
            public static Geometry temp3
            {
                get
                {
                    // The temp3 geometry is the icon of the SharePoint Templates entry below.
                    return Geometry.Parse(AppStrings.Temp3Geometry);
                }
            }
        }

        /// <summary>
        /// Common color resources used at multiple controls.
        /// </summary>
        public class CustomColor
        {
            public static SolidColorBrush Blue
            {
                get
                {
                    // Alpha 255 makes the brush opaque, with red 0x00, green 0x72 and blue 0xc6.
                    // Each read builds a new brush, so changing one returned brush leaves the
                    // others unchanged.
                    return new SolidColorBrush(Color.FromArgb(255, 0x00, 0x72, 0xc6));
                }
            }
        }
    }
    /// <summary>
    /// Holds one ordered list of menu items chosen once by template type. The list is fixed after
    /// construction as far as this class goes.
    /// </summary>
    public class MetroMenu
    {
        #region Constructors
        public MetroMenu(TemplateType option)
        {
            // The collection must exist before the switch, because the generator methods add to it
            // directly.
            _menu = new ObservableCollection<MetroMenuItem>();
            switch (option)
            {
                case TemplateType.FileShare:
                    _generateFileShare();
                    break;

                case TemplateType.SharePoint:
                      _generateSharePoint();
                    break;
                // Any TemplateType other than FileShare or SharePoint falls back to the file share
                // items.
                default:

                    _generateFileShare();
                    break;
            }

        }
        #endregion

        #region Private/Public properties
        /// <summary>
        /// Set only in the constructor, so Menu returns the same instance on every read. Because it
        /// is an ObservableCollection, bound controls would see any items added to it later.
        /// </summary>
        private ObservableCollection<MetroMenuItem> _menu;

        /// <summary>
        /// Menu is an observable collection of MetroMenuItems based on the TemplateType .
        /// </summary>
        public ObservableCollection<MetroMenuItem> Menu
        {
            get
            {
                return _menu;
            }
        }
        #endregion

        #region Private/Public methods

        /// <summary>
        /// Generate menu for FileShare migration.
        /// </summary>
        private void _generateFileShare()
        {
           
            // Five entries, in display order: Reports, Users, Domain, Permissions, Renaming.
            // Collection order is the order a bound list shows them in.
            _menu.Add(new MetroMenuItem(AppStrings.ReportsMenuText, MetroMenuResources.Logo.Reports, ""));
            _menu.Add(new MetroMenuItem(AppStrings.UsersMenuText,
                MetroMenuResources.Logo.User, ""));
            _menu.Add(new MetroMenuItem(AppStrings.DomainMenuText, MetroMenuResources.Logo.Domain
                    , ""));
            _menu.Add(new MetroMenuItem(AppStrings.PermissionsMenuText, MetroMenuResources.Logo.PermissionNew,
                ""));
            _menu.Add(new MetroMenuItem(AppStrings.RenamingMenuText, MetroMenuResources.Logo.Renaming
                  , ""));

        }


        /// <summary>
        /// Generate menu for SharePoint migration.
        /// </summary>
        private void _generateSharePoint()
        {
          
            // Six entries: the same first four as the file share menu, then Site List and
            // Templates in place of Renaming.
            _menu.Add(new MetroMenuItem(AppStrings.ReportsMenuText, MetroMenuResources.Logo.Reports, ""));
            _menu.Add(new MetroMenuItem(AppStrings.UsersMenuText,
                MetroMenuResources.Logo.User, ""));
            _menu.Add(new MetroMenuItem(AppStrings.DomainMenuText, MetroMenuResources.Logo.Domain
                    , ""));
           
            _menu.Add(new MetroMenuItem(AppStrings.PermissionsMenuText, MetroMenuResources.Logo.PermissionNew,
                ""));
            _menu.Add(new MetroMenuItem(AppStrings.SiteListMenuText
                , MetroMenuResources.Logo.SiteList, ""));

            _menu.Add(new MetroMenuItem(AppStrings.TemplatesMenuText
                , MetroMenuResources.Logo.temp3, ""));

        }
        #endregion
    }
}
