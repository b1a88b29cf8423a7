// Stand-in for Microsoft.mshtml (the IE document interop), which no registry serves: the loaded
// page as the AxWebBrowser stand-in keeps it (its address, title and body), and the element and
// event object types that 049 WebBrowser's document handlers take.
using System;

namespace mshtml
{
    public interface IHTMLElement
    {
        string tagName { get; }
        string innerHTML { get; set; }
        string innerText { get; }
    }

    public interface IHTMLEventObj
    {
        IHTMLElement srcElement { get; }
        int x { get; }
        int y { get; }
    }

    /// <summary>The page that the browser shows. Setting the body's innerHTML raises Changed, so the browser shows the new body.</summary>
    public class HTMLDocument
    {
        public event EventHandler Changed;
        private readonly Body mobjBody;

        public HTMLDocument(string url, string html)
        {
            this.url = url;
            int start = html.IndexOf("<body", StringComparison.OrdinalIgnoreCase);
            start = start < 0 ? 0 : html.IndexOf('>', start) + 1;
            int end = html.LastIndexOf("</body>", StringComparison.OrdinalIgnoreCase);
            if (end < start) end = html.Length;
            title = Html.Title(html);
            mobjBody = new Body(this, html.Substring(start, end - start));
        }

        public string url { get; }
        public string title { get; }
        public IHTMLElement body => mobjBody;

        private class Body : IHTMLElement
        {
            private readonly HTMLDocument mobjDocument;
            private string mstrHTML;
            public Body(HTMLDocument document, string html) { mobjDocument = document; mstrHTML = html; }
            public string tagName => "BODY";
            public string innerText => Html.Text(mstrHTML);
            public string innerHTML
            {
                get => mstrHTML;
                set { mstrHTML = value ?? ""; mobjDocument.Changed?.Invoke(mobjDocument, EventArgs.Empty); }
            }
        }
    }

    /// <summary>Plain text of a page: tags dropped, block ends as line breaks, entities decoded.</summary>
    public static class Html
    {
        public static string Title(string html)
        {
            var m = System.Text.RegularExpressions.Regex.Match(html, "<title[^>]*>(.*?)</title>", System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.Singleline);
            return m.Success ? System.Net.WebUtility.HtmlDecode(m.Groups[1].Value.Trim()) : "";
        }

        public static string Text(string html)
        {
            const System.Text.RegularExpressions.RegexOptions o = System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.Singleline;
            string s = System.Text.RegularExpressions.Regex.Replace(html, "<(script|style|title)[^>]*>.*?</\\1>", "", o);
            s = System.Text.RegularExpressions.Regex.Replace(s, "\\s+", " ");
            s = System.Text.RegularExpressions.Regex.Replace(s, "<(br|/p|/div|/h[1-6]|/li|/tr|/table|p|li|h[1-6])(\\s[^>]*)?/?>", "\n", o);
            s = System.Text.RegularExpressions.Regex.Replace(s, "<[^>]*>", "");
            s = System.Net.WebUtility.HtmlDecode(s);
            return System.Text.RegularExpressions.Regex.Replace(s, " *\n[ \n]*", "\n").Trim();
        }
    }
}
