using Owin;

namespace DocKITWebLibrary
{
    /// <summary>
    /// OWIN startup class that hosts the live-update SignalR hub.
    /// </summary>
    public class SignalRStartup
    {
        public void Configuration(IAppBuilder app)
        {
            // Branch the pipeline here for requests that start with "/signalr"
            app.MapSignalR();
        }
    }
}
