/*
 * A serializable dictionary that maps string keys to DBpop entries.
 */
using System;
using System.Collections.Generic;
using ValreRa.NetzFrame.Exceptions;

namespace ValreRa.LanraTra.Desk.Controls
{
    [Serializable]
    public class DBpopTable : Dictionary<string, DBpop>
    {
    }
}
