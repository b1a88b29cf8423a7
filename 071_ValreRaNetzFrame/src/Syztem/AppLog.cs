/*
 * Writes error and information entries to the Windows event log under the source appName, and
 * registers that source in the Application log when it is missing.
 */
using System.Diagnostics;

namespace ValreRa.NetzFrame.Syztem
{
    public static class AppLog
    {
        public static void WriteError(string appName, string message)
        {
            // Registering a new source normally needs administrative rights.
            if (!EventLog.SourceExists(appName))
                EventLog.CreateEventSource(appName, "Application");
            EventLog.WriteEntry(appName, message, EventLogEntryType.Error);
        }

        public static void WriteInfo(string appName, string message)
        {
            if (!EventLog.SourceExists(appName))
                EventLog.CreateEventSource(appName, "Application");
            EventLog.WriteEntry(appName, message, EventLogEntryType.Information);
        }
    }
}
