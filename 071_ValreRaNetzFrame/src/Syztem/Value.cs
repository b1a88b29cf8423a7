/*
 * Holds one process-wide Debug flag, which is false until it is set.
 */
namespace ValreRa.NetzFrame.Syztem
{
    public static class Value
    {
        private static bool aDebug;
        public static bool Debug {
            get {return aDebug;} 
            set {aDebug = value;} 
        }

    }
}
