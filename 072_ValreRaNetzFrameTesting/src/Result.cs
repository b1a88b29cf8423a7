/*
 * Holds the outcome of one test run: a pass flag, an optional exception, a list of messages and a
 * header naming the tested assembly and type. The constructors differ only in which of these they
 * fill. Anything not supplied gets an empty header, no exception or a fresh empty message list. A
 * caller builds a Result, passes it on, and later writes it through ITestReport.Report, which
 * formats it as CRLF-terminated text lines on the given stream.
 */
using System;
using System.Collections.Specialized;
using System.Diagnostics;
using System.IO;
using System.Reflection;

namespace ValreRa.NetzFrame.Testing
{
    [Serializable]
    public struct Result : ITestReport
    {
        private const string CRLF = "\r\n";
        private readonly bool mbooPassed;
        private readonly Exception mobjException;
        private Header mobjHeader;
        private StringCollection mobjMessages;

        public Result(bool Passed, Exception SystemException, StringCollection Messages)
        {
            // Without a Header argument the header is the default struct, so its names are null
            // and print as empty text, and its timestamp is the DateTime default.
            mobjHeader = new Header();
            mbooPassed = Passed;
            mobjException = SystemException;
            mobjMessages = Messages;
        }

        public Result(bool Passed, Exception SystemException)
        {
            mobjHeader = new Header();
            mbooPassed = Passed;
            mobjException = SystemException;
            mobjMessages = new StringCollection();
        }

        public Result(bool Passed)
        {
            mobjHeader = new Header();
            mbooPassed = Passed;
            mobjException = null;
            mobjMessages = new StringCollection();
        }

        public Result(bool Passed, StringCollection Messages)
        {
            mobjHeader = new Header();
            mbooPassed = Passed;
            mobjException = null;
            mobjMessages = Messages;
        }

        public Result(bool Passed, string Message)
        {
            mobjHeader = new Header();
            mbooPassed = Passed;
            mobjException = null;
            mobjMessages = new StringCollection();
            mobjMessages.Add(Message);
        }

        public Result(bool Passed, Header Header)
        {
            mobjHeader = Header;
            mbooPassed = Passed;
            mobjException = null;
            mobjMessages = new StringCollection();
        }

        public Result(bool Passed, Header Header, Exception SystemException)
        {
            mobjHeader = Header;
            mbooPassed = Passed;
            mobjException = SystemException;
            mobjMessages = new StringCollection();
        }


        public bool Passed
        {
            get { return mbooPassed; }
        }

        public Exception SystemException
        {
            get { return mobjException; }
        }

        public StringCollection Messages
        {
            get
            {
                // A null list, for example from default(Result) or a null Messages argument, is
                // replaced here by an empty one, and that new list is stored back into this
                // instance.
                if (mobjMessages == null) mobjMessages = new StringCollection();
                return mobjMessages;
            }
        }

        /// <summary>
        /// Explicit implementation, so it is reachable only through an ITestReport reference; the
        /// stream is written to but never reassigned.
        /// </summary>
        void ITestReport.Report(ref StreamWriter reportStream)
        {
            Debug.WriteLine("Report : " + mobjHeader.TypeName);
            // With a real header, the first line holds the timestamp, then the assembly name,
            // version and type name, separated by spaces.
            var strReport = mobjHeader.TimeStamp + " " + mobjHeader.AssemblyName + " " + mobjHeader.AssemblyVersion + " " + mobjHeader.TypeName + CRLF;
            strReport = strReport + "Result : " + (Passed ? "Passed" : "Failed") + CRLF;
            foreach (string strMessage in mobjMessages) strReport = strReport + "Message : " + strMessage + CRLF;
            // The exception text is added only for a failed result; a passing result built with an
            // exception leaves it out.
            if (!mbooPassed && mobjException != null) strReport = strReport + "Exception : " + mobjException.Message + CRLF;
            reportStream.Write(strReport);
        }

        [Serializable]
        public struct Header
        {
            private const string mcstrNotAssigned = "N/A";
            private readonly string mstrAssemblyName;
            private readonly string mstrAssemblyVersion;
            private readonly string mstrTypeName;
            private DateTime mdteTimeStamp;
            private string mstrTypeNamespace;

            public Header(ref Assembly SystemAssembly, ref Type SystemType)
            {
                mstrAssemblyName = SystemAssembly.GetName().ToString().Split(',')[0];
                mstrAssemblyVersion = SystemAssembly.GetName().Version.ToString();
                mstrTypeName = SystemType.Name;
                mstrTypeNamespace = SystemType.Namespace;
                // Stamped when the header is built, not when the report is written; TimeStamp
                // formats it with the current culture.
                mdteTimeStamp = DateTime.Now;
            }

            public string AssemblyName
            {
                get { return mstrAssemblyName; }
            }

            public string AssemblyVersion
            {
                get { return mstrAssemblyVersion; }
            }

            public string TypeName
            {
                get { return mstrTypeName; }
            }

            /// <summary>
            /// Same value as AssemblyVersion.
            /// </summary>
            public string Version
            {
                get { return mstrAssemblyVersion; }
            }

            public string TimeStamp
            {
                get { return mdteTimeStamp.ToString(); }
            }
        }
    }
}
