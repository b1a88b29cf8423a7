/*
 * A static work queue runs stored procedures for desktop controls on three background workers and
 * hands the results back to each control on its UI thread. Controls are dequeued from VokerQ, and
 * the workers take turns through manual-reset handles. Go wakes worker 1, each worker that takes a
 * control wakes the next one, and a worker that finds the queue empty resets every handle. Route
 * chooses the procedures by control type and DbMode and runs them on the database server numbered
 * like the worker. It then passes the DataTableSprocOutputs to the control through Control.Invoke.
 * Result events from servers 1 to 3 are checked against the IDbControl that each worker holds in
 * mCurIdbControls.
 */
using ValreRa.NetzFrame.Containers;
using ValreRa.NetzFrame.Data.@base.Objects;
using ValreRa.NetzFrame.Exceptions;
using ValreRa.NetzFrame.Syztem;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;

namespace ValreRa.NetzFrame.Desk.Controls
{
    [Serializable]
    public static class Qpro
    {
        #region Properties
        /// <summary>
        /// Loop condition for all three workers; Stop clears it, and a worker only sees the change
        /// after its WaitOne returns and it finishes the current pass.
        /// </summary>
        private static bool mRun = true;
        /// <summary>
        /// Set once Route has opened the database and subscribed to the three servers' Results
        /// events, so the subscription happens once per process.
        /// </summary>
        private static bool mDBsetFlag = false;

        /// <summary>
        /// Controls waiting to be served; each worker pass dequeues at most one.
        /// </summary>
        private readonly static ControlQueue mVokerQ = new ControlQueue();
        /// <summary>
        /// Worker threads and their wake handles, both keyed by thread ID 1 to 3.
        /// </summary>
        private readonly static Threads mThreads = new Threads();
        /// <summary>
        /// A set handle stays set until Wait resets it, so a woken worker keeps looping until it
        /// finds the queue empty.
        /// </summary>
        private readonly static WaitHandles mWaitHandles = new WaitHandles();

        /// <summary>
        /// The IDbControl each worker is serving, at index thread ID minus 1; the server result
        /// handlers read it to pass the control to Store.Db.Check.
        /// </summary>
        private static readonly IDbControl[] mCurIdbControls = new IDbControl[3];

        /// <summary>
        /// Lets other code in the assembly queue controls; a queued control is only served once
        /// some worker's handle is set, which Go does.
        /// </summary>
        internal static ControlQueue VokerQ
        {
            get { return mVokerQ; }
        }
        #endregion

        #region Delegates
        /// <summary>
        /// Signatures used with Control.Invoke to run the data assignment on a control's UI thread;
        /// the args array given to Invoke fills the ref parameters.
        /// </summary>
        private delegate void SearchDelegate(ref DataGridViewZ face, ref DataTable data);
        private delegate void DbPickDelegate(ref DBpick face, ref DataTableSprocOutputs data);
        private delegate void DbPopDelegate(ref DBpop face, ref DataTableSprocOutputs data);
        private delegate void DbSelectDelegate(ref DBselect face, ref DataTableSprocOutputs data);
        private delegate void IdbPopControlDelegate(ref IDbPopControl face, ref DataTableSprocOutputs data);
        private delegate void SprockDelegate(ref Sprock face, ref DataTableSprocOutputs data);

        /// <summary>
        /// Each of these is created on first use in Route and reused afterwards.
        /// </summary>
        private static DbPickDelegate mDbPickDelegate;
        private static DbPopDelegate mDbPopDelegate;
        private static DbSelectDelegate mDbSelectDelegate;
        private static IdbPopControlDelegate mIdbPopControlDelegate;
        private static SprockDelegate mSprockDelegate;
        #endregion

