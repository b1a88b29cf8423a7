/*
 * Passes a bool to Received subscribers through Send; as a MarshalByRefObject, remote callers
 * reach it by reference rather than by copy.
 */
using System;
using System.Runtime.Remoting;
namespace ValreRa.NetzFrame.Data.Com {
	[Serializable()]
	public class BooleanMessageWrapper : System.MarshalByRefObject {				
		public event ReceivedEventHandler Received;
		public delegate void ReceivedEventHandler(bool OK);

		public void Send(bool OK) {
			if ((Received != null)) {
				Received(OK);				
			}
		}
	}
}
