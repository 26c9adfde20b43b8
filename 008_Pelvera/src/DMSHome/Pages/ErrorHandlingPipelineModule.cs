using Microsoft.AspNet.SignalR.Hubs;

namespace DMSHome.Pages
{
    /// <summary>
    /// Handles the error that is raised in the pipeline modules. 
    /// </summary>
    public class ErrorHandlingPipelineModule : HubPipelineModule
    {
        /// <summary>
        /// This function raised when there is an error raised in the pipeline module.
        /// </summary>
        /// <param name="exceptionContext"></param>
        /// <param name="invokerContext"></param>
        protected override void OnIncomingError(ExceptionContext exceptionContext, IHubIncomingInvokerContext invokerContext)
        {
            // Shows a modal box on the thread raising the hub error, which blocks that hub call
            // until the box is dismissed.
            System.Windows.MessageBox.Show(exceptionContext.Error.Message);
            // The inner exception is shown separately because the outer message often wraps it;
            // deeper inner exceptions are not shown.
            if (exceptionContext.Error.InnerException != null)
            {
                System.Windows.MessageBox.Show(exceptionContext.Error.InnerException.Message);
            }
            // Calling the base keeps the default pipeline handling of the error after the boxes
            // close.
            base.OnIncomingError(exceptionContext, invokerContext);
        }
    }
}