        #region Constructors
        /// <summary>
        /// Starts workers 1 to 3 as background threads, so they do not keep the process alive. Each
        /// handle starts set, so the workers run at once, and the first one to find the queue empty
        /// resets all handles.
        /// </summary>
        static Qpro()
        {
            for (byte threadID = 1; threadID < 4; threadID++)
            {
                Thread lThread = new Thread(Looper) { Name = "Qpro-Thread-" + threadID, IsBackground = true };
                mThreads.TryAdd(threadID, lThread);
                // The handle is added before Start so the new thread's lookup in Looper finds it.
                mWaitHandles.TryAdd(threadID, new ManualResetEvent(true));
                lThread.Start(threadID);
            }
        }
        #endregion

        #region Events
        /// <summary>
        /// Results handlers for servers 1, 2 and 3; server n forwards with index n minus 1, the
        /// slot of the worker that executes on that server.
        /// </summary>
        private static void DbServer1Results(object returned, SprocOutputs sprocOuts, ref bool hasError)
        {
            DbServerResults(ref returned, ref sprocOuts, 0, ref hasError);
        }

        private static void DbServer2Results(object returned, SprocOutputs sprocOuts, ref bool hasError)
        {
            DbServerResults(ref returned, ref sprocOuts, 1, ref hasError);
        }

        private static void DbServer3Results(object returned, SprocOutputs sprocOuts, ref bool hasError)
        {
            DbServerResults(ref returned, ref sprocOuts, 2, ref hasError);
        }
        #endregion

        #region Methods
        /// <summary>
        /// Adds the returned value to the outputs under the key "RTN". It then has Store.Db.Check
        /// inspect them, passing this worker's current IDbControl when one is recorded. The error
        /// flag travels back through the ref parameters to whoever raised the event.
        /// </summary>
        private static void DbServerResults(ref object returned, ref SprocOutputs sprocOuts, byte idx, ref bool hasError)
        {
            sprocOuts.Add("RTN", returned);

            if (mCurIdbControls[idx] != null)
                Store.Db.Check(mCurIdbControls[idx], sprocOuts, out hasError);
            else
                Store.Db.Check(ref sprocOuts, out hasError);
        }

        /// <summary>
        /// Worker loop, started with its thread ID as the argument. Each pass waits on the worker's
        /// own handle and takes one control. Before routing, it wakes the next worker in the order
        /// 1, 2, 3, 1, so the next control can be taken while this one is served.
        /// </summary>
        private static void Looper(object o)
        {
            // Any exception exits the while loop, including an AppException from Route for an
            // unknown control type or mode. After the error report, this worker serves no more
            // controls.
            try
            {
                byte lThreadID = (byte)o;
                ManualResetEvent lWaitHandle = null;

                while (mRun)
                {
                    // The handle is looked up on every pass; if none is found, the pass does not
                    // wait at all.
                    mWaitHandles.TryGetValue(lThreadID, out lWaitHandle);
                    if (lWaitHandle != null)
                        lWaitHandle.WaitOne();

                    Debug.WriteLine("Thread name: " + Thread.CurrentThread.Name);
                    Debug.WriteLine("ControlQueue count: " + VokerQ.Count.ToString(CultureInfo.InvariantCulture));

                    Control lc;
                    // A null control means the queue was empty and the handles were reset, so the
                    // pass ends without routing.
                    GetControl(out lc);
                    if (lc == null)
                        continue;

                    // Waking the next worker before Route lets up to three controls be served at
                    // the same time.
                    ManualResetEvent lNextHandle = null;
                    mWaitHandles.TryGetValue(NextSeq(lThreadID), out lNextHandle);
                    if (lNextHandle != null)
                        lNextHandle.Set();

                    Route(ref lc, ref lThreadID);
                }

                // Only a worker that leaves the loop disposes its handle; Go and Wait skip any
                // handle whose SafeWaitHandle is closed.
                if (lWaitHandle != null)
                    lWaitHandle.Dispose();
            }
            // Mono aborts the workers that Stop left parked when the process ends: no error.
            catch (ThreadAbortException)
            {
            }
            catch (Exception e)
            {
                Debug.WriteLine("Looper() exception: " + e.Message);
                ValreRa.NetzFrame.Syztem.Xception.ShowErrorReport(e);
            }
        }

