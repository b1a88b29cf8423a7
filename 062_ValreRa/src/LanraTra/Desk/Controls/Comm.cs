/*
 * Connects UI controls to two outgoing actions. An email control's Send event pushes a "SEND"
 * message through the named pipe server. A call control's Send event places a voice call to the
 * handle typed into that control. The nested Skype class builds one shared client and its status
 * values in its static constructor, before any Add or call can run. Each call runs on a
 * thread-pool thread, and errors are shown through Xception.ShowErrorReport.
 */
using System;
using System.Threading;
using ValreRa.LanraTra.Comm;
using ValreRa.LanraTra.Comm.Skype;
using ValreRa.LanraTra.Containers;
using ValreRa.LanraTra.Syztem;
using ValreRa.LanraTra.Syztem2;

namespace ValreRa.LanraTra.Desk.Controls
{
	/// <summary> 
    /// Comm section
    /// </summary>
	[Serializable]
	public static class Comm
	{
		/// <summary>
        /// Send Email Settings
		/// </summary>
		public static class SqEmail
		{
			/// <summary>
			/// Add an email control to auto send
			/// </summary>
			public static void Add(ISqEmailControl cntrl)
			{
				// Every Add adds one more subscription, so adding the same control twice sends
				// twice per Send.
				cntrl.Send += CntrlSend;
			}

			static void CntrlSend(object sender, EventArgs e)
			{
                // The sender and args are ignored, so every registered email control sends the
                // same message.
                ValreRa.LanraTra.Comm.NamedPipe.Server.Send("SEND");
			}
		}

		/// <summary>
		/// Voice calls
		/// </summary>
		public static class Skype
		{
			static readonly ISkype mSkype;
			static readonly TUserStatus mUserStatusOffline;
			static readonly TUserStatus mUserStatusOnline;
			static TCallStatus mCallStatusRinging;
			static TCallStatus mCallStatusInprogress;
			static TCallStatus mCallStatusFailed;
			static TCallStatus mCallStatusRefused;
			static TCallStatus mCallStatusCancelled;
			static TCallStatus mCallStatusFinished;
			static TCallStatus mCallStatusBusy;
			static TCallStatus mCallStatusLocalHold;

			static Skype()
			{
				// This runs once, on first use of the Skype class. If it throws, every later use
				// of the class fails with a TypeInitializationException.
				mSkype = new SkypeClass();
				mUserStatusOffline = mSkype.Convert.TextToUserStatus("OFFLINE");
				mUserStatusOnline = mSkype.Convert.TextToUserStatus("ONLINE");
				mCallStatusRinging = mSkype.Convert.TextToCallStatus("RINGING");
				mCallStatusInprogress = mSkype.Convert.TextToCallStatus("INPROGRESS");
				mCallStatusFailed = mSkype.Convert.TextToCallStatus("FAILED");
				mCallStatusRefused = mSkype.Convert.TextToCallStatus("REFUSED");
				mCallStatusCancelled = mSkype.Convert.TextToCallStatus("CANCELLED");
				mCallStatusFinished = mSkype.Convert.TextToCallStatus("FINISHED");
				mCallStatusBusy = mSkype.Convert.TextToCallStatus("BUSY");
				mCallStatusLocalHold = mSkype.Convert.TextToCallStatus("LOCALHOLD");
			}

			/// <summary>
			/// Add a call control
			/// </summary>
			public static void Add(ISkypeControl cntrl)
			{
				cntrl.Send += CntrlSend;
			}

			static void CntrlSend(object sender, EventArgs e)
			{
				// The sender must be both ISkypeControl and IControl, or the cast throws on the UI
				// thread. The text is read here so the worker thread never touches the control.
				string to = ((IControl)(ISkypeControl)sender).Text;
				// The call is queued on the thread pool so that starting the client and dialling
				// do not block the UI thread.
				ThreadPool.QueueUserWorkItem(Call, to);
			}

			static void Call(object to)
			{
				try
				{
					if (!mSkype.Client.IsRunning)
						mSkype.Client.Start(false, false);

					// Only an offline user is switched to online; any other status is left as it
					// is.
					if (mSkype.CurrentUserStatus == mUserStatusOffline)
						mSkype.ChangeUserStatus(mUserStatusOnline);

					User user = mSkype.get_User("");
					user.Handle = C.Typ<string>(to);
					mSkype.PlaceCall(user.Handle, "", "", "");
				}
				catch (Exception e)
				{
					// Catching every exception here keeps a failure from escaping the thread-pool
					// thread, where it would end the process.
					Xception.ShowErrorReport(e);
				}
			}
		}
	}
}
