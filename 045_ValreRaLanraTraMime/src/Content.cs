using System.Net.Mime;
using System.Web;
using ValreRa.NetzFrame.Data;
using ValreRa.NetzFrame.Data.@base;
using ValreRa.NetzFrame.Data.@base.Objects;
using ValreRa.LanraTra.Desk.Controls;
using ValreRa.NetzFrame.Desk.Controls;

namespace ValreRa.LanraTra.Mime
{
    /// <summary>
    /// Represents a class involved with content.
    /// </summary>
    public static class Content
    {
        private static string mText = "";
        private static IMssqlServer mServer;
        private static ISqlServerStoredProcedure msproc;
        private static void MServerResults(object returned, SprocOutputs sprocOuts, ref bool hasError)
        {
            // On error the text becomes "Error", which then reaches the ContentType constructor in
            // TypeDb.
            mText = hasError ? "Error" : sprocOuts["@Text"].ToString();
        }
        /// <summary>
        /// Returns the type of the file passed to the method.
        /// </summary>
        /// <param name="pathFileName">The path and filename to use to
        /// obtain the mime type.</param>
        /// <returns>Returns the mimetype.</returns>
        public static ContentType Type(string pathFileName)
        {
            return new ContentType(MimeMapping.GetMimeMapping(pathFileName));
        }
        /// <summary>
        /// Returns the type of the file passed to the method. (From the database.)
        /// </summary>
        /// <param name="pathFileName">The path and filename to use to
        /// obtain the mime type from the database.</param>
        /// <returns>Returns the mimetype.</returns>
        public static ContentType TypeDb(string pathFileName)
        {
            string suffix = null;

            // The settings store is opened before the server is built, since the connection value
            // comes from DbCc.Val().
            if (!Store.Opened)
                Store.Open("SpekTor1.0.0.0");

            // The server, its Results subscription and the stored procedure are created once and
            // shared by every later call, so the handler is attached only once.
            if (mServer == null)
            {
                mServer = new Server(DbCc.Val());
                mServer.Results += MServerResults;
                msproc = new StoredProcedure("Dirextory.GetMimeType");
                mServer.AddStoredProcedureParams(ref msproc);
            }
            // The split happens at the rightmost '.', so for "a.tar.gz" the suffix is "gz".
            StringZz.Split(StringZz.SplitMode.Right, '.', ref pathFileName, out suffix);
            msproc.Parameters["@Suffix"].Value = suffix;
            mServer.Execute(msproc);

            // mText is static and set only by the Results handler, so this returns whatever that
            // handler last wrote; if Execute never raises Results, the previous call's type (or
            // the initial empty string) comes back.
            return new ContentType(mText);
        }

    }
}
