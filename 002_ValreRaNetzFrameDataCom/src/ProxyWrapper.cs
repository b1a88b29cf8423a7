/*
 * Hands a Proxy object to each Received handler when Send is called; the wrapper is marshalled by
 * reference, so remote callers invoke Send through a proxy.
 */
using System;
using System.Runtime.Remoting;
using ValreRa.NetzFrame.Data.Remoting.Client;
namespace ValreRa.NetzFrame.Data.Com {
	[Serializable()]
	public class ProxyWrapper : System.MarshalByRefObject {		
		public event ReceivedEventHandler Received;
		public delegate void ReceivedEventHandler(Proxy Proxy);

		public void Send(Proxy Proxy) {
			if ((Received != null)) {
				Received(Proxy);				
			}
		}
	}
}