        /// <summary>
        /// Runs the stored procedures for one control on server id and delivers the results.
        /// Search, DBpick, DBpop and DBselect are tested as classes before the interface branches.
        /// </summary>
        private static void Route(ref Control cntrl, ref byte id)
        {
            // Database setup happens on the first call where Open succeeds. While it keeps
            // failing, the dequeued control is dropped without being requeued, and a later call
            // tries again.
            if (!mDBsetFlag && Store.Db.Open())
            {
                Store.Db.Server(1).Results += DbServer1Results;
                Store.Db.Server(2).Results += DbServer2Results;
                Store.Db.Server(3).Results += DbServer3Results;
                mDBsetFlag = true;
            }
            else if (!mDBsetFlag)
                return;

            // Clear this worker's slot so a control from an earlier pass is not checked against
            // this pass's results.
            mCurIdbControls[id - 1] = null;

            DataTableSprocOutputs lData;
            // A Search is served as an IDbControl: its Tag, which must not be null, names the
            // procedure set, and its grid receives the result table.
            if (cntrl is Search)
            {
                Debug.WriteLine("Search control : " + cntrl.Name + "- Text : " + ((Search)cntrl).Text);
                var lc = cntrl.Typ<IDbControl>();
                mCurIdbControls[id - 1] = lc;
                var lTag = cntrl.Tag.ToString();

                // Only GetAll (one procedure) and GetAssigned (a set) are valid for a Search; any
                // other mode throws.
                switch (lc.Mode)
                {
                    case DbMode.GetAll:
                        var lsproc1 = Store.Db.Sprocs(lTag).Sproc(lTag, lc.Mode);
                        // No procedure for this tag and mode: return without touching the grid.
                        if (lsproc1 == null)
                        {
                            Debug.WriteLine("Qpro Route lsproc = null. 2");
                            return;
                        }
                        else
                            lsproc1 = lsproc1.Lone();

                        lsproc1.Debug(true); // Debug - Débogage - Debugging
                        DbExecuteForDataTable(lsproc1, id, out lData);
                        break;
                    case DbMode.GetAssigned:
                        var lsprocs1 = Store.Db.Sprocs(lTag).Sprocs(lTag, lc.Mode);

                        // No procedures: clear the grid with a null source before returning.
                        if (lsprocs1 == null)
                        {
                            Debug.WriteLine("Qpro Route lsprocs = null. 2");
                            PopMdDataGrid(mCurIdbControls[id - 1], null);
                            return;
                        }
                        else
                            lsprocs1 = lsprocs1.Lone();

                        foreach (ISqlServerStoredProcedure lsproc2 in lsprocs1)
                            lsproc2.Debug(true);

                        DbExecuteForDataTable(lsprocs1, id, out lData);
                        break;
                    default:
                        throw new AppException("Route(ref Control cntrl, ref byte ID) - lc.Mode error.");
                }

                // Called on this worker thread; PopMdDataGrid marshals to the grid's thread
                // itself.
                PopMdDataGrid(lc, lData);
            }
            else if (cntrl is DBpick)
            {
                // DBpick, DBpop and DBselect look their procedure up by DBsetname instead of Tag,
                // and receive the data through Invoke on their own thread.
                var lc = cntrl.Typ<DBpick>();
                var lsproc1 = Store.Db.Sprocs(lc.DBsetname).Sproc(lc.DBsetname, lc.Mode);
                lsproc1 = lsproc1.Lone();
                if (lsproc1 == null)
                    Debug.WriteLine("Qpro Route lsproc = null.");
                else
                {
                    lsproc1.Debug(true);

                    DbExecuteForDataTable(lsproc1, id, out lData);

                    if (mDbPickDelegate == null)
                        mDbPickDelegate = DbPick;
                    lc.Invoke(mDbPickDelegate, lc, lData);
                }
            }
            else if (cntrl is DBpop)
            {
                var lc = cntrl.Typ<DBpop>();
                var lsproc1 = Store.Db.Sprocs(lc.DBsetname).Sproc(lc.DBsetname, lc.Mode);
                lsproc1 = lsproc1.Lone();

                // DBpop needs its own non-empty parameter list; without one nothing runs and the
                // control gets no data.
                if (lc.SprocParams != null && lc.SprocParams.Count > 0)
                    lsproc1.Parameters = lc.SprocParams;
                else
                {
                    Debug.WriteLine("Qpro Route lc.SprocParams != null && lc.SprocParams.Count > 0 is false");
                    return;
                }

                lsproc1.Debug(true);

                DbExecuteForDataTable(lsproc1, id, out lData);

                if (mDbPopDelegate == null)
                    mDbPopDelegate = DbPop;
                lc.Invoke(mDbPopDelegate, lc, lData);
            }
            else if (cntrl is DBselect)
            {
                var lc = cntrl.Typ<DBselect>();
                var lsproc1 = Store.Db.Sprocs(lc.DBsetname).Sproc(lc.DBsetname, lc.Mode);
                lsproc1 = lsproc1.Lone();
                if (lsproc1 == null)
                    Debug.WriteLine("Qpro Route lsproc = null.");
                else
                {
                    lsproc1.Debug(true);

                    DbExecuteForDataTable(lsproc1, id, out lData);

                    if (mDbSelectDelegate == null)
                        mDbSelectDelegate = DbSelect;
                    lc.Invoke(mDbSelectDelegate, lc, lData);
                }
            }
            else if (cntrl is IDbPopControl)
            {
                // IDbPopControl extends IDbControl, so this branch must stay above the IDbControl
                // one; the result reaches the control through its Data setter.
                var lc = cntrl.Typ<IDbPopControl>();

                var lTag = cntrl.Tag.ToString();
                var lsproc1 = Store.Db.Sprocs(lTag).Sproc(lTag, lc.Mode);
                lsproc1 = lsproc1.Lone();

                if (lsproc1 == null)
                    Debug.WriteLine("Qpro Route lsproc = null.");
                else
                {
                    lsproc1.Debug(true); // Debug - Débogage - Debugging
                    DbExecuteForDataTable(lsproc1, id, out lData);

                    if (mIdbPopControlDelegate == null)
                        mIdbPopControlDelegate = DbPopControl;
                    lc.Invoke(mIdbPopControlDelegate, lc, lData);
                }
            }
            else if (cntrl is IDbControl)
            {
                Debug.WriteLine("IDBControl control : " + cntrl.Name);
                // Recorded so that this worker's server results are checked against this control.
                mCurIdbControls[id - 1] = (IDbControl)cntrl;
                var lTag = cntrl.Tag.ToString();

                switch (mCurIdbControls[id - 1].Mode)
                {
                    // None: nothing runs for this control.
                    case DbMode.None:
                        break;
                    case DbMode.GetAll:
                        var lsproc1 = Store.Db.Sprocs(lTag).Sproc(lTag, mCurIdbControls[id - 1].Mode);
                        lsproc1 = lsproc1.Lone();

                        if (lsproc1 == null)
                            Debug.WriteLine("Qpro Route lsproc = null.");
                        else
                        {
                            lsproc1.Debug(true); // Debug - Débogage - Debugging
                            DbExecuteForDataTable(lsproc1, id, out lData);
                        }

                        break;
                    case DbMode.GetAssigned:
                        // Unlike the Search branch, the set here is chosen by mode alone rather
                        // than by tag and mode.
                        var lsprocs1 = Store.Db.Sprocs(lTag).Sprocs(mCurIdbControls[id - 1].Mode);
                        lsprocs1 = lsprocs1.Lone();

                        if (lsprocs1 == null)
                        {
                            Debug.WriteLine("Qpro Route lsprocs = null.");
                            PopMdDataGrid(mCurIdbControls[id - 1], null);
                        }
                        else
                        {
                            foreach (ISqlServerStoredProcedure lsproc in lsprocs1)
                                lsproc.Debug(true);

                            DbExecuteForDataTable(lsprocs1, id, out lData);
                        }
                        break;
                    // Add, change and trash run one procedure without building a result table;
                    // assign and unassign run a whole set the same way.
                    case DbMode.EditAdd:
                    case DbMode.EditChange:
                    case DbMode.EditTrash:
                        var lsproc2 = Store.Db.Sprocs(lTag).Sproc(lTag, mCurIdbControls[id - 1].Mode);
                        lsproc2 = lsproc2.Lone();

                        if (lsproc2 == null)
                            Debug.WriteLine("Qpro Route lsproc2 = null.");
                        else
                        {
                            lsproc2.Debug(true); // Debug - Débogage - Debugging
                            DbExecute(lsproc2, id);
                        }

                        break;
                    case DbMode.EditAssign:
                    case DbMode.EditUnAssign:
                        var lsprocs2 = Store.Db.Sprocs(lTag).Sprocs(mCurIdbControls[id - 1].Mode);
                        lsprocs2 = lsprocs2.Lone();

                        if (lsprocs2 == null)
                            Debug.WriteLine("Qpro Route lsprocs2 = null.");
                        else
                        {
                            foreach (ISqlServerStoredProcedure lsproc3 in lsprocs2)
                                lsproc3.Debug(true); // Debug - Débogage - Debugging

                            DbExecute(lsprocs2, id);
                        }
                        break;
                    // Null and any mode not listed above throw.
                    default:
                        throw new AppException("Route(ref Control cntrl, ref byte ID) switch value error.");
                }
            }
            else if (cntrl is ISprock)
            {
                // An ISprock supplies its own procedure; a missing one throws rather than being
                // skipped as in the other branches.
                var lc = cntrl.Typ<ISprock>();
                var lsproc = lc.Sproc();
                if (lsproc == null)
                    throw new AppException("Qpro.Route cntrl is ISprock lsproc == null error.");

                lsproc.Debug(true); // Debug - Débogage - Debugging

                DbExecuteForDataTable(lsproc, id, out lData);

                if (mSprockDelegate == null)
                    mSprockDelegate = DbSprock;

                lc.Invoke(mSprockDelegate, lc, lData);
            }
            else
                throw new AppException("Route(ref Control cntrl) control type error.");
        }

