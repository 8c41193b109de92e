/*
 * Starts a MariaDB server of the test class's own: the constructor initialises a fresh data
 * folder, launches the server on port 13306 and waits until a connection opens, and Dispose kills
 * that process and deletes the folder. Tests connect through the Server string, which ends in a
 * semicolon so a Database part can be appended.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using MySqlConnector;

namespace CsTests
{
    /// <summary>
    /// A MariaDB server (Debian's mariadb-server) of the tests' own on 127.0.0.1:13306, its data in a new temp folder;
    /// it is ended by its process id and the folder deleted.
    /// </summary>
    public sealed class MariaDb : IDisposable
    {
        public const string Server = "Server=127.0.0.1;Port=13306;User ID=root;";
        /// <summary>
        /// A new GUID per fixture gives each server its own data folder, socket and pid file.
        /// </summary>
        readonly string _dir = Path.Combine(Path.GetTempPath(), "cstests-mariadb-" + Guid.NewGuid().ToString("N"));
        readonly int _pid;

        public MariaDb()
        {
            var install = Process.Start(new ProcessStartInfo("/usr/bin/mariadb-install-db", $"--no-defaults --datadir={_dir} --user=root --auth-root-authentication-method=normal")
                { UseShellExecute = false, RedirectStandardOutput = true });
            // The output is read to its end before waiting, so a full stdout pipe cannot stall the
            // installer.
            install.StandardOutput.ReadToEnd();
            install.WaitForExit();
            _pid = Process.Start(new ProcessStartInfo("/usr/sbin/mariadbd", $"--no-defaults --datadir={_dir} --port=13306 --bind-address=127.0.0.1 --socket={_dir}/sock --pid-file={_dir}/pid --log-error={_dir}/error.log --user=root")
                { UseShellExecute = false }).Id;
            // Retries every 100 ms while the server starts; the filter stops catching at i = 200,
            // so after about 20 seconds the 201st failure escapes the constructor.
            for (int i = 0; ; i++)
                try
                {
                    using (var c = new MySqlConnection(Server)) c.Open();
                    return;
                }
                catch (MySqlException) when (i < 200) { Thread.Sleep(100); }
        }

        public void Dispose()
        {
            // Pooled connections are dropped first; the server is then killed and awaited, so its
            // files are released before the folder is deleted.
            MySqlConnection.ClearAllPools();
            using (var p = Process.GetProcessById(_pid))
            {
                p.Kill();
                p.WaitForExit();
            }
            Directory.Delete(_dir, true);
        }
    }
}
