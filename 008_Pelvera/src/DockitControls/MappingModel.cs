namespace DockitControls
{
    /// <summary>One saved mapping template in the template lists: its name, file path and icon path data.</summary>
    public class MappingModel
    {
        public string SettingsName { get; set; }
        public string Mappingpath { get; set; }
        public string PathData { get; set; }
    }
}
