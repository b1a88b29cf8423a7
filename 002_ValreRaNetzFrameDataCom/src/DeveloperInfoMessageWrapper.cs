/*
 * Forwards a DeveloperInfo object to every Received handler when Send is called; the wrapper
 * crosses remoting boundaries by reference, and Send does nothing without handlers.
 */
using System;
using System.Runtime.Remoting;
using ValreRa.NetzFrame.Syztem.WebzDesk;
namespace ValreRa.NetzFrame.Data.Com {
	[Serializable()]
	public class DeveloperInfoMessageWrapper : System.MarshalByRefObject {		
		public event ReceivedEventHandler Received;
		public delegate void ReceivedEventHandler(DeveloperInfo DeveloperInfo);

		public void Send(DeveloperInfo DeveloperInfo) {
			if ((Received != null)) {
				Received(DeveloperInfo);				
			}
		}
	}
}
