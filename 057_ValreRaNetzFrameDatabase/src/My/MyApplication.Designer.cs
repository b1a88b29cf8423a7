using System.ComponentModel;
using System.Data.SqlClient;
using System.Diagnostics;
using ValreRa.NetzFrame.Exceptions;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace ValreRa.NetzFrame.Data.@base.My
{
    // NOTE: This file is auto-generated; do not modify it directly.  To make changes,
    // or if you encounter build errors in this file, go to the Project Designer
    // (go to Project Properties or double-click the My Project node in
    // Solution Explorer), and make changes on the Application tab.
    //
    [EditorBrowsable(EditorBrowsableState.Never)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "11.0.0.0")]
    internal class MyApplication : Microsoft.VisualBasic.ApplicationServices.ApplicationBase
    {
        [DebuggerNonUserCode()]
        public MyApplication()
        {
        }
    }
}
