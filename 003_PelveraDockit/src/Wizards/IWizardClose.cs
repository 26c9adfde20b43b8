/*
 * Declares an internal interface whose implementers provide a single parameterless Finish method.
 */
using System.Windows.Forms;
using Pelvera.Dockit.Wizards;
using Pelvera.Windows.Application;
using Pelvera.DMS;

namespace Pelvera.Dockit.Wizards
{
	internal interface IWizardClose
	{
		
		void Finish();
	}
	
}
