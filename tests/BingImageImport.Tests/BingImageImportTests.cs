/*
 * Runs the built BingImageImport.exe under mono with one "URL;FOLDER;NAME" argument, against a
 * picture that Serve streams from a loopback socket on a background thread. Each test makes fresh
 * temporary folders, one of them passed as HOME, and then compares the saved file byte for byte
 * with Picture. Parallel runs are turned off for the whole assembly.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace BingImageImport.Tests
{
    /// <summary>
    /// J1: BingImageImport.exe "URL;FOLDER;NAME" run as its users run it, against a picture served
    /// on 127.0.0.1.
    /// </summary>
    public class DownloadTests
    {
        // Larger than 1.5 MB, so a picture cut off at any such size shows.
        private static readonly byte[] Picture = Enumerable.Range(0, 1600000).Select(i => (byte)(i * 7 % 251)).ToArray();

        /// <summary>Serves Picture over HTTP on a free loopback port, to as many requests as
        /// asked; returns the URL.</summary>
        private static string Serve(int requests)
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            new Thread(() =>
            {
                // Exactly this many connections are answered before the listener stops; the thread
                // is a background one, so a client that never connects does not keep the test run
                // alive.
                for (int i = 0; i < requests; i++)
                using (var client = listener.AcceptTcpClient())
                using (var stream = client.GetStream())
                {
                    var request = new StreamReader(stream);
                    // Reads the request headers up to the blank line and ignores their content,
                    // since every request gets the same picture.
                    while (!string.IsNullOrEmpty(request.ReadLine())) { }
                    // Content-Length with Connection: close tells the client where the picture
                    // ends.
                    byte[] head = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK\r\nContent-Type: image/png\r\nContent-Length: " + Picture.Length + "\r\nConnection: close\r\n\r\n");
                    stream.Write(head, 0, head.Length);
                    stream.Write(Picture, 0, Picture.Length);
                }
                listener.Stop();
            }) { IsBackground = true }.Start();
            return "http://127.0.0.1:" + ((IPEndPoint)listener.LocalEndpoint).Port + "/map.png";
        }

        private static Process Run(string argument, string home)
        {
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BingImageImport.exe");
            // Quoting keeps the exe path and the semicolon-joined argument as one argument each.
            var start = new ProcessStartInfo("mono", "\"" + exe + "\" \"" + argument + "\"")
            {
                UseShellExecute = false,
                WorkingDirectory = "/",
            };
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            // Under Mono the Documents folder follows HOME, so the second test can find the
            // fallback copy inside its own folder.
            start.EnvironmentVariables["HOME"] = home;
            var process = Process.Start(start);
            // Waits up to 60 seconds, because the program has to close by itself after saving.
            Assert.True(process.WaitForExit(60000), "the program did not end by itself");
            return process;
        }

        private static string NewFolder()
        {
            string folder = Path.Combine(Path.GetTempPath(), "bing" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            return folder;
        }

        [Fact]
        public void DownloadsTheUrlIntoFolderAndNameThenCloses()
        {
            string folder = NewFolder();
            string url = Serve(1);

            var process = Run(url + ";" + folder + "/;googleraster_1.png", NewFolder());

            Assert.Equal(0, process.ExitCode);
            Assert.Equal(Picture, File.ReadAllBytes(Path.Combine(folder, "googleraster_1.png")));
        }

        [Fact]
        public void WhenTheFolderCannotBeWrittenThePictureLandsInDocuments()
        {
            string home = NewFolder();
            // The first try fails to save, the second downloads again into Documents.
            string url = Serve(2);

            // The "missing" folder is never created, so the first save fails; the exit code is not
            // checked here.
            Run(url + ";" + home + "/missing/;kep.png", home);

            Assert.Equal(Picture, File.ReadAllBytes(Path.Combine(home, "kep.png")));
            // Shows that the program did not create the folder it was given.
            Assert.False(Directory.Exists(Path.Combine(home, "missing")));
        }
    }
}
