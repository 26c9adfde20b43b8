using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Threading.Tasks;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>
    /// Posts a JSON body to a SharePoint REST address with the session's cookies and returns the
    /// reply's text; a failed status throws.
    /// </summary>
    public static class MoveRenameDocument
    {
        public static async Task<string> MakeRequest(string url, string body, CookieContainer cookies, string formDigest)
        {
            using (var handler = new HttpClientHandler { CookieContainer = cookies ?? new CookieContainer() })
            using (var client = new HttpClient(handler))
            {
                var request = new HttpRequestMessage(HttpMethod.Post, url)
                {
                    Content = new StringContent(body ?? string.Empty, Encoding.UTF8)
                };
                request.Content.Headers.ContentType = MediaTypeHeaderValue.Parse("application/json;odata=verbose");
                request.Headers.Accept.ParseAdd("application/json;odata=verbose");
                if (!string.IsNullOrEmpty(formDigest))
                    request.Headers.Add("X-RequestDigest", formDigest);

                using (var response = await client.SendAsync(request))
                {
                    var text = await response.Content.ReadAsStringAsync();
                    response.EnsureSuccessStatusCode();
                    return text;
                }
            }
        }
    }
}
