/*
 * Tests for the config file, the database connection settings file, the named pipe pair, the
 * service debug log and manager, and the multi-value map. Several tests use process-wide state:
 * static events, which get a handler that is detached in finally; the SystemDrive variable; and
 * the named pipe's static ends, which are read through reflection to wait on the connection and on
 * the client thread. Files go under the temp folder with a Guid in the name.
 */
using System;
using System.Collections.Generic;
using System.IO;
using File = System.IO.File;
using System.ServiceProcess;
using System.Threading;
using ValreRa.NetzFrame;
using ValreRa.NetzFrame.Comm;
using ValreRa.NetzFrame.Containers;
using ValreRa.NetzFrame.Data.@base.Objects;
using ValreRa.NetzFrame.Data.HardDrive;
using ValreRa.NetzFrame.Events;
using ValreRa.NetzFrame.Exceptions;
using ValreRa.NetzFrame.Service;
using Xunit;

namespace ValreRa.Tests
{
    public class AppConfigFileTests
    {
        [Fact]
        public void WrittenSettingsAreReadBackAndListed()
        {
            // Writing the same key twice keeps the later value, so two is what is read back and
            // listed.
            AppConfigFile.Write("AppConfigFileTest", "one");
            AppConfigFile.Write("AppConfigFileTest", "two");
            AppConfigFile.Write("AppConfigFileTestSecret", "pw", true);
            Assert.Equal("two", AppConfigFile.ReadConfig("AppConfigFileTest"));
            // With true as the third argument, the stored value is not pw itself; only a read that
            // also passes true gives pw back.
            Assert.NotEqual("pw", AppConfigFile.ReadConfig("AppConfigFileTestSecret"));
            Assert.Equal("pw", AppConfigFile.ReadConfig("AppConfigFileTestSecret", true));
            // With no handler attached to AppSettingsPairFound, listing is expected to throw. With
            // a handler attached, each pair is reported to it.
            Assert.Throws<AppException>(() => AppConfigFile.FindAppConfigPairs(false));
            var pairs = new Dictionary<string, string>();
            ValreRa.NetzFrame.Data.HardDrive.VoidStringStringParamEventHandler found = (k, v) => pairs[k] = v;
            AppConfigFile.AppSettingsPairFound += found;
            try { AppConfigFile.FindAppConfigPairs(false); }
            finally { AppConfigFile.AppSettingsPairFound -= found; }
            Assert.Equal("two", pairs["AppConfigFileTest"]);
        }
    }

    public class DbConnectInitZFileTests
    {
        [Fact]
        public void DescriptionSetsTheProductAndTheProductItsProvider()
        {
            string path = Path.Combine(Path.GetTempPath(), "ValreRa.Tests." + Guid.NewGuid().ToString("N") + ".wwd.ini");
            IDbConnectConfig c = new DbConnectInitZFile(path);
            // The description picks the product type, and the product type picks the provider:
            // Oracle gives OracleClient, and Access gives Odbc.
            c.DatabaseProductDescription = "Oracle Database";
            Assert.Equal(DatabaseProductType.Oracle, c.DatabaseProductType);
            Assert.Equal(DataProviderType.OracleClient, c.DataProviderType);
            c.DatabaseProductType = DatabaseProductType.Access;
            Assert.Equal(DataProviderType.Odbc, c.DataProviderType);
            // The match is case-sensitive: a lower-case description is refused, and the product
            // stays Access.
            Assert.Throws<AppException>(() => c.DatabaseProductDescription = "oracle database");
            Assert.Equal(DatabaseProductType.Access, c.DatabaseProductType);

            c.Server = "db.local"; c.Database = "Sales"; c.UserName = "sa";
            // Server, database and user are not enough; setting the password through the true
            // indexer is what makes the data count as not blank.
            Assert.False(c.DataNotBlank());
            c[true] = "pw";
            Assert.True(c.DataNotBlank());
            c.Enabled = true;
            Assert.True(c.WriteToDisk());
            // The password is written, since it reads back below, but not as =pw in plain text.
            Assert.DoesNotContain("=pw", File.ReadAllText(path));

            IDbConnectConfig again = new DbConnectInitZFile(path);
            again.Open(FileOpenMode.Read);
            Assert.Equal(DataProviderType.Odbc, again.DataProviderType);
            Assert.True(again.Enabled);
            Assert.Equal("pw", again[true]);
            File.Delete(path);
            // A settings file with a null path is expected to fail on WriteToDisk with
            // AppException.
            Assert.Throws<AppException>(() => ((IDbConnectConfig)new DbConnectInitZFile(null)).WriteToDisk());
        }
    }

