/*
 * Passes a text message to Received handlers; Send does nothing until a handler subscribes, and
 * remote callers use the object through a proxy.
 */
using System;
using System.Runtime.Remoting;
using ValreRa.NetzFrame.Data.HardDrive;
namespace ValreRa.NetzFrame.Data.Com {
	[Serializable()]
	public class MessageWrapper : System.MarshalByRefObject {		
		public event ReceivedEventHandler Received;
		public delegate void ReceivedEventHandler(string Message);

		public void Send(string Message) {
			if ((Received != null)) {
				Received(Message);				
			}
		}
	}
}
