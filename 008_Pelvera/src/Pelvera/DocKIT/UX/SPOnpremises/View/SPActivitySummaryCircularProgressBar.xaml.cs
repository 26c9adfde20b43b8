/*
 * Code-behind for a circular progress bar user control; it only loads its XAML.
 */
using System.Windows.Controls;

using Pelvera.Windows;



namespace Pelvera.DocKIT.UX.SPOnpremises.View

{

    public partial class SPActivitySummaryCircularProgressBar : UserControl

    {

        public SPActivitySummaryCircularProgressBar()

        {

            InitializeComponent();

        }

    }

}
