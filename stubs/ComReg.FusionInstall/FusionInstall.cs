// Stand-in for comreg.fusion.install.dll, a wrapper over the Windows Fusion API (IAssemblyCache),
// which no registry serves. It keeps the global assembly cache as Windows lays it out, under
// %windir%\assembly (windir unset: /windows, the GAC root that Syztem.Environment finds here):
// GAC_MSIL\<name>\<version>__<public key token>\<file>. Like Fusion it takes only strong-named
// assemblies and answers with an HRESULT (0 = done).
using System;
using System.IO;
using System.Reflection;

namespace ComReg
{
    public static class FusionInstall
    {
        const int FUSION_E_PRIVATE_ASM_DISALLOWED = unchecked((int)0x80131044);
        const int E_FILE_NOT_FOUND = unchecked((int)0x80070002);

        static string Cache
        {
            get { return Path.Combine(Path.Combine(Environment.GetEnvironmentVariable("windir") ?? "/windows", "assembly"), "GAC_MSIL"); }
        }

        static string Folder(AssemblyName name)
        {
            string token = BitConverter.ToString(name.GetPublicKeyToken() ?? new byte[0]).Replace("-", "").ToLowerInvariant();
            return Path.Combine(Path.Combine(Cache, name.Name), name.Version + "__" + token);
        }

        /// <summary>Installs the assembly file into the cache.</summary>
        public static int AddAssemblyToCache(string assemblyPath)
        {
            if (!File.Exists(assemblyPath)) return E_FILE_NOT_FOUND;
            AssemblyName name;
            try { name = AssemblyName.GetAssemblyName(assemblyPath); }
            catch (BadImageFormatException ex) { return ex.HResult; }
            if (name.GetPublicKeyToken() == null || name.GetPublicKeyToken().Length == 0) return FUSION_E_PRIVATE_ASM_DISALLOWED;
            string folder = Folder(name);
            Directory.CreateDirectory(folder);
            File.Copy(assemblyPath, Path.Combine(folder, Path.GetFileName(assemblyPath)), true);
            return 0;
        }

        /// <summary>The display name ("Name, Version=..., Culture=..., PublicKeyToken=...") of the assembly file.</summary>
        public static string FullAssemblyName(string assemblyPath)
        {
            return AssemblyName.GetAssemblyName(assemblyPath).FullName;
        }

        /// <summary>Removes the assembly of that display name from the cache.</summary>
        public static int RemoveAssemblyFromCache(string fullAssemblyName)
        {
            string folder = Folder(new AssemblyName(fullAssemblyName));
            if (!Directory.Exists(folder)) return E_FILE_NOT_FOUND;
            Directory.Delete(folder, true);
            string parent = Path.GetDirectoryName(folder);
            if (Directory.GetFileSystemEntries(parent).Length == 0) Directory.Delete(parent);
            return 0;
        }
    }
}