        /// <summary>
        /// Shows dataO's table in the DataGridViewZ inside a Search control, or clears the grid
        /// when dataO is null. Errors are written to the debug output and rethrown to Looper's
        /// handler.
        /// </summary>
        private static void PopMdDataGrid(IDbControl cntrl, DataTableSprocOutputs dataO)
        {
            try
            {
                var lcdg = cntrl.Typ<Search>().GetControll<DataGridViewZ>();
                Debug.Write("DataGridViewZ lcdg = null: " + (lcdg == null));

                // Invoke is used for a live grid owned by another thread; otherwise the source is
                // set directly.
                if (lcdg != null && lcdg.InvokeRequired && !lcdg.IsDisposed)
                {
                    SearchDelegate lDelegate = (ref DataGridViewZ face, ref DataTable dat) =>
                    {
                        lcdg.DataSource = dat;
                    };

                    lcdg.Invoke(lDelegate, lcdg, dataO == null ? null : dataO.Table);
                }
                else
                    if (lcdg != null)
                    lcdg.DataSource = dataO == null ? null : dataO.Table;
            }
            catch (Exception E)
            {
                Debug.WriteLine("PopMdDataGrid error: " + E.Message);
                throw;
            }
        }

        /// <summary>
        /// Runs one procedure on this worker's own server (id 1 to 3, matching its results handler)
        /// and wraps the table with that server's Outputs and Returned, read right after the call.
        /// </summary>
        private static void DbExecuteForDataTable(ISqlServerStoredProcedure sproc, byte id, out DataTableSprocOutputs data)
        {
            var lserver = Store.Db.Server(id);

            data = new DataTableSprocOutputs(lserver.ExecuteForDataTable(sproc), lserver.Outputs, lserver.Returned);
        }

