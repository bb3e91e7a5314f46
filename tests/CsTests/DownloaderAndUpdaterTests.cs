/*
 * Tests Downloader and ProductUpdaterBase against a local HTTP listener that answers exactly one
 * request. ServeOnce returns a task that completes with the User-Agent the request carried, so
 * each test can check which agent string the downloader sent. The tests cover a synchronous
 * download with the default agent and an asynchronous download through IDownloader after the agent
 * was changed. They also check that an updater body runs on another thread and completes exactly
 * once.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using Quest.PowerGUI.Configuration.Utils;
using Xunit;

namespace CsTests
{
    public class DownloaderAndUpdaterTests
    {
        /// <summary>Serves one request on 127.0.0.1 and gives the User-Agent it came with.</summary>
        private static Task<string> ServeOnce(byte[] content, out Uri address)
        {
            // Binding to port 0 lets the operating system pick a free port. The listener is
            // stopped again so HttpListener can take the same port.
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            address = new Uri("http://127.0.0.1:" + port + "/update/product.txt");
            HttpListener listener = new HttpListener();
            // HttpListener only accepts prefixes that end with a slash. The download address adds
            // its own path under this prefix.
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            return Task.Run(() =>
            {
                try
                {
                    HttpListenerContext context = listener.GetContext();
                    // Closing the connection and giving the exact length lets the client know
                    // where the body ends.
                    context.Response.KeepAlive = false;
                    context.Response.ContentLength64 = content.Length;
                    context.Response.OutputStream.Write(content, 0, content.Length);
                    context.Response.Close();
                    return context.Request.UserAgent;
                }
                finally
                {
                    // Runs even if GetContext or the write throws, so the port is always released
                    // once the task ends.
                    listener.Close();
                }
            });
        }

        [Fact]
        public void DownloadFileWritesTheFileWithTheDefaultAgent()
        {
            byte[] content = Encoding.UTF8.GetBytes("version=2.0");
            Uri address;
            Task<string> served = ServeOnce(content, out address);
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));

            using (Downloader downloader = new Downloader())
            {
                downloader.DownloadFile(address, file);
            }

            Assert.Equal(content, File.ReadAllBytes(file));
            // Asserts the agent string a Downloader built without arguments sends.
            Assert.Equal("Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1)", served.Result);
        }

        [Fact]
        public void AsyncDownloadThroughTheInterfaceRaisesCompleted()
        {
            byte[] content = Encoding.UTF8.GetBytes("powerpack");
            Uri address;
            Task<string> served = ServeOnce(content, out address);
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Downloader downloader = new Downloader("first agent");
            // SetUserAgent replaces the agent given to the constructor, so the request carries the
            // UpdatePowerPack string and not "first agent".
            downloader.SetUserAgent(Downloader.UserAgent_UpdatePowerPack);
            AsyncCompletedEventArgs completed = null;
            ManualResetEvent done = new ManualResetEvent(false);

            using (IDownloader download = downloader)
            {
                download.DownloadFileCompleted += (sender, e) => { completed = e; done.Set(); };
                download.DownloadFileAsync(address, file);
                // Waits at most 30 seconds, so a download that never completes fails the test
                // instead of hanging it. Disposal happens only after the completion event has
                // fired.
                Assert.True(done.WaitOne(TimeSpan.FromSeconds(30)));
            }

            Assert.Null(completed.Error);
            Assert.Equal(content, File.ReadAllBytes(file));
            Assert.Equal("PowerGUI - download powerpack", served.Result);
        }

        private class CheckingUpdater : ProductUpdaterBase
        {
            public int Checks;

            /// <summary>
            /// The body signals m_StartedEvent, then spins until Stop sets m_Stop. Only after that
            /// does it count the check and call SetComplete.
            /// </summary>
            public void Check()
            {
                Start(() =>
                {
                    m_StartedEvent.Set();
                    while (!m_Stop)
                    {
                        Thread.Sleep(1);
                    }
                    Checks++;
                    SetComplete();
                });
            }
        }

        [Fact]
        public void UpdaterRunsItsBodyOnABackgroundThreadUntilStopped()
        {
            CheckingUpdater updater = new CheckingUpdater();
            int completions = 0;
            updater.CompleteEvt += (sender, e) => completions++;

            updater.Check();
            updater.Stop();

            // Checks reads 1 right after Stop returns. The test therefore expects Stop to wait for
            // the body to finish.
            Assert.Equal(1, updater.Checks);
            Assert.Equal(1, completions);
            // A second Stop, and Stop on an updater that never started, must neither throw nor
            // raise CompleteEvt again.
            updater.Stop();
            new CheckingUpdater().Stop();
            Assert.Equal(1, completions);
        }
    }
}
