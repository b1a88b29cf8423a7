/*
 * Holds fixed connection-string templates for six database products and returns one, chosen by
 * byte index or by exact product name. Each stored entry is a product name, an '=' sign, then the
 * template, and both lookups return only the text after the '='.
 */
using System;
using System.Data.SqlClient;
using ValreRa.NetzFrame.Exceptions;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;


namespace ValreRa.NetzFrame.Data.@base
{
    [StandardModule]
    internal sealed class Cst
    {
        /// <summary>
        /// Filled once by the static constructor and only read afterwards.
        /// </summary>
        private static readonly CsTable MCst;

        static Cst()
        {
            MCst = new CsTable();
            // Keys 1 to 6 are the numbers Value(string) maps product names to, so changing a key
            // or adding a product means updating both places.
            MCst.Add(1, "Microsoft SQL Server=Server#_Server;uid#_UserName;pwd#_Password;database#_Database");
            MCst.Add(2, "IBM DB2=Server#_Server:50000;UID#_UserName;Database#_Database;PWD#_Password");
            MCst.Add(3, "Microsoft Access=Provider#Microsoft.Jet.OLEDB.4.0;Data Source#_Database");
            MCst.Add(4, "Microsoft FoxPro=Provider#VFPOLEDB;Data Source#_Database");
            MCst.Add(5, "MySQL Server=server#_Server;uid#_UserName;pwd#_Password;database#_Database");
            MCst.Add(6, "Oracle Database=Data Source#_Database;User ID#_UserName;Password#_Password");
        }

        public static string Value(byte index)
        {
            string value = string.Empty;
            // An unknown index makes TryGetValue set value to null, and CompareString treats null
            // as empty, so null is returned unsplit.
            MCst.TryGetValue(index, out value);
            if ( Operators.CompareString(value, string.Empty, false) != 0 )
            {
                // Keeps element 1 of the split, e.g. "MySQL Server=server#_Server;..." gives
                // "server#_Server;...".
                value = value.Split('=')[1];
            }
            return value;
        }

        public static string Value(string databaseProductDescription)
        {
            string value = string.Empty;
            string expression = databaseProductDescription;
            // Names match exactly and case-sensitively (binary compare), so "mysql server" reaches
            // the throw below.
            if ( Operators.CompareString(expression, "Microsoft SQL Server", false) == 0 )
            {
                MCst.TryGetValue(1, out value);
            }
            else if ( Operators.CompareString(expression, "IBM DB2", false) == 0 )
            {
                MCst.TryGetValue(2, out value);
            }
            else if ( Operators.CompareString(expression, "Microsoft Access", false) == 0 )
            {
                MCst.TryGetValue(3, out value);
            }
            else if ( Operators.CompareString(expression, "Microsoft FoxPro", false) == 0 )
            {
                MCst.TryGetValue(4, out value);
            }
            else if ( Operators.CompareString(expression, "MySQL Server", false) == 0 )
            {
                MCst.TryGetValue(5, out value);
            }
            else if ( Operators.CompareString(expression, "Oracle Database", false) == 0 )
            {
                MCst.TryGetValue(6, out value);
            }
            else
            {
                throw new AppException("Value(DatabaseProduct_Description As String) case value error.");
            }
            if ( Operators.CompareString(value, string.Empty, false) != 0 )
            {
                value = value.Split('=')[1];
            }
            return value;
        }
    }
}
