namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>Names and messages of the NTFS permission reader.</summary>
    internal static class Localization
    {
        internal const string FailedGetPermissions = "Failed to get permissions";
        internal const string ItemNotHaveRights = "The item has no access rights: ";
        internal const string UserGroupNotFound = "The user or group {0} was not found.";
        internal const string RootPath = "WinNT:";
        internal const string Domain = "Domain";
        internal const string UNC = @"\\";
    }

    /// <summary>
    /// A hidden string table whose class is not among the sources: its accessor is declared so its
    /// callers compile and answers an empty string; nothing is decoded.
    /// </summary>
    internal static class Text
    {
        internal static class lnyz
        {
            internal static string mkyz(int offset, int length) { return string.Empty; }
        }
    }

    /// <summary>Names a property from an expression, for change notifications.</summary>
    internal static class PropertyNameHelper
    {
        internal static string GetPropertyName<T, TValue>(System.Linq.Expressions.Expression<System.Func<T, TValue>> property)
        {
            return ((System.Linq.Expressions.MemberExpression)property.Body).Member.Name;
        }
    }
}
