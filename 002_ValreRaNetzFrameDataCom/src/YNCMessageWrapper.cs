/*
 * Relays a YNC choice to Received handlers, reached remotely by reference, and defines YNC as a
 * Yes, No or Cancel answer.
 */
using System;
using System.Runtime.Remoting;
namespace ValreRa.NetzFrame.Data.Com {
	[Serializable()]
	public class YNCMessageWrapper :System.MarshalByRefObject {		
		public event ReceivedEventHandler Received;
		public delegate void ReceivedEventHandler(YNC YNC);

		public void Send(YNC YNC) {
			if ((Received != null)) {
				Received(YNC);				
			}
		}
	}

	[Serializable()]
	public enum YNC {
		/// <summary>
		/// Explicit values keep Yes 0, No 1 and Cancel 2 fixed even if members are reordered.
		/// </summary>
		Yes = 0,
		No = 1,
		Cancel = 2
	}

}
