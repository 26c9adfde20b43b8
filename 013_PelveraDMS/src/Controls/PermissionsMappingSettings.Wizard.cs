namespace Pelvera.DMS.Controls
{
    public partial class PermissionsMappingSettings
    {
        /// <summary>Writes the template under the given name, to the file the flags choose as Save(bool, bool) does.</summary>
        public void Save(string templateName, bool _isUserFile, bool _isDomainFile, bool isO365Template)
        {
            TemplateName = templateName;
            IsO365Template = isO365Template;
            Save(_isUserFile, _isDomainFile);
        }
    }
}
