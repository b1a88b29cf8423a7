/*
 * Acts as a static hub for a WinForms app: it records a store name and a main frame, and when that
 * frame closes it stops Qpro and Zream and runs DbCc.CheckOnClose. Db loads up to three server
 * connections on a thread-pool thread into a shared engine. It also wires data-bound child
 * controls so their events fill stored-procedure parameters and queue the control on Qpro.VokerQ,
 * and it reports procedure outputs back to the active form. Disk binds keyed child controls to an
 * ini file named from the store name and user, reading values when a control is added and writing
 * them on validation. Log keeps a bounded queue of messages that can be copied into a lines
 * control, and a named Open should run before Disk is first used because Disk's static constructor
 * builds its path from mName.
 */
using System;
using System.Collections;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Security;
using System.Threading;
using System.Windows.Forms;
using ValreRa.NetzFrame.Containers;
using ValreRa.NetzFrame.Data;
using ValreRa.NetzFrame.Data.@base;
using ValreRa.NetzFrame.Data.@base.Objects;
using ValreRa.NetzFrame.Data.HardDrive;
using ValreRa.NetzFrame.Desk.Controls;
using ValreRa.NetzFrame.Exceptions;
using ValreRa.NetzFrame.Extensions;
using ValreRa.NetzFrame.Syztem;

namespace ValreRa.NetzFrame.Desk.Controls
{
	[Serializable]
	public static class Store
	{
		/// <summary>
		/// Name of the opened store; Opened is true only while it is non-empty, and Disk uses it as
		/// the ini file name prefix.
		/// </summary>
		private static string mName;
		/// <summary>
		/// Main frame used by Db for logon prompts and status messages; only the Open overloads
		/// that take a frame set it.
		/// </summary>
		private static IFrame mFrame;

		private static IFrame Frame
		{
			get => mFrame;
			set => mFrame = value;
		}

		public static bool Opened => !string.IsNullOrEmpty(mName);

		/// <summary>
		/// Sets only the name; no closing handler is attached, so Close is not run automatically
		/// unless a frame overload is also called.
		/// </summary>
		public static void Open(string name)
		{
			mName = name;
			Debug.WriteLine(@"Store name open: " + mName);
		}

		/// <summary>
		/// Each call adds another FormClosing handler, so opening twice with the same frame makes
		/// Close run twice when that form closes.
		/// </summary>
		public static void Open(string name, IFrame frame)
		{
			mName = name;
			Debug.WriteLine(@"Store name open: " + mName);
			Frame = frame;
			Frame.FormClosing += FrameFormClosing;
		}

		public static string Name => mName;

		private static void FrameFormClosing(object sender, FormClosingEventArgs e)
        {
			Close();
		}

		/// <summary>
		/// Stops the Qpro and Zream workers, then runs DbCc.CheckOnClose; mName and Frame are left
		/// as they were.
		/// </summary>
		public static void Close()
		{
			Qpro.Stop();
			Zream.Stop();
			DbCc.CheckOnClose();
		}

		/// <summary>
		/// Attaches the frame and its closing handler without changing the store name.
		/// </summary>
		public static void Open(IFrame frame)
		{
			Frame = frame;
			Frame.FormClosing += FrameFormClosing;
		}

		#region DB

		#region Opens DataBase

		/// <summary>
		/// Shared database state: mDbEngine holds connected servers under byte keys 1 to 3, and
		/// mSprocsLib caches stored-procedure sets by set name, created on demand by Sprocs.
		/// </summary>
		public static class Db
		{
			/// <summary>
			/// Set by the first Open call that finds fewer than three servers, which limits Open to
			/// a single retry for the life of the process.
			/// </summary>
			private static bool mFlag;
			private static readonly DbEngine mDbEngine = new DbEngine();
			private static readonly SprocsLib mSprocsLib = new SprocsLib();

			/// <summary>
			/// Delegate instances are cached in fields and created on first use, so later
			/// Control.Invoke calls reuse them.
			/// </summary>
			private static MessageDelegate mMessageDelegate;
			private static FrameDelegate1 mLogonDelegate;
			private static MessageDelegate mFaceDelegate;
			private static MessageDelegate mOutputsFaceDelegate;
			private static EditControlDelegate1 mIdTextDelegate;

