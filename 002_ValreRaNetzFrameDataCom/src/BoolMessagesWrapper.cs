/*
 * Passes a BoolMessages value to Received subscribers; as a MarshalByRefObject it is reached
 * remotely by proxy, and Send runs where the object lives.
 */
using System;
using System.Runtime.Remoting;
namespace ValreRa.NetzFrame.Data.Com {
	[Serializable()]
	public class BoolMessagesWrapper : System.MarshalByRefObject {		
		public event ReceivedEventHandler Received;
        public delegate void ReceivedEventHandler(BoolMessages Boos);

        public void Send(BoolMessages Boos) {
			if ((Received != null)) {
				Received(Boos);				
			}
		}
	}
}
