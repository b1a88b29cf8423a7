using System;
using System.Threading;
using ValreRa.NetzFrame.Data.HardDrive;

namespace ValreRa.NetzFrame.Service
{
    /// <summary>
    /// The debug class.
    /// </summary>
    public static class Debug
    {
        #region Fields

        /// <summary>
        /// The thread.
        /// </summary>
        private static readonly Thread mThread;

        /// <summary>
        /// Can run.
        /// </summary>
        private static bool mRun;

        /// <summary>
        /// The log folder.
        /// </summary>
        private static readonly string mDebugLogFolder;

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes static members of the <see cref="Debug"/> class. 
        /// Initializes the debugger.
        /// </summary>
        static Debug()
        {
            // Gets the main log folder
            mDebugLogFolder = Local.NetzFolderLocation + @"Logs";

            // Check if the folder exists
            if (!new Folder().Exists(mDebugLogFolder))

                // Create the folder
                new Folder().Create(mDebugLogFolder);

            // Create the thread
            mThread = new Thread(Looper);
        }
        #endregion

        #region Start

        /// <summary>
        /// Starts the debugger.
        /// </summary>
        public static void Start()
        {
            // Start the thread
            mRun = true;
            // Thread.Start can only be called once per thread object, and the thread is created
            // once in the static constructor, so a second call to Start throws even after Stop.
            mThread.Start();
        }
        #endregion

        #region Stop

        /// <summary>
        /// Stops the debugger.
        /// </summary>
        public static void Stop()
        {
            // Stop the thread
            mRun = false;
        }
        #endregion

        #region Looper

        /// <summary>
        /// The looper.
        /// </summary>
        private static void Looper()
        {
            // Thread name the current thread
            Thread.CurrentThread.Name = @"Debug-Thread";

            // While true
            while (mRun)

                // Set sleep time
                Thread.Sleep(1000);
        }
        #endregion

        #region Log

        /// <summary>
        /// Logs the specified exception.
        /// </summary>
        /// <param name="ex">The exception.</param>
        public static void Log(Exception ex)
        {
            // Only the message is written; the exception type and stack trace are not logged.
            Log(ex.Message);
        }
        #endregion

        #region MyRegion

        /// <summary>
        /// Logs the specified information.
        /// </summary>
        /// <param name="iNfo">The information.</param>
        public static void Log(string iNfo)
        {
            // Create a new text file
            var file = new TextFile(mDebugLogFolder + @"\Debug-" + Thread.CurrentThread.Name + @".log");
            // Each call opens the file in append mode, so messages from earlier calls and earlier
            // runs are kept and new lines go at the end.
            file.Open(FileOpenMode.Append);
            // The file name takes the calling thread's name, so each named thread writes to its
            // own file; threads with no name share one file.
            file.Append(DateTime.Now + @": " + iNfo);
        }
        #endregion
    }
}
