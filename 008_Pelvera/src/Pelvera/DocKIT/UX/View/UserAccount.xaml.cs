/*
 * Code-behind for a user control that only loads its XAML.
 */
using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
	public partial class UserAccount : UserControl
	{

		public UserAccount()
		{
			this.InitializeComponent();
		}
	}
}
