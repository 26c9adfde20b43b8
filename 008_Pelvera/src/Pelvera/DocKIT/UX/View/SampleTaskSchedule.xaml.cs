/*
 * A WPF page whose code-behind does nothing beyond loading its XAML in the constructor. Everything
 * the page shows and does comes from its markup.
 */
using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.UX.Model;
using Pelvera.Dockit;
using System.Windows.Threading;
using System.Data;
using System.Data.SQLite;

using System.Windows.Interop;

using System.Web.UI.HtmlControls;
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
using System.Net.Http.Headers;


using System.Xml.Serialization;
using DataColumn = System.Data.DataColumn;







namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for SampleTaskSchedule.xaml
    /// </summary>
    public partial class SampleTaskSchedule : System.Windows.Controls.Page
    {
        public SampleTaskSchedule()
        {
            // InitializeComponent is generated from the XAML and builds the page's element tree;
            // it must run before any named element is touched.
            InitializeComponent();
        }
    }

}
