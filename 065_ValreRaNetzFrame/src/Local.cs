using System;
using System.Reflection;

namespace ValreRa.NetzFrame
{
    public static class Local
    {
        private static string RootLocation;
        private static bool NetzLocationInitialized;

        public static string AssemblyLocation
        {
            // CodeBase is a file URI, and GetDirectoryName turns it into a "file:\" (on Mono "file:")
            // prefixed path, so stripping that prefix leaves a local directory path. The trailing
            // backslash lets callers append file names directly.
            get { return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase).Replace(@"file:\", "").Replace("file:", "") + @"\"; }
        }

        public static string AppDataLocation
        {
            get { return (System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)); }
        }

        

        public static string NetzFolderLocation
        {
            get
            {

                if (RootLocation == null)
                {

                    RootLocation = System.Environment.ExpandEnvironmentVariables("%SystemDrive%") + @"\NetzFolder\";

                }

                if (!NetzLocationInitialized)
                {
                    // Access rights are granted only when this call creates the folder, so a
                    // folder that already exists keeps its permissions.
                    if (!System.IO.Directory.Exists(RootLocation))
                    {
                        System.IO.Directory.CreateDirectory(RootLocation);
                        Data.HardDrive.Acls.AddEveryOneModify(RootLocation);
                    }

                    // The existence check runs once per process, so a folder deleted afterwards is
                    // not recreated.
                    NetzLocationInitialized = true;

                }


                return RootLocation;

            }
        }



    }
}
