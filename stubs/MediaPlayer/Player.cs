// Stand-in for the media player that Internet Explorer hands a page's sound (<bgsound src>) and
// video (<img dynsrc>) to, a host program this machine lacks. It reads the media from where the
// page names it: a local file, or an http host through WebClient (which uses the machine's proxy
// setting, http_proxy on Mono). It plays nothing.
// Caller: stubs/AxSHDocVw (the IE WebBrowser stand-in).
using System;
using System.IO;
using System.Net;

namespace MediaPlayer
{
    public static class Player
    {
        /// <summary>Reads the whole media file; returns its length in bytes.</summary>
        public static long Play(string url)
        {
            if (File.Exists(url)) return new FileInfo(url).Length;
            Uri uri = new Uri(url);
            if (uri.IsFile) return new FileInfo(uri.LocalPath).Length;
            using (var client = new WebClient()) return client.DownloadData(uri).LongLength;
        }
    }
}
