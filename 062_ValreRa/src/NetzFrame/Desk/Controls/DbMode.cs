/*
 * Modes of a database control; Qpro's routing picks stored procedures by them and rejects Null,
 * the default value 0.
 */
using System;

namespace ValreRa.NetzFrame.Desk.Controls
{
    [Serializable]
    public enum DbMode
    {
        Null = 0
        , None = 1
        , GetAll = 2
        , GetAssigned = 3
        , EditAdd = 4
        , EditChange = 5
        , EditAssign = 6
        , EditUnAssign = 7
        , EditTrash = 8
    }
}
