/*
 * Callback signature for key and value pairs reported by AppConfigFile.
 */
using System;

namespace ValreRa.NetzFrame.Data.HardDrive {
    [Serializable]
    public delegate void VoidStringStringParamEventHandler(string str1, string str2);
}