    public class NamedPipeTests
    {
        [Fact]
        public void LinesSentByTheServerReachTheClient()
        {
            string pipe = "ValreRa.Tests." + Guid.NewGuid().ToString("N");
            string got = null;
            var received = new AutoResetEvent(false);
            VoidStringParamEventHandlerRef handler = (ref string s) => { got = s; received.Set(); };
            // The handler is attached once for both rounds and is detached only in the last
            // finally.
            NamedPipe.Client.Received += handler;
            // Both ends are closed and opened again under the same name.
            for (int round = 1; round <= 2; round++)
            try
            {
                NamedPipe.Server.Open(pipe);
                NamedPipe.Client.Open(".", pipe);
                // Send writes at once, so it waits for the client to be connected.
                var server = (System.IO.Pipes.NamedPipeServerStream)typeof(NamedPipe.Server)
                    .GetField("mps", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static).GetValue(null);
                // SpinUntil returns false after 5 seconds without a connection, which fails the
                // round instead of hanging on Send.
                Assert.True(SpinWait.SpinUntil(() => server.IsConnected, 5000));
                NamedPipe.Server.Send("SEND");
                Assert.True(received.WaitOne(5000));
                Assert.Equal("SEND", got);
            }
            finally
            {
                if (round == 2) NamedPipe.Client.Received -= handler;
                NamedPipe.Server.Close();
                NamedPipe.Client.Close();
                // The client's thread ends once the server has closed its end.
                ((Thread)typeof(NamedPipe.Client).GetField("mt", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static).GetValue(null)).Join(5000);
            }
        }
    }

    public class ServiceTests
    {
        [Fact]
        public void DebugLogAppendsToTheFileOfTheThread()
        {
            // SystemDrive is pointed at a temp folder, so Local.NetzFolderLocation and the Logs
            // folder under it lie there.
            System.Environment.SetEnvironmentVariable("SystemDrive", Path.Combine(Path.GetTempPath(), "ValreRa.Tests.Drive"));
            string name = "Test-" + Guid.NewGuid().ToString("N");
            // The log file is named after the calling thread, so a thread with a fresh name writes
            // a file of its own that holds just these two lines.
            var thread = new Thread(() =>
            {
                ValreRa.NetzFrame.Service.Debug.Log("first");
                // An exception is logged by its message, so the line ends with second.
                ValreRa.NetzFrame.Service.Debug.Log(new InvalidOperationException("second"));
            }) { Name = name };
            thread.Start();
            thread.Join();
            string[] lines = File.ReadAllLines(Local.NetzFolderLocation + @"Logs\Debug-" + name + ".log");
            Assert.Equal(2, lines.Length);
            Assert.EndsWith(": first", lines[0]);
            Assert.EndsWith(": second", lines[1]);
        }

        [Fact]
        public void OpenAsksForEachServiceByNumber()
        {
            var asked = new List<byte>();
            Manager.AttachServiceEventHander attach = (ref byte n, out ServiceBase s) =>
            {
                asked.Add(n);
                s = new ServiceBase { ServiceName = "Test" + n };
            };
            Manager.AttachService += attach;
            // Open(3) is expected to raise AttachService once each for 1, 2 and 3, in that order,
            // and each time to get a service back through the out parameter.
            try { Manager.Open(3); }
            finally { Manager.AttachService -= attach; }
            Assert.Equal(new byte[] { 1, 2, 3 }, asked);
        }
    }

    public class ContainerTests
    {
        [Fact]
        public void MultiMapKeepsEveryValueOfAKey()
        {
            var map = new MultiMap<string, int>();
            Assert.True(map.Add("a", 1));
            map.Add("a", 2);
            map.Add("b", 3);
            Assert.Equal(new[] { 1, 2 }, map.GetList("a"));
            // GetValue gives the first value of the key that passes the test, here 2, and gives
            // default(int), 0, for a key not in the map.
            Assert.Equal(2, map.GetValue("a", v => v > 1));
            Assert.Equal(0, map.GetValue("z", v => true));
            // A key with no matching value gives an empty list, while an unknown key gives null.
            Assert.Empty(map.GetList("a", v => v > 5));
            Assert.Null(map.GetList("z", v => true));
            bool removed;
            // Remove returns all values of the key and sets removed; a second Remove of the same
            // key gives null and false.
            Assert.Equal(new[] { 1, 2 }, map.Remove("a", out removed));
            Assert.True(removed);
            Assert.Null(map.Remove("a", out removed));
            Assert.False(removed);
            Assert.Equal(new[] { "b" }, map.GetKeys());
            Assert.Equal(new List<string> { "b" }, map.GetKeys2());
        }
    }
}
