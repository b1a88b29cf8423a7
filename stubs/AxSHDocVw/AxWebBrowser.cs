// Stand-in for AxInterop.SHDocVw (the IE WebBrowser ActiveX control), which no registry serves.
// It loads the page itself: a local file, or an http page through WebClient (which uses the
// machine's proxy setting, http_proxy on Mono), and shows the page's title and text. It keeps the
// back/forward history, zooms the text, prints it, and raises BeforeNavigate2 (which can cancel)
// and DocumentComplete as the real control does. Scripts and images are not run or shown; the
// page's sound (<bgsound src>) and video (<img dynsrc>) go to the media player stand-in, and the
// view tells what was played.
// Caller: 049 NetzFrame/Desk/Controls2/WebBrowser.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Net;
using System.Text.RegularExpressions;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using SHDocVw;

namespace AxSHDocVw
{
    public class DWebBrowserEvents2_BeforeNavigate2Event
    {
        public object pDisp, uRL, flags, targetFrameName, postData, headers;
        public bool cancel;
        public DWebBrowserEvents2_BeforeNavigate2Event(object pDisp, object uRL, object flags, object targetFrameName, object postData, object headers, bool cancel)
        {
            this.pDisp = pDisp; this.uRL = uRL; this.flags = flags; this.targetFrameName = targetFrameName;
            this.postData = postData; this.headers = headers; this.cancel = cancel;
        }
    }

    public class DWebBrowserEvents2_DocumentCompleteEvent
    {
        public object pDisp, uRL;
        public DWebBrowserEvents2_DocumentCompleteEvent(object pDisp, object uRL) { this.pDisp = pDisp; this.uRL = uRL; }
    }

    public delegate void DWebBrowserEvents2_BeforeNavigate2EventHandler(object sender, DWebBrowserEvents2_BeforeNavigate2Event e);
    public delegate void DWebBrowserEvents2_DocumentCompleteEventHandler(object sender, DWebBrowserEvents2_DocumentCompleteEvent e);

    public class AxWebBrowser : Control, ISupportInitialize
    {
        private static readonly float[] TextSizes = { 7f, 8.25f, 9.75f, 12f, 14f };
        private readonly RichTextBox mobjView = new RichTextBox { Dock = DockStyle.Fill, ReadOnly = true, BackColor = SystemColors.Window, BorderStyle = BorderStyle.None, Font = new Font("Arial", 9.75f) };
        private readonly List<string> mobjHistory = new List<string>();
        private int mintHistory = -1;
        private mshtml.HTMLDocument mobjDocument;

        public event DWebBrowserEvents2_BeforeNavigate2EventHandler BeforeNavigate2;
        public event DWebBrowserEvents2_DocumentCompleteEventHandler DocumentComplete;

        public AxWebBrowser() { Controls.Add(mobjView); }

        /// <summary>
        /// The state is only stored in this stub, where the real AxHost hands it to the ActiveX
        /// control to restore the control's saved properties.
        /// </summary>
        public AxHost.State OcxState { get; set; }
        public object Document => mobjDocument;
        public string LocationName => mobjDocument == null ? "" : (mobjDocument.title != "" ? mobjDocument.title : mobjDocument.url);

        public void BeginInit() { }
        public void EndInit() { }

        public virtual void Navigate2(ref object URL)
        {
            string url = Convert.ToString(URL);
            var e = new DWebBrowserEvents2_BeforeNavigate2Event(this, url, 0, "", null, "", false);
            BeforeNavigate2?.Invoke(this, e);
            if (e.cancel) return;
            mobjHistory.RemoveRange(mintHistory + 1, mobjHistory.Count - mintHistory - 1);
            mobjHistory.Add(url);
            mintHistory = mobjHistory.Count - 1;
            Load(url);
        }

        public virtual void GoBack() => GoTo(mintHistory - 1);
        public virtual void GoForward() => GoTo(mintHistory + 1);

        public virtual void GoHome()
        {
            object home = Microsoft.Win32.Registry.GetValue(@"HKEY_CURRENT_USER\Software\Microsoft\Internet Explorer\Main", "Start Page", "about:blank") ?? "about:blank";
            Navigate2(ref home);
        }

        /// <summary>
        /// The level argument is ignored, so every refresh reloads the current history entry in
        /// full. The real control uses the level to choose between a normal, an if-expired and a
        /// complete refresh.
        /// </summary>
        public virtual void Refresh2(ref object level) { if (mintHistory >= 0) Load(mobjHistory[mintHistory]); }

