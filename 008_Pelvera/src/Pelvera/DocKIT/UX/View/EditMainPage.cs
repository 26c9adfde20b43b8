namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// The home menu's migration tile: the migration work area itself, shown in the menu's page
    /// area beside the tiles, so the menu stays on screen.
    /// </summary>
    public class EditMainPage : MainPage
    {
    }
}
