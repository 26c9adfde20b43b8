using Pelvera.DocKIT.Core.SharePoint;
using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    public class NameValidationTests
    {
        [Fact]
        public void NamesWithCharactersSharePointRefusesAreInvalid()
        {
            Assert.True(SPItemNameValidator.IsValidName("Quarterly report.docx"));
            Assert.False(SPItemNameValidator.IsValidName("Q1 #2.docx"));
            Assert.False(SPItemNameValidator.IsValidName("a|b"));
        }

        [Fact]
        public void UrlLengthIsMeasuredDecoded()
        {
            string path = "https://contoso/" + new string('a', 380);
            Assert.False(SPItemNameValidator.IsUrlLengthExceeded(path + "%20b"));
            Assert.True(SPItemNameValidator.IsUrlLengthExceeded(path + new string('b', 10)));
        }
    }
}
