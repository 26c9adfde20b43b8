/*
 * Loads the CopyTemplate XAML content; the constructor does nothing beyond InitializeComponent.
 */
using System.CodeDom.Compiler;
using System.Runtime.CompilerServices;
using System.Windows.Controls;
using System.Windows.Markup;

namespace DockitControls.Views
{
	/// <summary>
	/// Interaction logic for CopyTemplate.xaml
	/// </summary>
	public partial class CopyTemplate : UserControl
	{
		public CopyTemplate()
		{
			this.InitializeComponent();
		}
	}
}
