using System;

namespace ValreRa.NetzFrame.Desk.Controls
{
    /// <summary>
    /// The store's stream queue beside Qpro. Nothing in the desk queues work on it; Store.Close
    /// stops it with Qpro, so no queued work starts during shutdown.
    /// </summary>
    [Serializable]
    public static class Zream
    {
        private static bool mRun = true;

        public static void Stop()
        {
            mRun = false;
        }
    }
}
