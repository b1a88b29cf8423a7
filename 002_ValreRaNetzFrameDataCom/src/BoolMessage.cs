/*
 * Pairs a success flag with one message; defaults are false and null.
 */
using System;
using System.Runtime.Remoting;
using System.Runtime.CompilerServices;
namespace ValreRa.NetzFrame.Data.Com {
	[Serializable()]
	public struct BoolMessage {
		public bool Succeeded;
		public string Message;
	}
}
