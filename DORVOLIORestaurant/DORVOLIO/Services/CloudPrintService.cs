using System;
using System.Net;
using System.Text;

namespace DORVOLIO.Services
{
    /// <summary>
    /// Sends print jobs to a cloud print relay instead of a local printer. A job is one message
    /// "‰prn‰{printer key}‰{ESC/POS data}‰end", posted as UTF-8 text to the relay's address.
    /// </summary>
    public class CloudPrintService
    {
        /// <summary>The relay used when none is given to the constructor.</summary>
        public static string DefaultRelayUrl { get; set; }

        public string RelayUrl { get; }

        public CloudPrintService(string relayUrl)
        {
            RelayUrl = relayUrl ?? DefaultRelayUrl;
        }

        /// <summary>Sends one message to the relay; throws when there is no relay or it fails.</summary>
        public void 聊天(string message)
        {
            if (string.IsNullOrWhiteSpace(RelayUrl))
                throw new InvalidOperationException("No cloud print relay is set.");
            using (var client = new WebClient { Encoding = Encoding.UTF8 })
            {
                client.Headers[HttpRequestHeader.ContentType] = "text/plain; charset=utf-8";
                client.UploadString(RelayUrl, message);
            }
        }
    }
}
