namespace FSUIManagement.Wizard.Pages
{
    /// <summary>The wizard a settings page can move; the file options page keeps one but never calls it.</summary>
    public interface INavigator
    {
    }
}
