// Stand-ins for the devices and the server the restaurant back end prints to.
// Printer: a network receipt printer, which takes ESC/POS jobs over TCP (port 9100, or address:port) as
//   Printer_ESC_POS.SocketPrn sends them; it listens on 127.0.0.1 and writes each job's bytes (one connection) to a
//   file of its own, yyyyMMdd-HHmmss-NNN.prn, in the folder given.
// CloudRelay: the cloud print relay that CloudPrintService posts to (the setting CloudPrintRelayUrl); it takes each
//   message "‰prn‰{printer key}‰{data}‰end" (UTF-8 text) over HTTP and adds the job's data to the file of its printer
//   key, {key}.prn, in the folder given; a message in another form, or without a key, is refused (400).
// Run: Printers.exe printer 127.0.0.1:PORT FOLDER   or   Printers.exe relay 127.0.0.1:PORT FOLDER
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace Printers
{
    public class Printer : IDisposable
    {
        readonly TcpListener listener;
        readonly string folder;
        int jobs;

        public Printer(string address, string folder)
        {
            this.folder = folder;
            Directory.CreateDirectory(folder);
            listener = new TcpListener(IPAddress.Parse(address.Split(':')[0]), int.Parse(address.Split(':')[1]));
            listener.Start();
            new Thread(() =>
            {
                try
                {
                    while (true)
                    {
                        var client = listener.AcceptTcpClient();
                        var file = Path.Combine(folder, $"{DateTime.Now:yyyyMMdd-HHmmss}-{++jobs:D3}.prn");
                        ThreadPool.QueueUserWorkItem(_ => Print(client, file));
                    }
                }
                catch (Exception) { }   // the listener was stopped
            }) { IsBackground = true }.Start();
        }

        static void Print(TcpClient client, string file)
        {
            using (client)
            using (var data = new MemoryStream())
            {
                client.GetStream().CopyTo(data);
                File.WriteAllBytes(file + ".part", data.ToArray());
                File.Move(file + ".part", file);
            }
        }

        public void Dispose() => listener.Stop();
    }

    public class CloudRelay : IDisposable
    {
        readonly HttpListener listener = new HttpListener();
        readonly string folder;

        public CloudRelay(string address, string folder)
        {
            this.folder = folder;
            Directory.CreateDirectory(folder);
            listener.Prefixes.Add($"http://{address}/");
            listener.Start();
            listener.BeginGetContext(Accept, null);
        }

        void Accept(IAsyncResult result)
        {
            try
            {
                var context = listener.EndGetContext(result);
                listener.BeginGetContext(Accept, null);
                var message = Regex.Match(new StreamReader(context.Request.InputStream, Encoding.UTF8).ReadToEnd(), "^‰prn‰([^‰]+)‰(.*)‰end$", RegexOptions.Singleline);
                if (message.Success)
                    lock (listener)
                        File.AppendAllText(Path.Combine(folder, string.Concat(message.Groups[1].Value.Select(c => Path.GetInvalidFileNameChars().Contains(c) ? '_' : c)) + ".prn"),
                            message.Groups[2].Value, new UTF8Encoding(false));
                context.Response.StatusCode = message.Success ? 200 : 400;
                var bytes = Encoding.UTF8.GetBytes(message.Success ? "ok" : "not a print message ‰prn‰{printer key}‰{data}‰end");
                context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                context.Response.Close();
            }
            catch (Exception) when (!listener.IsListening) { }
        }

        public void Dispose() => listener.Close();
    }

    static class Program
    {
        static void Main(string[] args)
        {
            using (args[0] == "relay" ? new CloudRelay(args[1], args[2]) : (IDisposable)new Printer(args[1], args[2]))
            {
                Console.WriteLine($"{args[0]} stand-in on {args[1]}, jobs in {Path.GetFullPath(args[2])}");
                Thread.Sleep(Timeout.Infinite);
            }
        }
    }
}
