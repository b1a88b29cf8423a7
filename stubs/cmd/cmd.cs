// Stand-in for cmd.exe, the Windows command shell, which this machine lacks. 070's Syztem.Process
// starts "cmd.exe" (found through PATH; Mono runs a managed .exe given by name) and writes command
// lines to its standard input. Each line is taken as cmd would take it:
// - "assoc .ext=FileType" and "ftype FileType=command "%1"" set a file association where Windows
//   keeps it, in the registry under HKEY_CLASSES_ROOT (Mono keeps a registry); with no "=" they print it.
// - A line that names a file opens it: a program (.exe) is started with the rest of the line as its
//   arguments (a console program is waited for, a Windows program is not); any other file with the program that its extension is associated with, the command of
//   HKCR\<.ext> -> HKCR\<FileType>\shell\open\command, its %1 replaced by the file (with backslashes)
//   and %* by the rest.
//   As on Windows, the program is started detached (no console, not waited for).
// - Any other line runs through /bin/sh when its first word is a program found on PATH; otherwise
//   cmd's "is not recognized" message goes to standard error, which Process reports.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Text;
using Microsoft.Win32;

static class Cmd
{
    static int Main()
    {
        int status = 0;
        string line;
        while ((line = Console.In.ReadLine()) != null)
        {
            line = line.Trim();
            if (line.Length == 0) continue;
            try { status = Run(line); }
            catch (Exception ex) { Console.Error.WriteLine(ex.Message); status = 1; }
        }
        return status;
    }

    static int Run(string line)
    {
        List<string> words = Split(line);
        string verb = words[0].ToLowerInvariant();
        string rest = line.Substring(line.IndexOf(' ') < 0 ? line.Length : line.IndexOf(' ')).Trim();
        if (verb == "assoc" || verb == "ftype")
            return Setting(verb == "assoc" ? null : "shell\\open\\command", rest);
        string file = File.Exists(line.Trim('"')) ? line.Trim('"') : words[0];
        if (File.Exists(file))
        {
            string args = file == line.Trim('"') ? "" : rest;
            if (Path.GetExtension(file).ToLowerInvariant() == ".exe")
                return WindowsProgram(file) ? Detach(Quote(file) + " " + args) : Wait(file, args);
            string command = Association(Path.GetExtension(file));
            if (command == null)
            {
                Console.Error.WriteLine("No program is associated with the file " + file + ".");
                return 1;
            }
            // %1 is the file as Windows names it, with backslashes (MONO_IOMAP maps them back): the
            // project's programs split their command line on "/".
            return Detach(command.Replace("%1", file.Replace('/', '\\')).Replace("%*", args));
        }
        if (OnPath(words[0]) != null)
        {
            Process shell = Process.Start(new ProcessStartInfo("/bin/sh") { Arguments = "-c " + ShQuote(line), UseShellExecute = false });
            shell.WaitForExit();
            return shell.ExitCode;
        }
        Console.Error.WriteLine("'" + words[0] + "' is not recognized as an internal or external command,");
        Console.Error.WriteLine("operable program or batch file.");
        return 1;
    }

    // A console program runs in this shell's console and is waited for.
    static int Wait(string file, string args)
    {
        Process p = Process.Start(new ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, Quote(file) + " " + args) { UseShellExecute = false });
        p.WaitForExit();
        return p.ExitCode;
    }

    // The subsystem of the program's PE header: 2 is a Windows (GUI) program, 3 a console one.
    static bool WindowsProgram(string file)
    {
        using (BinaryReader r = new BinaryReader(File.OpenRead(file)))
        {
            r.BaseStream.Position = 0x3C;
            r.BaseStream.Position = r.ReadInt32() + 4 + 20 + 68;
            return r.ReadUInt16() == 2;
        }
    }

    // assoc .ext[=FileType] and ftype FileType[=command]: the (default) value of HKCR\.ext or of
    // HKCR\FileType\shell\open\command.
    static int Setting(string subKey, string text)
    {
        int eq = text.IndexOf('=');
        string name = (eq < 0 ? text : text.Substring(0, eq)).Trim();
        string key = subKey == null ? name : name + "\\" + subKey;
        if (eq < 0)
        {
            using (RegistryKey k = Registry.ClassesRoot.OpenSubKey(key))
            {
                if (k == null || k.GetValue("") == null)
                {
                    Console.Error.WriteLine((subKey == null ? "File association not found for extension " : "File type '") + name + (subKey == null ? "" : "' not found or no open command associated with it."));
                    return 1;
                }
                Console.WriteLine(name + "=" + k.GetValue(""));
            }
            return 0;
        }
        using (RegistryKey k = Registry.ClassesRoot.CreateSubKey(key))
            k.SetValue("", text.Substring(eq + 1).Trim());
        Console.WriteLine(text.Trim());
        return 0;
    }

    static string Association(string extension)
    {
        using (RegistryKey ext = Registry.ClassesRoot.OpenSubKey(extension))
        {
            string type = ext == null ? null : ext.GetValue("") as string;
            if (string.IsNullOrEmpty(type)) return null;
            using (RegistryKey open = Registry.ClassesRoot.OpenSubKey(type + "\\shell\\open\\command"))
                return open == null ? null : open.GetValue("") as string;
        }
    }

    // Starts the command line without a console: its standard streams are not this shell's, so the
    // caller that reads this shell's output to its end does not wait for the program to close.
    static int Detach(string commandLine)
    {
        List<string> words = Split(commandLine);
        if (!File.Exists(words[0]) && OnPath(words[0]) == null)
        {
            Console.Error.WriteLine("The system cannot find the file " + words[0] + ".");
            return 1;
        }
        StringBuilder sh = new StringBuilder("exec");
        if (words[0].EndsWith(".exe", StringComparison.OrdinalIgnoreCase))
            sh.Append(" " + ShQuote(Process.GetCurrentProcess().MainModule.FileName));
        foreach (string w in words) sh.Append(" " + ShQuote(w));
        sh.Append(" </dev/null >/dev/null 2>&1 &");
        Process.Start(new ProcessStartInfo("/bin/sh") { Arguments = "-c " + ShQuote(sh.ToString()), UseShellExecute = false }).WaitForExit();
        return 0;
    }

    static string OnPath(string program)
    {
        foreach (string dir in (Environment.GetEnvironmentVariable("PATH") ?? "").Split(':'))
            if (dir != "" && File.Exists(Path.Combine(dir, program))) return Path.Combine(dir, program);
        return null;
    }

    // Words as cmd splits them: on spaces, a double-quoted part kept whole without its quotes.
    static List<string> Split(string line)
    {
        List<string> words = new List<string>();
        StringBuilder word = new StringBuilder();
        bool quoted = false, any = false;
        foreach (char c in line)
        {
            if (c == '"') { quoted = !quoted; any = true; }
            else if (c == ' ' && !quoted) { if (any) words.Add(word.ToString()); word.Clear(); any = false; }
            else { word.Append(c); any = true; }
        }
        if (any) words.Add(word.ToString());
        return words;
    }

    static string Quote(string s) { return "\"" + s + "\""; }
    static string ShQuote(string s) { return "'" + s.Replace("'", "'\\''") + "'"; }
}
