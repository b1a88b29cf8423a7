/*
 * Pairs a name string with a value string, both set once by the constructor and read back through
 * get-only properties.
 */
namespace ValreRa.NetzFrame.Syztem
{

    public class NameValuePair
    {

        // two strings in a pair    
        private string mstrName;        
        private string mstrValue;       
        /// <summary>
        /// Either argument may be null; it is stored unchecked.
        /// </summary>
        public NameValuePair(string Name, string Value)
        {
            mstrName = Name;
            mstrValue = Value;
        }

        public string Name
        {
            get
            {
                return mstrName;
            }
        }

        public string Value
        {
            get
            {
                return mstrValue;
            }
        }
    }

}
