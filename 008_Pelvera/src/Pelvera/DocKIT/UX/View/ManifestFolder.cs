/*
 * Pairs a folder's name with its path as two settable strings.
 */
namespace Pelvera.DocKIT.UX.View
{
    public class ManifestFolder
    {
        public string Name { get; set; }
        public string Path { get; set; }
    }
}
