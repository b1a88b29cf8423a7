/*
 * Holds a success flag with any number of messages; the constructor starts Messages as an empty
 * collection, so it is never null on a new instance.
 */
using System;
using System.Runtime.Remoting;
using System.Collections.Specialized;
namespace ValreRa.NetzFrame.Data.Com {
    [Serializable()]
    public class BoolMessages {
        public BoolMessages() {
            this.Messages = new StringCollection();
        }
        public bool Succeeded;
        public StringCollection Messages;
    }
}
