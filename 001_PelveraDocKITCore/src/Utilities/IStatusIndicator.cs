/*
 * Progress display contract covering message and status text, percentage progress, spinner
 * visibility, a cancellation source and closing the dialog.
 */
namespace Pelvera.DocKIT.Core.Utilities
{
    public interface IStatusIndicator
    {
        void Message(string Message);
		void Action(string status);
		void OverallProgressValue(int percentageCompleted);
		void CircularProgressAction(bool isVisible);
		void CancellationTokenSource(System.Threading.CancellationTokenSource cts);
		void CloseDialog();
    }
}