        private static void DbExecuteForDataTable(SqlServerStoredProcedures sprocs, byte id, out DataTableSprocOutputs data)
        {
            var lserver = Store.Db.Server(id);
            lserver.ExecuteForDataTable(sprocs);


            data = new DataTableSprocOutputs(lserver.ExecuteForDataTable(sprocs), lserver.Outputs, lserver.Returned);
        }

        /// <summary>
        /// Runs the procedure without building a result object; nothing is handed back to the
        /// control.
        /// </summary>
        private static void DbExecute(ISqlServerStoredProcedure sproc, byte id)
        {
            var lserver = Store.Db.Server(id);
            lserver.Execute(sproc);
        }

        private static void DbExecute(IEnumerable<ISqlServerStoredProcedure> sprocs, byte id)
        {
            var lserver = Store.Db.Server(id);
            lserver.Execute(sprocs);
        }



        /// <summary>
        /// Next worker in the ring: 1 gives 2, 2 gives 3, and 3 or anything larger wraps to 1.
        /// </summary>
        private static byte NextSeq(byte b)
        {
            return (byte)(b >= 3 ? 1 : ++b);
        }

        /// <summary>
        /// Returns one dequeued control, or null after resetting every handle so each worker parks
        /// at its next WaitOne.
        /// </summary>
        private static void GetControl(out Control cntrl)
        {
            // If another worker takes the last control between the two checks, this call also ends
            // in the else branch.
            if (!VokerQ.IsEmpty && VokerQ.TryDequeue(out cntrl))
            {
                Debug.WriteLine("Dequeue : " + cntrl.Name);
            }
            else
            {
                Debug.WriteLine("VokerQ is empty - Thread name: " + Thread.CurrentThread.Name);
                Wait();
                // A control queued while the handles were reset would wait unserved: wake again.
                if (!VokerQ.IsEmpty) Go();
                cntrl = null;
            }
        }

