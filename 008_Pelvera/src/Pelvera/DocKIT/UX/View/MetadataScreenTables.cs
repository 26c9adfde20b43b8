using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows;
using System.Windows.Interop;
using System.Windows.Media.Imaging;

// The program's own tables and helpers that the metadata screens read and the sources do not
// hold, written from their callers.
namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The metadata file screen's file types, names and messages.</summary>
    internal static class MigrationResources
    {
        internal const string ExcelFileExt = ".xlsx";
        internal const string CSVFileExt = ".csv";
        internal const string MetadataFileSelectFilter = "Metadata files (*.xlsx;*.csv)|*.xlsx;*.csv";
        internal const string SampleMetadataFileName = "SampleMetadata";
        internal const string MetaDataDownloadTemptFileNameFormat = "_{0:yyyyMMddHHmmss}";
        internal const string MetadataDragNDropErrMsg = "Drop one Excel (.xlsx) or CSV (.csv) metadata file.";
        internal const string LogCategory = "Metadata file";
        internal const string MetadataDragDrop = "Dropping a metadata file";
        internal const string CheckBoxClickErrMsg = "Choosing the metadata columns failed";
        internal const string Exception = "Writing the sample metadata file failed";
    }

    /// <summary>The product name the metadata content screen logs under.</summary>
    internal static class ApplicationPackage
    {
        internal const string ProductName = Pelvera.Dockit.Resources.APPINFO.APPLICATIONNAME;
    }

    /// <summary>The shell icons of files, read once for each file type.</summary>
    public static class FileIconCache
    {
        private static readonly Dictionary<string, BitmapSource> _icons = new Dictionary<string, BitmapSource>(StringComparer.InvariantCultureIgnoreCase);

        public static BitmapSource GetFileImage(string path)
        {
            string key = Path.GetExtension(path);
            lock (_icons)
            {
                BitmapSource image;
                if (!_icons.TryGetValue(key, out image) && File.Exists(path))
                {
                    using (Icon icon = Icon.ExtractAssociatedIcon(path))
                        image = Imaging.CreateBitmapSourceFromHIcon(icon.Handle, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions());
                    image.Freeze();
                    _icons[key] = image;
                }
                return image;
            }
        }
    }
}