        /// <summary>Pages load before Navigate2 returns, so there is never a load to stop.</summary>
        public virtual void Stop() { }

        /// <summary>
        /// Every command other than printing reports supported and enabled here, where the real
        /// control reports the actual state of each command.
        /// </summary>
        public virtual OLECMDF QueryStatusWB(OLECMDID cmdID)
        {
            if (cmdID == OLECMDID.OLECMDID_PRINT && PrinterSettings.InstalledPrinters.Count == 0) return 0;
            return OLECMDF.OLECMDF_SUPPORTED | OLECMDF.OLECMDF_ENABLED;
        }

        /// <summary>
        /// cmdexecopt and pvaOut are ignored, so printing goes straight to the default printer and
        /// never shows a print dialog, where the real control prompts the user when the option asks
        /// it to.
        /// </summary>
        public virtual void ExecWB(OLECMDID cmdID, OLECMDEXECOPT cmdexecopt, ref object pvaIn, ref object pvaOut)
        {
            if (cmdID == OLECMDID.OLECMDID_ZOOM)
            {
                mobjView.Font = new Font(mobjView.Font.FontFamily, TextSizes[Math.Max(0, Math.Min(4, Convert.ToInt32(pvaIn)))]);
                Show();
            }
            else if (cmdID == OLECMDID.OLECMDID_PRINT)
            {
                string[] lines = mobjView.Text.Split('\n');
                int next = 0;
                using (var doc = new PrintDocument { DocumentName = LocationName })
                {
                    doc.PrintPage += (s, p) =>
                    {
                        float y = p.MarginBounds.Top, h = mobjView.Font.GetHeight(p.Graphics);
                        while (next < lines.Length && y + h <= p.MarginBounds.Bottom)
                            p.Graphics.DrawString(lines[next++], mobjView.Font, Brushes.Black, p.MarginBounds.Left, (y += h) - h);
                        p.HasMorePages = next < lines.Length;
                    };
                    doc.Print();
                }
            }
        }

        private void GoTo(int index)
        {
            if (index < 0 || index >= mobjHistory.Count) throw new COMException("Unspecified error", unchecked((int)0x80004005));
            mintHistory = index;
            Load(mobjHistory[index]);
        }

        private void Load(string url)
        {
            string html;
            try
            {
                html = Fetch(url);
            }
            catch (Exception ex)
            {
                html = "<html><head><title>The page cannot be displayed</title></head><body><p>" + WebUtility.HtmlEncode(url) + "</p><p>" + WebUtility.HtmlEncode(ex.Message) + "</p></body></html>";
            }
            mobjDocument = new mshtml.HTMLDocument(url, html);
            mobjDocument.Changed += (s, e) => Show();
            Show();
            foreach (Match media in Regex.Matches(html, "<(?:bgsound\\s[^>]*\\bsrc|img\\s[^>]*\\bdynsrc)=\"([^\"]*)\"", RegexOptions.IgnoreCase))
            {
                string src = media.Groups[1].Value;
                try { mobjView.AppendText("\nPlayed " + src + " (" + MediaPlayer.Player.Play(src) + " bytes)"); }
                catch (Exception ex) { mobjView.AppendText("\nCannot play " + src + ": " + ex.Message); }
            }
            DocumentComplete?.Invoke(this, new DWebBrowserEvents2_DocumentCompleteEvent(this, url));
        }

        private static string Fetch(string url)
        {
            if (url.StartsWith("about:", StringComparison.OrdinalIgnoreCase)) return "";
            if (File.Exists(url)) return File.ReadAllText(url);
            Uri uri;
            if (!Uri.TryCreate(url, UriKind.Absolute, out uri) || uri.Scheme == "") uri = new Uri("http://" + url);
            if (uri.IsFile) return File.ReadAllText(uri.LocalPath);
            using (var client = new WebClient()) return client.DownloadString(uri);
        }

        private new void Show()
        {
            string title = mobjDocument.title;
            mobjView.Text = (title != "" ? title + "\n\n" : "") + mobjDocument.body.innerText;
            if (title == "") return;
            mobjView.Select(0, title.Length);
            mobjView.SelectionFont = new Font(mobjView.Font, FontStyle.Bold);
            mobjView.Select(0, 0);
        }
    }
}