			/// <summary>
			/// Handlers set enqueue to true to let the control be queued; with no subscriber the
			/// flag stays false and nothing is queued.
			/// </summary>
			public delegate void SprocsPopEventHandler(DbControl cntrl, ref bool enqueue);

			public delegate void SprocsPopEventHandler2(DbPopControl cntrl, ref bool enqueue);

			public static event SprocsPopEventHandler SprocsPop;
			public static event SprocsPopEventHandler2 SprocsPop2;

			/// <summary>
			/// Runs on a thread-pool thread, so form updates go through Control.Invoke when the
			/// form requires it. If the DbLogon form is open it first shows a status, and returns
			/// early when DbCc lacks needed values. It then builds up to three Server objects from
			/// DbCc.Val() and adds each one that can connect under keys 1, 2 and 3. The first
			/// failure prompts for logon and stops the loop, so later indices are not tried.
			/// </summary>
			private static void LoadServers(object o)
			{
				Debug.WriteLine(@"Store.DB loading servers called from: " + o);
				MessageDelegate messageDelegate = null;
				// Captured once at the start, so the closing status is reported only when the
				// logon form was open when loading began.
				bool flag = DbLogon.Me != null;
                bool hasNeededValues = DbCc.HasNeededValues;
                if (flag)
				{
					// ReSharper disable once UseNullPropagation
					if (DbLogon.Me != null)
					{
						Control control = DbLogon.Me.FindForm();
						string text = hasNeededValues ? @"Trying to connect..." : @"Login.";
						// Invoke is used only when the form's handle exists, a cross-thread call
						// is required, and the form is neither disposed nor closing; otherwise the
						// message is set directly or, with no usable form, shown in a message box.
						if (control != null && control.IsHandleCreated 
                                            && control.InvokeRequired 
                                            && !control.IsDisposed 
                                            && !C.Typ<IClosing>(control).IsClosing)
						{
							if (mMessageDelegate == null) mMessageDelegate = (ref IMessage face, string message) => face.Message = message;
							messageDelegate = mMessageDelegate;
							control.Invoke(messageDelegate, control, text);
						}
						else
						{
							if (control != null && !C.Typ<IClosing>(control).IsClosing)
							{
								C.Typ<IMessage>(control).Message = text;
							}
							else
							{
                                MessageBox.Show(text, "SQL Server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
							}
						}
                        // Without the needed values the user is only told to log in; no connection
                        // is attempted.
                        if (!hasNeededValues) return;
                    }
				}
                // The index runs 1, 2, 3; for example, if server 2 cannot connect, the engine
                // keeps only key 1 and the loop breaks before trying 3.
                for (byte index = 1; index < 4; index++)
                {
                    var server = new Server(DbCc.Val());
                    if (server.CanConnect)
                        mDbEngine.TryAdd(index , server);
                    else
                    {
                        Control frm = (Control)Frame;

						// The logon form is shown only when it is not already open; with DbLogon
						// open, the fallback is a plain message box.
						if (DbLogon.Me == null && frm != null && frm.IsHandleCreated 
                                               && frm.InvokeRequired 
                                               && !frm.IsDisposed 
                                               && !C.Typ<IClosing>(frm).IsClosing)
						{
							if (mLogonDelegate == null) mLogonDelegate = (ref IFrame face, string caption, string message) => { face.ShowDbLogonForm(caption, message); };
							frm.Invoke(mLogonDelegate, frm, "SQL Server", "Logon required.");
						}
						else
						{
							if (DbLogon.Me == null && frm != null
                                                           && !C.Typ<IClosing>(frm).IsClosing)
                            {
								Frame.ShowDbLogonForm("SQL Server", "Logon required.");
							}
							else
                            {
								MessageBox.Show("Logon Required", "SQL Server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
							}
						}
                        break;
                    }
                }
				if (flag)
                {
                    // Reports connected only when all three keys are present; two successes
                    // followed by a failure give "Not connected."
                    string text = mDbEngine.Count == 3 
                        ? "Connected." : "Not connected.";
					// ReSharper disable once UseNullPropagation
					if (DbLogon.Me != null)
					{
                        Control control = DbLogon.Me.FindForm();
						if (control != null && control.IsHandleCreated 
                                            && control.InvokeRequired 
                                            && !control.IsDisposed 
                                            && !C.Typ<IClosing>(control).IsClosing)
						{
							// Reuses the delegate from the first status step when that step went
							// through Invoke; otherwise a local one is created here.
							if (messageDelegate == null) messageDelegate = (ref IMessage face, string message) => face.Message = message;
							control.Invoke(messageDelegate, control, text);
                        }
						else
						{
							if (control != null && !C.Typ<IClosing>(control).IsClosing)
							{
								IMessage localFace = (IMessage) control;
								localFace.Message = text;
							}
							else
							{
								MessageBox.Show(text, "SQL Server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
							}
						}
                    }
				}
            }
			
			/// <summary>
			/// Clears every server at once and queues a background reload, so Count reads zero
			/// until LoadServers adds them back.
			/// </summary>
			public static void Reset()
			{
				mDbEngine.Clear();
				ThreadPool.QueueUserWorkItem(LoadServers,"Reset");
			}

			/// <summary>
			/// Returns true at once when three servers are loaded. Otherwise it queues a load and,
			/// on the very first such call, sleeps 100 ms and checks once more. Trace from an empty
			/// engine: a load is queued, the thread sleeps, mFlag is set, and the recursive call
			/// returns true only if that load finished in time; if not, it queues a second load and
			/// returns false. Every later call returns false right after queuing another load.
			/// </summary>
			public static bool Open()
			{
				if (mDbEngine.Count == 3) return true;
				ThreadPool.QueueUserWorkItem(LoadServers,"Static constructor");
				if (!mFlag)
				{
					Thread.Sleep(100);
					mFlag = true;
					return Open();
				}
				return false;
			}

			#endregion

			#region Db Events


            /// <summary>
            /// Each call adds another subscription, so adding the same control twice queues it
            /// twice per execution.
            /// </summary>
            internal static bool Add(Sprock cntrl)
			{
				cntrl.ExecEvent += SprockExecEvent;
				return true;
			}
			
			/// <summary>
			/// Queues the control and starts Qpro; what runs for it is decided there.
			/// </summary>
			private static void SprockExecEvent(Control cntrl)
			{
				Qpro.VokerQ.Enqueue(cntrl);
				Qpro.Go();
			}

			/// <summary>
			/// Hooks validation of the data control itself, then walks its children so nested
			/// inputs feed its stored-procedure parameters.
			/// </summary>
			internal static bool Add(IDbControl cntrl)
			{
				cntrl.Validated += IdbControlValidated;
				Add(cntrl.Controls);
				return true;
			}

			/// <summary>
			/// GroupBox, TabControl, TabPage and IDbPopControl are treated as containers and
			/// recursed into; input types are bound; anything else is only logged. The foreach cast
			/// throws if an item is not a Control.
			/// </summary>
			private static void Add(IEnumerable items)
			{
				foreach (Control cntrl in items)
				{
					if (cntrl is GroupBox or TabControl or TabPage or IDbPopControl)
					{
						if (cntrl is IDbPopControl) C.Typ<IDbPopControl>(cntrl).Go += DbGo;

						Add(cntrl.Controls);
					}
					else if (cntrl is IText or IChecked or CheckBox or TextBox)
					{
                        // Only controls whose Tag contains "@" are bound as parameter inputs;
                        // SprocParam uses that Tag as the parameter name.
                        if (!cntrl.Tag.IsNullOrEmpty() && cntrl.Tag.ToString().IndexOf("@", System.StringComparison.Ordinal) > -1)
                        {
							cntrl.Validated += ControlSetValue;
						}
						// A DBselect is queued immediately during Add rather than on an event, so
						// its data is requested as soon as the form is wired.
						if      (cntrl is DBpick ) C.Typ<DBpick>(cntrl).TextChanged += aText => DbPick(cntrl, aText);
						else if (cntrl is DBpop  ) C.Typ<DBpop>(cntrl).DataPop += DbDataPop;
						else if (cntrl is DBselect) PopDBselect(C.Typ<DBselect>(cntrl));
					}
					else
					{
						Debug.WriteLine(@"Store.Db.Add(IEnumerable items) control type not added: " + cntrl.Name + " tag: " + cntrl.Tag);
                    }
					
				}
			}

			/// <summary>
			/// Works like IdbControlValidated for pop controls: SprocsPop2 subscribers decide
			/// through enqueue whether the control is queued.
			/// </summary>
			private static void DbGo(Control cntrl)
			{
				Debug.WriteLine(@"DB_Go : " + cntrl.Name);
				DbPopControl cntrl1 = C.Typ<DbPopControl>(cntrl);
				bool flag = false;
				SprocsPop2?.Invoke(cntrl1, ref flag);
				if (!flag) return;

				Qpro.VokerQ.Enqueue(cntrl);
				Qpro.Go();
			}

			/// <summary>
			/// Queues without consulting any SprocsPop handler.
			/// </summary>
			private static void DbDataPop(DBpop cntrl)
			{
				Debug.WriteLine(@"DB_DataPop : " + cntrl.Name);
				Qpro.VokerQ.Enqueue(cntrl);
				Qpro.Go();
			}

			private static void PopDBselect(DBselect cntrl)
			{
				Debug.WriteLine(@"PopDBselect : " + cntrl.Name);
				Qpro.VokerQ.Enqueue(cntrl);
				Qpro.Go();
			}

            /// <summary>
            /// Search controls with Id 0 get no handler, so their searches never reach the
            /// database.
            /// </summary>
            internal static void Add(Search cntrl)
            {
	            if (cntrl.Id != 0)
                    cntrl.SearchDatabase += DbSearchDatabase;
            }

            #endregion

			#region DbEvents
			
			/// <summary>
			/// The cast throws InvalidCastException if the sender is not a DbControl.
			/// </summary>
			private static void IdbControlValidated(object sender, EventArgs e)
			{
				DbControl cntrl = (DbControl)sender;
				bool flag = false;
				SprocsPop?.Invoke(cntrl, ref flag);
				if (!flag) return;
				Debug.WriteLine(@"Store IDBControl_Validated control enqueue: " + cntrl.Name);

				Qpro.VokerQ.Enqueue(cntrl);
				Qpro.Go();
			}


            /// <summary>
            /// Empty text is ignored. Otherwise the text becomes the value of the parameter named
            /// by the control's Tag, inside the set named by DBsetname, and the control is queued.
            /// </summary>
            private static void DbPick(object sender, string e)
            {
                DBpick cntrl = C.Typ<DBpick>(sender);
                Debug.WriteLine(@"DB_Pick : " + cntrl.Text);

                if (cntrl.Text == "") return;

                // cntrl is typed DBpick here, so the DBsetname overload is chosen rather than the
                // one that walks up the parents.
                SprocParam(cntrl).Value = cntrl.Text;

                Qpro.VokerQ.Enqueue(cntrl);
                Qpro.Go();
            }

            /// <summary>
            /// The sender is cast both to BoxedTextBox and to UserControlZ; the Search control
            /// found inside it chooses by Mode how the typed text is applied. GetAll sets one
            /// parameter of the current procedure, GetAssigned sets the same-named parameter in
            /// every procedure for that mode, the edit modes and None do nothing, and Null throws.
            /// Without a Tag the active MDI child is told to pick a stage.
            /// </summary>
            private static void DbSearchDatabase(object sender, EventArgs e)
            {
                Debug.WriteLine(@"DB_SearchDatabase : " + ((BoxedTextBox)sender).Text);
                Search cntrl = C.Typ<UserControlZ>(sender).GetControll<Search>();

                if (cntrl.Tag != null)
                {
                    bool flag = false;

                    switch (cntrl.Mode)
                    {
                        case DbMode.None:
                            break;
                        case DbMode.GetAll:
                            SprocParam(C.Typ<Control>(sender)).Value = ((BoxedTextBox)sender).Text;
                            flag = true;
                            break;
                        case DbMode.GetAssigned:
							// Every procedure returned for the mode receives the same text.
							IEnumerable<SqlServerSprocParam> parm = SprocParams((UserControlZ)sender);
							
							foreach (SqlServerSprocParam spP in parm)
							{
								spP.Value = ((BoxedTextBox)sender).Text;
							}
                            flag = true;
                            break;
                        case DbMode.EditAdd:
                            break;
                        case DbMode.EditChange:
                            break;
                        case DbMode.EditAssign:
                            break;
                        case DbMode.EditTrash:
                            break;
                        case DbMode.Null:
                            throw new AppException("switch (C.typ<Search>(sender).GetControll<IDBControl>().Mode) value Null error.");
                    }

                    if (flag)
                    {
                        Qpro.VokerQ.Enqueue(cntrl);
                        Qpro.Go();
                    }
                }
                else
                    C.Typ<IMessage>(Frame.ActiveMdiChild).Message = "Pick stage selection.";
            }


            #endregion

			#region props & func

            /// <summary>
            /// On a miss this calls Reset, which clears every server and reloads them in the
            /// background. The immediate second lookup finds the key only if that load has already
            /// added it, so callers must handle a null result.
            /// </summary>
            public static IMssqlServer Server(byte b)
			{
				mDbEngine.TryGetValue(b, out var mServer);
				if (mServer == null)
				{
					Reset();
					mDbEngine.TryGetValue(b, out mServer);
				}
				return mServer;
            }

			/// <summary>
			/// Compared against 3 elsewhere to mean fully connected.
			/// </summary>
			internal static byte Count => (byte)mDbEngine.Count;

            /// <summary>
            /// The target is passed by ref, so Invoke's first argument (the control or frame) fills
            /// it and the second is the text.
            /// </summary>
            private delegate void MessageDelegate(ref IMessage face, string message);

            private delegate void FrameDelegate1(ref IFrame face,string caption, string message);

            private delegate void EditControlDelegate1(ref IEditControl face, string text);

			/// <summary>
			/// Checks the SP out params HasError for value equal to 1.
			/// </summary>
			/// <param name="mode"></param>
			/// <param name="spOuts"></param>
			/// <param name="hasError"></param>
			private static void Check(DbMode mode, ref SprocOutputs spOuts, out bool hasError)
			{
				// A true @HasError opens a message form with the procedure's @ErrorMessage;
				// otherwise a success text matching the mode is shown on the active form. The
				// unboxing cast throws if @HasError does not hold a bool.
				if ((bool)spOuts["@HasError"])
				{
					hasError = true;
					string mError = spOuts["@ErrorMessage"].ToString();
					Store.Frame.ShowMesageForm("Database Error", mError, 4);
				}
				else
				{
					hasError = false;
					string mError;
					switch (mode)
					{
						case DbMode.GetAll:
							mError = "Data all returned.";
							break;
						case DbMode.GetAssigned:
							mError = "Data assigned returned.";
							break;
						case DbMode.EditAdd:
							mError = "Data added.";
							break;
						case DbMode.EditChange:
							mError = "Data changed.";
							break;
						case DbMode.EditTrash:
							mError = "Data trashed.";
							break;
						case DbMode.EditAssign:
							mError = "Data assigned.";
							break;
						case DbMode.EditUnAssign:
							mError = "Data unassigned.";
							break;
						case DbMode.None:
							mError = "DBMode.None Error.";
							break;
						case DbMode.Null:
							mError = "DBMode.Null Error.";
							break;
						default:
							// Any DbMode value not listed above throws here.
							throw new AppException(
									"Check(ref IDBControl cntrl, ref SprocOutputs spOuts, out bool HasError) switch value error.");
					}

                    if (mFaceDelegate == null) mFaceDelegate = (ref IMessage face, string message) => { face.Message = message; };

                    // As an MDI container, the success text goes to the active child through its
                    // Invoke; otherwise to the frame through its own.
                    if (Store.Frame.IsMdiContainer)
					{
						Store.Frame.ActiveMdiChild.Invoke(mFaceDelegate, Store.Frame.ActiveMdiChild, mError);
                    }
					else
					{
						((Control)Store.Frame).Invoke(mFaceDelegate, Store.Frame, mError);
                    }
				}
			}
			
			/// <summary>
			/// Variant without a mode: on failure it shows the error form, then in both cases sends
			/// a short completed or failed text to the active MDI child, or to the frame itself
			/// when it is not an MDI container.
			/// </summary>
			internal static void Check(ref SprocOutputs spOuts, out bool hasError)
			{
				string mError;
				if ((bool)spOuts["@HasError"])
				{
					hasError = true;
					mError = "Data operation failed.";
					string mErr = spOuts["@ErrorMessage"].ToString();
					Store.Frame.ShowMesageForm("Database Error", mErr, 4);
				}
				else
				{
					hasError = false;
					mError = "Data operation completed.";
                }

                 if (mOutputsFaceDelegate == null) mOutputsFaceDelegate = (ref IMessage face,string message) => { face.Message = message; };

                 if (Store.Frame.IsMdiContainer)
                 {
                     Store.Frame.ActiveMdiChild.Invoke(mOutputsFaceDelegate, Store.Frame.ActiveMdiChild, mError);
                 }
                 else
                 {
                     ((Control)Store.Frame).Invoke(mOutputsFaceDelegate, Store.Frame, mError);
                 }
            }

			internal static void Check(IDbControl cntrl, SprocOutputs spOuts, out bool hasError) // check new add / update control param
			{			
				Check(cntrl.Mode,ref spOuts,out hasError);
				List<IEditControl> mEdits = new List<IEditControl>();
				if (!Drill.DownControls(cntrl.Controls, ref mEdits)) return;

                if (mIdTextDelegate == null) mIdTextDelegate = (ref IEditControl face, string text) => { face.Text = text; };

                foreach (IEditControl edit in mEdits)
                {
                    // Controls without a positive Id or without the "@ID" tag are passed over; the
                    // loop ends at the first match.
                    if (edit.Id <= 0 || edit.Tag.ToString() != "@ID")
                    {
                    }
                    else
					{
                        ((Control)edit).Invoke(mIdTextDelegate, edit, spOuts["@ID"].ToString());						
						break;
					}
                }
			}

			/// <summary>
			/// Walks up to the enclosing IDbControl: its Tag names both the set and the procedure,
			/// its Mode picks the variant, and the sender's Tag names the parameter. Throws
			/// AppException when there is no such parent.
			/// </summary>
			private static SqlServerSprocParam SprocParam(Control sender)
			{
				if (Drill.UpControl(sender, out IDbControl mEdit))
				{
					return Sprocs(mEdit.Tag.ToString()).Sproc(mEdit.Tag.ToString(), mEdit.Mode).Parameters[sender.Tag.ToString()];
				}
				throw new AppException("Drill.UpControl<IDBControl> failed error for Control sender: " + sender.Name + " text: " + sender.Text + " tag: " + sender.Tag);
			}
			
			/// <summary>
			/// The set and procedure come from DBsetname instead of a parent control; the parameter
			/// is still named by the Tag.
			/// </summary>
			private static SqlServerSprocParam SprocParam(DBpick sender)
			{
				return Sprocs(sender.DBsetname).Sproc(sender.DBsetname, sender.Mode).Parameters[sender.Tag.ToString()];
			}

			/// <summary>
			/// Gathers the parameter named by the sender's Tag from every procedure for the
			/// parent's mode; a null procedure list is logged and gives an empty result.
			/// </summary>
			private static IEnumerable<SqlServerSprocParam> SprocParams(Control sender)
			{
				if (Drill.UpControl(sender, out IDbControl cntrl))
				{
					SqlServerSprocParams mRes = new SqlServerSprocParams();
					SqlServerStoredProcedures mSprocs = Sprocs(cntrl.Tag.ToString()).Sprocs(cntrl.Mode, false);
					if (mSprocs != null) mRes.AddRange(mSprocs.Select(item => item.Parameters[sender.Tag.ToString()]));
					else Debug.WriteLine(@"SprocParams(Control sender) lsprocs is null for: "+cntrl.Name);
					return mRes;
				}
				throw new AppException("Drill.UpControl<IDBControl> failed error 2 for Control sender: " + sender.Name + " text: " + sender.Text + " tag: " + sender.Tag);
			}

			/// <summary>
			/// Custom IText and IChecked are tested before the stock CheckBox and TextBox, so a
			/// control that implements either interface uses it. Checked states are stored as
			/// booleans, text as strings, and any other type throws.
			/// </summary>
			private static void ControlSetValue(object sender, EventArgs e)
			{
				Debug.WriteLine(@"ControlSetValue control name: " + C.Typ<Control>(sender).Name);
				// ReSharper disable once UseNullPropagationWhenPossible
				if (sender is IText) SprocParam(C.Typ<Control>(sender)).Value = C.Typ<IText>(sender).Text;
				// ReSharper disable once UseNullPropagationWhenPossible
				else if (sender is IChecked) SprocParam(C.Typ<Control>(sender)).Value = C.Typ<IChecked>(sender).Checked;
                else if (sender is CheckBox) SprocParam(C.Typ<Control>(sender)).Value = ((CheckBox)sender).Checked;
                else if (sender is TextBox) SprocParam(C.Typ<Control>(sender)).Value = C.Typ<Control>(sender).Text;
				else
				{
					throw new AppException(@"ControlSetValue type error in Store.");
				}
			}

			/// <summary>
			/// Never returns null: an unknown set name gets a new, empty SprocsSet that is stored
			/// under that name and returned.
			/// </summary>
			public static ISprocsSet Sprocs(string setName)
			{
				mSprocsLib.TryGetValue(setName, out var sprocs);
				if (sprocs == null)
				{
					sprocs = new SprocsSet();
					mSprocsLib.TryAdd(setName, sprocs);
				}
				return sprocs;
			}

			#endregion
		}

		#endregion

		#region Opens Disk

		/// <summary>
		/// Persists control values in an ini file, using the owning IDiskControl's name as the
		/// section and each control's Key as the element.
		/// </summary>
		public static class Disk
		{
			private static readonly InitZFile mIZfile;
			private static string mSection;

			/// <summary>
			/// Writes all data to disk {name}{user}.ini
			/// </summary>
			public static void Write()
			{
				mIZfile.WriteToDisk();
			}

			/// <summary>
			/// Runs on first use of Disk. An empty store name throws AppException; otherwise the
			/// path joins Local.NetzFolderLocation, the store name and the user name, so store
			/// "Main" and user "user1" give Mainuser1.ini in that folder, which is then opened as
			/// an existing file.
			/// </summary>
			static Disk()
			{
				mSection = "Store";
				if (Store.mName == string.Empty)
					throw new AppException("Open Store.Disk with Name.");

				string file = Local.NetzFolderLocation + Store.mName + Syztem.Environment.get_UserName(true) + ".ini";
				mIZfile = new InitZFile(file, true);
				mIZfile.Open(FileOpenMode.OpenExisting);
			}

			/// <summary>
			/// isCrypted is passed straight to InitZFile and must match the flag used by Set for
			/// the same element.
			/// </summary>
			public static T Get<T>(string section, string element, bool isCrypted = false)
			{
				return mIZfile.GetValueT<T>(section, element, isCrypted);
			}

			public static void Set<T>(string section, string element, T val, bool isCrypted = false)
			{
				mIZfile.SetValueT<T>(section, element, val, isCrypted);
			}

			#region Events

            /// <summary>
            /// Child controls implementing IId with a non-zero Id are bound to disk.
            /// </summary>
            internal static void Add(IDiskControl cntrl)
            {
				  // mSection is shared by every disk control; GetSet sets it to the name of the
				  // IDiskControl that holds the field before each read or write.
				  mSection = cntrl.Name;
                     // For the disk control itself, validation only matters when it is a DbLogon,
                     // which reloads the servers; children are bound separately below.
                     cntrl.Validated += CntrlValidated;
                     Add(cntrl.Controls);
            }

            #endregion

			/// <summary>
			/// A validated DbLogon form resets and reloads the database servers; validation of
			/// other disk controls needs no action here.
			/// </summary>
			private static void CntrlValidated(object sender, EventArgs e)
			{
				if (sender is DbLogon)
				{
					Store.Db.Reset();
				}
			}

			/// <summary>
			/// Only GroupBox is recursed into, so inputs inside other containers are not found.
			/// Controls implementing IId with a non-zero Id get a save-on-validate handler and have
			/// their stored value loaded at once.
			/// </summary>
			private static void Add(ICollection items)
			{
				if (items.Count < 1)
					Debug.WriteLine(@"Store.Disk.Add item count less than 1.");

				foreach (Control cntrl in items)
				{
					if (cntrl is GroupBox) Add(cntrl.Controls);
					else if (cntrl is IId && C.Typ<IId>(cntrl).Id != 0)
					{
						cntrl.Validated += DiskControlsValidated;
						Load(cntrl);
					}
				}
			}

			private static void Load(Control sender)
			{
				GetSet(sender, false);
			}

			/// <summary>
			/// Walks up the parents to the nearest IDiskControl and uses its name as the section;
			/// when none is found mSection keeps its previous value. setv true writes the control's
			/// value to the file and false reads it back. A PasswordChar other than '\0' marks a
			/// text as crypted, text is trimmed before writing, and every handled control must
			/// implement IKey.
			/// </summary>
			private static void GetSet(Control sender, bool setv)
			{
				for (Control owner = sender.Parent; owner != null; owner = owner.Parent)
					if (owner is IDiskControl) { mSection = owner.Name; break; }
				if (sender is BoxedTextBox)
					if(setv)
						mIZfile.set_Str(mSection, C.Typ<IKey>(sender).Key, ((BoxedTextBox)sender).PasswordChar != '\0', ((BoxedTextBox)sender).Text.Trim());
                   else
						((BoxedTextBox)sender).Text = mIZfile.get_Str(mSection, C.Typ<IKey>(sender).Key, ((BoxedTextBox)sender).PasswordChar != '\0');
                else
                       if (sender is BoxedCheckBox)
					if(setv)
						mIZfile.set_Bool(mSection, C.Typ<IKey>(sender).Key, ((BoxedCheckBox)sender).Checked);
                   else
						((BoxedCheckBox)sender).Checked = mIZfile.get_Bool(mSection, C.Typ<IKey>(sender).Key);
                else
                       if (sender is TextBox)
					if(setv)
						mIZfile.set_Str(mSection, C.Typ<IKey>(sender).Key, ((TextBox)sender).PasswordChar != '\0', sender.Text.Trim());
                   else
						sender.Text = mIZfile.get_Str(mSection, C.Typ<IKey>(sender).Key, ((TextBox)sender).PasswordChar != '\0');
                else
                       if (sender is CheckBox)
					if(setv)
						mIZfile.set_Bool(mSection, C.Typ<IKey>(sender).Key, ((CheckBox)sender).Checked);
                   else
						((CheckBox)sender).Checked = mIZfile.get_Bool(mSection, C.Typ<IKey>(sender).Key);
                else
                       if (sender is RadioButton)
					if(setv)
						mIZfile.set_Bool(mSection, C.Typ<IKey>(sender).Key, ((RadioButton)sender).Checked);
                   else
						((RadioButton)sender).Checked = mIZfile.get_Bool(mSection, C.Typ<IKey>(sender).Key);
			}

			/// <summary>
			/// Every validation writes the current value back under the control's Key.
			/// </summary>
			private static void DiskControlsValidated(object sender, EventArgs e)
			{
				Control cntrl = (Control)sender;
				GetSet(cntrl, true);
			}
		}

		#endregion

		#region Log 

		/// <summary>
		/// Bounded message log; Open must supply the lines control before Pop or Purge use it.
		/// </summary>
		public static class Log
		{
			private static ILines mCntrl;
			private static readonly LogQ mLogQ = new LogQ();

			/// <summary>
			/// Default used until Open sets another capacity.
			/// </summary>
			private static int mCapacity = 100;

			public static void Open(ILines cntrl, int capacity)
			{
				mCntrl = cntrl;
				mCapacity = capacity;
			}

			/// <summary>
			/// Replaces the control's lines with a copy of the queued messages in queue order.
			/// </summary>
			public static void Pop()
			{
				string[] lines = new string[mLogQ.Count];
				mLogQ.CopyTo(lines,0);
				mCntrl.Lines = lines;
			}
			/// <summary>
			/// After enqueuing, at most one message is dropped, so with capacity 100 the 101st
			/// message removes the oldest. After a smaller capacity is set by Open, each later Add
			/// trims only one extra entry.
			/// </summary>
			public static void Add(string message)
			{
				mLogQ.Enqueue(message);
				if (mLogQ.Count <= mCapacity) return;
				mLogQ.TryDequeue(out var mough);
			}

			/// <summary>
			/// Clears the control, then dequeues only as many messages as were counted at the
			/// start; messages added meanwhile remain.
			/// </summary>
			public static void Purge()
			{
				mCntrl.Lines = null;
				for (int i = mLogQ.Count,f=0; f < i; f++)
				{
					mLogQ.TryDequeue(out var mough);
				}
			}
		}

		#endregion
	}
}
