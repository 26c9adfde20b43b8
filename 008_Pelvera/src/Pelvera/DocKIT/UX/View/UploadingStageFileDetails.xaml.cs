/*
 * Code-behind for a user control whose constructor only loads its XAML.
 */
using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
	public partial class UploadingStageFileDetails : UserControl
	{
		public UploadingStageFileDetails()
		{
			this.InitializeComponent();
		}
	}
}
