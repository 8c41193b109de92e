using System;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Threading.Tasks;

namespace DORVOLIO.Services
{
    /// <summary>Calls an HTTP API and returns the body of its answer.</summary>
    public class RestService
    {
        /// <summary>
        /// Sends body with the given method and content type. A non-empty token goes in the header
        /// tokenName and, with a scheme, as "Authorization: scheme token". acceptAnyCertificate
        /// takes the server's certificate as it is; returnErrorBody gives back the body of a
        /// failed answer instead of throwing.
        /// </summary>
        public async Task<string> fetch(string url, string body, string method, string contentType, string tokenName, string token,
            string scheme, string accept, bool acceptAnyCertificate, bool returnErrorBody)
        {
            var handler = new HttpClientHandler();
            if (acceptAnyCertificate)
                handler.ServerCertificateCustomValidationCallback = (_, _, _, _) => true;
            using (var client = new HttpClient(handler))
            using (var request = new HttpRequestMessage(new HttpMethod(method), url))
            {
                if (body != null && method != "GET")
                    request.Content = new StringContent(body, Encoding.UTF8, contentType);
                if (!string.IsNullOrEmpty(token))
                {
                    if (!string.IsNullOrEmpty(tokenName)) request.Headers.TryAddWithoutValidation(tokenName, token);
                    if (!string.IsNullOrEmpty(scheme)) request.Headers.Authorization = new AuthenticationHeaderValue(scheme, token);
                }
                if (!string.IsNullOrEmpty(accept))
                    request.Headers.Accept.ParseAdd(accept);
                using (var response = await client.SendAsync(request))
                {
                    var text = await response.Content.ReadAsStringAsync();
                    if (!response.IsSuccessStatusCode && !returnErrorBody)
                        throw new HttpRequestException($"{(int)response.StatusCode} {response.ReasonPhrase}: {text}");
                    return text;
                }
            }
        }
    }
}
