using System.Diagnostics;
using System.IO;

namespace ValreRa.NetzFrame.Testing
{
    public static class Check
    {
        /// <summary>
        ///     Launch the debugger when the file Debug exists in the Netz folder
        /// </summary>
        public static void Debug()
        {
            // The file name has no extension and is appended straight to the folder path, so the
            // folder value must end with a separator.
            if (File.Exists(Local.NetzFolderLocation + "Debug")) Debugger.Launch();
        }
    }
}
