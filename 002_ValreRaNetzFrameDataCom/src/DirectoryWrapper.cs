/*
 * Passes a Directory to Received handlers via Send; being marshalled by reference, one instance
 * can be shared across remoting boundaries, and with no handlers Send has no effect.
 */
using System;
using System.Runtime.Remoting;
using ValreRa.NetzFrame.Data.HardDrive;
namespace ValreRa.NetzFrame.Data.Com {
	[Serializable()]
	public class DirectoryWrapper : System.MarshalByRefObject {
		public event ReceivedEventHandler Received;
		public delegate void ReceivedEventHandler(Directory Directory);

		public void Send(Directory Directory) {
			if ((Received != null)) {
				Received(Directory);				
			}
		}
	}
}
