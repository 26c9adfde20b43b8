namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The configuration settings panel's messages and the characters its path and key may not hold.</summary>
    public static partial class StringConstants
    {
        public const string EnterFilePathAndKey = "Enter the configuration file path and the environment key.";
        public const string ConfigurtionSettingSpecialChar = "The configuration file path and the environment key cannot contain the characters * ? \" < > |.";
        public const string No = "No";
        public const string ConfigruationSettingsModelChange = "Configuration settings";
        public const string ConfigurationSettingsRestrictChars = "*?\"<>|";
    }
}
