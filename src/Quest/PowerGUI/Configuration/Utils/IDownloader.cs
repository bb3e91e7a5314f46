/*
 * Contract for a disposable file downloader with settable credentials, proxy and base address. It
 * offers a blocking download and an asynchronous one that can be cancelled and reports progress
 * and completion through events, while IsBusy tells whether a download is in progress.
 */
using System;
using System.Net;
using System.ComponentModel;
using System.Security.Permissions;

namespace Quest.PowerGUI.Configuration.Utils
{
    public interface IDownloader: IDisposable
    {
        ICredentials Credentials { get; set; }
		[HostProtection(SecurityAction.LinkDemand, ExternalThreading = true)]
		void DownloadFile(Uri address, string fileName);
		[HostProtection(SecurityAction.LinkDemand, ExternalThreading = true)]
		void DownloadFileAsync(Uri address, string fileName);

        void CancelAsync();
        event DownloadProgressChangedEventHandler DownloadProgressChanged;
        event AsyncCompletedEventHandler DownloadFileCompleted;
        IWebProxy Proxy { get; set; }
        string BaseAddress { get; set; }
        bool IsBusy { get; }
    }
}
