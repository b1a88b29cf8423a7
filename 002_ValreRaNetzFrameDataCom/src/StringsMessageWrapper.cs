/*
 * Passes an array of strings to Received handlers through Send; with no subscriber the call does
 * nothing, and remote callers reach the wrapper by reference.
 */
using System;
using System.Runtime.Remoting;
namespace ValreRa.NetzFrame.Data.Com {
	[Serializable()]
	public class StringsMessageWrapper : System.MarshalByRefObject {		
		public event ReceivedEventHandler Received;
		public delegate void ReceivedEventHandler(string[] Strings);

		public void Send(string[] Strings) {
			if ((Received != null)) {
				Received(Strings);				
			}
		}
	}
}
