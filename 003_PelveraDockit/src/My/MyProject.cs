namespace Pelvera.Dockit.My
{
    /// <summary>
    /// The application object and the default form instances that MyApplication reaches through
    /// "My".
    /// </summary>
    internal static class MyProject
    {
        private static MyApplication _application;

        internal static MyApplication Application => _application ??= new MyApplication();

        internal static class Forms
        {
            private static CleanupUninstallWizard _cleanupUninstallWizard;

            internal static CleanupUninstallWizard CleanupUninstallWizard
            {
                get
                {
                    if (_cleanupUninstallWizard == null || _cleanupUninstallWizard.IsDisposed)
                        _cleanupUninstallWizard = new CleanupUninstallWizard();
                    return _cleanupUninstallWizard;
                }
            }
        }
    }
}
