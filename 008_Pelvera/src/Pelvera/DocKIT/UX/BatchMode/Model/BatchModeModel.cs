namespace Pelvera.DocKIT.UX.BatchMode.Model
{
    /// <summary>A sheet of the batch file, as the batch screen lists it.</summary>
    public class BatchModeModel
    {
        public string SheetName { get; set; }
    }
}
