using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using DORVOLIO.Services;
using Xunit;

namespace CsTests
{
    public class PrinterTests
    {
        [Fact]
        public void PrnTicket_sends_the_ticket_to_a_network_printer()
        {
            var printer = new TcpListener(IPAddress.Loopback, 19100);
            printer.Start();
            try
            {
                var received = Task.Run(() =>
                {
                    using (var client = printer.AcceptTcpClient())
                    using (var data = new MemoryStream())
                    {
                        client.GetStream().CopyTo(data);
                        return Encoding.GetEncoding("GB2312").GetString(data.ToArray());
                    }
                });

                var res = Printer_ESC_POS.PrnTicket(null, null, "Mesa 5", "2 x Paella", null, null, "127.0.0.1:19100");

                Assert.Equal("Print sucess!", res[0]);
                Assert.True(received.Wait(10000));
                Assert.StartsWith("\u001b@", received.Result);
                Assert.Contains("2 x Paella", received.Result);
            }
            finally
            {
                printer.Stop();
            }
        }
    }
}
