/*
 * Tests USZipCodes.GetInfoByZipCode against a local HTTP listener that stands in for the ZIP-code
 * service. ZipService takes a free loopback port and listens on it. It then sets the process-wide
 * default web proxy to that port, so requests that use the default proxy arrive at the listener.
 * Dispose restores the earlier proxy and closes the listener. One test checks the success path for
 * a known ZIP, and the other checks that null and empty input are refused.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlTypes;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using ValreRa.DorviTro;
using Xunit;

namespace ValreRa.Tests
{
    /// <summary>
    /// Stand-in for the ZIP-code web service, on this machine: the HTTP proxy setting sends the
    /// proxy's requests here. It answers GetInfoByZIP from a small table.
    /// </summary>
    internal sealed class ZipService : IDisposable
    {
        private static readonly Dictionary<string, string> Cities = new Dictionary<string, string> { { "78701", "Austin" } };
        private readonly HttpListener mListener = new HttpListener();
        private readonly IWebProxy mProxy = WebRequest.DefaultWebProxy;

        public ZipService()
        {
            // Port 0 lets the system choose a free port. The TcpListener is stopped at once so
            // that HttpListener can bind the same port.
            var free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            int port = ((IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            // The wildcard host matches any host name in the proxied request's absolute URI, as
            // long as the port matches.
            mListener.Prefixes.Add("http://*:" + port + "/");
            mListener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
            WebRequest.DefaultWebProxy = new WebProxy("http://127.0.0.1:" + port + "/");
        }

        private void Serve()
        {
            // Closing the listener in Dispose makes GetContext throw. The catches below then end
            // this background thread quietly.
            try
            {
                while (true)
                {
                    HttpListenerContext c = mListener.GetContext();
                    // If the body has no USZip element, the match fails and Value is empty. The
                    // lookup then misses, for example with "<USZip>78701</USZip>" giving "78701".
                    string zip = Regex.Match(new StreamReader(c.Request.InputStream).ReadToEnd(), "<USZip>(.*)</USZip>").Groups[1].Value;
                    string city;
                    // "78701" yields one Table row with CITY Austin. Any other ZIP leaves
                    // NewDataSet empty.
                    string table = Cities.TryGetValue(zip, out city) ? "<Table><CITY>" + city + "</CITY><ZIP>" + zip + "</ZIP></Table>" : "";
                    byte[] body = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>" +
                        "<GetInfoByZIPResponse xmlns=\"http://www.webserviceX.NET\"><GetInfoByZIPResult><NewDataSet xmlns=\"\">" + table +
                        "</NewDataSet></GetInfoByZIPResult></GetInfoByZIPResponse></soap:Body></soap:Envelope>");
                    c.Response.ContentType = "text/xml; charset=utf-8";
                    c.Response.OutputStream.Write(body, 0, body.Length);
                    c.Response.Close();
                }
            }
            catch (HttpListenerException) { }
            catch (ObjectDisposedException) { }
        }

        public void Dispose()
        {
            // The proxy is restored before Close, so later requests in the process do not go to a
            // closed listener.
            WebRequest.DefaultWebProxy = mProxy;
            mListener.Close();
        }
    }

    public class ZipCodeTests
    {
        [Fact]
        public void ProcedureReturnsTheServiceAnswerAsXml()
        {
            SqlXml xml;
            SqlString message, error;
            using (new ZipService())
                Assert.Equal(1, USZipCodes.GetInfoByZipCode("78701", out xml, out message, out error).Value);
            Assert.Equal("OK", message.Value);
            Assert.True(error.IsNull);
            Assert.Contains("<CITY>Austin</CITY>", xml.Value);
        }

        [Fact]
        public void MissingInputIsRefusedBeforeAnyCall()
        {
            SqlXml xml;
            SqlString message, error;
            // No ZipService runs here. Both inputs must still give -1, "Error" and the
            // required-parameter message, with xml null.
            foreach (string zip in new[] { null, "" })
            {
                Assert.Equal(-1, USZipCodes.GetInfoByZipCode(zip, out xml, out message, out error).Value);
                Assert.Equal("Error", message.Value);
                Assert.Equal("USzipcode input parameter required.", error.Value);
                Assert.True(xml.IsNull);
            }
        }
    }
}
