using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.UX.Model;
using Pelvera.Dockit;
using Pelvera.Dockit365.Live;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Core.SchemaMapping;
using Pelvera.Dockit365.Common;
using System.Windows.Threading;
using Pelvera.Dockit365.DocKIT.Live;
using Pelvera.Dockit365.Import;
using Pelvera.Utilities.Common;
using Pelvera.Utilities.Model;
using System.Data;
using System.Data.SQLite;
using Pelvera.Dockit.ContentMaping;
using DockitMigrator.Utilities;
using Pelvera.Dockit365.Live.Visibility;

using System.Windows.Interop;

using System.Web.UI.HtmlControls;
using Pelvera.DocKIT.Core.Exporting;
using Pelvera.DocKIT.Core.Importing;
using System.Windows.Media.Animation;
using ComboBox = System.Windows.Controls.ComboBox;
using System.Windows.Controls.Primitives;
using System.Windows.Shapes;
using DataTable = System.Data.DataTable;
using Exception = System.Exception;
using DateTime = System.DateTime;
using Path = System.IO.Path;
using Paragraph = System.Windows.Documents.Paragraph;
using Newtonsoft.Json.Linq;

using System.Net.Http;
using Pelvera.DocKIT.Core.Entities;
using System.Net.Http.Headers;

using Pelvera.DocKIT.Core.Entities.SPMigration.MType;

using System.Xml.Serialization;
using Pelvera.DocKIT.Configuration;
using Pelvera.Dockit.ExtractionRuleExportImport;
using DataColumn = System.Data.DataColumn;
using Pelvera.DocKIT.Core.Entities.AllListDataMigration;
using Dockitlib.Model;
using TranslationRules;


using Pelvera.DocKIT.Core.Entities.AllListFromFolder;





namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for SampleTaskSchedule.xaml
    /// </summary>
    public partial class SampleTaskSchedule : System.Windows.Controls.Page
    {
        /// <summary>
        /// This page builds only its XAML content, an empty Grid. It holds no state and registers
        /// no event handlers, so creating it has no side effects beyond the visual tree.
        /// </summary>
        public SampleTaskSchedule()
        {
            InitializeComponent();
        }
    }

}
