/*
 * RoleManager is a collector nested in the validate dialog. It is built with a site URL, a version
 * family, a definition type and a caller's list, and returns those three values through its
 * interface properties. Its public OnCollect appends one string to that list for each result it
 * receives. The list is kept by reference, so the caller sees every addition. Its prepare, end and
 * explicitly implemented collect callbacks do nothing.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Markup;

namespace DockitMigrator.View.DMSHome
{
    /// <summary>
    /// Interaction logic for ValidateDialog.xaml
    /// </summary>
    public partial class ValidateDialog : Window, IComponentConnector
    {
        public class RoleManager : __n8831e52a606fea458d2c00e5.__n5bf9ea6793cfa0ce69a8323e, __n8831e52a606fea458d2c00e5.X67h0Z, __n8831e52a606fea458d2c00e5.dgJFgZ, __n8831e52a606fea458d2c00e5.__nf0dd661e32956137fd58a1ea, __n8831e52a606fea458d2c00e5.weXdf
    {
            private __n8831e52a606fea458d2c00e5.__nc38c9d72ccff07e0c0d0b7eb.DefinitionType definitionType;
            private Pelvera.SharePoint.Remoting.SPVersionFamily versionFamily;
            private List<string> permissionLevels;
            private string siteUrl;

            /// <summary>
            /// Permissionlevels must not be null, because OnCollect adds to it without a check.
            /// </summary>
            public RoleManager(string url, Pelvera.SharePoint.Remoting.SPVersionFamily family, __n8831e52a606fea458d2c00e5.__nc38c9d72ccff07e0c0d0b7eb.DefinitionType type, List<string> Permissionlevels)
            {
                this.definitionType = type;
                this.versionFamily = family;
                this.permissionLevels = Permissionlevels;
                this.siteUrl = url;
        }

            public void OnCollect(__n8831e52a606fea458d2c00e5.__nac89c6f4c3baaaebcfa10cd7 result)
            {
                // The cast throws InvalidCastException for a result of any other type, so only
                // results of that type may reach this method.
                __n8831e52a606fea458d2c00e5.AteFvZ roleDefinition = ((__n8831e52a606fea458d2c00e5.AteFvZ)(object)result);
                this.permissionLevels.Add(roleDefinition.K1pfV());
        }

            /// <summary>
            /// Returns an empty name rather than null.
            /// </summary>
            string __n8831e52a606fea458d2c00e5.__n5bf9ea6793cfa0ce69a8323e.Name
            {
        get
        {
            return string.Empty;
                }
            }

            __n8831e52a606fea458d2c00e5.__nc38c9d72ccff07e0c0d0b7eb.DefinitionType __n8831e52a606fea458d2c00e5.__n5bf9ea6793cfa0ce69a8323e.Type
    {
      get
      {
                    return this.definitionType;
        }
      }

      Pelvera.SharePoint.Remoting.SPVersionFamily __n8831e52a606fea458d2c00e5.X67h0Z.Family
      {
        get
        {
          return this.versionFamily;
        }
      }

          string __n8831e52a606fea458d2c00e5.dgJFgZ.Url
    {
      get
      {
                return this.siteUrl;
        }
      }

      void __n8831e52a606fea458d2c00e5.dgJFgZ.OnEndCollect()
      {
      }

      void __n8831e52a606fea458d2c00e5.dgJFgZ.OnPrepareCollect(int total)
      {
        }

      /// <summary>
      /// This explicit implementation is empty, so a call made through that interface adds nothing
      /// to the list.
      /// </summary>
      void __n8831e52a606fea458d2c00e5.__nf0dd661e32956137fd58a1ea.OnCollect(__n8831e52a606fea458d2c00e5.__nac89c6f4c3baaaebcfa10cd7 result)
      {
        }
    }
    }
}
