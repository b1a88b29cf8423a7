/*
 * Grants the well-known everyone group read, write, append, delete and attribute rights on a
 * folder, inherited down the tree. It reads the folder's access control list, adds one allow rule
 * and writes the list back.
 */
using System;
using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;

namespace ValreRa.NetzFrame.Data.HardDrive {
    [Serializable]
    public static class Acls {
        public static void AddEveryOneModify(string folder) {
            DirectorySecurity dirInfo;
            // A file system without Windows ACLs (Mono on Unix) keeps the folder's own permissions.
            try { dirInfo = Directory.GetAccessControl(folder); }
            catch (PlatformNotSupportedException) { return; }
            // WorldSid needs no domain, so null is passed; the SID resolves the same on every
            // Windows language, unlike the account name.
            var everyone = new SecurityIdentifier(WellKnownSidType.WorldSid, null);
            // ContainerInherit with ObjectInherit and PropagationFlags.None makes the rule cover
            // the folder itself, its subfolders and its files, at every depth.
            var sd = new FileSystemAccessRule(everyone, FileSystemRights.ReadData | FileSystemRights.WriteData |
                                                         FileSystemRights.AppendData |
                                                         FileSystemRights.ReadExtendedAttributes |
                                                         FileSystemRights.WriteExtendedAttributes |
                                                         FileSystemRights.ExecuteFile |
                                                         FileSystemRights.ReadAttributes |
                                                         FileSystemRights.WriteAttributes | FileSystemRights.Delete |
                                                         FileSystemRights.ReadPermissions | FileSystemRights.Synchronize,
                                              InheritanceFlags.ContainerInherit | InheritanceFlags.ObjectInherit,
                                              PropagationFlags.None, AccessControlType.Allow);
            dirInfo.AddAccessRule(sd);
            // AddAccessRule changed only the in-memory copy; nothing reaches the folder until this
            // call writes it back.
            Directory.SetAccessControl(folder, dirInfo);
        }
    }
}