        /// <summary>
        /// Wakes worker 1 only; it wakes worker 2 once it dequeues a control, and so on, so one
        /// call starts draining the queue.
        /// </summary>
        public static void Go()
        {
            ManualResetEvent lWaitHandle;
            mWaitHandles.TryGetValue(1, out lWaitHandle);
            if (lWaitHandle != null && !lWaitHandle.SafeWaitHandle.IsClosed)
                lWaitHandle.Set();
        }

        /// <summary>
        /// Resets all three handles; a worker already past WaitOne still finishes its current pass.
        /// </summary>
        public static void Wait()
        {
            for (byte threadid = 1; threadid < 4; threadid++)
            {
                ManualResetEvent lWaitHandle;
                mWaitHandles.TryGetValue(threadid, out lWaitHandle);

                if (lWaitHandle != null && !lWaitHandle.SafeWaitHandle.IsClosed)
                    lWaitHandle.Reset();
            }
        }

        /// <summary>
        /// Clears the run flag and wakes worker 1 so it can leave its loop; it may still route one
        /// queued control before it reads the flag.
        /// </summary>
        public static void Stop()
        {
            mRun = false;
            Go();
        }
        #endregion

        #region Délégués & Callbacks
        /// <summary>
        /// Route runs these callbacks through Invoke on the control's UI thread; each one only
        /// assigns the result to the control's data property.
        /// </summary>
        private static void DbPick(ref DBpick face, ref DataTableSprocOutputs data)
        {
            face.PickData = data;
        }

        private static void DbPop(ref DBpop face, ref DataTableSprocOutputs data)
        {
            face.SelectData = data;
        }

        private static void DbSelect(ref DBselect face, ref DataTableSprocOutputs data)
        {
            face.SelectData = data;
        }

        private static void DbPopControl(ref IDbPopControl face, ref DataTableSprocOutputs data)
        {
            face.Data = data;
        }

        private static void DbSprock(ref Sprock face, ref DataTableSprocOutputs data)
        {
            face.Data = data;
        }
        #endregion
    }
}
