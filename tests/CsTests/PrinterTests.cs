/*
 * Checks bill and ticket printing over the network printer and the cloud relay listeners. Each
 * test sets configuration, builds an order with the inherited helpers, points the global printer
 * setting at the listener and reads back the job file it wrote. The printer and relay settings are
 * static, so the teardown clears them for later tests.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using DORVOLIO.Models.Entity;
using DORVOLIO.Models.Restaurant;
using DORVOLIO.Restaurant;
using DORVOLIO.Services;
using Xunit;

namespace CsTests
{
    /// <summary>Printing to the network printer (127.0.0.1:19100) and the cloud relay (127.0.0.1:18951) of stubs/Printers.</summary>
    public class PrinterTests : DbTest, IDisposable
    {
        /// <summary>
        /// Job files are written here, one new folder per test instance.
        /// </summary>
        readonly string jobs = Path.Combine(Path.GetTempPath(), "cstests-jobs-" + Guid.NewGuid().ToString("N"));

        /// <summary>
        /// Resets the static printer and cloud settings and removes the job folder before the
        /// inherited Dispose runs.
        /// </summary>
        void IDisposable.Dispose()
        {
            G.CFG_Printer = "";
            Rservice.CloudPrint = null;
            if (Directory.Exists(jobs)) Directory.Delete(jobs, true);
            Dispose();
        }

        /// <summary>Runs the print while the network printer stand-in listens, and gives back the one job it wrote.</summary>
        async Task<string> PrintedJob(Func<Task> print)
        {
            using (new Printers.Printer("127.0.0.1:19100", jobs))
            {
                await print();
                // Printing can return before the listener has written its file, so this polls up
                // to 100 times at 100 ms (about 10 s) while the listener is still open.
                for (int i = 0; i < 100 && !Directory.GetFiles(jobs, "*.prn").Any(); i++) Thread.Sleep(100);
            }
            // Single makes the test fail unless exactly one job file exists; it is decoded as
            // GB2312.
            return File.ReadAllText(Directory.GetFiles(jobs, "*.prn").Single(), Encoding.GetEncoding("GB2312"));
        }

        [Fact]
        public async Task A_bill_printed_to_a_network_printer_holds_the_lines_and_the_total()
        {
            // The PrnCnfigTotal text is printed before the total; loadCfg(true) reloads it so the
            // bill uses it.
            S.AddConfig(new configWeb { keyname = "PrnCnfigTotal", kevalue = "TOTAL ", Descr = "x" });
            S.loadCfg(true);
            int id = S.NewOrUpdate(null, "5", "Mesa 5", null).OrderID;
            Line(id, Product(1, "1", "Paella", 12.5m), 2);
            G.CFG_Printer = "127.0.0.1:19100:48";   // address:port:characters a line
            var bill = await PrintedJob(() => S.打印小票ORDER服务回调(id, EnumsRes.PrintType.AllPrinters, new Rservice.PrintOptions { OrderID = id }));   // no preview callback: the bill goes to the printer
            Assert.StartsWith("\u001b@", bill);
            Assert.Contains("2   Paella", bill);
            // 2 x 12.50 gives the line total 25.00, and the bill total is the same 25.00.
            Assert.Contains("12.50 25.00", bill);
            Assert.Contains("TOTAL 25.00", bill);
        }

        [Fact]
        public async Task With_receipt_tape_on_the_bill_is_printed_and_not_only_shown()
        {
            // kReceiptTape is switched on, and the preview callback below returns false; the test
            // still expects the bill text in the printer's job.
            S.AddConfig(new configWeb { keyname = "kReceiptTape", kevalue = "1", Descr = "x" });
            S.loadCfg(true);
            S.AddCategories(new ResCategories { CategoryName = "Platos", PrintGroup = 1 });
            int id = S.NewOrUpdate(null, "5", "Mesa 5", null).OrderID;
            var bill = EnumsRes.PrintType.打印账单211ESC_POS文本生成;
            Line(id, Product(1, "1", "Paella", 12.5m, 1), 2, action: bill.ToString());   // the lines of a ticket carry its type
            G.CFG_Printer = "127.0.0.1:19100:48";
            Assert.Contains("Paella", await PrintedJob(() => S.PrintIt(bill, id, null, (_, _, _) => false, null)));
        }

        [Fact]
        public void A_ticket_for_a_printer_that_does_not_open_reports_the_error()
        {
            // "LPT9" is a printer name that cannot be opened; the first returned entry carries the
            // error.
            Assert.StartsWith("ERR:", Printer_ESC_POS.PrnTicket(S, null, "Mesa 5", "2 x Paella", null, null, "LPT9")[0]);
        }

        [Fact]
        public async Task With_a_cloud_relay_set_the_ticket_goes_to_its_printer_key()
        {
            // The relay URL and token come from configuration, and the test then expects the job
            // under the key P1.
            foreach (var (key, value) in new[] { ("CloudPrintToken", "T1"), ("CloudPrintRelayUrl", "http://127.0.0.1:18951/"), ("ADA501AAAA", "P1") })
                S.AddConfig(new configWeb { keyname = key, kevalue = value, Descr = key });
            S.loadCfg(true);
            using (new Printers.CloudRelay("127.0.0.1:18951", jobs))
            {
                // Must run after loadCfg, while the relay listens, so the service is built from
                // the values just added.
                await S.InitCloudPrintService();
                // An empty printer name sends the ticket to the cloud relay instead of a local
                // printer.
                Assert.Equal("Print sucess!", Printer_ESC_POS.PrnTicket(S, null, "Mesa 5", "2 x Paella", null, null, "")[0]);
            }
            var job = File.ReadAllText(Path.Combine(jobs, "P1.prn"));
            Assert.StartsWith("\u001b@", job);
            Assert.Contains("2 x Paella", job);
        }
    }
}
