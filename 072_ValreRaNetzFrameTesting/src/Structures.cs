/*
 * Report-writing contract and the event signature used to deliver test results.
 */
using System;
using System.IO;

namespace ValreRa.NetzFrame.Testing
{
    public interface ITestReport
    {
        void Report(ref StreamWriter reportStream);
    }

    [Serializable]
    public delegate void TestedEventHandler(object sender, ResultEventArgs e);
}
