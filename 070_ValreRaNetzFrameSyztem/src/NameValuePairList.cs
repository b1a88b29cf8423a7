/*
 * A plain List of NameValuePair, the type INeededValues.NeededValuesAre returns.
 */
using System.Collections.Generic;

namespace ValreRa.NetzFrame.Syztem
{

    public class NameValuePairList : List<NameValuePair>
    {

        //string values from list
        public NameValuePairList()
        {
        }
    }

}
