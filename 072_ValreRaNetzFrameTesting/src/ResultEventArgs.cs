/*
 * Event data wrapping a single test Result, so Tested handlers receive the outcome, messages and
 * exception.
 */
using System;

namespace ValreRa.NetzFrame.Testing
{
    [Serializable]
    public class ResultEventArgs : EventArgs
    {
        private readonly Result mobjTestResult;

        public ResultEventArgs(Result testResult)
        {
            mobjTestResult = testResult;
        }

        public Result TestResult
        {
            get { return mobjTestResult; }
        }
    }
}
