/*
 * Starts the server as a mono child process on a free loopback port with a new temporary data
 * folder, and hands out remoting proxies to its services; Dispose kills the process and deletes
 * the folder.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;

namespace RSDBService1.Tests
{
    /// <summary>Starts the RS server stand-in on a free port with an empty data folder.</summary>
    public sealed class ServerFixture : IDisposable
    {
        public readonly string Url;
        public readonly string DataFolder = Path.Combine(Path.GetTempPath(), "rsdata-" + Guid.NewGuid().ToString("N"));
        readonly Process server;

        public ServerFixture()
        {
            // Port 0 makes the system choose a free port, which is then released so the server can
            // bind it.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            while (!Directory.Exists(Path.Combine(dir, "stubs"))) dir = Path.GetDirectoryName(dir);
            string config = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory).Parent.Name;
            string exe = Path.Combine(dir, "stubs", "RSDBService1", "bin", config, "net48", "RSDBService1.exe");
            server = Process.Start(new ProcessStartInfo("mono", string.Format("\"{0}\" {1} tcp \"{2}\"", exe, port, DataFolder))
                { UseShellExecute = false, RedirectStandardOutput = true });
            // The server prints this line only after its channel and services are registered, so
            // reading it waits until calls can succeed.
            server.StandardOutput.ReadLine();
            Url = "tcp://localhost:" + port + "/";
        }

        /// <summary>
        /// The server registers each service under its type name.
        /// </summary>
        public T Get<T>() { return (T)Activator.GetObject(typeof(T), Url + typeof(T).Name); }

        public void Dispose()
        {
            server.Kill();
            server.WaitForExit();
            Directory.Delete(DataFolder, true);
        }
    }
}
