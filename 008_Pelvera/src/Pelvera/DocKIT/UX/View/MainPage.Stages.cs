namespace Pelvera.DocKIT.UX.View
{
    public partial class MainPage
    {
        /// <summary>The stage list the connection screens load.</summary>
        public Stages MigrationActionList = new Stages();
    }
}
