/*
 * Checks that a test written to the testing contracts raises Tested with a Result, and that the
 * Result's report writes a header line and then result, message and exception lines. DiskTest
 * builds a failing Result whose header comes from its own assembly and type. Report captures what
 * ITestReport.Report writes and reads it back as UTF-8 text.
 */
using System;
using System.IO;
using System.Reflection;
using ValreRa.NetzFrame.Testing;
using Xunit;

namespace ValreRa.Tests
{
    public class TestingContractsTests
    {
        /// <summary>A test as the contracts mean one: it runs and reports its result through Tested.</summary>
        private class DiskTest : ITest
        {
            public event TestedEventHandler Tested;

            public void Test()
            {
                Assembly assembly = typeof(DiskTest).Assembly;
                Type type = typeof(DiskTest);
                // Tested is raised without a subscriber check, so a handler must be attached
                // before Test is called.
                Tested(this, new ResultEventArgs(new Result(false, new Result.Header(ref assembly, ref type), new IOException("Disk is full"))));
            }
        }

        private static string Report(ITestReport result)
        {
            var text = new MemoryStream();
            var writer = new StreamWriter(text);
            result.Report(ref writer);
            // StreamWriter buffers its output, so without this Flush the memory stream could still
            // be empty when it is read.
            writer.Flush();
            return System.Text.Encoding.UTF8.GetString(text.ToArray());
        }

        [Fact]
        public void ATestReportsItsHeaderResultAndException()
        {
            ITest test = new DiskTest();
            Result result = default(Result);
            test.Tested += (sender, e) => result = e.TestResult;
            test.Test();
            // RemoveEmptyEntries drops blank lines, so lines[0] is the header line and lines[1]
            // and lines[2] are the result and exception lines.
            string[] lines = Report(result).Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);
            Assert.EndsWith(" ValreRa.Tests.CS " + typeof(DiskTest).Assembly.GetName().Version + " DiskTest", lines[0]);
            Assert.Equal(new[] { "Result : Failed", "Exception : Disk is full" }, new[] { lines[1], lines[2] });

            string passed = Report(new Result(true, new IOException("ignored")) { Messages = { "first" } });
            Assert.EndsWith("\r\nResult : Passed\r\nMessage : first\r\n", passed);
        }
    }
}
