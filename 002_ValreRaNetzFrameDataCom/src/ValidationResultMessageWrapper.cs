/*
 * Hands a validation Result to every Received handler when Send is called; the wrapper is
 * marshalled by reference, and Send returns without effect while no handler is attached.
 */
using System;
using System.Runtime.Remoting;
using ValreRa.NetzFrame.Data.Validation;
namespace ValreRa.NetzFrame.Data.Com {
	[Serializable()]
	public class ValidationResultMessageWrapper : System.MarshalByRefObject {		
		public event ReceivedEventHandler Received;
		public delegate void ReceivedEventHandler(Result aValidationResult);

		public void Send(Result aValidationResult) {
			if ((Received != null)) {
				Received(aValidationResult);				
			}
		}
	}
}
