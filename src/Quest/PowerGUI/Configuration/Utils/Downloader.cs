/*
 * WebClient subclass exposed through IDownloader by explicit members that forward to the inherited
 * WebClient ones. The constructors set default credentials for the server and, when a proxy
 * exists, default network credentials for it. Every request passes through GetWebRequest, where
 * plain HTTP requests get a user agent and a fresh cookie container.
 */
using System;
using System.ComponentModel;
using System.Net;

namespace Quest.PowerGUI.Configuration.Utils
{
    public class Downloader : WebClient, IDownloader
    {
        private string m_UserAgent;

        /// <summary>
        /// Delegates with a null user agent, so HTTP requests use the fixed fallback string.
        /// </summary>
        public Downloader()
            : this(null)
        { }

        /// <summary>
        /// Constructor
        /// </summary>
        public Downloader(string sUserAgent)
        {
            m_UserAgent = sUserAgent;
            this.Credentials = CredentialCache.DefaultCredentials;
            
            // Proxy can be null when none is configured, hence the check before setting its
            // credentials.
            if(this.Proxy != null)
                this.Proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
        }

        /// <summary>
        /// Takes effect from the next request, since GetWebRequest reads the field each time.
        /// </summary>
        public void SetUserAgent(string str)
        {
            m_UserAgent = str;
        }

        protected override WebRequest GetWebRequest(Uri address)
        {
            WebRequest request = base.GetWebRequest(address);

            // Only the http scheme matches, so https and other requests keep WebClient's defaults,
            // with no user agent or cookie container set here. The casts hold because http
            // requests are HttpWebRequest instances.
            if (Uri.UriSchemeHttp == address.Scheme)
            {
                // A null or empty agent falls back to a fixed browser-style string. Each request
                // gets its own empty CookieContainer, so cookies are not carried between requests.
                if (!String.IsNullOrEmpty(m_UserAgent))
                    ((HttpWebRequest)request).UserAgent = m_UserAgent;
                else
                    ((HttpWebRequest)request).UserAgent =
                        "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1)";

                ((HttpWebRequest)request).CookieContainer = new CookieContainer();
            }

            return request;
        }

        #region Implementation IDownloader
        /// <summary>
        /// The explicit IDownloader members only forward to WebClient, so exceptions, events and
        /// busy state are WebClient's own.
        /// </summary>
        void IDownloader.DownloadFile(Uri address, string fileName)
        {
            this.DownloadFile(address, fileName);
        }
        void IDownloader.DownloadFileAsync(Uri address, string fileName)
        {
            this.DownloadFileAsync(address, fileName);
        }
        void IDownloader.CancelAsync()
        {
            this.CancelAsync();
        }
        event DownloadProgressChangedEventHandler IDownloader.DownloadProgressChanged
        {
            add { this.DownloadProgressChanged += value; }
            remove { this.DownloadProgressChanged -= value; }
        }
        event AsyncCompletedEventHandler IDownloader.DownloadFileCompleted
        {
            add { this.DownloadFileCompleted += value; }
            remove { this.DownloadFileCompleted -= value; }
        }
        ICredentials IDownloader.Credentials
        {
            get { return this.Credentials; }
            set { this.Credentials = value; }
        }
        IWebProxy IDownloader.Proxy
        {
            get { return this.Proxy; }
            set { this.Proxy = value; }
        }
        string IDownloader.BaseAddress
        {
            get { return this.BaseAddress; }
            set { this.BaseAddress = value; }
        }
        bool IDownloader.IsBusy
        {
            get { return this.IsBusy; }
        }
        #endregion
        
        /// <summary>
        /// User-agent values naming the program and the action, meant for the constructor or
        /// SetUserAgent. As public static fields that are not readonly, they can be reassigned.
        /// </summary>
        public static string UserAgent_CheckUpdateProduct = String.Format("{0} - check product version", "PowerGUI");
        public static string UserAgent_UpdateProduct = String.Format("{0} - download product", "PowerGUI");
        public static string UserAgent_UpdatePowerPack = String.Format("{0} - download powerpack", "PowerGUI");
    }
}
