/*
 * Stores and reads string pairs in the appSettings section of the running executable's
 * configuration file, optionally passing values through AlgorithmForText. One configuration object
 * is opened on first use and shared: writes change and save it, and reads build a fresh collection
 * from it, so a written value is read back in the same process. Overloads given a null private key
 * act like those without one. FindAppConfigPairs hands each pair to AppSettingsPairFound and
 * throws AppException when a key is found and no handler is attached.
 */
using System;
using System.Configuration;
using ValreRa.NetzFrame.Exceptions;
using ValreRa.NetzFrame.Security.Encryption;

namespace ValreRa.NetzFrame.Data.HardDrive {
    [Serializable]
    public static class AppConfigFile {
        private static readonly Configuration config =
            ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);

        /// <summary>
        /// Raised once per key by FindAppConfigPairs with the key and its value, decrypted first
        /// when requested.
        /// </summary>
        public static event VoidStringStringParamEventHandler AppSettingsPairFound;

        /// <summary>
        /// The settings as Write left them. Read from the opened configuration, since Mono's
        /// RefreshSection does not reload ConfigurationManager.AppSettings.
        /// </summary>
        private static System.Collections.Specialized.NameValueCollection AppSettings {
            get {
                var settings = new System.Collections.Specialized.NameValueCollection();
                // Built anew on every access, so keys added by Write appear on the next read.
                foreach (KeyValueConfigurationElement e in config.AppSettings.Settings) settings.Add(e.Key, e.Value);
                return settings;
            }
        }

        public static void Write(string key, string value, bool encrypt) {
            // Stored values must later be read with isEncrypted set to get plain text back.
            if (encrypt) value = AlgorithmForText.Encrypt(value, null);
            Write(key, value);
        }

        public static void Write(string key, string value, bool encrypt, string privateKey) {
            if (encrypt)
                value = privateKey != null
                        ? AlgorithmForText.Encrypt(value, privateKey)
                        : AlgorithmForText.Encrypt(value, null);
            Write(key, value);
        }

        public static void Write(string key, string value) {
            int count = config.AppSettings.Settings.Count;
            string s = null;
            // The count check skips the indexer on an empty section; a missing key gives null, so
            // the pair is added instead of updated.
            if (count > 0 && config.AppSettings.Settings[key] != null) s = config.AppSettings.Settings[key].Value;
            if (s == null)
                config.AppSettings.Settings.Add(key, value);
            else
                config.AppSettings.Settings[key].Value = value;

            // Modified saves only changed sections; RefreshSection then makes ConfigurationManager
            // reread the file.
            config.Save(ConfigurationSaveMode.Modified);
            ConfigurationManager.RefreshSection("appSettings");
        }

        public static string ReadConfig(string key) {
            // A missing key returns null.
            return AppSettings[key];
        }

        public static string ReadConfig(string key, bool isEncrypted) {
            string value = AppSettings[key];
            return isEncrypted ? AlgorithmForText.Decrypt(value, null) : value;
        }

        public static string ReadConfig(string key, bool isEncrypted, string privateKey) {
            string value = AppSettings[key];
            if (privateKey != null)
                return isEncrypted ? AlgorithmForText.Decrypt(value, privateKey) : value;

            return isEncrypted ? AlgorithmForText.Decrypt(value, null) : value;
        }

        public static void FindAppConfigPairs(bool valueIsEncrypted) {
            var appSettings = AppSettings;
            // Both snapshots are taken before the loop, so keys a handler adds through Write are
            // not visited in this pass.
            string[] array1 = AppSettings.AllKeys;
            // With no keys the body never runs, so no exception is thrown even without a
            // subscriber.
            foreach (string s in array1)
                if (AppSettingsPairFound != null)
                    AppSettingsPairFound(s,
                        !valueIsEncrypted
                            ? appSettings[s]
                            : AlgorithmForText.Decrypt(appSettings[s], null));
                else
                    throw new AppException("AppSettingsPairFound event needs subscriber.");
        }

        public static void FindAppConfigPairs(bool valueIsEncrypted, string privateKey) {
            var appSettings = AppSettings;
            string[] array1 = AppSettings.AllKeys;
            foreach (string s in array1)
                if (AppSettingsPairFound != null)
                    if (privateKey != null)
                        AppSettingsPairFound(s,
                            !valueIsEncrypted
                                ? appSettings[s]
                                : AlgorithmForText.Decrypt(appSettings[s], privateKey));
                    else
                        AppSettingsPairFound(s,
                            !valueIsEncrypted
                                ? appSettings[s]
                                : AlgorithmForText.Decrypt(appSettings[s], null));
                else
                    throw new AppException("AppSettingsPairFound event needs subscriber.");
        }
    }
}
