/*
 * Turns the event-based GetViewCollection and GetView calls of a ViewManagement.Views service into
 * awaitable Tasks. Each call creates a TaskCompletionSource, subscribes a completion handler and
 * starts the request with that source as user state. The handler then completes the task with the
 * result, the error or a cancellation.
 */
using System.Xml;
using System.Xml.XPath;
using System.Threading.Tasks;
using ViewManagement = Pelvera.DocKIT.Utilities.ViewManagement;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public class ViewSoapRequestHandler
    {
        public static Task<XmlNode> GetViewCollectionAsync(ViewManagement.Views service, string listId)
        {
            var tcs = new TaskCompletionSource<XmlNode>();

            // Handlers from earlier calls stay subscribed and also receive this event, so the
            // UserState check below lets each handler complete only its own task.
            service.GetViewCollectionCompleted += (s, e) =>
            {
                if (e.UserState != tcs)
                {
                    return;
                }

                // An error takes precedence over the Cancelled flag.
                if (e.Error != null)
                {
                    tcs.TrySetException(e.Error);
                }
                else if (e.Cancelled)
                {
                    tcs.TrySetCanceled();
                }
                else
                {
                    tcs.TrySetResult(e.Result);
                }
            };

            // tcs is passed as the user state, and the handler ignores completions whose
            // e.UserState belongs to another call on the same service instance.
            service.GetViewCollectionAsync(listId, tcs);
            return tcs.Task;
        }

        public static Task<XmlNode> GetViewAsync(ViewManagement.Views service, string listId, string viewName)
        {
            var tcs = new TaskCompletionSource<XmlNode>();

            service.GetViewCompleted += (s, e) =>
            {
                if (e.UserState != tcs)
                {
                    return;
                }

                if (e.Error != null)
                {
                    tcs.TrySetException(e.Error);
                }
                else if (e.Cancelled)
                {
                    tcs.TrySetCanceled();
                }
                else
                {
                    tcs.TrySetResult(e.Result);
                }
            };

            // Same user-state matching as GetViewCollectionAsync.
            service.GetViewAsync(listId, viewName, tcs);
            return tcs.Task;
        }
    }
}
