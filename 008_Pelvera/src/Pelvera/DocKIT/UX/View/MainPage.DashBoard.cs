namespace Pelvera.DocKIT.UX.View
{
    public partial class MainPage
    {
        partial void ShowDashBoard()
        {
            Migration migration = new Migration();
            migration.tiDashBoard.Content = new DashBoard { DataContext = _mainViewModel.DashBoardVModel };
            ccMainContent.Content = migration;
            _mainViewModel.DeskTopMigrationContentControl = ccMainContent;
        }
    }
}
