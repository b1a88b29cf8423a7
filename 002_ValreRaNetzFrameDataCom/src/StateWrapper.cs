/*
 * Passes a State value to Received handlers; Send has no effect while nothing is subscribed, and
 * the wrapper is used across remoting boundaries by reference.
 */
using System;
using System.Runtime.Remoting;
using ValreRa.NetzFrame.Data.HardDrive;
namespace ValreRa.NetzFrame.Data.Com {
	[Serializable()]
	public class StateWrapper : System.MarshalByRefObject {		
		public event ReceivedEventHandler Received;
		public delegate void ReceivedEventHandler(State State);

		public void Send(State State) {
			if ((Received != null)) {
				Received(State);				
			}
		}
	}
}
