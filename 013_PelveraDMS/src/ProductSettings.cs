namespace Pelvera.DMS
{
    /// <summary>The product's options for reading metadata files.</summary>
    public class ProductSettings
    {
        /// <summary>The delimiter of the text files read through the Jet text driver.</summary>
        public string JetTextDelimiter { get; set; } = Pelvera.Common.Constants.Configuration.DEFAULT_DELIMITER;
    }
}
