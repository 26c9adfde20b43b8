namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        partial void ReportRunFailure(string message)
        {
            ShowJobErrorPageAsync(message);
        }
    }
}
